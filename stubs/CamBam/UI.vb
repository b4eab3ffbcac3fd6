' Stand-in for the CAD host program's API (the host itself is not rebuilt): the main window with its
' Draw menu, entity toolbar and drawing view, the selection and the undo buffer.
Imports System.Drawing
Imports System.Windows.Forms
Imports CamBam.CAD

Namespace CamBam.UI

    Public Class EntityToolStrip
        Inherits ToolStrip

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    Public Class UIMenus
        Public mnuDraw As New ToolStripMenuItem("Draw")
    End Class

    ''' <summary>Creates the main window and makes itself MainUI.</summary>
    Public Class CamBamUI
        Public Shared MainUI As CamBamUI
        Public Menus As New UIMenus
        Public ActiveView As New CADView
        Public UndoBuffer As New UndoBuffer

        Public Sub New()
            Dim window As New Form With {.Text = "Drawing", .ClientSize = New Size(640, 480)}
            Dim menu As New MenuStrip
            menu.Items.Add(Menus.mnuDraw)
            Dim container As New ToolStripContainer With {.Dock = DockStyle.Fill}
            container.TopToolStripPanel.Controls.Add(New EntityToolStrip)
            ActiveView.Dock = DockStyle.Fill
            container.ContentPanel.Controls.Add(ActiveView)
            window.Controls.Add(container)
            window.Controls.Add(menu)
            window.MainMenuStrip = menu
            ThisApplication.TopWindow = window
            MainUI = Me
        End Sub
    End Class

    ''' <summary>Draws every entity of the drawing scaled to fit, the selected ones in blue.</summary>
    Public Class CADView
        Inherits Control
        Public CADFile As New CADFile
        Private ReadOnly selection As New List(Of Entity)

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public ReadOnly Property SelectedEntities As Entity()
            Get
                Return selection.ToArray
            End Get
        End Property

        ''' <summary>Replaces the selection.</summary>
        Public Overloads Sub [Select](ByVal entities As ArrayList)
            selection.Clear()
            selection.AddRange(entities.Cast(Of Entity))
            RefreshView()
        End Sub

        Public Sub RefreshView()
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim drawn = CADFile.ActiveLayer.Entities.SelectMany(Function(ent) ent.Curves.Select(Function(c) New With {ent, .path = c.ToPath, c.Closed})).Where(Function(d) d.path.Count > 0).ToList
            If drawn.Count = 0 Then Return
            Dim pts = drawn.SelectMany(Function(d) d.path)
            Dim minX As Double = pts.Min(Function(p) p.x), maxX As Double = pts.Max(Function(p) p.x)
            Dim minY As Double = pts.Min(Function(p) p.y), maxY As Double = pts.Max(Function(p) p.y)
            Dim scale As Double = Math.Min((Width - 20) / Math.Max(maxX - minX, 0.001), (Height - 20) / Math.Max(maxY - minY, 0.001))
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            For Each d In drawn
                Dim screen() As PointF = d.path.Select(Function(p) New PointF(10 + (p.x - minX) * scale, Height - 10 - (p.y - minY) * scale)).ToArray
                Dim pen As Pen = If(selection.Contains(d.ent), Pens.Blue, Pens.Black)
                If screen.Length = 1 Then
                    e.Graphics.FillRectangle(pen.Brush, screen(0).X, screen(0).Y, 1, 1)
                ElseIf d.Closed Then
                    e.Graphics.DrawPolygon(pen, screen)
                Else
                    e.Graphics.DrawLines(pen, screen)
                End If
            Next
        End Sub
    End Class

    ''' <summary>Each undo point records the state of the entity lists added to it.</summary>
    Public Class UndoBuffer
        Private ReadOnly points As New List(Of List(Of KeyValuePair(Of IList, Object())))

        Public Sub AddUndoPoint(ByVal name As String)
            points.Add(New List(Of KeyValuePair(Of IList, Object())))
        End Sub

        Public Sub Add(ByVal entities As IList)
            Dim state(entities.Count - 1) As Object
            entities.CopyTo(state, 0)
            points(points.Count - 1).Add(New KeyValuePair(Of IList, Object())(entities, state))
        End Sub

        ''' <summary>Puts back the state recorded at the last undo point and drops the selection.</summary>
        Public Sub RollBack()
            If points.Count = 0 Then Return
            For Each recorded In points(points.Count - 1)
                recorded.Key.Clear()
                For Each ent As Object In recorded.Value
                    recorded.Key.Add(ent)
                Next
            Next
            points.RemoveAt(points.Count - 1)
            CamBamUI.MainUI.ActiveView.Select(New ArrayList)
        End Sub
    End Class

End Namespace
