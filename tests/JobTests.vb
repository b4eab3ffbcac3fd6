Imports CamBam.CAD
Imports CamBam.UI
Imports ClassLibrary1

Public Class JobTests

    <Fact>
    Sub Job01_LoadAddsMenuItemAndToolbarButton()
        ' The menu item is checked at once, but the toolbar strip stays empty until the window is
        ' shown, so the button's tooltip can only be asserted after Show.
        Dim ui As CamBamUI = Start()
        Dim item As ToolStripItem = ui.Menus.mnuDraw.DropDownItems(0)
        Assert.Equal("Hatch", item.Text)
        Assert.NotNull(item.Image)
        Dim window As Form = CamBam.ThisApplication.TopWindow
        Dim strip As ToolStrip = window.Controls.OfType(Of ToolStripContainer).First.TopToolStripPanel.Controls(0)
        Assert.Equal(0, strip.Items.Count)
        window.Show()
        Assert.Equal("Hatch", strip.Items(0).ToolTipText)
        ' Loading leaves WinOS False; Job13 sets it True only inside its own Try and resets it in
        ' Finally.
        Assert.False(HatchPlugin.WinOS)
        window.Close()
    End Sub

    <Fact>
    Sub Job02_HatchOpensOneDialogOnlyWithASelection()
        ' RunDialog returns False when no dialog opens, which is the case for an empty selection,
        ' so this lambda is never run.
        Assert.False(RunDialog(Start(), Sub(f) Exit Sub))
        Dim shapes() As Entity = {Square(0, 0, 10), Square(20, 0, 5)}
        Dim ui As CamBamUI = Start(shapes)
        Assert.True(RunDialog(ui, Sub(f)
                                      Assert.Same(CamBam.ThisApplication.TopWindow, f.Owner)
                                      ' Clicking the menu item again while the dialog is open must
                                      ' not open a second HatchForm, which the next line checks.
                                      ui.Menus.mnuDraw.DropDownItems(0).PerformClick()
                                      Assert.Single(Application.OpenForms.OfType(Of HatchForm))
                                  End Sub))
        ' select_ent holds the selected shapes in the order they were given to Start.
        Assert.Equal(shapes, HatchPlugin.select_ent.Cast(Of Entity))
    End Sub

    <Fact>
    Sub Job03_PickingAPatternShowsItAndItsControls()
        RunDialog(Start(Square(0, 0, 10)), Sub(f)
                                               ' Index 8 is HEX, a symbol pattern, so the spacing,
                                               ' scale and stagger controls are visible; index 1,
                                               ' ANSI32, hides all four again.
                                               Pick(f, 8)
                                               Assert.Equal("HEX", Ctl(f, "pattern_name").Text)
                                               ' pattern_index is Shared, so it follows the last
                                               ' pick, and Job13 relies on it carrying over to the
                                               ' next dialog.
                                               Assert.Equal(8, HatchForm.pattern_index)
                                               Assert.True({"TextBox_X_spacing", "TextBox_Y_spacing", "TextBox_scale", "CheckBox_decalage"}.All(Function(n) Ctl(f, n).Visible))
                                               Pick(f, 1)
                                               Assert.Equal("ANSI32", Ctl(f, "pattern_name").Text)
                                               Assert.Equal(1, HatchForm.pattern_index)
                                               Assert.False({"TextBox_X_spacing", "TextBox_Y_spacing", "TextBox_scale", "CheckBox_decalage"}.Any(Function(n) Ctl(f, n).Visible))
                                               ' The tooltip of the second list item is "Steel",
                                               ' the item that was just picked.
                                               Assert.Equal("Steel", Ctl(f, "Hatch_ListView").Items(1).ToolTipText)
                                           End Sub)
    End Sub

    <Fact>
    Sub Job04_NumberBoxesTakeOnlyDigitsPointAndBackspace()
        RunDialog(Start(Square(0, 0, 10)), Sub(f)
                                               For Each name As String In {"TextBox_size", "TextBox_angle", "TextBox_X_spacing", "TextBox_Y_spacing", "TextBox_scale"}
                                                   ' Refused reports whether the box rejected the key;
                                                   ' minus is refused too, so a negative value cannot
                                                   ' be typed.
                                                   Assert.True(Refused(Ctl(f, name), "a"c))
                                                   Assert.True(Refused(Ctl(f, name), "-"c))
                                                   Assert.False(Refused(Ctl(f, name), "7"c))
                                                   Assert.False(Refused(Ctl(f, name), "."c))
                                                   ' ChrW(8) is backspace, which must get through so
                                                   ' typed values can be edited.
                                                   Assert.False(Refused(Ctl(f, name), ChrW(8)))
                                               Next
                                           End Sub)
    End Sub

    <Fact>
    Sub Job05_LinePatternFillsEachClosedShapeAtItsAngle()
        Dim sq As Polyline = Square(0, 0, 10)
        Dim open As New Polyline
        open.Add(20, 20, 0)
        open.Add(30, 30, 0)
        ' Four of these shapes are closed and the open polyline is last, so it is the one expected
        ' to get no hatch.
        Dim shapes() As Entity = {sq, New PolyRectangle With {.X = 20, .Width = 10, .Height = 5}, New Circle With {.X = 40, .Radius = 5},
                                  New Spline With {.Closed = True, .ControlPoints = Square(50, 0, 10)}, open}
        Dim ui As CamBamUI = Start(shapes)
        RunDialog(ui, Sub(f)
                          Pick(f, 0)
                          Type(f, "TextBox_angle", "30", "TextBox_size", "2")
                          Click(f, "Button_ok")
                      End Sub)
        ' Hatches is passed the number of original entities, and four regions are expected for
        ' five shapes because the open polyline is skipped.
        Dim regions() As Region = Hatches(ui, shapes.Length)
        Assert.Equal(4, regions.Length)
        Dim lines() As Polyline = Pieces(regions(0))
        ' Every piece's full length must lie inside the square, to three decimals, so no line runs
        ' past the boundary.
        Assert.All(lines, Sub(p) Assert.Equal(p.GetPerimeter, LengthIn(p, sq), 3))
        ' The expected 75 degrees is the 45 that Issue4 expects from the default pattern plus the
        ' 30 typed in; pieces of perimeter 1 or less are left out of this check.
        Assert.All(lines.Where(Function(p) p.GetPerimeter > 1), Sub(p) Assert.Equal(75, Direction(p), 1))
        ' The lines lie the size apart.
        Dim offsets() As Double = lines.Select(Function(p) -p.Points(0).X * Math.Sin(75 * Math.PI / 180) + p.Points(0).Y * Math.Cos(75 * Math.PI / 180)).OrderBy(Function(o) o).ToArray
        ' Each offset is the start point projected on the normal (-sin 75, cos 75), so after
        ' sorting, neighbouring lines must differ by exactly the typed size of 2.
        Assert.All(Enumerable.Range(1, offsets.Length - 1), Sub(i) Assert.Equal(2, offsets(i) - offsets(i - 1), 3))
        Assert.True(ui.ActiveView.CADFile.Modified)
        ' RollBack must remove every added hatch and restore the five shapes in their original
        ' order.
        ui.UndoBuffer.RollBack()
        Assert.Equal(shapes, ui.ActiveView.CADFile.ActiveLayer.Entities)
    End Sub

    <Fact>
    Sub Job06_SymbolPatternIsScaledAndSpaced()
        For Each c As PointF In SymbolCentres(False)
            ' With no stagger, centres sit at 3 mod 6 on both axes, for example 3, 9, 15, so they
            ' fall mid-cell on a grid of 6.
            Assert.Equal(0, Math.IEEERemainder(c.X - 3, 6), 2)
            Assert.Equal(0, Math.IEEERemainder(c.Y - 3, 6), 2)
        Next
    End Sub

    <Fact>
    Sub Job07_NestedPolylinesAndRegionHolesStayEmpty()
        Dim hole1 As Polyline = Square(5, 5, 10), hole2 As Polyline = Square(35, 5, 10)
        ' hole1 lies inside the first square and hole2 is an explicit region hole, so only two
        ' hatches are expected, one for each outer shape.
        Dim shapes() As Entity = {Square(0, 0, 20), hole1, New Region With {.OuterCurve = Square(30, 0, 20), .HoleCurves = {hole2}}}
        Dim ui As CamBamUI = Start(shapes)
        RunDialog(ui, Sub(f)
                          Pick(f, 0)
                          Click(f, "Button_ok")
                      End Sub)
        Dim regions() As Region = Hatches(ui, shapes.Length)
        Assert.Equal(2, regions.Length)
        For Each r As Region In regions
            ' More than ten pieces per region shows the fill was actually made, and their zero
            ' length inside both holes shows the holes stay empty.
            Assert.True(Pieces(r).Length > 10)
            Assert.All(Pieces(r), Sub(p) Assert.Equal(0, LengthIn(p, hole1) + LengthIn(p, hole2), 3))
        Next
    End Sub

    <Fact>
    Sub Job08_TextIsHatchedWithoutItsCounters()
        Dim text As New MText With {.Height = 20, .Text = "o8"}
        Dim letters() As Region = text.ToRegions
        ' The letter o has one counter and 8 has two; this check makes sure the later assertion
        ' really tests three holes.
        Assert.Equal({1, 2}, letters.Select(Function(r) r.HoleCurves.Length))
        Dim ui As CamBamUI = Start(text)
        RunDialog(ui, Sub(f)
                          Pick(f, 0)
                          ' A small size of 0.5 gives many lines, so any line crossing a counter
                          ' would show up as length inside it.
                          Type(f, "TextBox_size", "0.5")
                          Click(f, "Button_ok")
                      End Sub)
        Dim regions() As Region = Hatches(ui, 1)
        Assert.Equal(2, regions.Length)
        Dim counters = letters.SelectMany(Function(r) r.HoleCurves)
        Assert.All(regions.SelectMany(AddressOf Pieces), Sub(p) Assert.Equal(0, counters.Sum(Function(c) LengthIn(p, c)), 3))
    End Sub

    <Fact>
    Sub Job09_OnlyOpenPolylinesChangeNothing()
        Dim open As New Polyline
        open.Add(0, 0, 0)
        open.Add(10, 10, 0)
        open.Add(20, 0, 0)
        Dim ui As CamBamUI = Start(open)
        RunDialog(ui, Sub(f) Click(f, "Button_ok"))
        ' A selection with only an open polyline has nothing to fill, so OK must neither add
        ' entities nor mark the file modified.
        Assert.Equal({open}, ui.ActiveView.CADFile.ActiveLayer.Entities)
        Assert.False(ui.ActiveView.CADFile.Modified)
        ' A preview that fills nothing leaves no step to roll back, so Cancel keeps an earlier one.
        Dim sq As Polyline = Square(0, 0, 10)
        ui.UndoBuffer.AddUndoPoint("Earlier")
        ' The undo point is recorded before sq is added, so rolling it back would remove sq; the
        ' final assertion shows Cancel did not do that.
        ui.UndoBuffer.Add(ui.ActiveView.CADFile.ActiveLayer.Entities)
        ui.ActiveView.CADFile.Add(sq)
        RunDialog(ui, Sub(f)
                          Click(f, "Button_preview")
                          Click(f, "Button_cancel")
                      End Sub)
        Assert.Equal({open, sq}, ui.ActiveView.CADFile.ActiveLayer.Entities)
    End Sub

    <Fact>
    Sub Job10_PreviewTwiceLeavesOnePreview()
        Dim shapes() As Entity = {Square(0, 0, 10), Square(20, 0, 10)}
        Dim ui As CamBamUI = Start(shapes)
        RunDialog(ui, Sub(f)
                          Click(f, "Button_preview")
                          Click(f, "Button_preview")
                          ' The second preview replaces the first, so two regions remain rather
                          ' than four, and the selection is still the two squares.
                          Assert.Equal(2, Hatches(ui, 2).Length)
                          Assert.Equal(shapes, ui.ActiveView.SelectedEntities)
                      End Sub)
    End Sub

    <Fact>
    Sub Job11_OkAfterPreviewLeavesOneHatchPerShape()
        Dim shapes() As Entity = {Square(0, 0, 10), Square(20, 0, 10)}
        Dim ui As CamBamUI = Start(shapes)
        RunDialog(ui, Sub(f)
                          Click(f, "Button_preview")
                          Click(f, "Button_ok")
                      End Sub)
        ' LeftOpen must be False, meaning OK closed the dialog; the preview's hatches are kept
        ' rather than duplicated, so two remain.
        Assert.False(LeftOpen)
        Assert.Equal(2, Hatches(ui, 2).Length)
    End Sub

    <Fact>
    Sub Job12_CancelAfterPreviewLeavesTheDrawingAsItWas()
        Dim shapes() As Entity = {Square(0, 0, 10), Square(20, 0, 10)}
        Dim ui As CamBamUI = Start(shapes)
        RunDialog(ui, Sub(f)
                          Click(f, "Button_preview")
                          Click(f, "Button_cancel")
                      End Sub)
        ' Cancel must close the dialog and remove the preview, restoring both the entities and the
        ' selection.
        Assert.False(LeftOpen)
        Assert.Equal(shapes, ui.ActiveView.CADFile.ActiveLayer.Entities)
        Assert.Equal(shapes, ui.ActiveView.SelectedEntities)
    End Sub

    <Fact>
    Sub Job13_SettingsComeBackInTheNextDialog()
        Dim ui As CamBamUI = Start(Square(0, 0, 10))
        ' Settings are only kept between dialogs while WinOS is True, so the flag is set just for
        ' this test.
        HatchPlugin.WinOS = True
        Try
            RunDialog(ui, Sub(f)
                              Pick(f, 8)
                              Type(f, "TextBox_size", "2.5", "TextBox_angle", "30", "TextBox_X_spacing", "4", "TextBox_Y_spacing", "5", "TextBox_scale", "2")
                              Ctl(f, "CheckBox_decalage").Checked = True
                              Click(f, "Button_ok")
                          End Sub)
            RunDialog(ui, Sub(f)
                              Assert.Equal("HEX", Ctl(f, "pattern_name").Text)
                              ' Each box must come back with the exact text typed in the first
                              ' dialog, in the same order as the names.
                              Assert.Equal({"2.5", "30", "4", "5", "2"}, {"TextBox_size", "TextBox_angle", "TextBox_X_spacing", "TextBox_Y_spacing", "TextBox_scale"}.Select(Function(n) Ctl(f, n).Text))
                              Assert.True(Ctl(f, "CheckBox_decalage").Checked)
                          End Sub)
        Finally
            HatchPlugin.WinOS = False
            ' Deleting the stored settings keeps these values from carrying into later tests.
            DeleteSetting("HatchPlugin")
        End Try
    End Sub

    <Fact>
    Sub Issue4_DefaultPatternHatchesWithAnsi31()
        Dim ui As CamBamUI = Start(Square(0, 0, 10))
        RunDialog(ui, Sub(f) Click(f, "Button_ok"))
        ' OK with no pick uses the default pattern, and its lines at 45 degrees are what this test
        ' takes as ANSI31.
        Dim lines() As Polyline = Pieces(Hatches(ui, 1).Single)
        Assert.All(lines.Where(Function(p) p.GetPerimeter > 1), Sub(p) Assert.Equal(45, Direction(p), 1))
    End Sub

End Class
