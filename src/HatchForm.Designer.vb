<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HatchForm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI31", 0)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI32", 1)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI33", 2)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI34", 3)
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI35", 4)
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI36", 5)
        Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI37", 6)
        Dim ListViewItem8 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANSI38", 7)
        Dim ListViewItem9 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("HEX", 8)
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("SQUARE", 9)
        Dim ListViewItem11 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ANGLE", 10)
        Dim ListViewItem12 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("GRASS", 11)
        Dim ListViewItem13 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("CIRCLE", 12)
        Dim ListViewItem14 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("PLUS", 13)
        Dim ListViewItem15 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("CROSS", 14)
        Dim ListViewItem16 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("CHCROSS", 15)
        Dim ListViewItem17 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("STARS", 16)
        Dim ListViewItem18 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("TRIANGLE", 17)
        Dim ListViewItem19 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("DIAMOND", 18)
        Dim ListViewItem20 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("PINE", 19)
        Dim ListViewItem21 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("TREE", 20)
        Dim ListViewItem22 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("LINE", 21)
        Dim ListViewItem23 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("SLASH", 22)
        Dim ListViewItem24 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("FLEX", 23)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HatchForm))
        Me.Hatch_ListView = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pattern_name = New System.Windows.Forms.Label()
        Me.Label_angle = New System.Windows.Forms.Label()
        Me.TextBox_angle = New System.Windows.Forms.TextBox()
        Me.TextBox_size = New System.Windows.Forms.TextBox()
        Me.Label_size = New System.Windows.Forms.Label()
        Me.Button_ok = New System.Windows.Forms.Button()
        Me.Button_cancel = New System.Windows.Forms.Button()
        Me.TextBox_Y_spacing = New System.Windows.Forms.TextBox()
        Me.Label_Y = New System.Windows.Forms.Label()
        Me.TextBox_X_spacing = New System.Windows.Forms.TextBox()
        Me.Label_X = New System.Windows.Forms.Label()
        Me.Label_spacing = New System.Windows.Forms.Label()
        Me.CheckBox_decalage = New System.Windows.Forms.CheckBox()
        Me.TextBox_scale = New System.Windows.Forms.TextBox()
        Me.Label_scale = New System.Windows.Forms.Label()
        Me.Button_preview = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Hatch_ListView
        '
        Me.Hatch_ListView.HideSelection = False
        ListViewItem1.StateImageIndex = 0
        ListViewItem1.Tag = "t"
        Me.Hatch_ListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7, ListViewItem8, ListViewItem9, ListViewItem10, ListViewItem11, ListViewItem12, ListViewItem13, ListViewItem14, ListViewItem15, ListViewItem16, ListViewItem17, ListViewItem18, ListViewItem19, ListViewItem20, ListViewItem21, ListViewItem22, ListViewItem23, ListViewItem24})
        Me.Hatch_ListView.LargeImageList = Me.ImageList1
        Me.Hatch_ListView.Location = New System.Drawing.Point(14, 25)
        Me.Hatch_ListView.MultiSelect = False
        Me.Hatch_ListView.Name = "Hatch_ListView"
        Me.Hatch_ListView.ShowItemToolTips = True
        Me.Hatch_ListView.Size = New System.Drawing.Size(463, 189)
        Me.Hatch_ListView.TabIndex = 0
        Me.Hatch_ListView.Tag = "t"
        Me.Hatch_ListView.UseCompatibleStateImageBehavior = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "ansi31.png")
        Me.ImageList1.Images.SetKeyName(1, "ansi32.png")
        Me.ImageList1.Images.SetKeyName(2, "ansi33.png")
        Me.ImageList1.Images.SetKeyName(3, "ansi34.png")
        Me.ImageList1.Images.SetKeyName(4, "ansi35.png")
        Me.ImageList1.Images.SetKeyName(5, "ansi36.png")
        Me.ImageList1.Images.SetKeyName(6, "ansi37.png")
        Me.ImageList1.Images.SetKeyName(7, "ansi38.png")
        Me.ImageList1.Images.SetKeyName(8, "hex.png")
        Me.ImageList1.Images.SetKeyName(9, "square.png")
        Me.ImageList1.Images.SetKeyName(10, "angle.png")
        Me.ImageList1.Images.SetKeyName(11, "grass.png")
        Me.ImageList1.Images.SetKeyName(12, "circle.png")
        Me.ImageList1.Images.SetKeyName(13, "plus.png")
        Me.ImageList1.Images.SetKeyName(14, "cross.png")
        Me.ImageList1.Images.SetKeyName(15, "chcross.png")
        Me.ImageList1.Images.SetKeyName(16, "stars.png")
        Me.ImageList1.Images.SetKeyName(17, "triangle.png")
        Me.ImageList1.Images.SetKeyName(18, "diamond.png")
        Me.ImageList1.Images.SetKeyName(19, "pine.png")
        Me.ImageList1.Images.SetKeyName(20, "tree.png")
        Me.ImageList1.Images.SetKeyName(21, "line.png")
        Me.ImageList1.Images.SetKeyName(22, "slash.png")
        Me.ImageList1.Images.SetKeyName(23, "flex.png")
        '
        'pattern_name
        '
        Me.pattern_name.Location = New System.Drawing.Point(12, 9)
        Me.pattern_name.Name = "pattern_name"
        Me.pattern_name.Size = New System.Drawing.Size(77, 13)
        Me.pattern_name.TabIndex = 2
        Me.pattern_name.Text = "ANSI31"
        '
        'Label_angle
        '
        Me.Label_angle.Location = New System.Drawing.Point(11, 240)
        Me.Label_angle.Name = "Label_angle"
        Me.Label_angle.Size = New System.Drawing.Size(48, 13)
        Me.Label_angle.TabIndex = 3
        Me.Label_angle.Tag = "t"
        Me.Label_angle.Text = "Angle"
        Me.Label_angle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBox_angle
        '
        Me.TextBox_angle.Location = New System.Drawing.Point(65, 240)
        Me.TextBox_angle.Name = "TextBox_angle"
        Me.TextBox_angle.Size = New System.Drawing.Size(68, 20)
        Me.TextBox_angle.TabIndex = 1
        Me.TextBox_angle.Text = "0"
        '
        'TextBox_size
        '
        Me.TextBox_size.Location = New System.Drawing.Point(65, 266)
        Me.TextBox_size.Name = "TextBox_size"
        Me.TextBox_size.Size = New System.Drawing.Size(68, 20)
        Me.TextBox_size.TabIndex = 2
        Me.TextBox_size.Text = "1"
        '
        'Label_size
        '
        Me.Label_size.Location = New System.Drawing.Point(11, 266)
        Me.Label_size.Name = "Label_size"
        Me.Label_size.Size = New System.Drawing.Size(48, 13)
        Me.Label_size.TabIndex = 5
        Me.Label_size.Tag = "t"
        Me.Label_size.Text = "Size"
        Me.Label_size.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Button_ok
        '
        Me.Button_ok.Location = New System.Drawing.Point(400, 301)
        Me.Button_ok.Name = "Button_ok"
        Me.Button_ok.Size = New System.Drawing.Size(75, 23)
        Me.Button_ok.TabIndex = 7
        Me.Button_ok.Tag = "t"
        Me.Button_ok.Text = "OK"
        Me.Button_ok.UseVisualStyleBackColor = True
        '
        'Button_cancel
        '
        Me.Button_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_cancel.Location = New System.Drawing.Point(285, 301)
        Me.Button_cancel.Name = "Button_cancel"
        Me.Button_cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_cancel.TabIndex = 8
        Me.Button_cancel.Tag = "t"
        Me.Button_cancel.Text = "Cancel"
        Me.Button_cancel.UseVisualStyleBackColor = True
        '
        'TextBox_Y_spacing
        '
        Me.TextBox_Y_spacing.Location = New System.Drawing.Point(196, 269)
        Me.TextBox_Y_spacing.Name = "TextBox_Y_spacing"
        Me.TextBox_Y_spacing.Size = New System.Drawing.Size(63, 20)
        Me.TextBox_Y_spacing.TabIndex = 4
        Me.TextBox_Y_spacing.Text = "3"
        '
        'Label_Y
        '
        Me.Label_Y.AutoSize = True
        Me.Label_Y.Location = New System.Drawing.Point(176, 269)
        Me.Label_Y.Name = "Label_Y"
        Me.Label_Y.Size = New System.Drawing.Size(14, 13)
        Me.Label_Y.TabIndex = 11
        Me.Label_Y.Tag = ""
        Me.Label_Y.Text = "Y"
        '
        'TextBox_X_spacing
        '
        Me.TextBox_X_spacing.Location = New System.Drawing.Point(196, 243)
        Me.TextBox_X_spacing.Name = "TextBox_X_spacing"
        Me.TextBox_X_spacing.Size = New System.Drawing.Size(63, 20)
        Me.TextBox_X_spacing.TabIndex = 3
        Me.TextBox_X_spacing.Text = "3"
        '
        'Label_X
        '
        Me.Label_X.AutoSize = True
        Me.Label_X.Location = New System.Drawing.Point(176, 243)
        Me.Label_X.Name = "Label_X"
        Me.Label_X.Size = New System.Drawing.Size(14, 13)
        Me.Label_X.TabIndex = 9
        Me.Label_X.Tag = ""
        Me.Label_X.Text = "X"
        '
        'Label_spacing
        '
        Me.Label_spacing.AutoSize = True
        Me.Label_spacing.Location = New System.Drawing.Point(202, 227)
        Me.Label_spacing.Name = "Label_spacing"
        Me.Label_spacing.Size = New System.Drawing.Size(46, 13)
        Me.Label_spacing.TabIndex = 13
        Me.Label_spacing.Tag = "t"
        Me.Label_spacing.Text = "Spacing"
        '
        'CheckBox_decalage
        '
        Me.CheckBox_decalage.AutoSize = True
        Me.CheckBox_decalage.Location = New System.Drawing.Point(314, 269)
        Me.CheckBox_decalage.Name = "CheckBox_decalage"
        Me.CheckBox_decalage.Size = New System.Drawing.Size(98, 17)
        Me.CheckBox_decalage.TabIndex = 6
        Me.CheckBox_decalage.Tag = "t"
        Me.CheckBox_decalage.Text = "staggered rows"
        Me.CheckBox_decalage.UseVisualStyleBackColor = True
        '
        'TextBox_scale
        '
        Me.TextBox_scale.Location = New System.Drawing.Point(344, 243)
        Me.TextBox_scale.Name = "TextBox_scale"
        Me.TextBox_scale.Size = New System.Drawing.Size(68, 20)
        Me.TextBox_scale.TabIndex = 5
        Me.TextBox_scale.Text = "1"
        '
        'Label_scale
        '
        Me.Label_scale.Location = New System.Drawing.Point(265, 243)
        Me.Label_scale.Name = "Label_scale"
        Me.Label_scale.Size = New System.Drawing.Size(73, 13)
        Me.Label_scale.TabIndex = 15
        Me.Label_scale.Tag = "t"
        Me.Label_scale.Text = "Scale"
        Me.Label_scale.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Button_preview
        '
        Me.Button_preview.Location = New System.Drawing.Point(65, 301)
        Me.Button_preview.Name = "Button_preview"
        Me.Button_preview.Size = New System.Drawing.Size(75, 23)
        Me.Button_preview.TabIndex = 9
        Me.Button_preview.Tag = "t"
        Me.Button_preview.Text = "Preview"
        Me.Button_preview.UseVisualStyleBackColor = True
        '
        'HatchForm
        '
        Me.AcceptButton = Me.Button_preview
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_cancel
        Me.ClientSize = New System.Drawing.Size(485, 343)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_preview)
        Me.Controls.Add(Me.TextBox_scale)
        Me.Controls.Add(Me.Label_scale)
        Me.Controls.Add(Me.CheckBox_decalage)
        Me.Controls.Add(Me.Label_spacing)
        Me.Controls.Add(Me.TextBox_Y_spacing)
        Me.Controls.Add(Me.Label_Y)
        Me.Controls.Add(Me.TextBox_X_spacing)
        Me.Controls.Add(Me.Label_X)
        Me.Controls.Add(Me.Button_cancel)
        Me.Controls.Add(Me.Button_ok)
        Me.Controls.Add(Me.TextBox_size)
        Me.Controls.Add(Me.Label_size)
        Me.Controls.Add(Me.TextBox_angle)
        Me.Controls.Add(Me.Label_angle)
        Me.Controls.Add(Me.pattern_name)
        Me.Controls.Add(Me.Hatch_ListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HatchForm"
        Me.ShowInTaskbar = False
        Me.Tag = "t"
        Me.Text = "Hatch"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Hatch_ListView As System.Windows.Forms.ListView
    Friend WithEvents pattern_name As System.Windows.Forms.Label
    Friend WithEvents Label_angle As System.Windows.Forms.Label
    Friend WithEvents TextBox_angle As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_size As System.Windows.Forms.TextBox
    Friend WithEvents Label_size As System.Windows.Forms.Label
    Friend WithEvents Button_ok As System.Windows.Forms.Button
    Friend WithEvents Button_cancel As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TextBox_Y_spacing As System.Windows.Forms.TextBox
    Friend WithEvents Label_Y As System.Windows.Forms.Label
    Friend WithEvents TextBox_X_spacing As System.Windows.Forms.TextBox
    Friend WithEvents Label_X As System.Windows.Forms.Label
    Friend WithEvents Label_spacing As System.Windows.Forms.Label
    Friend WithEvents CheckBox_decalage As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_scale As System.Windows.Forms.TextBox
    Friend WithEvents Label_scale As System.Windows.Forms.Label
    Friend WithEvents Button_preview As System.Windows.Forms.Button
End Class
