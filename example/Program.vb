' The example host program: it plays the CAD host's part for the hatch plug-in and no more. It creates
' the host stand-in's main window, loads the plug-in through HatchPlugin.InitPlugin, opens the drawing
' file named by its first argument, selects every entity it loaded and runs the window. When the
' window closes, it writes the drawing to standard output, one entity a line in the same form.
Imports System.Globalization
Imports System.Windows.Forms
Imports CamBam.CAD
Imports CamBam.UI

Module Program

    <STAThread>
    Sub Main(ByVal args() As String)
        Dim ui As New CamBamUI
        ClassLibrary1.HatchPlugin.InitPlugin(ui)
        Dim drawing As CADFile = ui.ActiveView.CADFile
        If args.Length > 0 Then
            For Each line As String In IO.File.ReadAllLines(args(0))
                Dim ent As Entity = ReadEntity(line)
                If ent IsNot Nothing Then drawing.Add(ent)
            Next
        End If
        ui.ActiveView.Select(New ArrayList(drawing.ActiveLayer.Entities))
        Application.Run(CamBam.ThisApplication.TopWindow)
        For Each ent As Entity In drawing.ActiveLayer.Entities
            Console.WriteLine(WriteEntity(ent))
        Next
    End Sub

    ''' <summary>One line of the drawing file; Nothing for a blank or comment line.</summary>
    Function ReadEntity(ByVal line As String) As Entity
        Dim words() As String = Split(line.Split("#"c)(0))
        If words.Length = 0 Then Return Nothing
        Dim n = Function(i As Integer) Double.Parse(words(i), CultureInfo.InvariantCulture)
        Select Case words(0)
            Case "rect"
                Return New PolyRectangle With {.X = n(1), .Y = n(2), .Width = n(3), .Height = n(4)}
            Case "circle"
                Return New Circle With {.X = n(1), .Y = n(2), .Radius = n(3)}
            Case "polyline"
                Return ReadCurve(words.Skip(1), False)
            Case "spline"
                Dim c As Polyline = ReadCurve(words.Skip(1), False)
                Return New Spline With {.ControlPoints = c, .Closed = c.Closed}
            Case "region"
                Dim curves() As Polyline = String.Join(" ", words.Skip(1)).Split("|"c).Select(Function(c) ReadCurve(Split(c), True)).ToArray
                Return New Region With {.OuterCurve = curves(0), .HoleCurves = curves.Skip(1).ToArray}
            Case "text"
                Return New MText With {.X = n(1), .Y = n(2), .Height = n(3), .Text = String.Join(" ", words.Skip(4))}
        End Select
        Console.Error.WriteLine("unknown entity: " & line)
        Return Nothing
    End Function

    Function Split(ByVal text As String) As String()
        Return text.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>"[closed] X1 Y1 X2 Y2 ..."</summary>
    Function ReadCurve(ByVal words As IEnumerable(Of String), ByVal closed As Boolean) As Polyline
        Dim p As New Polyline With {.Closed = closed OrElse words.FirstOrDefault = "closed"}
        Dim v() As Double = words.Where(Function(w) w <> "closed").Select(Function(w) Double.Parse(w, CultureInfo.InvariantCulture)).ToArray
        For i As Integer = 0 To v.Length - 2 Step 2
            p.Add(v(i), v(i + 1), 0)
        Next
        Return p
    End Function

    Function Num(ByVal ParamArray v() As Double) As String
        Return String.Join(" ", v.Select(Function(x) x.ToString("0.####", CultureInfo.InvariantCulture)))
    End Function

    Function Coords(ByVal p As Polyline) As String
        Return Num(p.Points.SelectMany(Function(i) {i.X, i.Y}).ToArray)
    End Function

    Function WriteEntity(ByVal ent As Entity) As String
        If TypeOf ent Is PolyRectangle Then
            Dim r As PolyRectangle = ent
            Return "rect " & Num(r.X, r.Y, r.Width, r.Height)
        ElseIf TypeOf ent Is Circle Then
            Dim c As Circle = ent
            Return "circle " & Num(c.X, c.Y, c.Radius)
        ElseIf TypeOf ent Is Polyline Then
            Dim p As Polyline = ent
            Return "polyline " & If(p.Closed, "closed ", "") & Coords(p)
        ElseIf TypeOf ent Is Spline Then
            Dim s As Spline = ent
            Return "spline " & If(s.Closed, "closed ", "") & Coords(s.ControlPoints)
        ElseIf TypeOf ent Is Region Then
            Dim r As Region = ent
            Dim curves = If(r.OuterCurve Is Nothing, r.HoleCurves, {r.OuterCurve}.Concat(r.HoleCurves))
            Return "region " & String.Join(" | ", curves.Select(AddressOf Coords))
        Else
            Dim t As MText = ent
            Return "text " & Num(t.X, t.Y, t.Height) & " " & t.Text
        End If
    End Function

End Module
