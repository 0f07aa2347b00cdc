' Runs a three-page wizard that collects how a feature layer should be drawn in a profile view:
' the layer, surface, field and buffer on page one, the display and record type on page two, and
' an ordered list of graph definitions on page three. The caller assigns profNames and layerNames
' before the form loads and, after an OK result, reads displayType and defList. Choosing a layer
' sets _layerType from the feature class geometry, which decides whether page one can finish
' directly or must continue. Each change of display or record type clears defList and rebuilds the
' field combo through UpdateFieldList, so the combo offers only fields not already in the list.
' The Validate methods set the wizard's Next and Finish buttons for the current page.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports stdole
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports BrightIdeasSoftware

Public Class frmETS_AddLayer
    ''' <summary>
    ''' Holds "Point", "Polyline" or "Polygon" after a layer is chosen; a layer of any other shape
    ''' type leaves the previous value in place.
    ''' </summary>
    Dim _layerType As String

    Public profNames As List(Of String)
    Public layerNames As List(Of String)
    Public displayType As String
    ''' <summary>
    ''' Ordered graph definitions the caller reads after Finish; the list order is the order shown
    ''' in defListView and is changed by drag and drop.
    ''' </summary>
    Public defList As New List(Of ZalsaZo.graphDefinition)
    ''' <summary>
    ''' profNames and layerNames must be assigned before the form loads, because their Count is read
    ''' here without a null check.
    ''' </summary>
    Private Sub frmETS_AddLayer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If layerNames.Count > 0 Then
            cmbLay.Items.Clear()
            For Each item As String In layerNames
                cmbLay.Items.Add(item)
            Next
        End If
        UpdateSurfaces()
        cmbRecordType.Items.Clear()
        cmbRecordType.Items.Add("Elevation")
        cmbRecordType.Items.Add("Depth")
        cmbRecordType.Items.Add("Thickness")
        cmbDisplayType.Items.Clear()
        cmbDisplayType.Items.Add("Point")
        cmbDisplayType.Items.Add("Line")
        cmbDisplayType.Items.Add("Bar")
        ' Binds defList and sets up drag-and-drop once; later handlers only call SetObjects on the
        ' same list.
        initDefListView(defList)
    End Sub
    Public Sub New()
        Application.DoEvents()
        InitializeComponent()
        ' Errors while setting help text are swallowed so a failure here does not stop the form
        ' from being built.
        Try
            Me.WizardPage1.HelpText = "Adds a feature layer to the profile view." & vbCrLf & vbCrLf & _
                                    "Polyline and Polygon layers are added as intersection with the selected profile line. For polyline layer the intersection results in points and for polygon layers - in lines" & vbCrLf & _
                                    "Point layers can be represented as Points, Line graph or Bar graph. Elevation values can be derived directly from elevation fields or calculated from field values related to the surface(depth ot thickness)."
            Me.WizardPage2.HelpText = "Graph type defines how the data will be displayed." & vbCrLf & vbCrLf & _
                                    "Field values representing elevations are used directly.  Depth means that elevation values are calculated from the surface elevation by subtracting the field value.  When values represent thickness, they are sequentially subtracted from the surface elevation."
            Me.WizardPage3.HelpText = "Add fields to the list in the desired sequence from top to bottom.  Fields can be moved up and down the list by drag and drop."
        Catch ex As Exception
        End Try
    End Sub

    Private Sub form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' F1 is matched but does nothing; Escape closes without the confirmation that Cancel
            ' shows.
            Case Keys.F1
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles addWizard.HelpClick
    End Sub

    Private Sub Wizard1_CancelClick() Handles addWizard.CancelClick
        Dim resp As MsgBoxResult
        resp = MsgBox("Are you sure you want to close the wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirmation")
        If resp = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Validation runs for the page being entered, so its buttons reflect the current combo and
    ''' list state on arrival.
    ''' </summary>
    Private Sub Wizard1_NextClick(ByVal NextWizPanel As NorlaTro.WizardPage) Handles addWizard.OnMoveNext
        If NextWizPanel Is WizardPage2 Then
            ValidatePage2()
        ElseIf NextWizPanel Is WizardPage3 Then
            ValidatePage3()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles addWizard.FinishClick
        Try
            ' Setting OK before closing lets a ShowDialog caller tell a finished wizard from a
            ' cancelled or escaped one.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch

        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = ET_getLayer(cmbLay.Text)
        ' The layer name is resolved back to a feature layer, and the feature class is then read
        ' as an IGeoDataset through implicit COM interface conversion, allowed by Option Strict
        ' Off.
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFLayer.FeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        pGeoDataset = pFeatClass
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        pSpatialReference = pGeoDataset.SpatialReference
        If pFeatClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint Then
            _layerType = "Point"
        ElseIf pFeatClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
            _layerType = "Polyline"
        ElseIf pFeatClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then
            _layerType = "Polygon"
        End If
        ' The units label shows the coordinate unit of a projected or geographic system, giving
        ' the buffer value in txtBuffer its unit.
        If TypeOf pSpatialReference Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
            Dim pProjectedCoordinateSystem As IProjectedCoordinateSystem = pSpatialReference
            Dim pUnit As IUnit = pProjectedCoordinateSystem.CoordinateUnit
            labUnits.Text = pUnit.Name.ToUpper
        ElseIf TypeOf pSpatialReference Is ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem Then
            Dim pGeographicCoordinateSystem As IGeographicCoordinateSystem = pSpatialReference
            Dim pUnit As IUnit = pGeographicCoordinateSystem.CoordinateUnit
            labUnits.Text = pUnit.Name.ToUpper
        Else
            labUnits.Text = "UNKNOWN"
        End If

        UpdateFields(cmbLay.Text)
        ' Any earlier definitions are dropped because they refer to fields of the previously
        ' chosen layer.
        defList.Clear()
        Me.defListView.SetObjects(defList)
        labS1.Visible = True
        cmbSurface.Visible = True
        labS2.Visible = True
        lstFields.Visible = True
        ' Point layers get the buffer controls and start with a "Surface_Value" point definition;
        ' line and polygon layers hide the buffer.
        If _layerType = "Point" Then
            labBuffer.Visible = True
            txtBuffer.Visible = True
            labUnits.Visible = True
            cmbDisplayType.Text = "Point"
            defList.Clear()
            Dim defn As ZalsaZo.graphDefinition = Nothing
            defn = New ZalsaZo.graphDefinition("Surface_Value", "Point", "Surface Value")
            defList.Add(defn)
            Me.defListView.SetObjects(defList)
        Else
            labBuffer.Visible = False
            txtBuffer.Visible = False
            labUnits.Visible = False
        End If

        ValidatePage1()
    End Sub


    Private Sub cmbSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSurface.SelectedIndexChanged
        ValidatePage1()
    End Sub

    Private Sub lstFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFields.SelectedIndexChanged
        ValidatePage1()
    End Sub

    Private Sub txtBuffer_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBuffer.KeyPress
        ' The key is suppressed whenever ET_CheckNumber returns True.
        e.Handled = ET_CheckNumber(DirectCast(sender, TextBox), e.KeyChar, False)
    End Sub
    ''' <summary>
    ''' Every check must pass for the buttons to be enabled; the first failing check disables them
    ''' and exits.
    ''' </summary>
    Private Sub ValidatePage1()
        If cmbLay.SelectedIndex < 0 Then
            Me.addWizard.CurrentPage.NextEnabled = False
            Me.addWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' A point layer needs a surface, a field and a buffer, then may go on to page two or
        ' finish here.
        If _layerType = "Point" Then
            If cmbSurface.SelectedIndex < 0 Then
                Me.addWizard.CurrentPage.NextEnabled = False
                Me.addWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            If lstFields.Text = String.Empty Then
                Me.addWizard.CurrentPage.NextEnabled = False
                Me.addWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            If txtBuffer.Text = String.Empty Then
                Me.addWizard.CurrentPage.NextEnabled = False
                Me.addWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            Me.addWizard.CurrentPage.NextEnabled = True
            Me.addWizard.CurrentPage.FinishEnabled = True
        Else

            If cmbSurface.SelectedIndex < 0 Then
                Me.addWizard.CurrentPage.NextEnabled = False
                Me.addWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            If lstFields.Text = String.Empty Then
                Me.addWizard.CurrentPage.NextEnabled = False
                Me.addWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            ' Line and polygon layers never go past page one: Next stays off and Finish is enabled
            ' once a surface and a field are chosen.
            Me.addWizard.CurrentPage.NextEnabled = False
            Me.addWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub cmbDisplayType_TextChanged(sender As Object, e As EventArgs) Handles cmbDisplayType.TextChanged, cmbDisplayType.SelectedIndexChanged
        displayType = cmbDisplayType.Text
        ' The stacked option is offered only for Line or Bar graphs with Elevation or Depth
        ' records; in every other case it is hidden and unchecked so a stale check is not kept.
        If cmbDisplayType.Text = "Line" Or cmbDisplayType.Text = "Bar" Then
            If cmbRecordType.Text = "Elevation" Or cmbRecordType.Text = "Depth" Then
                chkStacked.Visible = True
            Else
                chkStacked.Checked = False
                chkStacked.Visible = False
            End If
        Else
            chkStacked.Checked = False
            chkStacked.Visible = False
        End If
        ' Changing the graph type resets the definitions because their stored graph type would no
        ' longer match; for Point the "Surface_Value" entry is seeded again.
        defList.Clear()
        If cmbDisplayType.Text = "Point" Then
            Dim defn As ZalsaZo.graphDefinition = Nothing
            defn = New ZalsaZo.graphDefinition("Surface_Value", "Point", "Surface Value")
            defList.Add(defn)
        End If
        ' Rebuilt after the reset so the field combo leaves out whatever defList now holds, such
        ' as "Surface_Value" for Point.
        UpdateFieldList(cmbLay.Text)
        Me.defListView.SetObjects(defList)
        ValidatePage2()

    End Sub

    ''' <summary>
    ''' Mirrors cmbDisplayType_TextChanged so the stacked option and the definitions stay consistent
    ''' whichever combo changes.
    ''' </summary>
    Private Sub cmbRecordType_TextChanged(sender As Object, e As EventArgs) Handles cmbRecordType.TextChanged, cmbRecordType.SelectedIndexChanged
        If cmbDisplayType.Text = "Line" Or cmbDisplayType.Text = "Bar" Then
            If cmbRecordType.Text = "Elevation" Or cmbRecordType.Text = "Depth" Then
                chkStacked.Visible = True
            Else
                chkStacked.Checked = False
                chkStacked.Visible = False
            End If
        Else
            chkStacked.Checked = False
            chkStacked.Visible = False
        End If
        defList.Clear()
        If cmbDisplayType.Text = "Point" Then
            Dim defn As ZalsaZo.graphDefinition = Nothing
            defn = New ZalsaZo.graphDefinition("Surface_Value", "Point", "Surface Value")
            defList.Add(defn)
        End If
        UpdateFieldList(cmbLay.Text)
        Me.defListView.SetObjects(defList)
        ValidatePage2()
    End Sub

    ''' <summary>
    ''' Finish is allowed on page two only for the Point graph type; Line and Bar must continue to
    ''' page three, and Next also needs a record type.
    ''' </summary>
    Private Sub ValidatePage2()
        If Me.cmbDisplayType.Text = String.Empty Then
            Me.addWizard.CurrentPage.NextEnabled = False
            Me.addWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        ElseIf Me.cmbDisplayType.Text = "Point" Then
            Me.addWizard.CurrentPage.FinishEnabled = True
        Else
            Me.addWizard.CurrentPage.FinishEnabled = False
        End If
        If Me.cmbRecordType.Text = String.Empty Then
            Me.addWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.addWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub tsmRemove_Click(sender As Object, e As EventArgs) Handles tsmRemove.Click
        If defListView.SelectedIndex >= 0 Then
            Dim listVItem As OLVListItem = defListView.Items(defListView.SelectedIndex)
            Dim _feat As ZalsaZo.graphDefinition = listVItem.RowObject
            ' The view index is used directly as the defList index, which holds because SetObjects
            ' keeps the view in list order until it is sorted.
            defList.RemoveAt(defListView.SelectedIndex)
            defListView.SetObjects(defList)
            ' The removed field becomes available again in the combo.
            UpdateFieldList(cmbLay.Text)
        End If
        ValidatePage3()
    End Sub

    Private Sub ValidatePage3()
        ' Page three can finish only once at least one definition exists.
        If defList.Count > 0 Then
            Me.addWizard.CurrentPage.FinishEnabled = True
        Else
            Me.addWizard.CurrentPage.FinishEnabled = False
        End If
    End Sub

    Private Sub UpdateSurfaces()

        If profNames.Count > 0 Then
            cmbSurface.Items.Clear()
            For Each item As String In profNames
                cmbSurface.Items.Add(item)
            Next
        End If

    End Sub
    Private Sub UpdateFields(ByVal sLayer As String)
        Try

            Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
            Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = ET_getLayer(sLayer)
            Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFLayer.FeatureClass
            Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFeatureClass.Fields
            Dim i As Integer
            lstFields.Items.Clear()
            cmbFields.Items.Clear()
            For i = 0 To (pFields.FieldCount - 1)
                pField = pFields.Field(i)
                ' Field types below 5 are the esriFieldType numeric types and String, used for the
                ' selection list; types below 4 are the numeric ones only, used for the combo.
                If pField.Type < 5 Then
                    lstFields.Items.Add(pField.Name)
                End If
                If pField.Type < 4 Then
                    cmbFields.Items.Add(pField.Name)
                End If
            Next

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString, Me.Name & ":UpdateFields", False)
        End Try
    End Sub
    ''' <summary>
    ''' Fills cmbFields with the numeric fields of the layer that are not yet in defList, plus
    ''' "Surface_Value" for Point graphs when it is not already there. For example, with defList
    ''' holding only "Surface_Value", a Point graph offers just the numeric fields.
    ''' </summary>
    Private Sub UpdateFieldList(ByVal sLayer As String)
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = ET_getLayer(sLayer)
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFLayer.FeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFeatureClass.Fields
        Dim i As Integer
        cmbFields.Items.Clear()
        Dim fld As Boolean = False
        If Me.cmbDisplayType.Text = "Point" Then
            For Each _feat As ZalsaZo.graphDefinition In defList
                If _feat.pField = "Surface_Value" Then
                    fld = True
                    Exit For
                End If
            Next
            If fld = False Then cmbFields.Items.Add("Surface_Value")
        End If
        ' Each numeric field is checked against every definition, so this costs fields times
        ' definitions comparisons.
        For i = 0 To (pFields.FieldCount - 1)
            pField = pFields.Field(i)
            If pField.Type < 4 Then
                fld = False
                For Each _feat As ZalsaZo.graphDefinition In defList
                    If _feat.pField = pField.Name Then
                        fld = True
                        Exit For
                    End If
                Next
                If fld = False Then cmbFields.Items.Add(pField.Name)
            End If
        Next
    End Sub

    Private Sub cmbSurface_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbSurface.KeyPress
        ' Typing is blocked so a surface can only be taken from the list.
        e.Handled = True
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If cmbFields.Text = String.Empty Then Exit Sub
        Dim defn As ZalsaZo.graphDefinition = Nothing
        ' The new definition uses the combo text as both field and label, and takes its graph type
        ' from displayType.
        If displayType = "Point" Then
            defn = New ZalsaZo.graphDefinition(cmbFields.Text, "Point", cmbFields.Text)
        ElseIf displayType = "Line" Then
            defn = New ZalsaZo.graphDefinition(cmbFields.Text, "Line", cmbFields.Text)
        ElseIf displayType = "Bar" Then
            defn = New ZalsaZo.graphDefinition(cmbFields.Text, "Bar", cmbFields.Text)
        End If

        defList.Add(defn)
        If defListView.SmallImageList Is Nothing Then defListView.SmallImageList = defImageList
        ' Images are keyed by field name, so each field's image is added once even if it is
        ' removed and added again.
        If Not defListView.SmallImageList.Images.ContainsKey(defn.pField) Then defListView.SmallImageList.Images.Add(defn.pField, defn.pImage)
        defListView.SetObjects(Me.defList)
        ' The field is removed from the combo so it cannot be added twice.
        cmbFields.Items.Remove(cmbFields.Text)
        ValidatePage3()
    End Sub

    Private Sub initDefListView(ByRef dList As List(Of ZalsaZo.graphDefinition))
        Dim ds As SimpleDropSink = New SimpleDropSink()
        Dim imgSource As SimpleDragSource

        ' Drops are allowed only between rows, so a move always has a clear insertion point.
        ds.CanDropBetween = True
        ds.CanDropOnItem = False
        ds.CanDropOnBackground = False
        ds.FeedbackColor = Color.IndianRed
        Me.defListView.DropSink = ds
        imgSource = New SimpleDragSource
        Me.defListView.DragSource = imgSource
        Me.defListView.SmallImageList = defImageList
        Me.defListView.SetObjects(dList)
    End Sub

    Private Sub defListView_ModelCanDrop(ByVal sender As Object, ByVal e As BrightIdeasSoftware.ModelDropEventArgs) Handles defListView.ModelCanDrop
        Dim target As ZalsaZo.graphDefinition = e.TargetModel
        ' Dropping is refused unless the pointer is over an existing definition, matching the
        ' early exit in ModelDropped.
        If target Is Nothing Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub defListView_ModelDropped(ByVal sender As Object, ByVal e As BrightIdeasSoftware.ModelDropEventArgs) Handles defListView.ModelDropped
        If e.TargetModel Is Nothing Then Exit Sub
        ' Only the first dragged model is moved, even if several were dragged.
        Dim model As ZalsaZo.graphDefinition = e.SourceModels(0)
        Dim index As Integer = defList.IndexOf(model)
        Dim i As Integer = e.DropTargetIndex
        If i <> index Then
            ' Moving down inserts first, then removes the old entry, whose index is still valid.
            ' For example, with [A,B,C,D], dropping A below C (i=2) inserts at 3 to give
            ' [A,B,C,A,D], then removes index 0, leaving [B,C,A,D].
            If i > index Then
                If e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.AboveItem Then
                    ' Dropping just above the next item leaves the model where it already is, so
                    ' nothing changes.
                    If Not i = index + 1 Then
                        defList.Insert(i, model)
                        defList.RemoveAt(index)
                    End If
                ElseIf e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem Then
                    defList.Insert((i + 1), model)
                    defList.RemoveAt(index)
                End If
            Else
                ' Moving up: index is above i, so removing first leaves i valid. The model lands
                ' at position i when dropped above the target and at i + 1 when dropped below it.
                defList.RemoveAt(index)
                If e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem Then
                    defList.Insert((i + 1), model)
                Else
                    defList.Insert(i, model)
                End If
            End If
            ' The view is rebound only when the order actually changed.
            defListView.SetObjects(defList)
        End If

    End Sub

End Class
