' Shows a chosen profile from the owning profile form as a grid of X, Y, station and height, then
' writes those rows into the layer being edited in ArcMap. The caller must set pPolyline first,
' because each point's X and Y come from measuring its station along that line. On save, the rows
' go into the current edit layer inside one editor operation. A polyline layer gets a single
' Z-aware polyline through every row, and any other layer gets one point feature per row.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem

Imports ZaldeRia.ZalsaZo

Public Class frmETS_SaveInLayer

    ''' <summary>
    ''' Profile form that owns the cControl.ColProfiles collection, which the combo text is looked
    ''' up in.
    ''' </summary>
    Private _mainForm As frmETS_Profile

    ''' <summary>
    ''' Line along which stations are measured; it must be assigned before the surface combo
    ''' changes.
    ''' </summary>
    Public pPolyline As IPolyline


    Public Sub New(ByRef mainForm As frmETS_Profile)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            _mainForm = mainForm
        Catch ex As Exception
            Dim errorStr As String = (ex.Message & ETCommon.ET_GetVerString)
            Dim handlingStr As String = Name & ":New"
            ETLogs.ET_WriteLogEntry(errorStr, handlingStr, False)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' exportProfile catches its own errors and returns early when nothing can be saved, so
            ' the dialog still closes with OK in those cases.
            Call exportProfile()
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Dim errorStr As String = (ex.Message & ETCommon.ET_GetVerString)
            Dim handlingStr As String = Name & ":btnOK_Click"
            ETLogs.ET_WriteLogEntry(errorStr, handlingStr, False)
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on both typed text and list selection, so the grid is rebuilt from scratch each time.
    ''' </summary>
    Private Sub cmbSurface_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSurface.TextChanged, cmbSurface.SelectedIndexChanged
        Dim pPoint As IPoint
        Dim pSurface As Profile
        Dim sSurface As String
        Dim iRows As Integer

        Try
            sSurface = cmbSurface.Text
            ' Looks the profile up by its name as typed; an unknown name throws, which is logged
            ' and leaves the grid empty.
            pSurface = _mainForm.cControl.ColProfiles(sSurface)

            pPoint = New PointClass
            dgvSurface.Rows.Clear()
            For Each pPnt As profPoint In pSurface.pointList
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pPnt.Station, False, pPoint)
                iRows = dgvSurface.Rows.Add()
                With dgvSurface.Rows(iRows)
                    .Cells.Item("colX").Value = pPoint.X
                    .Cells.Item("colY").Value = pPoint.Y
                    .Cells.Item("colStation").Value = pPnt.Station
                    .Cells.Item("colHeight").Value = pPnt.Height
                End With
            Next
        Catch ex As Exception
            Dim errorStr As String = (ex.Message & ETCommon.ET_GetVerString)
            Dim handlingStr As String = Name & ":cmbSurface_TextChanged"
            ETLogs.ET_WriteLogEntry(errorStr, handlingStr, False)
        End Try

    End Sub

    Private Sub exportProfile()
        Dim pIMxDocument As IMxDocument
        Dim pMap As IMap
        Dim pFlayer As IFeatureLayer
        Dim pPointCollection As IPointCollection
        ' This local hides the form's pPolyline field and only holds the polyline being built for
        ' saving.
        Dim pPolyline As IPolyline
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pEditor As IEditor = Nothing
        Dim pFeatureCursor As IFeatureCursor = Nothing
        Dim bOperationOpen As Boolean = False

        ' With no surface chosen there is nothing to save, so it returns before touching ArcMap.
        If Len(Trim(cmbSurface.Text)) = 0 Then
            Exit Sub
        End If

        pApp = ETHelperFunctions.m_App

        pIMxDocument = pApp.Document
        pMap = pIMxDocument.FocusMap

        pPointCollection = Nothing

        Try
            Dim pArcPoint As IPoint
            Dim pZAwareEdit As IZAware
            Dim pPtIDField As Integer
            Dim pEditLayers As IEditLayers
            Dim pFeatClass As IFeatureClass
            Dim pGeoDataset As IGeoDataset
            Dim pFeatBuffer As IFeatureBuffer
            Dim pSpatRef As ISpatialReference
            Dim pInvalidArea As IInvalidArea
            Dim sType As String
            Dim sTempType As String
            Dim i As Integer
            Dim pRow As DataGridViewRow

            Dim pID As UID = New UIDClass
            pID.Value = "esriEditor.Editor" 'CLSID 
            pEditor = pApp.FindExtensionByCLSID(pID)

            ' Saving needs an active edit session; if there is none, it returns silently.
            If pEditor.EditState <> esriEditState.esriStateEditing Then
                Exit Sub
            End If

            'Get edit layer
            pEditLayers = CType(pEditor, IEditLayers)
            pFlayer = pEditLayers.CurrentLayer()

            If pFlayer Is Nothing Then
                Exit Sub
            End If

            'Get information from edit layer
            pGeoDataset = CType(pFlayer, IGeoDataset)
            pSpatRef = pGeoDataset.SpatialReference
            pFeatClass = pFlayer.FeatureClass
            ' FindField returns -1 when the layer has no ET_Station field, and then stations are
            ' simply not written.
            pPtIDField = pFeatClass.FindField("ET_Station")
            sTempType = ETCommon.ET_GetShapeType(pFeatClass)

            'Start edit operation
            pFeatureCursor = pFeatClass.Insert(True)
            ' One buffer is reused for every insert, so each point overwrites the previous shape
            ' and station before it is inserted.
            pFeatBuffer = pFeatClass.CreateFeatureBuffer()
            pInvalidArea = New InvalidArea()
            pInvalidArea.Display = pEditor.Display
            ' The flag tells the handler below to abort the operation if any later step throws.
            pEditor.StartOperation()
            bOperationOpen = True

            If sTempType = "Polyline" Then
                'Prepare empty polyline
                pPointCollection = New Polyline
            End If

            'Save profile
            For i = 0 To dgvSurface.Rows.Count - 1
                pRow = dgvSurface.Rows.Item(i)

                'Prepare point
                pArcPoint = New PointClass
                ' Cell values are converted implicitly; the coordinates are those computed from
                ' pPolyline when the grid was filled.
                pArcPoint.PutCoords(pRow.Cells("colX").Value, pRow.Cells("colY").Value)
                pArcPoint.Z = pRow.Cells("colHeight").Value

                'Insert point into profile
                If sTempType = "Polyline" Then
                    'Add point to polyline
                    pPointCollection.AddPoint(pArcPoint)
                Else
                    'Prepare z-aware edit
                    pZAwareEdit = pArcPoint
                    pZAwareEdit.ZAware = True
                    pInvalidArea.Add(pArcPoint.Envelope)

                    'Change the sr of arcPoint to the frame sr
                    pArcPoint.SpatialReference = pMap.SpatialReference
                    ' Coordinates are tagged with the map's spatial reference and then projected
                    ' into the layer's reference before storing.
                    pArcPoint.Project(pSpatRef)

                    'Store data
                    pFeatBuffer.Shape = pArcPoint
                    If pPtIDField <> -1 Then
                        pFeatBuffer.Value(pPtIDField) = pRow.Cells("colStation").Value.ToString
                    End If
                    pFeatureCursor.InsertFeature(pFeatBuffer)
                End If
            Next

            'Save polyline
            If sTempType = "Polyline" Then
                ' The polyline gets its vertices in grid-row order, and only this one feature is
                ' inserted for a polyline layer.
                pPolyline = pPointCollection
                pZAwareEdit = pPolyline
                pZAwareEdit.ZAware = True
                pInvalidArea.Add(pPolyline.Envelope)
                pPolyline.SpatialReference = pMap.SpatialReference
                pPolyline.Project(pSpatRef)
                pFeatBuffer.Shape = pPolyline
                pFeatureCursor.InsertFeature(pFeatBuffer)
            End If

            'End edit operation
            pFeatureCursor.Flush()
            pEditor.StopOperation("Save profile")
            bOperationOpen = False
            pInvalidArea.Invalidate(CShort(esriScreenCache.esriAllScreenCaches))

            ' A point layer is reported as "Points"; other shape types are shown as returned.
            If sTempType = "Point" Then
                sType = "Points"
            Else
                sType = sTempType
            End If

            'Report where the data was saved
            MsgBox("Data saved as " & sType & " to " & pFlayer.Name)

        Catch ex As Exception
            Dim errorStr As String = (ex.Message & ETCommon.ET_GetVerString)
            Dim handlingStr As String = Name & ":exportProfile"
            ETLogs.ET_WriteLogEntry(errorStr, handlingStr, False)
            If bOperationOpen Then
                pEditor.AbortOperation()
            End If
        Finally
            ' Finally also runs after the early exits inside Try, so the cursor is always
            ' released.
            ETCommon.ET_ReleaseObject(pFeatureCursor)
            pIMxDocument = Nothing
            pMap = Nothing
        End Try
    End Sub
End Class
