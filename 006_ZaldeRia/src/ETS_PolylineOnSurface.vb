' An ArcMap add-in tool lets the user sketch a line on the map, samples heights for it from the
' surface named by sVisibilitySurface, and then either stores the result as a new feature or draws
' it as a graphic. OnActivate caches the display transformation, screen display and snap
' environment that the mouse handlers rely on, so it has to run before them. OnMouseMove records
' the cursor point, snapped while editing, and OnMouseDown uses that point to start or extend the
' line feedback. OnDoubleClick finishes the line and builds the profile. The editor event handlers
' maintain m_bEditEnabled, which decides where the result goes. Pressing S edits the sample
' distance setting.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem


Public Class ETS_PolylineOnSurface
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool

    ' global variables to be used through out
    ' this will ensure that we maintain the same variables from activate to deactivate
    Dim pApp As IApplication
    Dim pMxDoc As IMxDocument
    Dim pMap As IMap
    Private m_bEnabled As Boolean
    ''' <summary>
    ''' Set by the editor event handlers from ETS_IsSuitableAll("plz") and cleared when editing
    ''' stops; OnDoubleClick reads it to choose between inserting a feature and drawing a graphic.
    ''' </summary>
    Private m_bEditEnabled As Boolean
    Private m_bEditing As Boolean
    Private m_pActiveView As IActiveView
    Private m_pEditor As IEditor = My.ArcMap.Editor
    Private m_pDispTrans As IDisplayTransformation
    ''' <summary>
    ''' Stays Nothing until the first click of a line, and is reset to Nothing in OnDoubleClick's
    ''' Finally block so the next click begins a new line.
    ''' </summary>
    Private m_pNewPolylineFeedback As ESRI.ArcGIS.Display.INewLineFeedback
    Private m_pScreenDisplay As IScreenDisplay
    ''' <summary>
    ''' Last cursor location in map units, written by OnMouseMove and snapped while editing;
    ''' OnMouseDown adds this point rather than the raw click coordinates, so each vertex matches
    ''' the location the user saw.
    ''' </summary>
    Private m_pActivePoint As IPoint
    ''' <summary>
    ''' Prevents the first mouse move from inverting an agent at a point where none has been drawn
    ''' yet.
    ''' </summary>
    Private m_hasMouseMoved As Boolean
    Private m_pSnapEnv As ESRI.ArcGIS.Editor.ISnapEnvironment
    ''' <summary>
    ''' WithEvents binds the editor's OnCurrentLayerChanged, OnStartEditing and OnStopEditing events
    ''' to the handlers at the end of the class.
    ''' </summary>
    Private WithEvents m_editorEvent As ESRI.ArcGIS.Editor.IEditEvents_Event = My.ArcMap.Editor

    Protected Overrides Sub OnUpdate()
        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document
            m_pActiveView = pMxDoc.ActiveView
            ' The tool is enabled only when the active view is a map and sVisibilitySurface names
            ' a layer whose type is not "None". Exit Try jumps past End Try, so the Enabled
            ' assignment still runs. If an exception occurs, m_bEnabled keeps its previous value.
            If TypeOf m_pActiveView Is IMap Then
                If sVisibilitySurface <> String.Empty Then
                    If ET_SurfaceLayerType(sVisibilitySurface) = "None" Then
                        m_bEnabled = False
                        Exit Try
                    Else
                        m_bEnabled = True
                        Exit Try
                    End If
                Else
                    m_bEnabled = False
                    Exit Try
                End If
            Else
                m_bEnabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Enabled = m_bEnabled
    End Sub

    Protected Overrides Sub OnActivate()

        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document
            ' FocusMap is used here as the view, and its screen display and transformation are
            ' cached for the mouse handlers. The editor is cast to ISnapEnvironment for snapping
            ' in OnMouseMove.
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
        Dim dStep As Double
        Dim newDistance As Double
        dStep = My.Settings.SampleDistance

        Try
            ' Only S is handled. The profile and length labels are hidden because this dialog is
            ' reused just to edit the sample distance.
            If arg.KeyCode = Keys.S Then
                Using frmSampleDistance As New frmETS_SampleDistance
                    frmSampleDistance.labProfile.Visible = False
                    frmSampleDistance.labLength.Text = "0"
                    frmSampleDistance.labLength.Visible = False

                    frmSampleDistance.txtValue.Text = My.Settings.SampleDistance.ToString
                    If frmSampleDistance.ShowDialog() = DialogResult.OK Then

                        ' CDbl throws on non-numeric text; the Catch below reports the error and
                        ' the setting keeps its old value.
                        newDistance = CDbl(frmSampleDistance.txtValue.Text)

                        If newDistance <> My.Settings.SampleDistance Then
                            My.Settings.SampleDistance = newDistance
                        End If
                    End If
                End Using

            End If

        Catch ex As Exception

            MsgBox("Error in ETS_PolylineOnSurface_OnKeyDown Error:" & ex.Message)
        End Try

    End Sub
    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Try

            ' The first click creates the feedback on the cached screen display and starts it at
            ' the active point; later clicks add vertices.
            If m_pNewPolylineFeedback Is Nothing Then
                m_pNewPolylineFeedback = New NewLineFeedback
                m_pNewPolylineFeedback.Display = m_pScreenDisplay
                m_pNewPolylineFeedback.Start(m_pActivePoint)
            Else
                m_pNewPolylineFeedback.AddPoint(m_pActivePoint)
            End If
        Catch ex As Exception
            MsgBox("Error in ETS_PolylineOnSurface_OnMouseDown Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseMove(arg)

        Dim bLineEdit As Boolean

        Try
            'If Editor is in Line Editing mode 
            If m_pEditor.EditState = esriEditState.esriStateEditing Then
                bLineEdit = True
            Else
                bLineEdit = False
            End If
            ' InvertAgent draws in XOR mode, so inverting the same point a second time erases it;
            ' the old agent has to be removed before m_pActivePoint is replaced.
            If bLineEdit Then
                If m_hasMouseMoved Then
                    If Not m_pActivePoint Is Nothing Then
                        'erase last line agent
                        m_pEditor.InvertAgent(m_pActivePoint, 0)
                    End If
                End If
            End If
            m_hasMouseMoved = True

            'get current mouse location
            m_pActivePoint = m_pDispTrans.ToMapPoint(arg.X, arg.Y)

            ' SnapPoint moves the point in place to the snapped location, and the agent is then
            ' drawn there and left visible until the next move erases it.
            If bLineEdit Then
                'snap Point
                m_pSnapEnv.SnapPoint(m_pActivePoint)
                m_pEditor.InvertAgent(m_pActivePoint, 0)
            End If

            'move the point
            If Not m_pNewPolylineFeedback Is Nothing Then
                ' Moves the rubber-band segment from the last vertex to the current point.
                m_pNewPolylineFeedback.MoveTo(m_pActivePoint)
            End If

        Catch ex As Exception

            MsgBox("Error in ETS_PolylineOnSurface Error:" & ex.Message)
            Dim sErrorMsg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, "ETS_PolylineOnSurface_OnMouseMove", False)
        End Try
    End Sub

    Protected Overrides Sub OnDoubleClick()

        pApp = ETHelperFunctions.m_App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim pFLayer As IFeatureLayer
        Dim pGeoData As IGeoDataset
        Dim pUid As UID = New UIDClass
        Dim pSpatialReference As ISpatialReference
        Dim pPolyline As IPolyline
        Dim pPolyline2 As IPolyline
        Dim pLayer As ILayer
        Dim pProfile As ZalsaZo.Profile
        Dim pMouseCursor As IMouseCursor
        Dim bOperationStarted As Boolean = False

        Try

            'Check if surfaceDisplay is defined
            If ETSDeclarations.sVisibilitySurface = String.Empty Then
                ' Every Exit Sub inside this Try still runs the Finally block, which discards the
                ' sketched line, so the user must start drawing again.
                Exit Sub
            End If

            'Get Surface Layer
            Select Case ET_SurfaceLayerType(sVisibilitySurface)
                ' Each supported surface type is resolved to its layer, whose dataset spatial
                ' reference is where the profile is sampled. Any other type, or a layer that
                ' cannot be found, ends the method.
                Case "RASTER"
                    pLayer = ET_GetRasterLayer(sVisibilitySurface)

                    If pLayer Is Nothing Then
                        Exit Sub
                    End If
                    pGeoData = pLayer
                    pSpatialReference = pGeoData.SpatialReference
                Case "TIN"
                    pLayer = ET_GetTinLayer(sVisibilitySurface)
                    If pLayer Is Nothing Then
                        Exit Sub
                    End If
                    pGeoData = pLayer
                    pSpatialReference = pGeoData.SpatialReference
                Case "ETTIN"
                    pFLayer = ET_getLayer(sVisibilitySurface)

                    If pFLayer Is Nothing Then
                        Exit Sub
                    End If
                    pGeoData = pFLayer
                    pSpatialReference = pGeoData.SpatialReference
                Case Else
                    Exit Sub
            End Select

            m_pActiveView = pMap

            ' Stop ends the sketch and returns it in map coordinates.
            pPolyline = m_pNewPolylineFeedback.Stop

            If Not pPolyline Is Nothing Then
                pPolyline2 = pPolyline
                ' The sketch is tagged with the map's reference and projected into the surface's
                ' reference, so the profile is sampled in surface coordinates.
                pPolyline2.SpatialReference = pMap.SpatialReference
                pPolyline2.Project(pSpatialReference)

                pMouseCursor = New MouseCursor
                pMouseCursor.SetCursor(2)

                'Create Profile
                pProfile = ETS_GzalsaZo(sVisibilitySurface, pPolyline2)

            Else
                Exit Sub
            End If

            'Get Profile as Polyline
            pPolyline = ETS_ProfileAsPolyline(pProfile, pPolyline2)


            ' dtd Take the Polyline and transform it to the correct spatialReference

            pPolyline.SpatialReference = pSpatialReference
            ' The profile polyline comes back in the surface's reference, so it is tagged with
            ' that reference and projected back to the map's before it is used.
            pPolyline.Project(pMap.SpatialReference)

            If m_bEditEnabled Then
                'Draw Graphic
                '& Get active Layer
                Dim pEditLayer As IEditLayers
                ' The editor's current target layer receives the new feature; m_bEditEnabled is
                ' true only after that layer passed the suitability check.
                pEditLayer = m_pEditor
                pFLayer = pEditLayer.CurrentLayer

                'Write Feature using Editor
                ' Get FeatureClass
                Dim pFC As IFeatureClass
                pFC = pFLayer.FeatureClass
                pGeoData = pFC
                pSpatialReference = pGeoData.SpatialReference
                ' A second projection, into the feature class's own reference, is made before
                ' storing, because that reference can differ from the map's.
                pPolyline.Project(pSpatialReference)
                Dim pInvalidArea As IInvalidArea
                ' The polyline's area is collected before the insert so that region can be redrawn
                ' after the operation completes.
                pInvalidArea = New InvalidArea
                pInvalidArea.Display = m_pEditor.Display
                pInvalidArea.Add(pPolyline)

                m_pEditor.StartOperation()
                ' The flag lets the Catch block abort an edit operation only if one is open.
                bOperationStarted = True
                'Start Edit Operation

                'Draw the feature if needed
                Dim pFBuf As IFeatureBuffer
                ' A buffered insert cursor (True) holds features until Flush writes them, so Flush
                ' must come before the cursor is released and the operation stopped.
                Dim pFCursor As IFeatureCursor = pFC.Insert(True)

                pFBuf = pFC.CreateFeatureBuffer
                pFBuf.Shape = pPolyline
                pFCursor.InsertFeature(pFBuf)
                pFCursor.Flush()
                ET_ReleaseObject(pFCursor)

                'Stop Edit Operation
                m_pEditor.StopOperation("Digitize Polyline Interpolate Z from surface.")
                bOperationStarted = False
                pInvalidArea.Invalidate(esriScreenCache.esriAllScreenCaches)
            Else
                'Draw Graphic 'dtd Draw on the screen not in the data..
                Dim pInvalidArea As IInvalidArea
                pInvalidArea = New InvalidArea
                ' Without an edit target, the profile is drawn as a named screen graphic and the
                ' data is left unchanged.
                pInvalidArea.Display = m_pActiveView.ScreenDisplay
                pInvalidArea.Add(pPolyline)
                ETS_DrawPolylineGraphic(pPolyline, "ETSGraphicZ")
                pInvalidArea.Invalidate(esriScreenCache.esriAllScreenCaches)
            End If

        Catch ex As Exception
            MsgBox("Error in ETS_PolylineOnSurface Error:" & ex.Message)
            Dim sErrorMsg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, "ETS_PolylineOnSurface_OnDblClick", False)
            ' Aborting rolls back a partly inserted feature, so a failed double-click leaves no
            ' half-made edit.
            If bOperationStarted Then m_pEditor.AbortOperation()

        Finally
            ' Clearing the feedback means the next mouse down starts a new sketch.
            m_pNewPolylineFeedback = Nothing
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try


    End Sub
    ''' <summary>
    ''' Runs when the editor's target layer changes, so the output choice follows whichever layer is
    ''' current.
    ''' </summary>
    Private Sub OnCurrentLayerChanged() Handles m_editorEvent.OnCurrentLayerChanged
        Try
            'Check if current Layer Geometry is suitable for the tool
            m_bEditEnabled = ETS_IsSuitableAll("plz")     'Create Z Aware Line
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs when an edit session starts; the current layer is checked immediately so a double-click
    ''' can write features without waiting for a layer change.
    ''' </summary>
    Private Sub OnStartEditing() Handles m_editorEvent.OnStartEditing
        Try
            m_bEditing = True
            m_bEditEnabled = ETS_IsSuitableAll("plz")     'Create Z Aware Line
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Clearing m_bEditEnabled makes later double-clicks draw graphics instead of inserting
    ''' features.
    ''' </summary>
    Private Sub OnStopEditing(ByVal save As Boolean) Handles m_editorEvent.OnStopEditing
        Try
            m_bEditing = False
            m_bEditEnabled = False
        Catch ex As Exception

        End Try


    End Sub

End Class
