' Adds a Hatch entry to the Draw menu and, when the main window loads, a button to the entity
' toolbar; both open a modal HatchForm for the current selection. menu_clicked copies the
' selection into the shared select_ent list before showing the form. It does nothing when a
' HatchForm is already open or nothing is selected. MakeObjectsList turns the selection into
' closed polylines and regions, records an undo point and passes them to
' HatchFillEngine.FillPolyRegion.
Imports System.Linq
Imports CamBam
Imports CamBam.CAD
Imports CamBam.UI
Imports CamBam.Geom
Imports System.Windows.Forms
Public Class HatchPlugin

  Public Shared select_ent As New ArrayList
  ''' <summary>
  ''' WinOS starts True, and only InitPlugin clears it, when the platform string is exactly "Unix".
  ''' </summary>
  Public Shared WinOS As Boolean = True

  Public Shared Sub InitPlugin(ByRef ui As CamBamUI)
    Dim tsmi As New ToolStripMenuItem
    tsmi.Text = "Hatch"
    tsmi.Image = My.Resources.hatch_icon
    AddHandler tsmi.Click, AddressOf menu_clicked
    ui.Menus.mnuDraw.DropDownItems.Add(tsmi)
    AddHandler CamBam.ThisApplication.TopWindow.Load, AddressOf AddNewToolBarButtons
    If My.Computer.Info.OSPlatform = "Unix" Then WinOS = False
    CamBam.ThisApplication.AddLogMessage(LogEntryType.Advisory, "Hatch plugin Operating System: " & My.Computer.Info.OSPlatform)
  End Sub


  Public Shared Sub AddNewToolBarButtons(ByVal sender As Object, ByVal e As EventArgs)
    ' Only the first ToolStripContainer is searched, and only the first EntityToolStrip in its top
    ' panel gets the button; if neither exists, no button is added.
    For Each ctrl As Control In CamBam.ThisApplication.TopWindow.Controls
      Dim ct As ToolStripContainer = TryCast(ctrl, ToolStripContainer)
      If ct IsNot Nothing Then
        With ct
          For Each ctrl1 As Control In .TopToolStripPanel.Controls
            If TypeOf ctrl1 Is EntityToolStrip Then
              Dim est As EntityToolStrip = TryCast(ctrl1, EntityToolStrip)
              Dim tsbi As ToolStripItem = est.Items.Add(My.Resources.hatch_icon)
              AddHandler tsbi.Click, AddressOf menu_clicked
              tsbi.ToolTipText = CamBam.Util.TextTranslation.Translate("Hatch")
              Exit For
            End If
          Next
        End With
        Exit For
      End If
    Next
  End Sub



  Public Shared Sub menu_clicked(sender As Object, e As EventArgs)
    For Each F As Form In Application.OpenForms
      ' An open HatchForm makes the click a no-op, so a menu click and a toolbar click can't stack
      ' two forms.
      If F.Name = "HatchForm" Then Exit Sub
    Next
    If (CamBamUI.MainUI.ActiveView.SelectedEntities.Count()) = 0 Then Exit Sub
    ' The list is rebuilt on each click, so it holds the selection as of the latest click.
    select_ent.Clear()
    For Each e1 As Entity In CamBamUI.MainUI.ActiveView.SelectedEntities
      select_ent.Add(e1)
    Next
    Dim myform As Form
    myform = New HatchForm
    ' The form is owned by the top window only while the modal dialog runs, then released and
    ' disposed.
    CamBam.ThisApplication.TopWindow.AddOwnedForm(myform)
    myform.ShowDialog()
    CamBam.ThisApplication.TopWindow.RemoveOwnedForm(myform)
    myform.Dispose()
  End Sub

  ''' <summary>
  ''' Reads the live selection, not select_ent, and hands the closed shapes and text to the fill
  ''' engine. Returns whether it recorded an undo point.
  ''' </summary>
  Public Shared Function MakeObjectsList() As Boolean
    Dim cr As CamBam.CAD.Circle
    Dim pl As CamBam.CAD.Polyline
    Dim polys() As CamBam.CAD.Polyline
    Dim pPolys As New List(Of CamBam.CAD.Polyline)
    Dim pr As CamBam.CAD.PolyRectangle
    Dim region As CamBam.CAD.Region
    Dim regions() As CamBam.CAD.Region
    Dim RRegions As New List(Of CamBam.CAD.Region)
    Dim spline As CamBam.CAD.Spline
    Dim text As CamBam.CAD.MText
    Dim ent As CamBam.CAD.Entity
    For Each ent In CamBamUI.MainUI.ActiveView.SelectedEntities
      ' The test compares exact runtime type names, so subclasses of these types match no branch
      ' and are skipped.
      Dim stype As String = ent.GetType.ToString
      If stype = "CamBam.CAD.Region" Then
        region = ent
        ' The region variable refers to the selected entity, so the transform reset changes that
        ' entity itself before the clone is taken.
        If region.ApplyTransformation Then region.Transform = CamBam.Geom.Matrix4x4F.Identity()
        RRegions.Add(region.Clone)
      ElseIf stype = "CamBam.CAD.Polyline" Then  'polylines only
        pl = ent
        If pl.Closed Then 'ignore open polylines
          If pl.ApplyTransformation Then pl.Transform = CamBam.Geom.Matrix4x4F.Identity()
          pPolys.Add(pl.Clone)
        End If
      ElseIf stype = "CamBam.CAD.PolyRectangle" Then  'convert rectangle
        pr = ent
        ' Only the first polyline of the conversion is kept.
        polys = pr.ConvertToPolylines(True)
        pPolys.Add(polys(0).Clone)
      ElseIf stype = "CamBam.CAD.Circle" Then  'convert circle
        cr = ent
        polys = cr.ConvertToPolylines(True)
        pPolys.Add(polys(0).Clone)
      ElseIf stype = "CamBam.CAD.Spline" Then  'convert closed Spline
        spline = ent
        If (spline.Closed = True) Then
          polys = spline.ConvertToPolylines(True)
          pPolys.Add(polys(0).Clone)
        End If
      ElseIf stype = "CamBam.CAD.MText" Then  'MText
        text = ent
        regions = text.ToRegions
        ' If ToRegions yields Nothing, UBound throws, the exception is swallowed, and the text
        ' adds no regions.
        Try
          For i As Long = 0 To UBound(regions)
            RRegions.Add(regions(i))
          Next
        Catch ex As Exception
        End Try
      End If
    Next
    If pPolys.Count > 0 Then
      Dim inpolys As New List(Of CamBam.CAD.Polyline)
      Dim outpolys As New List(Of CamBam.CAD.Polyline)
      polys = pPolys.ToArray
      Dim newRegions() As CamBam.CAD.Region = CamBam.CAD.RegionUtils.PolylinesToRegions(polys, inpolys, outpolys)
      pPolys.Clear()
      For i As Long = 0 To UBound(newRegions)
        ' Shapes that nest become regions with holes. For example, a square around a circle gives
        ' one region with one hole, which is kept as a region. A lone circle gives a region with
        ' no holes and goes back as its outer polyline. pPolys was cleared first, so the original
        ' polylines are not filled twice.
        If UBound(newRegions(i).HoleCurves) >= 0 Then
          RRegions.Add(newRegions(i))
        Else
          pPolys.Add(newRegions(i).OuterCurve)
        End If
      Next
    End If
    ' With nothing fillable, no undo point is made and the file is not marked modified.
    If pPolys.Count = 0 And RRegions.Count = 0 Then Return False
    CamBamUI.MainUI.UndoBuffer.AddUndoPoint("Hatch")
    ' The active layer's entities are added to the undo point before filling, so an undo returns
    ' the layer to its state before the fill.
    CamBamUI.MainUI.UndoBuffer.Add(CamBamUI.MainUI.ActiveView.CADFile.ActiveLayer.Entities)
    CamBamUI.MainUI.ActiveView.CADFile.Modified = True
    HatchFillEngine.FillPolyRegion(pPolys, RRegions)
    Return True
  End Function
End Class
