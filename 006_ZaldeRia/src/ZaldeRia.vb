' Two ArcMap add-in tools that run terrain operations against the layer named by
' sVisibilitySurface. ETS_PointWatershed reacts to one click on a D8 flow direction raster. It
' passes the clicked map coordinates to ETS_RunFunction as a PointWatershed command and adds the
' resulting temporary IMAGINE raster to the focus map. ETS_PolygonOnSurface collects vertices in a
' NewPolygonFeedback: OnMouseMove supplies the point, snapped while editing, that each OnMouseDown
' adds, and OnDoubleClick closes the shape. The polygon's boundary is profiled against the
' surface, and the result is either inserted into the current edit layer or drawn as a graphic,
' depending on flags kept current by editor events.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports stdole
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Editor
Imports System.Threading.Thread


''' <summary>
''' Single-click tool that builds a point watershed from the clicked location on a flow direction
''' raster.
''' </summary>
Public Class ETS_PointWatershed
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool
    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap

    Private m_pActiveView As IActiveView
    ''' <summary>
    ''' Recomputed on every OnUpdate and pushed to Me.Enabled there.
    ''' </summary>
    Private m_bEnabled As Boolean = True

    Public Sub New()
        Try
            ' Stores the application in m_App, which OnUpdate and OnMouseDown read back into pApp
            ' on every call.
            m_App = My.ArcMap.Application
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnUpdate()

        Try
            ' Starts from disabled, but Me.Enabled is only set at the end, so an exception
            ' part-way through leaves the tool's previous enabled state in place.
            m_bEnabled = False

            pApp = m_App
            pMxDoc = pApp.Document
            m_pActiveView = pMxDoc.ActiveView

            'Check whether focus is a Map
            If TypeOf m_pActiveView Is IMap Then
                If sVisibilitySurface <> String.Empty Then
                    ' ET_SurfaceLayerType returns a type tag for the surface; any tag except
                    ' "None" enables the tool, although OnMouseDown only acts on "RASTER".
                    Dim sSurfaceType As String = ET_SurfaceLayerType(sVisibilitySurface)
                    If sSurfaceType = "None" Then
                        m_bEnabled = False
                    Else
                        m_bEnabled = True
                    End If
                Else
                    m_bEnabled = False
                End If
            Else
                m_bEnabled = False
            End If
            Me.Enabled = m_bEnabled

        Catch ex As Exception
            MsgBox(ex.Message & "PointWatershed Update")
        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)

        Dim pActiveView As IActiveView
        Dim pEnv As IEnvelope
        Dim pRasterDs As IRasterDataset2
        Dim pUnits As String
        Dim pObjectCursor As IRowCursor
        Dim inPourPointFeaturesPath As String
        Dim pPointFeature As IFeature
        Dim pRow As IRow
        Dim OBJECTID As Double
        Dim sInputDirRaster As String
        Dim idx As Integer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatial As ISpatialReference
        Dim pActivePoint As IPoint
        Dim pActivePointMap As IPoint
        Dim sProjString As String
        Dim pTempRDS As IRasterDataset2
        Dim sInputFlowLyr As String
        sInputFlowLyr = String.Empty
        pTempRDS = Nothing
        Dim boresCrvLayer As String
        Dim pFeatureLayerOut As IFeatureLayer
        Dim pInFeatureClassOut As IFeatureClass
        Dim pRProps As IRasterProps
        Dim pRstBnds As IRasterBandCollection
        Dim pRstBnd As IRasterBand
        Dim pColorMap As IRasterColormap

        Dim sModel As String 'Model command and filenames to run.
        Dim OutCommand As String
        Dim point As String
        Dim OutFileTEMP As String
        Dim OutPathTEMP As String
        Dim OutFileT As String
        Dim OutPathT As String
        Dim x_coordinate As String
        Dim y_coordinate As String
        Dim bRes As Boolean
        Dim RasterType As String
        Dim boolValid As Boolean
        Dim sFile As String
        Dim sPath As String
        Dim sFileType As String
        Dim pRGBColor As IRgbColor
        Dim sInputQuoted As String
        Dim OutCommandQuoted As String
        Dim sCommand As String
        Dim sValidName As String

        Try
            ' Each guard below exits quietly, except for a non-D8 raster, which is reported by its
            ' CompleteName.
            If sVisibilitySurface = String.Empty Then Exit Sub

            RasterType = ET_SurfaceLayerType(sVisibilitySurface)
            If RasterType = "RASTER" Then
                Dim pRLayer As IRasterLayer
                pRLayer = ET_GetRasterLayer(sVisibilitySurface)

                If pRLayer Is Nothing Then Exit Sub

                pEnv = pRLayer.AreaOfInterest
                pGeoDataset = pRLayer
                pSpatial = pGeoDataset.SpatialReference
                pRasterDs = ETG_RasterDatasetFromLayer(pRLayer)

                If pRasterDs Is Nothing Then Exit Sub

                If Not (ETG_IsFlowDirD8(pRasterDs)) Then
                    sFileType = pRasterDs.CompleteName
                    MsgBox(sFileType & " is not a valid Flow Direction (D8) raster.")
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            sFileType = pRasterDs.Format
            ' Rasters in the FGDBR or PGDBR formats are replaced by the dataset ETG_GetTempRDS
            ' returns, and that dataset's CompleteName becomes the command input; other formats
            ' pass their own CompleteName.
            If sFileType = "FGDBR" Or sFileType = "PGDBR" Then
                pTempRDS = ETG_GetTempRDS(pRasterDs, "Flow Trace")
                sInputFlowLyr = pTempRDS.CompleteName
            Else
                sInputFlowLyr = pRasterDs.CompleteName
            End If

            pApp = m_App
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap
            pActiveView = pMap
            ' Converts the mouse pixel position to map coordinates in the focus map's spatial
            ' reference.
            pActivePoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            pActivePoint.SpatialReference = pMap.SpatialReference
            pActivePointMap = New PointClass
            pActivePointMap.PutCoords(pActivePoint.X, pActivePoint.Y)
            pActivePointMap.SpatialReference = pMap.SpatialReference

            'Check to see if we are within bounds of extent of surface
            If pActivePointMap.X <= pEnv.XMin Or pActivePointMap.X >= pEnv.XMax Then Exit Sub
            ' Comparisons are strict, so a click exactly on the envelope edge also exits; with
            ' XMin 1000, a click at X 1000 is ignored. The map point is compared with the layer's
            ' AreaOfInterest without any projection.
            If pActivePointMap.Y <= pEnv.YMin Or pActivePointMap.Y >= pEnv.YMax Then Exit Sub

            Dim pMouseCursor As IMouseCursor = New MouseCursor()

            pMouseCursor.SetCursor(2)
            ET_WriteLogEntry("Start", "Create Point Watershed", True)

            pUnits = String.Empty


            ' The output goes into the temp folder, under a name that ETG_GetHydroRasterName
            ' generates for the IMAGINE Image format.
            OutPathTEMP = ET_GetTempPath()
            OutFileTEMP = ETG_GetHydroRasterName("IMAGINE Image", "")
            OutCommand = OutPathTEMP & "\" & OutFileTEMP
            Dim pRasterDSOut As IRasterDataset
            pRasterDSOut = Nothing

            sModel = "PointWatershed"
            ' Quoting keeps paths that contain spaces as single command arguments.
            sInputQuoted = """" & sInputFlowLyr & """"
            OutCommandQuoted = """" & OutCommand & """"
            x_coordinate = """" & CStr(arg.X) & """"
            y_coordinate = """" & CStr(arg.Y) & """"

            ' Produces, for example, PointWatershed "input" "temp\name" 1234.5 678.25.
            ' InvariantCulture keeps the decimal point a period even under cultures that write
            ' 1234,5.
            sCommand = sModel & " " & sInputQuoted & " " & OutCommandQuoted & " " & pActivePoint.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & pActivePoint.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)


            ' ETS_RunFunction reports success as a Boolean; on False, only an error entry is
            ' logged.
            bRes = ETS_RunFunction(sCommand)
            If bRes Then
                sPath = String.Empty
                sFile = String.Empty
                sFileType = String.Empty
                boolValid = False
                ' ETG_IsValidRasterName splits OutCommand into sPath, sFile and sFileType through
                ' its ByRef arguments and sets boolValid; the raster is opened only when boolValid
                ' comes back True.
                sValidName = ETG_IsValidRasterName(OutCommand, sPath, sFile, sFileType, boolValid, True)
                If boolValid Then
                    ' The opened output is added to the focus map under the generated file name.
                    pRasterDSOut = ETG_OpenRasterDataset(sPath, sFile, sFileType)
                    'Add Raster to ArcMap
                    Call ETG_AddRasterLayerToMap(OutFileTEMP, pRasterDSOut, pMap)
                    Call ET_WriteLogEntry("Success:", "Create Point Watershed", True)
                    Call ET_WriteLogEntry("--------------------------------------------", "", False)
                    Exit Sub
                Else
                    Call ET_WriteLogEntry("Error:", "Create Point Watershed", True)
                    Call ET_WriteLogEntry("--------------------------------------------", "", False)
                    Exit Sub
                End If
            Else
                Call ET_WriteLogEntry("Error:", "Create Point Watershed", True)
                Call ET_WriteLogEntry("--------------------------------------------", "", False)
                Exit Sub
            End If

        Catch ex As Exception
            ' Exceptions are written to the log together with the version string; no message box
            ' is shown.
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "PointWatershed", False)
            Exit Sub
        Finally
            ' Releases the shared fields; OnUpdate and the next click get new references from
            ' pApp.Document.
            Call ET_ReleaseObject(pMxDoc)
            Call ET_ReleaseObject(pMap)
        End Try

    End Sub

End Class

''' <summary>
''' Tool that digitizes a polygon and replaces it with a polygon built from its surface profile.
''' </summary>
Public Class ETS_PolygonOnSurface
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool
    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap

    Private m_bEnabled As Boolean
    Private m_bEditEnabled As Boolean
    Private m_bEditing As Boolean

    Private m_pActiveView As IActiveView
    ''' <summary>
    ''' m_pEditor and m_editorEvent refer to the same editor, taken when the tool is constructed;
    ''' the event interface drives the editing flags below.
    ''' </summary>
    Private m_pEditor As IEditor = My.ArcMap.Editor
    Private m_pDispTrans As IDisplayTransformation
    ''' <summary>
    ''' Nothing between polygons; the first click creates it and OnDoubleClick clears it.
    ''' </summary>
    Private m_pNewPolygonFeedback As INewPolygonFeedback
    Private m_pScreenDisplay As IScreenDisplay
    ''' <summary>
    ''' Last mouse position in map coordinates, snapped while editing; OnMouseDown adds this point
    ''' rather than reading its own arguments.
    ''' </summary>
    Private m_pActivePoint As IPoint
    ''' <summary>
    ''' True once a snap marker may have been drawn that the next move has to erase.
    ''' </summary>
    Private m_hasMouseMoved As Boolean
    Private m_pSnapEnv As ISnapEnvironment

    Private WithEvents m_editorEvent As IEditEvents_Event = My.ArcMap.Editor


    ''' <summary>
    ''' Me.Enabled is set outside the Try, so after an exception it takes whatever m_bEnabled last
    ''' held, which starts as False.
    ''' </summary>
    Protected Overrides Sub OnUpdate()
        Try
            pApp = m_App
            pMxDoc = pApp.Document
            m_pActiveView = pMxDoc.ActiveView

            'Check whether focus is a Map
            If TypeOf m_pActiveView Is IMap Then
                If sVisibilitySurface <> String.Empty Then
                    If ET_SurfaceLayerType(sVisibilitySurface) = "None" Then
                        m_bEnabled = False
                    Else
                        m_bEnabled = True
                    End If
                Else
                    m_bEnabled = False
                End If
            Else
                m_bEnabled = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Enabled = m_bEnabled
    End Sub

    ''' <summary>
    ''' Caches the display transformation, the screen display and the editor as ISnapEnvironment,
    ''' all of which OnMouseMove and OnMouseDown use afterwards.
    ''' </summary>
    Protected Overrides Sub OnActivate()
        Try
            pApp = m_App
            pMxDoc = pApp.Document
            m_pActiveView = pMxDoc.FocusMap
            m_pDispTrans = m_pActiveView.ScreenDisplay.DisplayTransformation
            m_pScreenDisplay = m_pActiveView.ScreenDisplay
            m_pSnapEnv = m_pEditor

        Catch ex As Exception
            MsgBox("Error in ETS_ProfileGraphic_OnClick Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.KeyEventArgs)
        MyBase.OnKeyDown(arg)
        Dim sampleDistance As Double = My.Settings.SampleDistance
        Dim mysampleDistance As Double

        Try
            ' Pressing S opens the sample distance dialog. Non-numeric text makes CDbl throw,
            ' which is caught and shown, and the setting changes only when the entered value
            ' differs from the stored one.
            If arg.KeyCode = Keys.S Then
                Dim dlg As New frmETS_SampleDistance
                dlg.labProfile.Visible = False
                dlg.labLength.Text = "0"
                dlg.labLength.Visible = False
                dlg.txtValue.Text = My.Settings.SampleDistance.ToString
                If dlg.ShowDialog = DialogResult.OK Then
                    mysampleDistance = CDbl(dlg.txtValue.Text)
                    If mysampleDistance <> My.Settings.SampleDistance Then
                        My.Settings.SampleDistance = mysampleDistance
                    Else
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in ETS_PolylineOnSurface_OnKeyDown Error:" & ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Try

            'Get the first point to start the line
            If m_pNewPolygonFeedback Is Nothing Then
                m_pNewPolygonFeedback = New NewPolygonFeedback
                m_pNewPolygonFeedback.Display = m_pScreenDisplay
                ' The first click starts the polygon at the current point; each later click adds a
                ' vertex.
                m_pNewPolygonFeedback.Start(m_pActivePoint)
                'add to vertex to the polyline feedback
            Else
                m_pNewPolygonFeedback.AddPoint(m_pActivePoint)
            End If

        Catch ex As Exception
            MsgBox("Error in ETS_PolygonOnSurface Error:" & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETS_PolygonOnSurface_OnMouseDown", False)
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)

        Try

            'set m_activePoint to the current point

            'Check state
            Dim editstate As Boolean
            If (m_pEditor.EditState = esriEditState.esriStateEditing) Then
                editstate = True
            Else
                editstate = False
            End If

            'erase last vertex if new point
            If editstate = True AndAlso m_hasMouseMoved AndAlso Not (m_pActivePoint Is Nothing) Then
                ' Inverting the agent again at the previous point erases the marker drawn there on
                ' the last move, so only one snap marker stays visible.
                m_pEditor.InvertAgent(m_pActivePoint, 0)
            End If
            'set hasMouseMoved to true
            m_hasMouseMoved = True

            ' SnapPoint moves m_pActivePoint onto the snap location in place, and the marker is
            ' then drawn at that snapped position.
            m_pActivePoint = m_pDispTrans.ToMapPoint(arg.X, arg.Y)
            If editstate = True Then
                m_pSnapEnv.SnapPoint(m_pActivePoint)
                m_pEditor.InvertAgent(m_pActivePoint, 0)
            End If

            ' Moves the rubber-band edge of the open polygon to follow the cursor.
            If Not (m_pNewPolygonFeedback Is Nothing) Then
                'Move the point
                m_pNewPolygonFeedback.MoveTo(m_pActivePoint)
            End If

        Catch ex As Exception
            MsgBox("Error in ETS_PolylineOnSurface Error:" & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETS_PolylineOnSurface_OnMouseMove", False)
        End Try

    End Sub

    Protected Overrides Sub OnDoubleClick()

        pApp = m_App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim pGeoDataset As IGeoDataset
        Dim pFeatureLayer As IFeatureLayer
        Dim pUID As New UID
        Dim pInvalidArea As IInvalidArea
        Dim pSpatialReference As ISpatialReference
        Dim pProfile As ZalsaZo.Profile
        Dim bOperationStarted As Boolean = False
        'Get a pointer to the view we want to project on (e.g. a map so that the polygon is in another projection)

        Try
            If sVisibilitySurface = String.Empty Then Exit Sub

            Dim pad As ILayer
            Dim surfaceType As String = ET_SurfaceLayerType(sVisibilitySurface)
            ' The surface type only decides which kind of layer supplies the surface spatial
            ' reference; any other type ends the gesture.
            If surfaceType = "RASTER" Then
                pad = ET_GetRasterLayer(sVisibilitySurface)
                If pad Is Nothing Then Exit Sub
                pGeoDataset = pad
                pSpatialReference = pGeoDataset.SpatialReference
            ElseIf surfaceType = "TIN" Then
                pad = ET_GetTinLayer(sVisibilitySurface)

                If pad Is Nothing Then Exit Sub
                pGeoDataset = pad
                pSpatialReference = pGeoDataset.SpatialReference
            ElseIf surfaceType = "ETTIN" Then
                pFeatureLayer = ET_getLayer(sVisibilitySurface)
                If pFeatureLayer Is Nothing Then Exit Sub
                pGeoDataset = pFeatureLayer
                pSpatialReference = pGeoDataset.SpatialReference
            Else
                Exit Sub
            End If

            m_pActiveView = pMap

            ' Stop ends the feedback and returns the digitized polygon in map coordinates.
            Dim pGeom As IGeometry = m_pNewPolygonFeedback.Stop
            Dim pPoly As IPolygon
            Dim pPolyline As IPolyline
            If Not (pGeom Is Nothing) Then
                pPoly = pGeom
                ' The polygon is tagged with the map's reference and then projected into the
                ' surface's, so the profile is taken in surface coordinates.
                pPoly.SpatialReference = pMap.SpatialReference
                pPoly.Project(pSpatialReference)
                Dim pTopo2 As ITopologicalOperator2 = pPoly

                ' The profile follows the polygon's outline, so its boundary polyline is what goes
                ' to ETS_GzalsaZo.
                pPolyline = pTopo2.Boundary
                Dim pMouseCursor As IMouseCursor = New MouseCursor()
                pMouseCursor.SetCursor(2)
                pProfile = ETS_GzalsaZo(sVisibilitySurface, pPolyline)
            Else
                Exit Sub
            End If

            Dim pProfilePoly As IPolygon

            ' The profile polygon is built in surface coordinates and projected back to the map
            ' for display.
            pProfilePoly = ETS_ProfileAsPolygon(pProfile, pPolyline)
            pProfilePoly.SpatialReference = pSpatialReference
            pProfilePoly.Project(pMap.SpatialReference)

            ' m_bEditEnabled, set by the editor events below, selects between storing a feature
            ' and drawing a graphic.
            If m_bEditEnabled Then
                Dim m_pEditLayers As IEditLayers
                m_pEditLayers = m_pEditor
                pFeatureLayer = m_pEditLayers.CurrentLayer
                Dim pFeatureClass As IFeatureClass
                pFeatureClass = pFeatureLayer.FeatureClass
                pGeoDataset = pFeatureClass
                pSpatialReference = pGeoDataset.SpatialReference
                ' The polygon is projected again, into the edit layer feature class's spatial
                ' reference, before it is stored.
                pProfilePoly.Project(pSpatialReference)
                pInvalidArea = New InvalidArea
                pInvalidArea.Display = m_pEditor.Display
                pInvalidArea.Add(pProfilePoly)
                ' bOperationStarted records that an edit operation is open so that the Catch block
                ' can abort it.
                m_pEditor.StartOperation()
                bOperationStarted = True
                Dim pInsertCursor As IFeatureCursor
                ' A buffered insert cursor holds writes until Flush, so Flush has to run before
                ' the operation is stopped.
                pInsertCursor = pFeatureClass.Insert(True)
                Dim pFeatureBuf As IFeatureBuffer
                pFeatureBuf = pFeatureClass.CreateFeatureBuffer
                pFeatureBuf.Shape = pProfilePoly
                pInsertCursor.InsertFeature(pFeatureBuf)
                pInsertCursor.Flush()
                ET_ReleaseObject(pInsertCursor)
                m_pEditor.StopOperation("Digitize Polyline Interpolate Z from surface.")
                bOperationStarted = False
                pInvalidArea.Invalidate(esriScreenCache.esriAllScreenCaches)
            Else
                pInvalidArea = New InvalidArea
                pInvalidArea.Display = m_pActiveView.ScreenDisplay
                pInvalidArea.Add(pProfilePoly)
                ' Without editing, the result is drawn as a graphic named ETSGraphicZ and the area
                ' is refreshed.
                Call ETS_DrawPolygonGraphic(pProfilePoly, "ETSGraphicZ")
                pInvalidArea.Invalidate(esriScreenCache.esriAllScreenCaches)
            End If


        Catch ex As Exception
            MsgBox("Error in ETS_PolygonOnSurface Error:" & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETS_PolygonOnSurface_OnDblClick", False)
            ' Aborting undoes a partly completed insert inside the open edit operation.
            If bOperationStarted Then m_pEditor.AbortOperation()
        Finally
            ' Clearing the feedback makes the next click start a new polygon, also after an early
            ' exit or an error.
            m_pNewPolygonFeedback = Nothing
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Sub


    Private Sub OnCurrentLayerChanged() Handles m_editorEvent.OnCurrentLayerChanged
        Try
            ' Recomputed whenever the target layer changes; if the check throws, the previous
            ' value is kept.
            m_bEditEnabled = ETS_IsSuitableAll("pgz")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub OnStartEditing() Handles m_editorEvent.OnStartEditing
        'Set that we are editing now we just started
        Try
            ' m_bEditing is set before the check, so it stays True even if ETS_IsSuitableAll
            ' throws.
            m_bEditing = True
            m_bEditEnabled = ETS_IsSuitableAll("pgz")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnStopEditing(ByVal save As Boolean) Handles m_editorEvent.OnStopEditing
        Try
            m_bEditing = False
            ' Once editing stops, double-clicks fall back to drawing graphics.
            m_bEditEnabled = False
        Catch ex As Exception

        End Try
    End Sub

End Class
