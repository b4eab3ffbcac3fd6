' Dialog that collects hatch settings, copies them into the shared fields of HatchFillEngine and
' asks HatchPlugin.MakeObjectsList to draw the hatch. Picking a list item sets the shared
' pattern_index, and indices of 8 and above reveal the spacing, scale and line shift controls.
' Preview draws the hatch once and records in PreviewExist whether it succeeded; Preview, OK and
' Cancel each roll that run back through the undo buffer and reselect HatchPlugin.select_ent
' before going on. Settings and window position are read and written through the registry helpers
' only when HatchPlugin.WinOS is True.
Imports System.Windows.Forms
Imports CamBam.CAD
Imports CamBam.UI
Imports CamBam.Geom
Imports CamBam.Util
Imports CamBam.Maths
Imports CamBam

Public Class HatchForm
    ''' <summary>
    ''' Shared, so the last chosen pattern survives from one opening of the dialog to the next; it
    ''' is saved under PatternIndex and reselected on load.
    ''' </summary>
    Public Shared pattern_index As Integer
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TextTranslation.Translate(Me)
    End Sub

    Private Sub Hatch_ListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Hatch_ListView.SelectedIndexChanged

        Dim key As Integer
        ' With several items selected the last index wins; with none the loop never runs and key
        ' keeps its default 0, so pattern_index falls back to the first pattern.
        For Each key In Hatch_ListView.SelectedIndices
            pattern_name.Text = Hatch_ListView.Items.Item(key).Text
        Next

        If key >= 0 Then
            pattern_index = key
        Else
            pattern_index = 0
        End If

        If pattern_index >= 8 Then 'HexPattern
            ShowControls()
        Else
            HideControls()

        End If

    End Sub

    ''' <summary>
    ''' The window position is stored on any close, so the next load places the dialog where it was
    ''' left.
    ''' </summary>
    Private Sub HatchForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'position de la fenetre
        If HatchPlugin.WinOS = True Then
            SaveSetting("HatchPlugin", "win_pos", "X", Me.Location.X)
            SaveSetting("HatchPlugin", "win_pos", "Y", Me.Location.Y)

        End If

    End Sub

    Private Sub HatchForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Each Val call turns a non-numeric stored value into 0 rather than failing; the defaults
        ' passed to GetSetting apply only when the key is absent.
        If HatchPlugin.WinOS = True Then
            'position de la fenetre
            Me.Location = New Point(Val(GetSetting("HatchPlugin", "win_pos", "X", "100")), Val(GetSetting("HatchPlugin", "win_pos", "Y", "100")))
            'size
            Me.TextBox_size.Text = Val(GetSetting("HatchPlugin", "hatch", "size", "1"))
            'angle
            Me.TextBox_angle.Text = Val(GetSetting("HatchPlugin", "hatch", "angle", "0"))
            'index
            pattern_index = Val(GetSetting("HatchPlugin", "hatch", "PatternIndex", "0"))
            ' Selecting the stored item raises SelectedIndexChanged, which fills pattern_name, the
            ' text RunHatch later passes on as the hatch type.
            Me.Hatch_ListView.Items(pattern_index).Selected = True
            ' x_spacing
            Me.TextBox_X_spacing.Text = Val(GetSetting("HatchPlugin", "hatch", "X_spacing", "2"))
            'y_spacing
            Me.TextBox_Y_spacing.Text = Val(GetSetting("HatchPlugin", "hatch", "Y_spacing", "2"))
            'scale
            Me.TextBox_scale.Text = Val(GetSetting("HatchPlugin", "hatch", "scale", "1"))
            'offset
            Me.CheckBox_decalage.Checked = GetSetting("HatchPlugin", "hatch", "offset", "false")

        End If


        'tollltips
        Hatch_ListView.Items(0).ToolTipText = CamBam.Util.TextTranslation.Translate("Iron, Brick, Stone, Masonry")
        Hatch_ListView.Items(1).ToolTipText = CamBam.Util.TextTranslation.Translate("Steel")
        Hatch_ListView.Items(2).ToolTipText = CamBam.Util.TextTranslation.Translate("Bronze, Brass, Copper")
        Hatch_ListView.Items(3).ToolTipText = CamBam.Util.TextTranslation.Translate("Plastic, Rubber")
        Hatch_ListView.Items(4).ToolTipText = CamBam.Util.TextTranslation.Translate("Fire brick, Refractory material")
        Hatch_ListView.Items(5).ToolTipText = CamBam.Util.TextTranslation.Translate("Marble, Slate, Glass")
        Hatch_ListView.Items(6).ToolTipText = CamBam.Util.TextTranslation.Translate("Lead, Zinc, Magnesium, Insulation")
        Hatch_ListView.Items(7).ToolTipText = CamBam.Util.TextTranslation.Translate("Aluminium")

        ' PreviewExist is Shared, so it is cleared here to keep a preview left by an earlier
        ' instance of the dialog from being rolled back.
        PreviewExist = False

        If pattern_index >= 8 Then 'HexPattern
            ShowControls()
        Else
            HideControls()
        End If

    End Sub
    ''' <summary>
    ''' True only while a preview run has left an undo point that Preview, OK or Cancel must roll
    ''' back.
    ''' </summary>
    Public Shared PreviewExist As Boolean

    Private Sub Button_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ok.Click

        ' Undoes the preview first, so the final run starts from the drawing as it was instead of
        ' hatching over the preview geometry.
        If PreviewExist = True Then
            CamBamUI.MainUI.UndoBuffer.RollBack()
            CamBamUI.MainUI.ActiveView.Select(HatchPlugin.select_ent)
        End If

        ' The result is ignored: after OK nothing is kept for rollback, whatever the run returned.
        RunHatch()
        PreviewExist = False

        If HatchPlugin.WinOS = True Then
            ' The raw box text is stored, and Load later passes it through Val.
            SaveSetting("HatchPlugin", "hatch", "angle", TextBox_angle.Text)
            SaveSetting("HatchPlugin", "hatch", "size", TextBox_size.Text)
            SaveSetting("HatchPlugin", "hatch", "PatternIndex", pattern_index)
            SaveSetting("HatchPlugin", "hatch", "X_spacing", TextBox_X_spacing.Text)
            SaveSetting("HatchPlugin", "hatch", "Y_spacing", TextBox_Y_spacing.Text)
            SaveSetting("HatchPlugin", "hatch", "offset", CheckBox_decalage.Checked)
            SaveSetting("HatchPlugin", "hatch", "scale", TextBox_scale.Text)
        End If
        Me.Close()

    End Sub

    Private Sub Button_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_cancel.Click

        ' Rolling back the preview leaves the drawing and the selection as they were before the
        ' dialog opened.
        If PreviewExist = True Then
            CamBamUI.MainUI.UndoBuffer.RollBack()
            CamBamUI.MainUI.ActiveView.Select(HatchPlugin.select_ent)
        End If

        PreviewExist = False

    End Sub

    Private Sub Button_preview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_preview.Click

        ' Each new preview replaces the previous one rather than stacking on it.
        If PreviewExist = True Then
            'retour en arriere
            CamBamUI.MainUI.UndoBuffer.RollBack()
            CamBamUI.MainUI.ActiveView.Select(HatchPlugin.select_ent)

        End If

        ' Only a run that recorded an undo point leaves a preview to roll back.
        PreviewExist = RunHatch()

    End Sub
    ''' <summary>
    ''' Copies the dialog values into HatchFillEngine's shared fields and runs the hatch. It returns
    ''' whatever MakeObjectsList returns, and Preview treats that value as whether an undo point was
    ''' made.
    ''' </summary>
    Private Function RunHatch() As Boolean

        'init variables
        HatchFillEngine.HATCHTYPE = pattern_name.Text
        HatchFillEngine.HATCHSIZE = Val(TextBox_size.Text)
        HatchFillEngine.HATCHANGLE = Val(TextBox_angle.Text)
        HatchFillEngine.PATT_X_SPACING = Val(TextBox_X_spacing.Text)
        HatchFillEngine.PATT_Y_SPACING = Val(TextBox_Y_spacing.Text)

        HatchFillEngine.PATT_SCALE = Val(TextBox_scale.Text)
        HatchFillEngine.PATT_SHIFT_LINES = CheckBox_decalage.Checked

        ' Val gives 0 for blank or unparsable text, so size and scale fall back to 1. Blank
        ' spacings become twice the size, which is fixed first: a blank size gives spacings of 2,
        ' and size 1.5 with an empty X spacing gives PATT_X_SPACING 3.
        If HatchFillEngine.HATCHSIZE = 0 Then HatchFillEngine.HATCHSIZE = 1
        If HatchFillEngine.PATT_SCALE = 0 Then HatchFillEngine.PATT_SCALE = 1

        If HatchFillEngine.PATT_X_SPACING = 0 Then HatchFillEngine.PATT_X_SPACING = HatchFillEngine.HATCHSIZE * 2
        If HatchFillEngine.PATT_Y_SPACING = 0 Then HatchFillEngine.PATT_Y_SPACING = HatchFillEngine.HATCHSIZE * 2
        'set tlerance
        If CamBamConfig.Defaults.DrawingUnits = Units.Millimeters Then
            ' The tolerance follows the drawing units: a smaller value for millimetre drawings and
            ' a larger one otherwise.
            HatchFillEngine.TOL = 0.0001
        Else
            HatchFillEngine.TOL = 0.002
        End If
        'run
        Return HatchPlugin.MakeObjectsList()

    End Function
    ''' <summary>
    ''' Hides the parameters used only by patterns from index 8 on; ShowControls below sets the same
    ''' controls back to visible.
    ''' </summary>
    Private Sub HideControls()
        Label_spacing.Visible = False
        Label_X.Visible = False
        Label_Y.Visible = False
        TextBox_X_spacing.Visible = False
        TextBox_Y_spacing.Visible = False
        TextBox_scale.Visible = False
        Label_scale.Visible = False
        CheckBox_decalage.Visible = False
    End Sub

    Private Sub ShowControls()
        Label_spacing.Visible = True
        Label_X.Visible = True
        Label_Y.Visible = True
        TextBox_X_spacing.Visible = True
        TextBox_Y_spacing.Visible = True
        TextBox_scale.Visible = True
        Label_scale.Visible = True
        CheckBox_decalage.Visible = True
    End Sub
    ''' <summary>
    ''' Keeps only digits, the decimal point and Backspace; every other key, including a minus sign
    ''' or a comma, is swallowed by setting Handled. Several points can still be typed, and Val then
    ''' reads only up to the second one, so 1.2.3 becomes 1.2.
    ''' </summary>
    Private Sub NumFilter(ByVal key As System.Windows.Forms.KeyPressEventArgs, ByVal txt As String, ByVal sender As Object)

        'filtre sur les nombres
        Select Case key.KeyChar
            Case "."
                key.Handled = False
            Case "0" To "9"
                key.Handled = False
            Case Microsoft.VisualBasic.ChrW(Keys.Back)
                key.Handled = False
            Case Else
                key.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Every numeric box routes its keystrokes through NumFilter, so typed input is limited the
    ''' same way in each.
    ''' </summary>
    Private Sub TextBox_size_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_size.KeyPress
        NumFilter(e, Me.TextBox_size.Text, sender)

    End Sub

    Private Sub TextBox_angle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_angle.KeyPress
        NumFilter(e, Me.TextBox_size.Text, sender)

    End Sub

    Private Sub TextBox_X_spacing_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_X_spacing.KeyPress
        NumFilter(e, Me.TextBox_size.Text, sender)

    End Sub

    Private Sub TextBox_Y_spacing_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_Y_spacing.KeyPress
        NumFilter(e, Me.TextBox_size.Text, sender)

    End Sub

    Private Sub TextBox_scale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_scale.KeyPress
        NumFilter(e, Me.TextBox_size.Text, sender)

    End Sub

End Class
