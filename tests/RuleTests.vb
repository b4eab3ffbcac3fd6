Imports CamBam.CAD
Imports CamBam.UI
Imports ClassLibrary1

Public Class RuleTests

    <Fact>
    Sub ZeroSizeScaleAndSpacingGetDefaults()
        RunDialog(Start(Square(0, 0, 10)), Sub(f)
                                               ' Zero or blank inputs are replaced on preview: size
                                               ' 0 becomes 1, blank scale becomes 1, and spacings
                                               ' of 0 become 2, which is twice the size.
                                               Pick(f, 9)
                                               Type(f, "TextBox_size", "0", "TextBox_scale", "", "TextBox_X_spacing", "0", "TextBox_Y_spacing", "0")
                                               Click(f, "Button_preview")
                                               Assert.Equal({1.0, 1, 2, 2}, {HatchFillEngine.HATCHSIZE, HatchFillEngine.PATT_SCALE, HatchFillEngine.PATT_X_SPACING, HatchFillEngine.PATT_Y_SPACING})
                                               Type(f, "TextBox_size", "3")
                                               Click(f, "Button_preview")
                                               ' Y spacing of 0 is taken again from the size, so
                                               ' size 3 gives 6.
                                               Assert.Equal(6, HatchFillEngine.PATT_Y_SPACING)
                                           End Sub)
    End Sub

    <Fact>
    Sub StaggeredRowsShiftEverySecondRowByHalfAColumn()
        ' Centres are grouped into rows by rounded Y, and the rows are ordered from lowest to
        ' highest.
        Dim rows = SymbolCentres(True).GroupBy(Function(c) Math.Round(c.Y)).OrderBy(Function(g) g.Key).ToArray
        ' At least three rows are needed so that both even and odd rows get checked.
        Assert.True(rows.Length > 2)
        For i As Integer = 0 To rows.Length - 1
            ' Even rows fall on multiples of 6; odd rows are shifted by half the column spacing of
            ' 6, so they fall at 3 mod 6.
            Dim shift As Double = If(i Mod 2 = 0, 0, 3)
            Assert.All(rows(i), Sub(c) Assert.Equal(0, Math.IEEERemainder(c.X - shift, 6), 2))
        Next
    End Sub

    <Fact>
    Sub UnknownPatternAddsNoRegion()
        Dim ui As CamBamUI = Start()
        ' "ANSI 31" with a space is not a pattern name the engine knows, so FillPolyRegion must
        ' leave the active layer empty.
        HatchFillEngine.HATCHTYPE = "ANSI 31"
        HatchFillEngine.FillPolyRegion(New List(Of Polyline) From {Square(0, 0, 10)}, New List(Of Region))
        Assert.Empty(ui.ActiveView.CADFile.ActiveLayer.Entities)
    End Sub

End Class
