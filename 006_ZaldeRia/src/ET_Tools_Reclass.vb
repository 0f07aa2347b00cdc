' Three ArcMap add-in tools that all work on the surface named in
' ETSDeclarations.sVisibilitySurface, and each one decides in OnUpdate whether it is enabled.
' ETS_DrawVisTarget turns a click into a visibility target stored in ETSDeclarations and marks it
' on the map. If an observer point is already set, it also shows a "Visibility" profile along the
' line from the observer to the target. ETS_FlowTrace checks that the surface is a D8 flow
' direction raster, then runs an external FlowTrace command at the clicked map coordinates and
' adds the resulting temporary raster to the map. ETS_PointOnSurface samples the surface elevation
' at the click and then does one of two things: during an edit session on a suitable layer it
' inserts a Z-aware point, and otherwise it draws an elevation label. Every tool fetches the
' document and map again on each call and releases them in Finally blocks.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry


''' <summary>
''' Target-placing tool: the clicked point is kept in the shared ETSDeclarations.pVisibilityTarget,
''' so the profile code and other tools see the latest target.
''' </summary>
Public Class ETS_DrawVisTarget
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool

    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    ''' <summary>
    ''' Holds the enable state computed by the last OnUpdate before it is copied to Enabled.
    ''' </summary>
    Private m_bEnabled As Boolean = True
    Private m_pActiveView As IActiveView

    Public Sub New()
        Try
            ' Stores the application in the shared ETHelperFunctions.m_App, which OnUpdate,
            ' OnClick and OnMouseDown all cast back to IApplication; the tool starts disabled
            ' until the first OnUpdate runs.
            ETHelperFunctions.m_App = CType(My.ArcMap.Application, IMxApplication)
            Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the tool only if all of these hold: the active view is a map (not a page layout), a
    ''' surface name is set, that surface resolves to a layer type other than "None", and no chart
    ''' form is showing a non-visibility display.
    ''' </summary>
    Protected Overrides Sub OnUpdate()
        Try
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            m_pActiveView = pMxDoc.ActiveView
            If TypeOf m_pActiveView Is IMap Then
                If ETSDeclarations.sVisibilitySurface <> String.Empty Then
                    If ETLayers.ET_SurfaceLayerType(ETSDeclarations.sVisibilitySurface) = "None" Then
                        m_bEnabled = False
                    ElseIf ETSDeclarations.chartForm Is Nothing Then
                        m_bEnabled = True
                    ElseIf ETSDeclarations.chartForm.IsDisposed Then
                        m_bEnabled = True
                    ElseIf ETSDeclarations.chartForm.DisplayType = "Visibility" Then
                        m_bEnabled = True
                    Else
                        m_bEnabled = False
                    End If
                Else
                    m_bEnabled = False
                End If
            Else
                m_bEnabled = False
            End If
            Enabled = m_bEnabled
        Catch ex As Exception
            ' The tag appended to the message tells which tool's update failed, since all three
            ' tools report errors the same way.
            MsgBox(ex.Message + "vis update")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the focus map's view and releases the document. The line after the Try block then
    ''' sets CurrentTool to Nothing, so this step runs even when the lookup fails.
    ''' </summary>
    Protected Sub OnClick()
        Try
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            m_pActiveView = CType(pMxDoc.FocusMap, IActiveView)
        Catch ex As Exception
            MsgBox("Error in ETS_DrawVisTarget_OnClick Error:" + ex.Message)
        Finally
            ETCommon.ET_ReleaseObject(pMxDoc)
        End Try

        My.ArcMap.Application.CurrentTool = Nothing
    End Sub

    ''' <summary>
    ''' Each click replaces the stored target and redraws its marker; a profile follows only when an
    ''' observer point already exists.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Try
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            m_pActiveView = CType(pMap, IActiveView)
            Dim pSpatRef As ISpatialReference
            ' Converts the click's pixel coordinates to map units through the focus map's display
            ' transformation.
            Dim pPoint As IPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            Dim dZ As Double = ETSProfiles.ETS_GetPointZValue(ETSDeclarations.sVisibilitySurface, pPoint)
            ' Clears graphics under the "ETVisibilityTarget" tag, the same tag the new marker is
            ' drawn with below, so repeated clicks do not stack markers.
            ETSGraphics.ETS_DeleteGraphicElements("ETVisibilityTarget", True, False)
            ' A second conversion gives the shared target its own point object. It is then stamped
            ' with the map's spatial reference, so the profile line below takes the same
            ' reference.
            ETSDeclarations.pVisibilityTarget = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            ETSDeclarations.pVisibilityTarget.SpatialReference = pMap.SpatialReference
            ETSGraphics.ETS_DrawVisibilitySymbol(ETSDeclarations.pVisibilityTarget, "ETVisibilityTarget")
            If ETSDeclarations.pVisibilityObserver IsNot Nothing Then
                Dim pPolyline As IPolyline = New PolylineClass()
                pPolyline.FromPoint = ETSDeclarations.pVisibilityObserver
                pPolyline.ToPoint = ETSDeclarations.pVisibilityTarget
                pSpatRef = pMap.SpatialReference
                pPolyline.SpatialReference = pSpatRef
                ' A zero-length line is skipped. For example, a target clicked on exactly the
                ' observer's coordinates gives Length 0, and no profile is requested.
                If pPolyline IsNot Nothing AndAlso pPolyline.Length > 0 Then
                    ETSProfiles.ETS_DisplayProfile(pPolyline, "Visibility")
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in ETS_DrawVisTarget_OnMouseDown Error:" + ex.Message)
        Finally
            ' Both references are released after every click; the next event fetches them again
            ' from m_App.
            ETCommon.ET_ReleaseObject(pMxDoc)
            ETCommon.ET_ReleaseObject(pMap)
        End Try
    End Sub
End Class

''' <summary>
''' Runs a flow trace from the clicked location over a D8 flow direction raster and adds the traced
''' output raster to the focus map.
''' </summary>
Public Class ETS_FlowTrace
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool

    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    Private m_pActiveView As IActiveView
    Private m_bEnabled As Boolean = True

    Public Sub New()
        Try
            ETHelperFunctions.m_App = CType(My.ArcMap.Application, IMxApplication)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The flag starts at False on every pass, so any path that does not reach a True assignment
    ''' leaves the tool disabled. Any surface type other than "None" enables it, but OnMouseDown
    ''' goes further only for "RASTER" surfaces.
    ''' </summary>
    Protected Overrides Sub OnUpdate()
        Try
            m_bEnabled = False
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            m_pActiveView = pMxDoc.ActiveView
            If TypeOf m_pActiveView Is IMap Then
                If ETSDeclarations.sVisibilitySurface <> String.Empty Then
                    If ETLayers.ET_SurfaceLayerType(ETSDeclarations.sVisibilitySurface) = "None" Then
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
            Enabled = m_bEnabled
        Catch ex As Exception
            MsgBox(ex.Message + "FlowTrace Update")
        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Dim pEnvelope As IEnvelope
        Dim pRDS As IRasterDataset2
        Dim pActiveView As IActiveView
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference
        Dim pPoint As IPoint
        Dim pTempRDS As IRasterDataset2
        Dim sFileName As String
        Dim sInputRaster As String = String.Empty
        pTempRDS = Nothing
        Try
            Dim sSurfaceType As String
            Dim bResult As Boolean
            Dim sFormat As String
            Dim pMouseCursor As IMouseCursor
            Dim pMapPoint As IPoint
            Dim pOutRDS As IRasterDataset2
            Dim sFunction, sInput, sOutput, sOutputQuoted, sOutputRaster, sCommand, sTempPath, sOutName, sX, sY As String
            Dim pRasterLayer As IRasterLayer
            Dim bValid As Boolean
            Dim sPath, sType, sName, sValid As String

            ' With no surface chosen, or with a non-raster, missing or non-D8 surface, the click
            ' returns without doing anything. Only the D8 check shows a message.
            If ETSDeclarations.sVisibilitySurface = String.Empty Then
                Return
            End If
            sSurfaceType = ETLayers.ET_SurfaceLayerType(ETSDeclarations.sVisibilitySurface)
            If sSurfaceType = "RASTER" Then
                pRasterLayer = ETLayers.ET_GetRasterLayer(ETSDeclarations.sVisibilitySurface)
                If pRasterLayer Is Nothing Then
                    Return
                End If
                sFileName = pRasterLayer.FilePath
                ' The layer's area of interest is kept so that clicks outside the raster can be
                ' rejected before any work starts.
                pEnvelope = pRasterLayer.AreaOfInterest
                pGeoDataset = CType(pRasterLayer, IGeoDataset)
                pSpatRef = pGeoDataset.SpatialReference
                pRDS = ETG_ReadWriteRasters.ETG_RasterDatasetFromLayer(pRasterLayer)
                If pRDS Is Nothing Then
                    Return
                End If
                ' The message uses the dataset's CompleteName, which replaces the layer file path
                ' read earlier.
                If Not ETG_SupportFunctions.ETG_IsFlowDirD8(pRDS) Then
                    sFileName = pRDS.CompleteName
                    MsgBox(sFileName + " is not a valid Flow Direction (D8) raster.")
                    Return
                End If
            Else
                Return
            End If

            sFormat = pRDS.Format
            ' For the "FGDBR" and "PGDBR" formats, the command input is a temporary dataset made
            ' by ETG_GetTempRDS. Other formats pass the source dataset's CompleteName directly.
            If sFormat = "FGDBR" Or sFormat = "PGDBR" Then
                pTempRDS = ETG_ReadWriteRasters.ETG_GetTempRDS(pRDS, "Flow Trace")
                sInputRaster = pTempRDS.CompleteName
            Else
                sInputRaster = pRDS.CompleteName
            End If

            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            pActiveView = CType(pMap, IActiveView)
            pMapPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            pMapPoint.SpatialReference = pMap.SpatialReference
            pPoint = New PointClass()
            pPoint.PutCoords(pMapPoint.X, pMapPoint.Y)
            pPoint.SpatialReference = pMap.SpatialReference
            ' The bounds test is strict, so a click on the edge counts as outside. For example,
            ' with XMin 1000, a click at X 1000 returns without tracing.
            If pPoint.X <= pEnvelope.XMin Or pPoint.X >= pEnvelope.XMax Then
                Return
            End If
            If pPoint.Y <= pEnvelope.YMin Or pPoint.Y >= pEnvelope.YMax Then
                Return
            End If

            pMouseCursor = New MouseCursorClass()
            ' Switches the cursor through SetCursor(2) before the external run, which may take
            ' some time.
            pMouseCursor.SetCursor(2)
            ETLogs.ET_WriteLogEntry("Start", "Flow Trace", True)

            sOutput = String.Empty
            sTempPath = ETFiles.ET_GetTempPath()
            ' The output is an IMAGINE Image raster, named by ETG_GetHydroRasterName and placed in
            ' the temp folder.
            sOutName = ETG_RasterFiles.ETG_GetHydroRasterName("IMAGINE Image", "")
            sOutputRaster = sTempPath + "\" + sOutName
            pOutRDS = Nothing
            sFunction = "FlowTrace"
            sInput = """" + sInputRaster + """"
            sOutputQuoted = """" + sOutputRaster + """"
            sX = """" + CStr(arg.X) + """"
            sY = """" + CStr(arg.Y) + """"
            ' Builds a command of the form FlowTrace "in" "out" X Y, with both file paths in
            ' quotes. The coordinates use the invariant culture so the decimal point does not
            ' depend on the locale: X 512345.5 is written as "512345.5", never "512345,5".
            sCommand = sFunction + " " + sInput + " " + sOutputQuoted + " " + pMapPoint.X.ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + pMapPoint.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)
            bResult = ETS_Run.ETS_RunFunction(sCommand)
            If bResult Then
                sPath = String.Empty
                sName = String.Empty
                sType = String.Empty
                bValid = False
                ' ETG_IsValidRasterName returns sPath, sName, sType and bValid through its
                ' arguments, and those values are needed to open the output dataset.
                sValid = ETG_RasterFiles.ETG_IsValidRasterName(sOutputRaster, sPath, sName, sType, bValid, True)
                If bValid Then
                    pOutRDS = ETG_ReadWriteRasters.ETG_OpenRasterDataset(sPath, sName, sType)
                    ' Adds the opened result to the focus map under the generated file name.
                    ETG_RasterFiles.ETG_AddRasterLayerToMap(sOutName, pOutRDS, pMap)
                    ETLogs.ET_WriteLogEntry("Success:", "Flow Trace", True)
                    ETLogs.ET_WriteLogEntry("--------------------------------------------", "", False)
                    Return
                End If
                ' The command reported success, but the output name did not validate, so the run
                ' is logged as an error.
                ETLogs.ET_WriteLogEntry("Error:", "Flow Trace", True)
                ETLogs.ET_WriteLogEntry("--------------------------------------------", "", False)
                Return
            End If
            ' The command itself reported failure.
            ETLogs.ET_WriteLogEntry("Error:", "Flow Trace", True)
            ETLogs.ET_WriteLogEntry("--------------------------------------------", "", False)
        Catch ex As Exception
            ' Exceptions are written to the log together with the version string, unlike the other
            ' tools, which show a message box.
            ETLogs.ET_WriteLogEntry(ex.Message + ETCommon.ET_GetVerString(), "FlowTrace", False)
        Finally
            ETCommon.ET_ReleaseObject(pMxDoc)
            ETCommon.ET_ReleaseObject(pMap)
        End Try
    End Sub
End Class

''' <summary>
''' Point tool that reads elevation from the chosen raster, TIN or "ETTIN" surface, and uses editor
''' events to decide whether a click creates a feature or a graphic.
''' </summary>
Public Class ETS_PointOnSurface
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool

    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    Private m_bEnabled As Boolean
    ''' <summary>
    ''' m_bEditEnabled is True only while an edit session is open and ETS_IsSuitableAll("pntz")
    ''' approved the current edit layer; m_bEditing tracks whether a session is open.
    ''' </summary>
    Private m_bEditEnabled As Boolean
    Private m_bEditing As Boolean
    Private m_pActiveView As IActiveView
    ''' <summary>
    ''' The same editor is held twice: once as IEditor for operations and edit layers, and once
    ''' WithEvents so that the Handles clauses below receive its session events.
    ''' </summary>
    Private m_pEditor As ESRI.ArcGIS.Editor.IEditor = My.ArcMap.Editor
    Private WithEvents m_pEditorEvents As ESRI.ArcGIS.Editor.Editor = My.ArcMap.Editor
    Private m_editorEvent As ESRI.ArcGIS.Editor.IEditEvents_Event

    Protected Overrides Sub OnUpdate()
        Try
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            m_pActiveView = pMxDoc.ActiveView
            If TypeOf m_pActiveView Is IMap Then
                If ETSDeclarations.sVisibilitySurface <> String.Empty Then
                    If ETLayers.ET_SurfaceLayerType(ETSDeclarations.sVisibilitySurface) = "None" Then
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
        ' Enabled is set outside the Try block, so after an exception the tool keeps the previous
        ' m_bEnabled value.
        Enabled = m_bEnabled
    End Sub

    Protected Sub OnClick()
        Try
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            m_pActiveView = CType(pMxDoc.FocusMap, IActiveView)
        Catch ex As Exception
            MsgBox("Error in ETS_ProfileGraphic_OnClick Error:" + ex.Message)
        Finally
            ETCommon.ET_ReleaseObject(pMxDoc)
        End Try

        My.ArcMap.Application.CurrentTool = Nothing
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)
        ' Records whether an edit operation is open, so that the Catch block aborts only an
        ' operation this click started.
        Dim bOperationStarted As Boolean = False
        Try
            If ETSDeclarations.sVisibilitySurface = String.Empty Then
                Return
            End If
            Dim pActiveView As IActiveView
            Dim pFeatureLayer As IFeatureLayer
            Dim pGeoDataset As IGeoDataset
            Dim pSpatRef As ISpatialReference
            Dim pPoint As IPoint
            Dim pInvalidArea As IInvalidArea
            Dim pLayer As ILayer
            ' Accepts "RASTER", "TIN" and "ETTIN" surfaces. For each one the matching layer must
            ' be found; any other type, or a missing layer, returns silently.
            Dim sSurfaceType As String = ETLayers.ET_SurfaceLayerType(ETSDeclarations.sVisibilitySurface)
            If sSurfaceType = "RASTER" Then
                pLayer = ETLayers.ET_GetRasterLayer(ETSDeclarations.sVisibilitySurface)
                If pLayer Is Nothing Then
                    Return
                End If
                pGeoDataset = CType(pLayer, IGeoDataset)
                pSpatRef = pGeoDataset.SpatialReference
            ElseIf sSurfaceType = "TIN" Then
                pLayer = ETLayers.ET_GetTinLayer(ETSDeclarations.sVisibilitySurface)
                If pLayer Is Nothing Then
                    Return
                End If
                pGeoDataset = CType(pLayer, IGeoDataset)
                pSpatRef = pGeoDataset.SpatialReference
            ElseIf sSurfaceType = "ETTIN" Then
                pFeatureLayer = ETLayers.ET_getLayer(ETSDeclarations.sVisibilitySurface)
                If pFeatureLayer Is Nothing Then
                    Return
                End If
                pGeoDataset = CType(pFeatureLayer, IGeoDataset)
                pSpatRef = pGeoDataset.SpatialReference
            Else
                Return
            End If

            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            pActiveView = CType(pMap, IActiveView)
            Dim pMouseCursor As IMouseCursor
            ' pMapPoint stays in the map's reference for sampling and labelling. pPoint is a copy
            ' that receives the Z value and may be projected.
            Dim pMapPoint As IPoint = pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            pMapPoint.SpatialReference = pMap.SpatialReference
            pPoint = New PointClass()
            pPoint.PutCoords(pMapPoint.X, pMapPoint.Y)
            pPoint.SpatialReference = pMap.SpatialReference
            pMouseCursor = New MouseCursorClass()
            pMouseCursor.SetCursor(2)
            Dim dZ As Double = ETSProfiles.ETS_GetPointZValue(ETSDeclarations.sVisibilitySurface, pMapPoint)
            ' A sample equal to dNoData stops the click with a message, so no point or label is
            ' made.
            If dZ = dNoData Then
                MsgBox("Point has NO DATA elevation", MsgBoxStyle.Critical)
                Return
            End If
            pPoint.Z = dZ

            ' In the editing branch, the point goes into the editor's current layer as a single
            ' undoable operation, and the method returns before any graphics are drawn.
            If m_bEditEnabled Then
                Dim pEditLayers As ESRI.ArcGIS.Editor.IEditLayers = CType(m_pEditor, ESRI.ArcGIS.Editor.IEditLayers)
                Dim pEnvelope As IEnvelope = pMapPoint.Envelope
                pFeatureLayer = pEditLayers.CurrentLayer
                Dim pFeatureClass As IFeatureClass = pFeatureLayer.FeatureClass
                pGeoDataset = CType(pFeatureClass, IGeoDataset)
                pSpatRef = pGeoDataset.SpatialReference
                ' Projects the copy into the feature class's spatial reference, so the stored
                ' coordinates match the target layer rather than the map.
                pPoint.Project(pSpatRef)
                Dim pFeatureBuffer As IFeatureBuffer
                Dim pFeatureCursor As IFeatureCursor
                ' Marks the geometry as Z-aware so the sampled elevation is kept on the shape.
                Dim pZAware As IZAware = CType(pPoint, IZAware)
                pZAware.ZAware = True
                pInvalidArea = New InvalidAreaClass()
                pInvalidArea.Display = m_pEditor.Display
                pInvalidArea.Add(pPoint.Envelope)
                ' The flag is raised right after StartOperation and cleared right after
                ' StopOperation, which keeps the abort in Catch matched to an open operation.
                m_pEditor.StartOperation()
                bOperationStarted = True
                ' Inserts through a buffered insert cursor. Flush writes the buffered feature
                ' before the cursor is released and the operation is closed.
                pFeatureCursor = pFeatureClass.Insert(True)
                pFeatureBuffer = pFeatureClass.CreateFeatureBuffer()
                pFeatureBuffer.Shape = pPoint
                pFeatureCursor.InsertFeature(pFeatureBuffer)
                pFeatureCursor.Flush()
                ETCommon.ET_ReleaseObject(pFeatureCursor)
                m_pEditor.StopOperation("Digitize Point Interpolate Z from surface.")
                bOperationStarted = False
                ' Redraws the point's envelope in all screen caches so the new feature appears at
                ' once.
                pInvalidArea.Invalidate(CShort(esriScreenCache.esriAllScreenCaches))
                Return
            End If

            pInvalidArea = New InvalidAreaClass()
            pInvalidArea.Display = pActiveView.ScreenDisplay
            ' Outside an edit session, the click leaves a label with the elevation rounded to two
            ' decimals, for example 123.456 becomes "123.46", plus a point symbol.
            ETSGraphics.ETS_DrawText(pMapPoint, FormatNumber(dZ, 2), True, "ETSGraphicZLabel", 0, "Arial", 10, True, False, False)
            ETSGraphics.ETS_DrawSymbol(pPoint, "ETSGraphicZ")
        Catch ex As Exception
            ' Ends an open edit operation so that a failed insert leaves no half-done edit behind.
            If bOperationStarted Then
                m_pEditor.AbortOperation()
            End If
            MsgBox("Error in ETS_PointOnSurface_OnMouseDown Error:" + ex.Message)
        Finally
            ETCommon.ET_ReleaseObject(pMxDoc)
            ETCommon.ET_ReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' The layer is rechecked only while editing; any exception is swallowed and leaves the
    ''' previous value in place.
    ''' </summary>
    Private Sub OnCurrentLayerChanged() Handles m_pEditorEvents.OnCurrentLayerChanged
        Try
            If m_bEditing Then
                m_bEditEnabled = ETSGraphics.ETS_IsSuitableAll("pntz")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opening a session turns on editing mode and judges the layer that is current at that moment.
    ''' </summary>
    Private Sub OnStartEditing() Handles m_pEditorEvents.OnStartEditing
        Try
            m_bEditing = True
            m_bEditEnabled = ETSGraphics.ETS_IsSuitableAll("pntz")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closing the session turns off both flags, so later clicks draw graphics again instead of
    ''' inserting features.
    ''' </summary>
    Private Sub OnStopEditing(ByVal save As Boolean) Handles m_pEditorEvents.OnStopEditing
        Try
            m_bEditing = False
            m_bEditEnabled = False
        Catch ex As Exception
        End Try
    End Sub
End Class
