' Generates hatch and pattern fills for closed CamBam polylines and regions, and adds each
' finished fill to the active drawing as one Region. FillPolyRegion drives the flow. fillpoly
' rotates a copy of the boundary by minus the fill angle, so every pattern can be laid out as
' horizontal rows. DrawHatch covers the boundary's bounding box with strokes, TrimHatchEXT cuts
' them to the boundary, and the pieces are rotated back. For regions, RemoveHoles then subtracts
' each hole. All settings come from the shared fields, so callers must set them before calling
' FillPolyRegion.
Imports CamBam
Imports CamBam.UI
Imports CamBam.Geom
Imports CamBam.CAD
Imports System.Math

Public Class HatchFillEngine

    ''' <summary>
    ''' Selects the pattern built in DrawHatch; fillpoly also reads it, and any value starting with
    ''' "ANSI" adds 45 degrees to the fill angle.
    ''' </summary>
    Public Shared HATCHTYPE As String
    ''' <summary>
    ''' HATCHSIZE is the row spacing s for ANSI types and the motif size (times PATT_SCALE) for
    ''' pattern types; HATCHANGLE is in degrees; the PATT spacings times PATT_SCALE give the row and
    ''' column pitch of pattern types.
    ''' </summary>
    Public Shared HATCHSIZE, HATCHANGLE, PATT_X_SPACING, PATT_Y_SPACING, PATT_SCALE As Double
    ''' <summary>
    ''' When true, every second pattern row is shifted right by half the column pitch.
    ''' </summary>
    Public Shared PATT_SHIFT_LINES As Boolean
    ''' <summary>
    ''' Tolerance passed to every PolylineTrim and PolylineSubtract call.
    ''' </summary>
    Public Shared TOL As Double

    ''' <summary>
    ''' Fills each polyline and each region on its own and adds one Region per shape whose hatch is
    ''' not empty, then refreshes the view once at the end.
    ''' </summary>
    Public Shared Sub FillPolyRegion(ByVal Plist As List(Of Polyline), ByVal Rlist As List(Of Region))

        Dim listhatch As List(Of Polyline)
        Dim listmult As List(Of Polyline)
        Dim listdone As New List(Of Polyline)

        ' fill polylines
        If Not Plist.Count = 0 Then
            For Each pol As Polyline In Plist

                ' Passes a clone because fillpoly rotates its argument in place, which would
                ' otherwise move the user's shape.
                listhatch = fillpoly(pol.Clone, HATCHTYPE, HATCHSIZE, HATCHANGLE)

                If listhatch.Count <> 0 Then
                    For Each pol2 As Polyline In listhatch
                        ' Zero-length pieces left by trimming are dropped.
                        If pol2.GetPerimeter > 0 Then
                            listdone.Add(pol2.Clone)
                        End If
                    Next
                    ' listdone is reused for every shape; Poly2Region takes its first entry and
                    ' copies the rest into a new array, so the Clear below does not empty the
                    ' region just added.
                    Dim reg As Region = Poly2Region(listdone)
                    CamBamUI.MainUI.ActiveView.CADFile.Add(reg)
                    listdone.Clear()
                End If
            Next
        End If

        ' fill regions
        If Not Rlist.Count = 0 Then

            For Each r As Region In Rlist
                ' Only the outer curve is hatched and trimmed here; holes are removed afterwards
                ' from pieces that fillpoly has already rotated back, so r.HoleCurves can be used
                ' unrotated.
                listhatch = fillpoly(r.OuterCurve.Clone, HATCHTYPE, HATCHSIZE, HATCHANGLE)

                If listhatch.Count <> 0 Then
                    ' If every piece is lost to the holes, listmult is empty and Poly2Region still
                    ' returns a region with no outer curve.
                    listmult = RemoveHoles(r.HoleCurves, listhatch)

                    For Each pol2 As Polyline In listmult
                        If pol2.GetPerimeter > 0 Then
                            listdone.Add(pol2.Clone)
                        End If
                    Next
                    Dim reg As Region = Poly2Region(listdone)
                    CamBamUI.MainUI.ActiveView.CADFile.Add(reg)
                    listdone.Clear()

                End If
            Next
        End If

        ' Refreshes once after all regions are added rather than once per shape.
        CamBamUI.MainUI.ActiveView.RefreshView()

    End Sub


    ''' <summary>
    ''' Returns hatch pieces for one closed boundary, in the boundary's original orientation; the
    ''' boundary itself is left rotated by minus the angle.
    ''' </summary>
    Public Shared Function fillpoly(ByVal poly As Polyline, ByVal fill As String, ByVal size As Double, ByVal angle As Double) As List(Of Polyline)
        'return a list of polyline
        Dim listHatch As New List(Of Polyline)
        Dim final As List(Of Polyline)

        ' A non-positive size would stop DrawHatch's row loops from advancing, so an empty list is
        ' returned and the caller adds nothing.
        If size <= 0 Then
            ThisApplication.AddLogMessage("Size must be positive and not null")
            Return listHatch
        End If

        ' Tests the shared HATCHTYPE, not the fill argument. PI/4/PI*180 equals 45, so for example
        ' HATCHANGLE 30 becomes 75 degrees for ANSI types.
        If Left(HATCHTYPE, 4) = "ANSI" Then
            angle += PI / 4 / PI * 180
        End If

        'Rotation
        poly.ApplyTransformation(CamBam.Geom.Matrix4x4F.RotationZ(-angle / 360 * PI * 2))

        'fill
        DrawHatch(listHatch, poly, fill, size)

        'trim hatch
        final = TrimHatchEXT(listHatch, poly)

        'reset angle
        For Each pol As Polyline In final
            ' Undoes the earlier rotation of minus angle so the trimmed pieces line up with the
            ' unrotated boundary.
            pol.ApplyTransformation(CamBam.Geom.Matrix4x4F.RotationZ(angle / 360 * PI * 2))
        Next

        Return final

    End Function

    ''' <summary>
    ''' Cuts every stroke with PolylineTrim against the boundary and collects clones of all returned
    ''' pieces.
    ''' </summary>
    Public Shared Function TrimHatchEXT(ByVal h As List(Of Polyline), ByVal profil As Polyline) As List(Of Polyline)
        Dim final As New List(Of Polyline)
        Dim myarray() As Polyline
        For Each pol As Polyline In h
            Try
                ' A stroke whose trim throws is skipped silently and contributes nothing to the
                ' result.
                myarray = Polyline.PolylineTrim(pol, profil, TOL)

                ' An empty result array has UBound -1, so nothing is added for it.
                For i As Int64 = 0 To UBound(myarray)
                    final.Add(myarray(i).Clone)
                Next

            Catch ex As Exception

            End Try
        Next

        Return final

    End Function

    ''' <summary>
    ''' Subtracts each hole from every hatch piece in turn, feeding the pieces left by one hole into
    ''' the next; returns the caller's Hatch list, modified in place.
    ''' </summary>
    Public Shared Function RemoveHoles(ByVal Holes() As Polyline, ByVal Hatch As List(Of Polyline)) As List(Of Polyline)
        Dim myarray() As Polyline
        Dim temp As New List(Of Polyline)

        ' With an empty Holes array, UBound is -1 and Hatch comes back unchanged.
        For i As Int64 = 0 To UBound(Holes)

            For Each pol As Polyline In Hatch
                ' A piece whose subtraction throws is lost, because it never reaches temp.
                Try
                    myarray = Polyline.PolylineSubtract(pol, Holes(i), TOL)

                    For j As Int64 = 0 To UBound(myarray)
                        temp.Add(myarray(j).Clone)
                    Next

                Catch ex As Exception

                End Try
            Next
            ' Replaces the list contents, not the list object, so the caller's reference sees the
            ' result; temp is cleared for the next hole.
            Hatch.Clear()
            For Each pol As Polyline In temp
                Hatch.Add(pol)
            Next
            temp.Clear()
        Next

        RemoveHoles = Hatch

    End Function

    ''' <summary>
    ''' Appends unclipped strokes covering the bounding box of p, with rows along the X axis, to
    ''' hlist; trimming is left to the caller.
    ''' </summary>
    Public Shared Sub DrawHatch(ByRef hlist As List(Of Polyline), ByVal p As Polyline, ByVal filltype As String, ByVal s As Double)

        Dim x, rep As Int64
        Dim pt1, pt2 As System.Drawing.PointF
        Dim pol As New Polyline

        ' pt1 and pt2 receive the bounding box corners, pt1 being the minimum, of the already
        ' rotated boundary.
        p.GetExtents(pt1, pt2)
        ' Rows start half a spacing below the box and run to half a spacing above it. For Y from 0
        ' to 10 and s = 2, ANSI31 draws rows at -1, 1, 3, 5, 7 and 9.
        Dim y As Double = pt1.Y - s / 2

        Select Case filltype

            Case "ANSI31"

                While y < pt2.Y + s / 2

                    ' One polyline is reused for every row: two points are added, a clone is
                    ' stored, and both points are removed.
                    pol.Add(pt1.X, y, 0)
                    pol.Add(pt2.X, y, 0)
                    hlist.Add(pol.Clone)
                    pol.Points.RemoveAt(0)
                    pol.Points.RemoveAt(0)

                    y += s
                End While


            ' Rows come in pairs s apart, with a 2s gap after each pair: with y starting at -1 and
            ' s = 2, rows fall at -1, 1, 5, 7 and 11.
            Case "ANSI32"

                While y < pt2.Y + s / 2

                    pol.Add(pt1.X, y, 0)
                    pol.Add(pt2.X, y, 0)
                    hlist.Add(pol.Clone)
                    pol.Points.RemoveAt(0)
                    pol.Points.RemoveAt(0)

                    y += s
                    x += 1
                    If x = 2 Then
                        x = 0
                        y += s
                    End If
                End While


            ' Alternates a solid row with a dashed row s above it. The dash period is s for ANSI33
            ' and 3.5s for ANSI35, and each dash covers 0.67 of its period.
            Case "ANSI33", "ANSI35"

                Dim dash As Double

                If filltype = "ANSI33" Then
                    dash = 1
                Else
                    dash = 3.5
                End If

                While y < pt2.Y + s / 2

                    pol.Add(pt1.X, y, 0)
                    pol.Add(pt2.X, y, 0)
                    hlist.Add(pol.Clone)
                    pol.Points.RemoveAt(0)
                    pol.Points.RemoveAt(0)
                    y += s

                    Dim list1 As List(Of Polyline) = DashPoly(0.67F, s * dash, pt1.X, pt2.X, y)
                    For Each p2 As Polyline In list1
                        hlist.Add(p2.Clone)
                    Next
                    y += s
                    list1.Clear()
                End While


            ' Groups of four rows s apart, then an extra 2s, giving a 3s gap between groups.
            Case "ANSI34"

                While y < pt2.Y + s / 2

                    pol.Add(pt1.X, y, 0)
                    pol.Add(pt2.X, y, 0)
                    hlist.Add(pol.Clone)
                    pol.Points.RemoveAt(0)
                    pol.Points.RemoveAt(0)

                    y += s
                    x += 1
                    If x = 4 Then
                        x = 0
                        y += s * 2
                    End If
                End While


            ' Dashed rows only, with period 3.5s and dashes 0.72 of it; every second row starts
            ' 1.75s further left.
            Case "ANSI36"

                While y < pt2.Y + s / 2

                    Dim myl As List(Of Polyline) = DashPoly(0.72F, s * 3.5, pt1.X, pt2.X, y)
                    For Each p2 As Polyline In myl
                        hlist.Add(p2.Clone)
                    Next

                    y += s
                    myl.Clear()

                    ' The 1.75s shift is half the 3.5s period, so the dashes of this row sit under
                    ' the gaps of the row before.
                    myl = DashPoly(0.72F, s * 3.5, pt1.X - s * 1.75, pt2.X, y)
                    For Each p2 As Polyline In myl
                        hlist.Add(p2.Clone)
                    Next

                    y += s
                    myl.Clear()

                End While

            ' Horizontal rows followed by vertical columns at the same spacing s, forming a square
            ' grid that the ANSI 45-degree offset turns diagonal.
            Case "ANSI37"

                While y < pt2.Y + s / 2

                    pol.Add(pt1.X, y, 0)
                    pol.Add(pt2.X, y, 0)
                    hlist.Add(pol.Clone)
                    pol.Points.RemoveAt(0)
                    pol.Points.RemoveAt(0)
                    y += s

                End While

                ' Columns use the same half-spacing margin in X that rows use in Y.
                Dim x1 As Double = pt1.X - s / 2
                While x1 < pt2.X + s / 2

                    pol.Add(x1, pt1.Y, 0)
                    pol.Add(x1, pt2.Y, 0)
                    hlist.Add(pol.Clone)
                    pol.Points.RemoveAt(0)
                    pol.Points.RemoveAt(0)
                    x1 += s

                End While


            ' Rows s apart; after every second row a set of vertical strokes, 2.5s tall and 2s
            ' apart, is added starting at the current y.
            Case "ANSI38"

                While y < pt2.Y + s / 2

                    pol.Add(pt1.X, y, 0)
                    pol.Add(pt2.X, y, 0)
                    hlist.Add(pol.Clone)
                    pol.Points.RemoveAt(0)
                    pol.Points.RemoveAt(0)
                    y += s
                    x += 1

                    If x = 2 Then
                        Dim l As List(Of Polyline)
                        ' rep alternates the vertical strokes between starting at pt1.X and
                        ' starting s further left, offsetting each set by half its 2s pitch.
                        If rep = 0 Then
                            l = VerticLine(s, pt1.X, pt2.X, y)
                            rep += 1
                        Else
                            l = VerticLine(s, pt1.X - s, pt2.X, y)
                            rep = 0
                        End If

                        For Each p2 As Polyline In l
                            hlist.Add(p2.Clone)
                        Next
                        l.Clear()
                        x = 0
                    End If

                End While


            Case Else
                Select Case filltype
                    ' Pattern types place copies of one motif on a grid; the motif is built in
                    ' unit size around the origin, and the fourth Add argument is the segment
                    ' bulge.
                    Case "HEX", "SQUARE", "ANGLE", "GRASS", "CIRCLE", "PLUS", "CROSS", "CHCROSS", "STARS", "TRIANGLE", "DIAMOND", "PINE", "TREE", "LINE", "SLASH", "FLEX"

                        ' Row pitch and column pitch are both scaled by PATT_SCALE, which also
                        ' scales the motif.
                        Dim ptsp As Double = PATT_Y_SPACING * PATT_SCALE
                        Dim xsp As Double = PATT_X_SPACING * PATT_SCALE
                        Dim bds As Boolean = PATT_SHIFT_LINES

                        Dim flag As Boolean = False
                        Dim pattern As New Polyline

                        Select Case filltype

                            Case "HEX"
                                pattern.Add(0.49999977, 0, 0, 0)
                                pattern.Add(0.249999885, 0.433012502706376, 0, 0)
                                pattern.Add(-0.249999885, 0.433012502706377, 0, 0)
                                pattern.Add(-0.49999977, 6.12302895251727E-17, 0, 0)
                                pattern.Add(-0.249999885, -0.433012502706376, 0, 0)
                                pattern.Add(0.249999885, -0.433012502706377, 0, 0)
                                pattern.Closed = True

                            Case "SQUARE"
                                pattern.Add(-0.5, -0.5, 0, 0)
                                pattern.Add(0.5, -0.5, 0, 0)
                                pattern.Add(0.5, 0.5, 0, 0)
                                pattern.Add(-0.5, 0.5, 0, 0)
                                pattern.Closed = True

                            Case "ANGLE"
                                ' Open motifs such as this one are drawn as strokes and are not
                                ' closed back to the first point.
                                pattern.Add(0, 1, 0, 0)
                                pattern.Add(0, 0, 0, 0)
                                pattern.Add(1, 0, 0, 0)
                                pattern.Closed = False

                            Case "GRASS"
                                pattern.Add(-0.500000152161216, 0.146464830355126, 0, 0)
                                pattern.Add(-8.43976465603191E-15, -0.353535321806085, 0, 0)
                                pattern.Add(-2.90822102689106E-05, 0.353553498187499, 0, 0)
                                pattern.Add(-8.43976465603191E-15, -0.353535321806085, 0, 0)
                                pattern.Add(0.500000152161216, 0.146464830355139, 0, 0)
                                pattern.Closed = False

                            Case "CIRCLE"
                                ' Nonzero bulges make the segments arcs, so this three-point
                                ' closed motif is curved rather than a triangle.
                                pattern.Add(0.5, 0, 0, 0.577350269189626)
                                pattern.Add(-0.25, 0.433012701892219, 0, 0.577350269189626)
                                pattern.Add(-0.25, -0.433012701892219, 0, 0.577350269189626)
                                pattern.Closed = True

                            Case "PLUS"
                                ' Passing back through the origin lets one open polyline draw
                                ' several strokes from the centre.
                                pattern.Add(-0.5, 0, 0, 0)
                                pattern.Add(0, 0, 0, 0)
                                pattern.Add(0, 0.5, 0, 0)
                                pattern.Add(0, 0, 0, 0)
                                pattern.Add(0.5, 0, 0, 0)
                                pattern.Add(0, 0, 0, 0)
                                pattern.Add(0, -0.5, 0, 0)
                                pattern.Closed = False

                            Case "CROSS"
                                pattern.Add(-0.353553390593274, -0.353553390593274, 0, 0)
                                pattern.Add(0, 0, 0, 0)
                                pattern.Add(-0.353553390593274, 0.353553390593274, 0, 0)
                                pattern.Add(0, 0, 0, 0)
                                pattern.Add(0.353553390593274, 0.353553390593274, 0, 0)
                                pattern.Add(0, 0, 0, 0)
                                pattern.Add(0.353553390593274, -0.353553390593274, 0, 0)
                                pattern.Closed = False

                            Case "CHCROSS"
                                pattern.Add(0, -0.50000025, 0, 0)
                                pattern.Add(0, 0.16666675, 0, 0)
                                pattern.Add(0.3333335, 0.16666675, 0, 0)
                                pattern.Add(0, 0.16666675, 0, 0)
                                pattern.Add(0, 0.50000025, 0, 0)
                                pattern.Add(0, 0.16666675, 0, 0)
                                pattern.Add(-0.3333335, 0.16666675, 0, 0)
                                pattern.Closed = False

                            Case "STARS"
                                pattern.Add(-0.433009392631894, 0.249999762025092, 0, 0)
                                pattern.Add(-0.144337464391513, 0.250005496747515, 0, 0)
                                pattern.Add(-3.36267693114727E-06, 0.499999792865233, 0, 0)
                                pattern.Add(0.144334153448067, 0.249999881498439, 0, 0)
                                pattern.Add(0.433012496641504, 0.250005556484207, 0, 0)
                                pattern.Add(0.28867166957306, -2.98683446513849E-08, 0, 0)
                                pattern.Add(0.433009185698057, -0.249999941235136, 0, 0)
                                pattern.Add(0.144340671868103, -0.249999941235118, 0, 0)
                                pattern.Add(-3.25920995604504E-06, -0.499999792865236, 0, 0)
                                pattern.Add(-0.144334360381898, -0.249999941235118, 0, 0)
                                pattern.Add(-0.433012496641504, -0.24999432598607, 0, 0)
                                pattern.Add(-0.288678291459957, 2.98683498196607E-08, 0, 0)
                                pattern.Closed = True

                            Case "TRIANGLE"
                                pattern.Add(0.49999977, 0.433012502706376, 0, 0)
                                pattern.Add(-4.44089005569026E-16, -0.433012502706376, 0, 0)
                                pattern.Add(-0.49999977, 0.433012502706376, 0, 0)
                                pattern.Add(0.49999977, 0.433012502706376, 0, 0)
                                pattern.Add(-0.49999977, 0.433012502706376, 0, 0)
                                pattern.Closed = False

                            Case "DIAMOND"
                                pattern.Add(-0.50000025, 0, 0, 0)
                                pattern.Add(0, 0.3333335, 0, 0)
                                pattern.Add(0.50000025, 0, 0, 0)
                                pattern.Add(0, -0.3333335, 0, 0)
                                pattern.Closed = True

                            Case "PINE"
                                pattern.Add(-0.0588235, -0.49999975, 0, 0)
                                pattern.Add(-0.0588235, -0.14705875, 0, 0)
                                pattern.Add(-0.2941175, -0.32352925, 0, 0)
                                pattern.Add(-0.0588235, 0.0294117500000002, 0, 0)
                                pattern.Add(-0.235294, -0.0882352499999998, 0, 0)
                                pattern.Add(-0.0588235, 0.20588225, 0, 0)
                                pattern.Add(-0.1764705, 0.14705875, 0, 0)
                                pattern.Add(-2.08983053084921E-16, 0.49999975, 0, 0)
                                pattern.Add(0.1764705, 0.14705875, 0, 0)
                                pattern.Add(0.0588235, 0.20588225, 0, 0)
                                pattern.Add(0.235294, -0.08823525, 0, 0)
                                pattern.Add(0.0588235, 0.02941175, 0, 0)
                                pattern.Add(0.2941175, -0.32352925, 0, 0)
                                pattern.Add(0.0588235, -0.14705875, 0, 0)
                                pattern.Add(0.0588235, -0.49999975, 0, 0)
                                pattern.Closed = True

                            Case "TREE"
                                pattern.Add(0.0372380151090648, -0.49962537954945, 0, 0.00718765232930906)
                                pattern.Add(0.12708928391462, -0.495242390827227, 0, -0.0972442640589735)
                                pattern.Add(0.0876423854146203, -0.181858697188339, 0, 0.425939296515612)
                                pattern.Add(0.0898338797757315, -0.181858697188339, 0, 0.0160051788597594)
                                pattern.Add(0.0898338797757315, -0.146794787410561, 0, 0.463919710355532)
                                pattern.Add(0.238855496331287, -0.0744754734938941, 0, 0.359419423411427)
                                pattern.Add(0.395204587353552, 0.00404295499174911, 0, 0.339986227011152)
                                pattern.Add(0.330898259497954, 0.173163389311661, 0, 0.435223452592327)
                                pattern.Add(0.316578379127072, 0.358820388745002, 0, 0.218371139034534)
                                pattern.Add(0.184068137303509, 0.398887308506106, 0, -0.618033988750201)
                                pattern.Add(0.173110665497954, 0.396695814144995, 0, 0.306051944321999)
                                pattern.Add(-0.00627377146383856, 0.499499674826136, 0, 0.236320639132725)
                                pattern.Add(-0.173288879891146, 0.416769268039487, 0, 0.023043522338735)
                                pattern.Add(-0.186294409724269, 0.385738342339439, 0, 0.537728873097016)
                                pattern.Add(-0.383923022385557, 0.208453294143899, 0, 0.0288287506032211)
                                pattern.Add(-0.350656486807602, 0.142482468256106, 0, 0.395403264680471)
                                pattern.Add(-0.374631169548267, -0.0484696779949195, 0, 0.178582784941044)
                                pattern.Add(-0.252039240557602, -0.092007428382783, 0, 0.369138802525049)
                                pattern.Add(-0.0811026803909352, -0.146794787410561, 0, -0.12401526043565)
                                pattern.Add(-0.122741073252046, -0.495242390827227, 0, 0.0243757517737918)
                                pattern.Closed = True

                            Case "LINE"
                                pattern.Add(-0.5, 0, 0, 0)
                                pattern.Add(0.5, 0, 0, 0)
                                pattern.Closed = False

                            Case "SLASH"
                                pattern.Add(-0.5, -0.5, 0, 0)
                                pattern.Add(0.5, 0.5, 0, 0)
                                pattern.Closed = False

                            Case "FLEX"
                                pattern.Add(-0.500000389637369, -0.130601997579544, 0, 0)
                                pattern.Add(-0.369412752262738, 1.65337468160942E-15, 0, 0)
                                pattern.Add(0.36939839205782, 1.65337468160942E-15, 0, 0)
                                pattern.Add(0.500000389637369, 0.130601997579544, 0, 0)
                                pattern.Closed = False

                        End Select

                        ' Rows run from half a row pitch below the box to a full pitch above it,
                        ' so motifs cover the box edges before trimming.
                        y = pt1.Y - ptsp / 2

                        While y < pt2.Y + ptsp

                            ' With row shifting on, flag alternates so every second row starts
                            ' half a column pitch to the right.
                            If bds Then
                                Dim list1 As List(Of Polyline)
                                If flag = False Then
                                    ' A fresh clone is passed for every row because fillpattern
                                    ' scales and moves its argument in place.
                                    list1 = fillpattern(pattern.Clone, s * PATT_SCALE, pt1.X, pt2.X, y, xsp)
                                    flag = True
                                Else
                                    list1 = fillpattern(pattern.Clone, s * PATT_SCALE, pt1.X + xsp / 2, pt2.X, y, xsp)
                                    flag = False
                                End If
                                For Each m As Polyline In list1
                                    hlist.Add(m.Clone)
                                Next
                                list1.Clear()

                            Else
                                Dim list1 As List(Of Polyline)
                                list1 = fillpattern(pattern.Clone, s * PATT_SCALE, pt1.X, pt2.X, y, xsp)
                                For Each m As Polyline In list1
                                    hlist.Add(m.Clone)
                                Next
                                list1.Clear()

                            End If

                            y += ptsp

                        End While


                    Case Else

                        ' An unknown type leaves hlist empty, so fillpoly returns no pieces and
                        ' the caller adds no region for that shape.
                        ThisApplication.AddLogMessage(2, "unknow hatchtype")

                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Packs hatch pieces into one Region, with the first piece as outer curve and the rest as hole
    ''' curves; removes the first element from the caller's list.
    ''' </summary>
    Public Shared Function Poly2Region(ByVal Plist As List(Of Polyline)) As Region

        Dim reg As New Region

        If Plist.Count > 0 Then
            reg.OuterCurve = Plist(0)
            Plist.RemoveAt(0)
        End If
        ' ToArray copies the remaining pieces, so later changes to Plist do not change the region.
        ' An empty list gives a region with no outer curve and no holes.
        reg.HoleCurves = Plist.ToArray
        Return reg
    End Function

    ''' <summary>
    ''' Builds one row of dashes at y_pos from x_start, each l1*sz long and repeated every sz while
    ''' the dash start is left of x_end.
    ''' </summary>
    Public Shared Function DashPoly(ByVal l1 As Single, ByVal sz As Double, ByVal x_start As Double, ByVal x_end As Double, ByVal y_pos As Double) As List(Of Polyline)
        Dim lista As New List(Of Polyline)
        Dim rect As New Polyline
        Dim x As Double

        ' Limits the dash fraction to at most a full period, and turns zero into a tiny dash so no
        ' dash has zero length.
        If l1 > 1 Then l1 = 1
        If l1 = 0 Then l1 = 0.0001

        rect.Add(x_start, y_pos, 0)
        rect.Add(x_start + l1 * sz, y_pos, 0)

        x = x_start
        ' For x_start 0, x_end 10, sz 3.5 and l1 0.67, dashes 2.345 long start at 0, 3.5 and 7;
        ' the next start, 10.5, ends the loop.
        While x < x_end
            lista.Add(rect.Clone)
            rect.ApplyTransformation(CamBam.Geom.Matrix4x4F.Translation(sz, 0, 0))
            x += sz
        End While

        Return lista

    End Function

    ''' <summary>
    ''' Builds vertical strokes 2.5*sz tall at y_pos, placed every 2*sz from x_start while the
    ''' stroke's x is left of x_end.
    ''' </summary>
    Public Shared Function VerticLine(ByVal sz As Double, ByVal x_start As Double, ByVal x_end As Double, ByVal y_pos As Double) As List(Of Polyline)
        Dim lista As New List(Of Polyline)
        Dim myvert As New Polyline
        Dim x As Double

        myvert.Add(x_start, y_pos, 0)
        myvert.Add(x_start, y_pos + sz * 2.5, 0)

        x = x_start
        While x < x_end
            lista.Add(myvert.Clone)
            myvert.ApplyTransformation(CamBam.Geom.Matrix4x4F.Translation(sz * 2, 0, 0))
            x += sz * 2
        End While

        Return lista

    End Function

    ''' <summary>
    ''' Places copies of the motif p along one row at y_pos, x_spacing apart; p is scaled and moved
    ''' in place.
    ''' </summary>
    Public Shared Function fillpattern(ByVal p As Polyline, ByVal sz As Double, ByVal x_start As Double, ByVal x_end As Double, ByVal y_pos As Double, ByVal x_spacing As Double) As List(Of Polyline)

        Dim listHatchPattern As New List(Of Polyline)
        Dim x As Double

        ' Scaling happens before translating, so it acts about the origin where the motif is
        ' centred and the motif keeps its centre.
        p.ApplyTransformation(Matrix4x4F.ScaleMatrix(sz))
        ' The first copy sits half a pitch left of x_start. For x_start 0, x_end 10 and pitch 4,
        ' copies fall at -2, 2, 6, 10 and 14, because the loop runs while x is at most 12.
        p.ApplyTransformation(Matrix4x4F.Translation(x_start - x_spacing / 2, y_pos, 0))
        listHatchPattern.Add(p.Clone)

        x = x_start

        While x <= x_end + x_spacing / 2
            p.ApplyTransformation(Matrix4x4F.Translation(x_spacing, 0, 0))
            listHatchPattern.Add(p.Clone)
            x += x_spacing
        End While

        Return listHatchPattern

    End Function

End Class
