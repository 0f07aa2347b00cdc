' Draws a line of sight from an observer to a target by press, drag and release, and keeps the
' visibility profile in step when those points' graphics are edited or deleted. OnMouseDown starts
' a rubber line at the observer and OnMouseMove stretches it. OnMouseUp ends the line, checks the
' observer's surface elevation, stores both points in ETSDeclarations, redraws their marker
' graphics and calls ETS_DisplayProfile in "Visibility" mode. The graphics container handlers
' watch elements tagged "ETVisibilityObserver" or "ETVisibilityTarget": a deletion clears the
' matching shared point, and an update copies the new geometry and rebuilds the chart's profile.
' OnMouseDown must run first, because it creates the feedback and display transformation the later
' handlers use.
Imports ESRI.ArcGIS.Desktop.AddIns

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ETSCommonApp

Public Class ETS_DrawVisLine
    Inherits Tool
    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    Private m_bEnabled As Boolean = True
    Private m_pActiveView As IActiveView
    ''' <summary>
    ''' Captured in OnMouseDown and reused by OnMouseMove and OnMouseUp to turn screen pixels into
    ''' map coordinates.
    ''' </summary>
    Private m_pDispTrans As IDisplayTransformation
    ''' <summary>
    ''' This is non-Nothing only between a press and its release, which lets OnMouseMove ignore
    ''' moves when no drag is in progress.
    ''' </summary>
    Private m_pLineFeedback As INewLineFeedback
    ''' <summary>
    ''' The observer is the press point, and the target comes from the release point.
    ''' </summary>
    Private m_pVisObserver As IPoint
    Private m_pVisTarget As IPoint
    ''' <summary>
    ''' Assigning this WithEvents field moves the Handles clauses below to the newly assigned layer,
    ''' and OnUpdate, OnClick and OnMouseDown all reassign it.
    ''' </summary>
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event

#Region "Class Constructor"
    Public Sub New()
        Try
            ETHelperFunctions.m_App = My.ArcMap.Application
            ' The tool starts disabled, and OnUpdate decides enablement afterwards.
            Me.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

    Protected Overrides Sub OnUpdate()
        Try
            m_bEnabled = False
            Dim pActiveView As IActiveView
            Dim pApp As IApplication = CType(ETHelperFunctions.m_App, IApplication)
            Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
            pActiveView = pMxDoc.ActiveView
            If TypeOf pActiveView Is IMap Then
                ' The tool is enabled only when a visibility surface name is set and that surface
                ' resolves to a layer type other than "None". The chart form must also be absent,
                ' disposed or already in "Visibility" display.
                If ETSDeclarations.sVisibilitySurface <> "" Then
                    If ET_SurfaceLayerType(ETSDeclarations.sVisibilitySurface) = "None" Then
                        m_bEnabled = False
                    Else
                        If ETSDeclarations.chartForm Is Nothing Then
                            m_bEnabled = True
                        ElseIf ETSDeclarations.chartForm.IsDisposed Then
                            m_bEnabled = True
                        ElseIf ETSDeclarations.chartForm.DisplayType = "Visibility" Then
                            m_bEnabled = True
                        Else
                            m_bEnabled = False
                        End If
                    End If
                Else
                    m_bEnabled = False
                End If
            Else
                m_bEnabled = False
            End If
            ' The graphics events are reattached on every update, whether or not the tool ends up
            ' enabled, so the element handlers follow the focus map even if the tool is never
            ' used. Enabled is set inside the Try, so an exception leaves the previous state.
            m_pGraphicsContainerEvents = CType(pMxDoc.FocusMap.BasicGraphicsLayer, IGraphicsContainerEvents_Event)
            Me.Enabled = m_bEnabled
        Catch ex As Exception
            MsgBox(ex.Message & "vis update")
        End Try
    End Sub
    Protected Sub OnClick()
        Try
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            m_pActiveView = CType(pMxDoc.FocusMap, IActiveView)
            m_pGraphicsContainerEvents = CType(pMxDoc.FocusMap.BasicGraphicsLayer, IGraphicsContainerEvents_Event)
        Catch ex As Exception
            MsgBox("Error in ETS_DrawVisLine_OnClick Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try
        My.ArcMap.Application.CurrentTool = Nothing
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal arg As MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Try
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pMxDoc = My.ArcMap.Document
            pMap = pMxDoc.FocusMap
            m_pActiveView = CType(pMap, IActiveView)
            m_pGraphicsContainerEvents = CType(pMxDoc.FocusMap.BasicGraphicsLayer, IGraphicsContainerEvents_Event)
            m_pDispTrans = m_pActiveView.ScreenDisplay.DisplayTransformation
            Dim mscLeftClick As Boolean = True

            Dim clickPoint As IPoint
            ' m_pVisObserver is set to this same point object below, so the observer is the press
            ' location in map units.
            clickPoint = m_pDispTrans.ToMapPoint(arg.X, arg.Y)

            ' A new feedback is created on each press, drawn on the screen display and anchored at
            ' the observer.
            m_pLineFeedback = New NewLineFeedbackClass
            m_pLineFeedback.Display = m_pActiveView.ScreenDisplay
            m_pLineFeedback.Start(clickPoint)
            m_pVisObserver = clickPoint
            m_pVisObserver.SpatialReference = pMap.SpatialReference

        Catch exc As Exception
            MsgBox("Error in ETS_DrawVisLine_onMouseDown Error:" & exc.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal arg As MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Try
            Dim x As Integer = arg.X
            Dim y As Integer = arg.Y
            ' Moves before any press, or after a release has cleared the feedback, are ignored.
            If m_pLineFeedback Is Nothing Then Exit Sub
            m_pLineFeedback.MoveTo(m_pDispTrans.ToMapPoint(x, y))
        Catch ex As Exception
            MsgBox("Error in ETS_DrawVisLine_OnMouseMove Error:" & ex.Message)
        End Try

    End Sub
    Protected Overrides Sub OnMouseUp(ByVal arg As MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Dim visProflLn As IPolyline
        pApp = CType(ETHelperFunctions.m_App, IApplication)
        pMxDoc = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim elevZ As Double
        Dim graphicsSR As ISpatialReference

        Try
            Dim x As Integer = arg.X
            Dim y As Integer = arg.Y

            ' The final move and Stop end the rubber line, and clearing the field stops later
            ' mouse moves from drawing.
            m_pLineFeedback.MoveTo(m_pDispTrans.ToMapPoint(x, y))
            m_pLineFeedback.Stop()
            m_pLineFeedback = Nothing
            ' The observer must sit on surface data. Otherwise the handler exits before anything
            ' is stored or drawn, although the rubber line has already been stopped.
            elevZ = ETS_GetPointZValue(ETSDeclarations.sVisibilitySurface, m_pVisObserver)
            If elevZ = dNoData Then
                MsgBox("Observer point has NO DATA elevation", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' The target is recomputed from the release pixels rather than read back from the
            ' feedback.
            m_pVisTarget = m_pDispTrans.ToMapPoint(x, y)
            m_pVisTarget.SpatialReference = pMap.SpatialReference
            visProflLn = New PolylineClass
            visProflLn.FromPoint = m_pVisObserver
            visProflLn.ToPoint = m_pVisTarget
            graphicsSR = pMap.SpatialReference
            visProflLn.SpatialReference = graphicsSR
            ' A press and release at the same map point give a zero-length line. The handler then
            ' exits, leaving the shared points and their graphics unchanged.
            If Not visProflLn Is Nothing Then
                If visProflLn.Length > 0 Then
                    ' Old markers are removed before the shared points are replaced. The new
                    ' markers are drawn under the same tags that the event handlers below look
                    ' for.
                    Call ETS_DeleteGraphicElements("ETVisibilityObserver", True, False)
                    Call ETS_DeleteGraphicElements("ETVisibilityTarget", True, False)
                    ETSDeclarations.pVisibilityObserver = m_pVisObserver
                    ETSDeclarations.pVisibilityTarget = m_pVisTarget
                    ETS_DrawVisibilitySymbol(ETSDeclarations.pVisibilityObserver, "ETVisibilityObserver")
                    ETS_DrawVisibilitySymbol(ETSDeclarations.pVisibilityTarget, "ETVisibilityTarget")
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            'CHANGE PROFILEMODE TO Visibility
            ETS_DisplayProfile(visProflLn, "Visibility")
        Catch exc As Exception
            MsgBox("Error in ETS_DrawVisLine_OnMouseUp Error:" & exc.Message)
        End Try
    End Sub

#Region "Graphics Container Events"
    ''' <summary>
    ''' This fires for every deleted element, but only the two visibility tags matter. Clearing a
    ''' shared point makes UpdateVisibility skip redrawing until both points exist again.
    ''' </summary>
    Private Sub m_pGraphicsContainerEvents_ElementDeleted(ByVal Element As ESRI.ArcGIS.Carto.IElement) Handles m_pGraphicsContainerEvents.ElementDeleted
        Try
            Dim pElProps As IElementProperties2
            Dim vProp As Object
            Dim sProp As String
            pElProps = CType(Element, IElementProperties2)
            vProp = pElProps.CustomProperty
            If Not vProp Is Nothing Then
                sProp = vProp.ToString
                If sProp = "ETVisibilityObserver" Then
                    ETSDeclarations.pVisibilityObserver = Nothing
                ElseIf sProp = "ETVisibilityTarget" Then
                    ETSDeclarations.pVisibilityTarget = Nothing
                End If
            End If
        Catch exc As Exception
            MsgBox("Error in ETS_DrawVisLine_ElementDeleted Error:" & exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' When a tagged marker changes, its current geometry becomes the shared observer or target,
    ''' and the visibility profile is rebuilt from the pair.
    ''' </summary>
    Private Sub m_pGraphicsContainerEvents_ElementUpdated(ByVal element As ESRI.ArcGIS.Carto.IElement) Handles m_pGraphicsContainerEvents.ElementUpdated
        Try
            Dim pElProps As IElementProperties2
            Dim vProp As Object
            Dim sProp As String
            pElProps = CType(element, IElementProperties2)
            vProp = pElProps.CustomProperty
            If Not vProp Is Nothing Then
                sProp = vProp.ToString
                If sProp = "ETVisibilityObserver" Then
                    ETSDeclarations.pVisibilityObserver = CType(element.Geometry, IPoint)
                    UpdateVisibility()
                ElseIf sProp = "ETVisibilityTarget" Then
                    ETSDeclarations.pVisibilityTarget = CType(element.Geometry, IPoint)
                    UpdateVisibility()
                End If

            End If
        Catch exc As Exception
            MsgBox(exc.Message & "  ETS_DrawVisLine:ElementUpdated")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Builds a two-vertex line from the shared observer to the target. It passes the line to the
    ''' chart form's newVisibilityProfile only when both points exist, the line has length and the
    ''' form is not disposed. Unlike OnMouseUp, it sets no spatial reference on the line and does
    ''' not check the observer's elevation.
    ''' </summary>
    Private Sub UpdateVisibility()
        Try
            'look for Visline that has vertices on both -  draw new
            If Not (ETSDeclarations.pVisibilityObserver Is Nothing) And Not (ETSDeclarations.pVisibilityTarget Is Nothing) Then
                Dim visProflLn As IPolyline
                visProflLn = New PolylineClass
                visProflLn.FromPoint = ETSDeclarations.pVisibilityObserver
                visProflLn.ToPoint = ETSDeclarations.pVisibilityTarget
                If Not visProflLn Is Nothing Then
                    If visProflLn.Length > 0 Then
                        If Not ETSDeclarations.chartForm.IsDisposed Then
                            ETSDeclarations.chartForm.newVisibilityProfile(visProflLn)
                        End If
                    End If
                End If
            End If
        Catch exc As Exception
            MsgBox(exc.Message & "  ETS_DrawVisLine:UpdateVisibility")
        End Try
    End Sub

End Class
