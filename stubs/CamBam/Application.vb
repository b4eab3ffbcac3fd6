' Stand-in for the CAD host program's API (the host itself is not rebuilt): the application, its
' log and settings, text translation and the transformation matrix, as the hatch plug-in calls them.
Imports System.Windows.Forms

Namespace CamBam

    Public Enum LogEntryType
        Advisory
    End Enum

    Public Class ThisApplication
        ''' <summary>The host's main window; CamBamUI sets it.</summary>
        Public Shared TopWindow As Form

        ''' <summary>The log goes to standard error, so standard output keeps the drawing.</summary>
        Public Shared Sub AddLogMessage(ByVal type As LogEntryType, ByVal message As String)
            Console.Error.WriteLine(message)
        End Sub

        Public Shared Sub AddLogMessage(ByVal message As String)
            Console.Error.WriteLine(message)
        End Sub
    End Class

    Public Class CamBamConfig
        Public Shared Defaults As New CamBamConfig
        Public DrawingUnits As CAD.Units = CAD.Units.Millimeters
    End Class

End Namespace

Namespace CamBam.Util

    ''' <summary>No translations: every text stays as it is.</summary>
    Public Class TextTranslation
        Public Shared Function Translate(ByVal text As String) As String
            Return text
        End Function

        Public Shared Sub Translate(ByVal form As Form)
        End Sub
    End Class

End Namespace

Namespace CamBam.Geom

    ''' <summary>A 4x4 matrix that transforms column vectors (x, y, z, 1).</summary>
    Public Class Matrix4x4F
        Public m(3, 3) As Double

        Public Shared Function Identity() As Matrix4x4F
            Dim r As New Matrix4x4F
            For i As Integer = 0 To 3
                r.m(i, i) = 1
            Next
            Return r
        End Function

        ''' <summary>Turns counter-clockwise about the Z axis by angle radians.</summary>
        Public Shared Function RotationZ(ByVal angle As Double) As Matrix4x4F
            Dim r As Matrix4x4F = Identity()
            r.m(0, 0) = Math.Cos(angle)
            r.m(0, 1) = -Math.Sin(angle)
            r.m(1, 0) = Math.Sin(angle)
            r.m(1, 1) = Math.Cos(angle)
            Return r
        End Function

        Public Shared Function Translation(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Matrix4x4F
            Dim r As Matrix4x4F = Identity()
            r.m(0, 3) = x
            r.m(1, 3) = y
            r.m(2, 3) = z
            Return r
        End Function

        Public Shared Function ScaleMatrix(ByVal s As Double) As Matrix4x4F
            Dim r As Matrix4x4F = Identity()
            For i As Integer = 0 To 2
                r.m(i, i) = s
            Next
            Return r
        End Function

        Public Sub TransformPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim nx As Double = m(0, 0) * x + m(0, 1) * y + m(0, 2) * z + m(0, 3)
            Dim ny As Double = m(1, 0) * x + m(1, 1) * y + m(1, 2) * z + m(1, 3)
            z = m(2, 0) * x + m(2, 1) * y + m(2, 2) * z + m(2, 3)
            x = nx
            y = ny
        End Sub
    End Class

End Namespace
