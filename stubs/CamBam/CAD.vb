' Stand-in for the CAD host program's API (the host itself is not rebuilt): the drawing's entities,
' with real geometry, and the drawing file. Clipping is done by the Clipper2 package.
Imports CamBam.Geom
Imports Clipper2Lib

Namespace CamBam.CAD

    Public Enum Units
        Millimeters
    End Enum

    Public MustInherit Class Entity
        Public Transform As Matrix4x4F = Matrix4x4F.Identity()

        ''' <summary>A shallow copy, enough for the shapes that hold only numbers and text.</summary>
        Public Overridable Function Clone() As Entity
            Return MemberwiseClone()
        End Function

        ''' <summary>The entity's outline as polylines, for drawing it.</summary>
        Friend MustOverride Function Curves() As Polyline()
    End Class

    Public Class PolylineItem
        Public X, Y, Z As Double
        ''' <summary>tan(sweep / 4) of the arc to the next point, positive counter-clockwise; 0 is a line.</summary>
        Public Bulge As Double
    End Class

    Public Class Polyline
        Inherits Entity
        Public Points As New List(Of PolylineItem)
        Public Closed As Boolean

        Public Sub Add(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Add(x, y, z, 0)
        End Sub

        Public Sub Add(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal bulge As Double)
            Points.Add(New PolylineItem With {.X = x, .Y = y, .Z = z, .Bulge = bulge})
        End Sub

        ''' <summary>Bakes Transform into the points.</summary>
        Public Function ApplyTransformation() As Boolean
            ApplyTransformation(Transform)
            Return True
        End Function

        Public Sub ApplyTransformation(ByVal m As Matrix4x4F)
            For Each p As PolylineItem In Points
                m.TransformPoint(p.X, p.Y, p.Z)
            Next
        End Sub

        Public Overrides Function Clone() As Entity
            Dim p As New Polyline With {.Closed = Closed, .Transform = Transform}
            For Each i As PolylineItem In Points
                p.Add(i.X, i.Y, i.Z, i.Bulge)
            Next
            Return p
        End Function

        Friend Overrides Function Curves() As Polyline()
            Return {Me}
        End Function

        Public Function GetPerimeter() As Double
            Dim path As PathD = ToPath()
            If Closed AndAlso path.Count > 0 Then path.Add(path(0))
            Dim length As Double = 0
            For i As Integer = 1 To path.Count - 1
                length += Math.Sqrt((path(i).x - path(i - 1).x) ^ 2 + (path(i).y - path(i - 1).y) ^ 2)
            Next
            Return length
        End Function

        Public Sub GetExtents(ByRef min As System.Drawing.PointF, ByRef max As System.Drawing.PointF)
            Dim box As RectD = Clipper.GetBounds(ToPath())
            min = New System.Drawing.PointF(box.left, box.top)
            max = New System.Drawing.PointF(box.right, box.bottom)
        End Sub

        ''' <summary>The parts of line that lie inside the closed outline.</summary>
        Public Shared Function PolylineTrim(ByVal line As Polyline, ByVal outline As Polyline, ByVal tol As Double) As Polyline()
            Return Clip(ClipType.Intersection, line, outline, tol)
        End Function

        ''' <summary>The parts of line that lie outside the closed hole.</summary>
        Public Shared Function PolylineSubtract(ByVal line As Polyline, ByVal hole As Polyline, ByVal tol As Double) As Polyline()
            Return Clip(ClipType.Difference, line, hole, tol)
        End Function

        ''' <summary>A closed line is cut as its whole ring; coordinates are rounded to tol.</summary>
        Private Shared Function Clip(ByVal op As ClipType, ByVal line As Polyline, ByVal shape As Polyline, ByVal tol As Double) As Polyline()
            Dim clipper As New ClipperD(Math.Max(0, Math.Min(8, CInt(Math.Round(-Math.Log10(tol))))))
            Dim path As PathD = line.ToPath()
            If line.Closed AndAlso path.Count > 0 Then path.Add(path(0))
            clipper.AddOpenSubject(path)
            clipper.AddClip(shape.ToPath())
            Dim closedParts As New PathsD, openParts As New PathsD
            clipper.Execute(op, FillRule.NonZero, closedParts, openParts)
            Return openParts.Select(Function(p) FromPath(p, False)).ToArray()
        End Function

        Friend Shared Function FromPath(ByVal path As IEnumerable(Of PointD), ByVal closed As Boolean) As Polyline
            Dim p As New Polyline With {.Closed = closed}
            For Each pt As PointD In path
                p.Add(pt.x, pt.y, 0)
            Next
            Return p
        End Function

        ''' <summary>The points, with every arc flattened into short lines; a closed ring is not repeated at the end.</summary>
        Friend Function ToPath() As PathD
            Dim path As New PathD
            For i As Integer = 0 To Points.Count - 1
                Dim a As PolylineItem = Points(i)
                path.Add(New PointD(a.X, a.Y))
                If a.Bulge <> 0 AndAlso (Closed OrElse i < Points.Count - 1) Then
                    Dim b As PolylineItem = Points((i + 1) Mod Points.Count)
                    Dim sweep As Double = 4 * Math.Atan(a.Bulge)
                    ' The centre lies left of the chord a-b for a positive bulge.
                    Dim k As Double = (1 - a.Bulge * a.Bulge) / (4 * a.Bulge)
                    Dim cx As Double = (a.X + b.X) / 2 - (b.Y - a.Y) * k
                    Dim cy As Double = (a.Y + b.Y) / 2 + (b.X - a.X) * k
                    Dim r As Double = Math.Sqrt((a.X - cx) ^ 2 + (a.Y - cy) ^ 2)
                    Dim start As Double = Math.Atan2(a.Y - cy, a.X - cx)
                    Dim steps As Integer = Math.Max(1, CInt(Math.Ceiling(Math.Abs(sweep) / (Math.PI / 24))))
                    For s As Integer = 1 To steps - 1
                        Dim t As Double = start + sweep * s / steps
                        path.Add(New PointD(cx + r * Math.Cos(t), cy + r * Math.Sin(t)))
                    Next
                End If
            Next
            Return path
        End Function
    End Class

    Public Class Region
        Inherits Entity
        Public OuterCurve As Polyline
        Public HoleCurves As Polyline() = {}

        ''' <summary>Bakes Transform into the curves.</summary>
        Public Function ApplyTransformation() As Boolean
            For Each c As Polyline In Curves()
                c.ApplyTransformation(Transform)
            Next
            Return True
        End Function

        Public Overrides Function Clone() As Entity
            Return New Region With {.Transform = Transform,
                .OuterCurve = If(OuterCurve Is Nothing, Nothing, OuterCurve.Clone),
                .HoleCurves = HoleCurves.Select(Function(h) CType(h.Clone, Polyline)).ToArray}
        End Function

        Friend Overrides Function Curves() As Polyline()
            If OuterCurve Is Nothing Then Return HoleCurves
            Return {OuterCurve}.Concat(HoleCurves).ToArray
        End Function
    End Class

    Public Class PolyRectangle
        Inherits Entity
        ''' <summary>The lower left corner, the width and the height.</summary>
        Public X, Y, Width, Height As Double

        ''' <summary>The plug-in passes True; the outline is the same either way.</summary>
        Public Function ConvertToPolylines(ByVal flag As Boolean) As Polyline()
            Dim p As New Polyline With {.Closed = True}
            p.Add(X, Y, 0)
            p.Add(X + Width, Y, 0)
            p.Add(X + Width, Y + Height, 0)
            p.Add(X, Y + Height, 0)
            Return {p}
        End Function

        Friend Overrides Function Curves() As Polyline()
            Return ConvertToPolylines(True)
        End Function
    End Class

    Public Class Circle
        Inherits Entity
        Public X, Y, Radius As Double

        ''' <summary>Two half-circle arcs.</summary>
        Public Function ConvertToPolylines(ByVal flag As Boolean) As Polyline()
            Dim p As New Polyline With {.Closed = True}
            p.Add(X + Radius, Y, 0, 1)
            p.Add(X - Radius, Y, 0, 1)
            Return {p}
        End Function

        Friend Overrides Function Curves() As Polyline()
            Return ConvertToPolylines(True)
        End Function
    End Class

    ''' <summary>A uniform cubic B-spline; an open one repeats its end points so it starts and ends on them.</summary>
    Public Class Spline
        Inherits Entity
        Public ControlPoints As New Polyline
        Public Closed As Boolean

        Public Function ConvertToPolylines(ByVal flag As Boolean) As Polyline()
            Dim c As List(Of PolylineItem) = ControlPoints.Points
            Dim pts As New List(Of PolylineItem)(c)
            Dim result As New Polyline With {.Closed = Closed}
            If c.Count = 0 Then Return {result}
            If Not Closed Then
                pts.InsertRange(0, {c(0), c(0)})
                pts.AddRange({c(c.Count - 1), c(c.Count - 1)})
            End If
            Dim n As Integer = pts.Count
            Dim segments As Integer = If(Closed, n, n - 3)
            For i As Integer = 0 To segments - 1
                For s As Integer = 0 To If(Not Closed AndAlso i = segments - 1, 8, 7)
                    Dim t As Double = s / 8
                    Dim w() As Double = {(1 - t) ^ 3, 3 * t ^ 3 - 6 * t ^ 2 + 4, -3 * t ^ 3 + 3 * t ^ 2 + 3 * t + 1, t ^ 3}
                    Dim x As Double = 0, y As Double = 0
                    For j As Integer = 0 To 3
                        x += w(j) * pts((i + j) Mod n).X / 6
                        y += w(j) * pts((i + j) Mod n).Y / 6
                    Next
                    result.Add(x, y, 0)
                Next
            Next
            Return {result}
        End Function

        Public Overrides Function Clone() As Entity
            Return New Spline With {.ControlPoints = ControlPoints.Clone, .Closed = Closed, .Transform = Transform}
        End Function

        Friend Overrides Function Curves() As Polyline()
            Return ConvertToPolylines(True)
        End Function
    End Class

    ''' <summary>A line of text in the system's sans-serif font, its baseline starting at X, Y.</summary>
    Public Class MText
        Inherits Entity
        Public X, Y, Height As Double
        Public Text As String = ""

        ''' <summary>The letters' outlines, their counters as holes.</summary>
        Public Function ToRegions() As Region()
            Dim outlines As New List(Of Polyline)
            Dim family As System.Drawing.FontFamily = System.Drawing.FontFamily.GenericSansSerif
            Dim style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
            Dim ascent As Double = Height * family.GetCellAscent(style) / family.GetEmHeight(style)
            Using path As New System.Drawing.Drawing2D.GraphicsPath
                path.AddString(Text, family, style, CSng(Height), New System.Drawing.PointF(0, 0), System.Drawing.StringFormat.GenericDefault)
                path.Flatten(New System.Drawing.Drawing2D.Matrix, CSng(Height / 50))
                Dim pts() As System.Drawing.PointF = path.PathPoints
                Dim types() As Byte = path.PathTypes
                For i As Integer = 0 To pts.Length - 1
                    If (types(i) And 7) = 0 Then outlines.Add(New Polyline With {.Closed = True})
                    outlines(outlines.Count - 1).Add(X + pts(i).X, Y + ascent - pts(i).Y, 0)
                Next
            End Using
            Return RegionUtils.PolylinesToRegions(outlines.ToArray, New List(Of Polyline), New List(Of Polyline))
        End Function

        Friend Overrides Function Curves() As Polyline()
            Return ToRegions.SelectMany(Function(r) r.Curves).ToArray
        End Function
    End Class

    Public Class RegionUtils
        ''' <summary>
        ''' Nests closed polylines by containment: one inside an odd number of others becomes a hole of
        ''' the smallest that holds it, the rest become outer curves. The holes are added to holes and
        ''' the outer curves to outers.
        ''' </summary>
        Public Shared Function PolylinesToRegions(ByVal polylines() As Polyline, ByVal holes As List(Of Polyline), ByVal outers As List(Of Polyline)) As Region()
            Dim n As Integer = polylines.Length
            Dim paths() As PathD = polylines.Select(Function(p) p.ToPath).ToArray
            Dim areas() As Double = paths.Select(Function(p) Math.Abs(Clipper.Area(p))).ToArray
            Dim depth(n - 1), parent(n - 1) As Integer
            For i As Integer = 0 To n - 1
                parent(i) = -1
                For j As Integer = 0 To n - 1
                    Dim outer As PathD = paths(j)
                    If areas(j) > areas(i) AndAlso paths(i).All(Function(pt) Clipper.PointInPolygon(pt, outer, 8) <> PointInPolygonResult.IsOutside) Then
                        depth(i) += 1
                        If parent(i) < 0 OrElse areas(j) < areas(parent(i)) Then parent(i) = j
                    End If
                Next
            Next
            Dim regions As New List(Of Region)
            For i As Integer = 0 To n - 1
                If depth(i) Mod 2 = 0 Then
                    Dim k As Integer = i
                    Dim inner() As Polyline = Enumerable.Range(0, n).Where(Function(h) depth(h) Mod 2 = 1 AndAlso parent(h) = k).Select(Function(h) polylines(h)).ToArray
                    regions.Add(New Region With {.OuterCurve = polylines(i), .HoleCurves = inner})
                    outers.Add(polylines(i))
                    holes.AddRange(inner)
                End If
            Next
            Return regions.ToArray
        End Function
    End Class

    Public Class Layer
        Public Entities As New List(Of Entity)
    End Class

    Public Class CADFile
        Public ActiveLayer As New Layer
        Public Modified As Boolean

        Public Sub Add(ByVal entity As Entity)
            ActiveLayer.Entities.Add(entity)
        End Sub
    End Class

End Namespace
