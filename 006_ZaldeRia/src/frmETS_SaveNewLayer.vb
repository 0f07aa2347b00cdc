''' <summary>
''' Writes the heights of a chosen profile surface to a new feature class, either as one Z-aware
''' point per profile sample or as a single Z-aware polyline, and adds the result to the focus map.
''' Choosing a surface fills the grid with map X/Y positions found by measuring each station along
''' pPolyline, and records the height range in _dZMin and _dZMax. Choosing an output fills outFC,
''' and validateInput enables Save only when both a surface and an output name are present. On Save,
''' saveProfile reads every row back from the grid, so the grid is what gets written.
''' </summary>
Public Class frmETS_SaveNewLayer

    Private _mainForm As frmETS_Profile
    ''' <summary>
    ''' Public so a caller can assign it; cmbSurface_TextChanged measures stations along it, so it
    ''' must be set before a surface is chosen.
    ''' </summary>
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline
    ''' <summary>
    ''' Filled by ET_GetUserFCName; its classReplace flag, location and names drive both the
    ''' optional delete and the creation on Save.
    ''' </summary>
    Private outFC As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Height range of the last loaded profile, passed to ETS_CreateExportFClass; a profile with no
    ''' points leaves the previous values in place.
    ''' </summary>
    Private _dZMin As Double
    Private _dZMax As Double


    ''' <summary>
    ''' Defaults to point output and keeps Save disabled until validateInput finds both inputs
    ''' filled.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)
        Me.InitializeComponent()
        Try
            _mainForm = mainForm
            optPointZ.Checked = True
            btnSave.Enabled = False
        Catch ex As Exception
            Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
            Dim sSource As String = Me.Name & ":New"
            ETLogs.ET_WriteLogEntry(sMsg, sSource, False)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Deletes the existing feature class prior to saving.
            If outFC.classReplace Then
                ' If the existing class can't be deleted, the output name is cleared and the
                ' dialog stays open without saving.
                If ETHelperFunctions.ET_DeleteFC(outFC.locationPath, outFC.baseName, outFC.locationCategory) = False Then
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' saveProfile logs and rethrows on failure, so the lines that set OK and close are
            ' skipped and the dialog remains open.
            saveProfile()
            Me.DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
            Dim sSource As String = Me.Name & ":btnOK_Click"
            ETLogs.ET_WriteLogEntry(sMsg, sSource, False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles both typed text and list selection, so the grid is rebuilt whenever the surface name
    ''' changes.
    ''' </summary>
    Private Sub cmbSurface_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSurface.TextChanged, cmbSurface.SelectedIndexChanged
        Try
            Dim sSurfaceName As String = cmbSurface.Text
            Dim pProfile As ZalsaZo.Profile = _mainForm.cControl.ColProfiles(sSurfaceName)
            ' A single point object reused for every sample: QueryPoint overwrites it on each
            ' pass, so X and Y are copied into the row before the next call.
            Dim aPolyline As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point()
            Dim rowIdx As Integer
            Dim newRow As DataGridViewRow
            Dim idxPrf As Integer
            dgvSurface.Rows.Clear()

            idxPrf = 0
            For Each profLine As ZalsaZo.profPoint In pProfile.pointList
                ' With asRatio False the station is a distance along pPolyline; for example
                ' station 250 on a 1000-unit line gives the point a quarter of the way along, and
                ' esriNoExtension keeps stations past the ends on the endpoints.
                pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, profLine.Station, False, aPolyline)
                ' create row and set values
                rowIdx = dgvSurface.Rows.Add()
                newRow = dgvSurface.Rows.Item(rowIdx)
                newRow.Cells("colX").Value = aPolyline.X
                newRow.Cells("colY").Value = aPolyline.Y
                newRow.Cells("colStation").Value = profLine.Station
                newRow.Cells("colHeight").Value = profLine.Height
                ' The first sample seeds both bounds; heights 12, 8, 15 leave min 8 and max 15.
                If idxPrf = 0 Then
                    _dZMin = profLine.Height
                    _dZMax = profLine.Height
                Else
                    If profLine.Height < _dZMin Then _dZMin = profLine.Height
                    If profLine.Height > _dZMax Then _dZMax = profLine.Height
                End If
                idxPrf += 1
            Next
            validateInput()
        Catch ex As Exception
            Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
            Dim sSource As String = Me.Name & ":cmbSurface_TextChanged"
            ETLogs.ET_WriteLogEntry(sMsg, sSource, False)
        End Try
    End Sub

    Private Sub saveProfile()
        ' A blank surface name writes nothing and returns without error, so the caller still
        ' closes with OK.
        If Len(Trim(Me.cmbSurface.Text)) = 0 Then Exit Sub
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = ETHelperFunctions.m_App
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMapSR As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pPointColl As ESRI.ArcGIS.Geometry.IPointCollection
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pMapSR = pMap.SpatialReference
        pPointColl = Nothing
        Dim pFeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
        Try
            Dim sFeatureType As String
            If Me.optPointZ.Checked Then
                sFeatureType = "Point"
            Else
                sFeatureType = "Polyline"
            End If

            Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
            pOutFC = ETSProfiles.ETS_CreateExportFClass(outFC.fullName, sFeatureType, _dZMin, _dZMax)
            Dim stationFldIdx As Integer
            ' FindField returns -1 when the class has no such field, and the station value is then
            ' simply not written.
            stationFldIdx = pOutFC.FindField("ET_Station")
            ' creates a buffer for the shape
            Dim pFeatBuff As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
            ' Buffered insert cursor: features are held until the Flush call below.
            pFeatCur = pOutFC.Insert(True)
            pFeatBuff = pOutFC.CreateFeatureBuffer()

            If sFeatureType = "Polyline" Then
                pPointColl = New ESRI.ArcGIS.Geometry.Polyline
            End If
            ' creates a temporary polyline from all the values inside the grid

            Dim gridRow As DataGridViewRow
            Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
            Dim pZAwarePoint As ESRI.ArcGIS.Geometry.IZAware
            Dim pMapPolyline As ESRI.ArcGIS.Geometry.IPolyline
            Dim pZAwarePolyline As ESRI.ArcGIS.Geometry.IZAware

            For rowIdx As Integer = 0 To Me.dgvSurface.Rows.Count - 1
                gridRow = dgvSurface.Rows.Item(rowIdx)
                pPoint = New ESRI.ArcGIS.Geometry.Point
                ' Coordinates and heights come back from the grid cells, so rows are written in
                ' grid order, which is profile order.
                pPoint.PutCoords(CDbl(gridRow.Cells("colX").Value), CDbl(gridRow.Cells("colY").Value))
                pPoint.Z = CDbl(gridRow.Cells("colHeight").Value)
                If sFeatureType = "Polyline" Then
                    pPointColl.AddPoint(pPoint)
                Else
                    ' sets 3D
                    pZAwarePoint = TryCast(pPoint, ESRI.ArcGIS.Geometry.IZAware)
                    pZAwarePoint.ZAware = True
                    pPoint.SpatialReference = pMap.SpatialReference
                    ' The point is given the map's spatial reference first so Project has a source
                    ' reference to work from.
                    pPoint.Project(pMapSR)
                    pFeatBuff.Shape = pPoint
                    If stationFldIdx <> -1 Then
                        pFeatBuff.Value(stationFldIdx) = gridRow.Cells("colStation").Value.ToString()
                    End If
                    ' One feature per grid row; the same buffer is reused, its shape and station
                    ' overwritten each time.
                    pFeatCur.InsertFeature(pFeatBuff)
                End If
            Next

            ' The whole profile becomes a single polyline feature, and no station value is set on
            ' it.
            If sFeatureType = "Polyline" Then
                pMapPolyline = TryCast(pPointColl, ESRI.ArcGIS.Geometry.IPolyline)
                pZAwarePolyline = TryCast(pMapPolyline, ESRI.ArcGIS.Geometry.IZAware)
                pZAwarePolyline.ZAware = True

                pFeatBuff.Shape = pMapPolyline
                pFeatCur.InsertFeature(pFeatBuff)

            End If
            pFeatCur.Flush()

            Dim sFCType As String
            If sFeatureType = "Point" Then
                sFCType = "Points"
            Else
                sFCType = sFeatureType
            End If

            ' Adds the feature class as a layer to the ArcMap
            ETLayers.ET_AddLayerToMap(pOutFC, pMap)

            MsgBox("Data saved as " & sFCType & " to " & outFC.baseName)
        Catch ex As Exception
            Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
            Dim sSource As String = Me.Name & ":saveProfile"
            ETLogs.ET_WriteLogEntry(sMsg, sSource, False)
            ' Rethrown after logging so btnOK_Click also sees the failure and does not close the
            ' dialog.
            Throw
        Finally
            ' The cursor is released in Finally so it is freed on failure as well as success.
            ETCommon.ET_ReleaseObject(pFeatCur)
            pMxDoc = Nothing
            pMap = Nothing
            pMapSR = Nothing
        End Try
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Try
            ' A cancelled or failed pick clears the text, which makes validateInput disable Save.
            If ETHelperFunctions.ET_GetUserFCName("Output feature class", outFC, Me) Then
                Me.txtResult.Text = outFC.fullName
            Else
                Me.txtResult.Text = String.Empty
            End If
            validateInput()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Save starts disabled and is re-enabled only when neither the surface text nor the output
    ''' text is empty.
    ''' </summary>
    Private Sub validateInput()
        Try
            Me.btnSave.Enabled = False
            If Me.cmbSurface.Text = String.Empty Then Exit Sub
            If Me.txtResult.Text = String.Empty Then Exit Sub
            Me.btnSave.Enabled = True
        Catch ex As Exception
            Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
            Dim sSource As String = Me.Name & ":validateInput"
            ETLogs.ET_WriteLogEntry(sMsg, sSource, False)
        End Try
    End Sub
End Class
