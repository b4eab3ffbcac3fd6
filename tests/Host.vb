Imports System.Reflection
Imports CamBam.CAD
Imports CamBam.UI
Imports ClassLibrary1

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Joins the plug-in to the host's stand-in as the example program does.</summary>
Module Host

    ''' <summary>A new main window with the plug-in loaded and the entities drawn and selected.</summary>
    Function Start(ByVal ParamArray entities() As Entity) As CamBamUI
        Dim ui As New CamBamUI
        HatchPlugin.InitPlugin(ui)
        For Each ent As Entity In entities
            ui.ActiveView.CADFile.Add(ent)
        Next
        ui.ActiveView.Select(New ArrayList(entities))
        Return ui
    End Function

    ''' <summary>Whether RunDialog had to close the dialog that act left open.</summary>
    Public LeftOpen As Boolean

    ''' <summary>Clicks Draw > Hatch; act runs on the dialog once it shows, then the dialog is closed if still open.</summary>
    Function RunDialog(ByVal ui As CamBamUI, ByVal act As Action(Of HatchForm)) As Boolean
        Dim shown As Boolean = False
        Dim failure As Exception = Nothing
        Dim idle As EventHandler = Sub()
                                       Dim f As HatchForm = Application.OpenForms.OfType(Of HatchForm).FirstOrDefault
                                       If f Is Nothing OrElse shown Then Return
                                       shown = True
                                       Try
                                           act(f)
                                       Catch ex As Exception
                                           failure = ex
                                       End Try
                                       LeftOpen = f.Visible AndAlso f.DialogResult = DialogResult.None
                                       If LeftOpen Then f.Close()
                                   End Sub
        AddHandler Application.Idle, idle
        ui.Menus.mnuDraw.DropDownItems(0).PerformClick()
        RemoveHandler Application.Idle, idle
        If failure IsNot Nothing Then Throw New Exception("in the dialog", failure)
        Return shown
    End Function

    Function Ctl(ByVal f As Form, ByVal name As String) As Object
        Return f.Controls(name)
    End Function

    Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls(name), Button).PerformClick()
    End Sub

    Sub Pick(ByVal f As Form, ByVal index As Integer)
        CType(f.Controls("Hatch_ListView"), ListView).Items(index).Selected = True
    End Sub

    ''' <summary>Sets the named text boxes: name, text, name, text ...</summary>
    Sub Type(ByVal f As Form, ByVal ParamArray nameText() As String)
        For i As Integer = 0 To nameText.Length - 1 Step 2
            Ctl(f, nameText(i)).Text = nameText(i + 1)
        Next
    End Sub

    ''' <summary>Whether the text box refuses the key.</summary>
    Function Refused(ByVal box As Control, ByVal key As Char) As Boolean
        Dim e As New KeyPressEventArgs(key)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {e})
        Return e.Handled
    End Function

    Function Square(ByVal x As Double, ByVal y As Double, ByVal size As Double) As Polyline
        Dim p As New Polyline With {.Closed = True}
        p.Add(x, y, 0)
        p.Add(x + size, y, 0)
        p.Add(x + size, y + size, 0)
        p.Add(x, y + size, 0)
        Return p
    End Function

    ''' <summary>The regions added to the drawing after its first shapes.</summary>
    Function Hatches(ByVal ui As CamBamUI, ByVal shapes As Integer) As Region()
        Return ui.ActiveView.CADFile.ActiveLayer.Entities.Skip(shapes).Cast(Of Region).ToArray
    End Function

    Function Pieces(ByVal r As Region) As Polyline()
        Return {r.OuterCurve}.Concat(r.HoleCurves).ToArray
    End Function

    ''' <summary>How much of the piece lies inside the closed shape.</summary>
    Function LengthIn(ByVal piece As Polyline, ByVal shape As Polyline) As Double
        Return Polyline.PolylineTrim(piece, shape, 0.0001).Sum(Function(p) p.GetPerimeter)
    End Function

    ''' <summary>The direction of a straight piece in degrees, 0 to 180.</summary>
    Function Direction(ByVal piece As Polyline) As Double
        Dim a As PolylineItem = piece.Points.First, b As PolylineItem = piece.Points.Last
        Return (Math.Atan2(b.Y - a.Y, b.X - a.X) * 180 / Math.PI + 360) Mod 180
    End Function

    ''' <summary>The centres of the whole SQUARE symbols (side 2 x 1.5, spacing 4 x 1.5) in a 60 x 60 square.</summary>
    Function SymbolCentres(ByVal staggered As Boolean) As PointF()
        Dim sq As Polyline = Square(0, 0, 60)
        Dim ui As CamBamUI = Start(sq)
        RunDialog(ui, Sub(f)
                          Pick(f, 9)
                          Type(f, "TextBox_angle", "0", "TextBox_size", "2", "TextBox_scale", "1.5", "TextBox_X_spacing", "4", "TextBox_Y_spacing", "4")
                          Ctl(f, "CheckBox_decalage").Checked = staggered
                          Click(f, "Button_ok")
                      End Sub)
        Dim symbols() As Polyline = Pieces(Hatches(ui, 1).Single)
        Assert.All(symbols, Sub(p) Assert.Equal(p.GetPerimeter, LengthIn(p, sq), 3))
        Dim whole = symbols.Where(Function(p) Math.Abs(p.GetPerimeter - 12) < 0.001).ToArray
        Assert.NotEmpty(whole)
        Return whole.Select(Function(p) New PointF((p.Points.Min(Function(i) i.X) + p.Points.Max(Function(i) i.X)) / 2, (p.Points.Min(Function(i) i.Y) + p.Points.Max(Function(i) i.Y)) / 2)).ToArray
    End Function

End Module
