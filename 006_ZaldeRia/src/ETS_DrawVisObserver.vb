' Places or moves the visibility observer with a single click on the map. OnUpdate enables the
' tool under the same rule as the line tool: a map view, a visibility surface that resolves to a
' layer type other than "None", and a chart form that is absent, disposed or in "Visibility"
' display. OnMouseDown checks the clicked point's surface elevation, then replaces the observer
' marker and the shared observer point. If a target is already stored, it also redraws the
' visibility profile from observer to target.
Imports ESRI.ArcGIS.Desktop.AddIns

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ETSCommonApp

Public Class ETS_DrawVisObserver
    Inherits Tool
    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    Private m_bEnabled As Boolean = True
    Private m_pActiveView As IActiveView

    Public Sub New()

        Try
            ETHelperFunctions.m_App = My.ArcMap.Application
            ' The tool starts disabled until the first OnUpdate applies the rule.
            Me.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnUpdate()
        Try
            Me.pApp = CType(ETHelperFunctions.m_App, IApplication)
            Me.pMxDoc = CType(Me.pApp.Document, IMxDocument)
            m_pActiveView = Me.pMxDoc.ActiveView
            If TypeOf m_pActiveView Is IMap Then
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
            ' This is set inside the Try, so an exception above leaves the earlier enabled state.
            Me.Enabled = m_bEnabled
        Catch ex As Exception
            MsgBox(ex.Message & "vis update")
        End Try
    End Sub

    Protected Sub OnClick()
        Try
            Me.pApp = CType(ETHelperFunctions.m_App, IApplication)
            Me.pMxDoc = CType(Me.pApp.Document, IMxDocument)
            m_pActiveView = CType(Me.pMxDoc.FocusMap, IActiveView)
        Catch ex As Exception
            MsgBox("Error in ETS_DrawVisLine_OnClick Error:" & ex.Message)
        Finally
            ET_ReleaseObject(Me.pMxDoc)
        End Try
        My.ArcMap.Application.CurrentTool = Nothing
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal arg As MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Try
            Me.pApp = CType(ETHelperFunctions.m_App, IApplication)
            Me.pMxDoc = CType(Me.pApp.Document, IMxDocument)
            Me.pMap = Me.pMxDoc.FocusMap
            m_pActiveView = CType(Me.pMap, IActiveView)
            Dim clickPoint As IPoint
            Dim elev As Double
            ' The click's pixel position becomes a map point used for the elevation check.
            clickPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            ' The elevation is sampled from the surface chosen in the surface combo. A result of
            ' -1000000000.0 means no data, and the observer is then left unchanged.
            elev = ETS_GetPointZValue(ETSDeclarations.sVisibilitySurface, clickPoint)
            If elev = dNoData Then
                MsgBox("Observer point has NO DATA elevation", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' Deleting the old marker only after the elevation check keeps a rejected click from
            ' erasing it.
            Call ETS_DeleteGraphicElements("ETVisibilityObserver", True, False)
            ' The shared observer is set from a second conversion of the same pixels and given the
            ' map's spatial reference before its marker is drawn.
            ETSDeclarations.pVisibilityObserver = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            ETSDeclarations.pVisibilityObserver.SpatialReference = Me.pMap.SpatialReference
            ETS_DrawVisibilitySymbol(ETSDeclarations.pVisibilityObserver, "ETVisibilityObserver")
            Dim visProflLn As IPolyline
            ' With no stored target, only the observer moves and no profile is drawn. For example,
            ' clicking exactly on the stored target gives a zero-length line, so the handler stops
            ' without redrawing the profile.
            If Not ETSDeclarations.pVisibilityTarget Is Nothing Then
                visProflLn = New PolylineClass
                visProflLn.FromPoint = ETSDeclarations.pVisibilityObserver
                visProflLn.ToPoint = ETSDeclarations.pVisibilityTarget
                Dim graphicsSR As ISpatialReference = Me.pMap.SpatialReference
                visProflLn.SpatialReference = graphicsSR
                If Not visProflLn Is Nothing Then
                    If visProflLn.Length > 0 Then
                        ETS_DisplayProfile(visProflLn, "Visibility")
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch exc As Exception
            MsgBox("Error in ETS_DrawVisObserver_OnMouseDown Error:" & exc.Message)
        Finally
            ' These releases run whether the handler returned early, failed or finished, for the
            ' document and map references taken at its start.
            ET_ReleaseObject(Me.pMxDoc)
            ET_ReleaseObject(Me.pMap)
        End Try
    End Sub

End Class
