' Lets the user drag a line on the map and shows a cross-section profile along it. OnUpdate
' enables the tool only while a map, not a layout, is the active view. While the shared layer
' count is zero, a layer lookup refreshes that count and alone decides enablement. Once the count
' is nonzero, the shared chart form's display type decides instead. OnMouseDown tracks the line,
' replaces the red cross-section graphic, removes the profile tag from existing graphic elements
' and hands the line to ETS_DisplayProfile in "Profile" mode. The constructor must first store the
' application in ETHelperFunctions.m_App, since every handler reaches the document through it.
Imports ESRI.ArcGIS.Desktop.AddIns
 
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Security.Cryptography
Imports System.Drawing
Imports ETSCommonApp
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem


Public Class ETS_DrawCrossSecLine
    Inherits Tool
    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap

    Private m_bEnabled As Boolean = True
    Private m_pActiveView As IActiveView
    ''' <summary>
    ''' Set in OnClick to the focus map's basic graphics layer.
    ''' </summary>
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event

    Public Sub New()
        Try
            ETHelperFunctions.m_App = My.ArcMap.Application
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Protected Overrides Sub OnUpdate()
        Try
            Me.pApp = CType(ETHelperFunctions.m_App, IApplication)
            Me.pMxDoc = CType(Me.pApp.Document, IMxDocument)
            Dim pActiveView As IActiveView = Me.pMxDoc.ActiveView
            Dim layersCol As New Collection
            If TypeOf pActiveView Is IMap Then


                ' rlCount is a shared cache, so the lookup runs only while it is zero. Exit Try
                ' jumps to the Enabled assignment below, so the chart form is not consulted on the
                ' pass that fills the cache.
                If ETSDeclarations.rlCount = 0 Then
                    layersCol = ETLayers.ET_GfenlaNiaLayers("RTETT", True, 0)
                    ' A Nothing result disables the tool and leaves rlCount at zero, so the lookup
                    ' is repeated on the next update.
                    If layersCol Is Nothing Then
                        m_bEnabled = False
                        Exit Try
                    End If
                    ETSDeclarations.rlCount = layersCol.Count
                    If ETSDeclarations.rlCount = 0 Then
                        m_bEnabled = False
                    Else
                        m_bEnabled = True
                    End If
                    Exit Try
                End If
                ' A missing or disposed chart form counts as no conflict. Only a live form showing
                ' "Visibility" disables this tool, the reverse of the rule in the visibility
                ' tools.
                If ETSDeclarations.chartForm Is Nothing Then
                    m_bEnabled = True
                ElseIf ETSDeclarations.chartForm.IsDisposed Then
                    m_bEnabled = True
                ElseIf ETSDeclarations.chartForm.DisplayType = "Visibility" Then
                    m_bEnabled = False
                Else
                    m_bEnabled = True
                End If
            Else
                m_bEnabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' This runs after the Try even when an exception was shown, so Enabled then keeps the
        ' value m_bEnabled held from the last update.
        Me.Enabled = m_bEnabled
    End Sub
    Protected Sub OnClick()
        Try
            Me.pApp = CType(ETHelperFunctions.m_App, IApplication)
            Me.pMxDoc = CType(Me.pApp.Document, IMxDocument)
            MsgBox("click crosssecline")
            m_pActiveView = CType(Me.pMxDoc.FocusMap, IActiveView)
            m_pGraphicsContainerEvents = CType(Me.pMxDoc.FocusMap.BasicGraphicsLayer, IGraphicsContainerEvents_Event)
        Catch ex As Exception
            MsgBox("Error in ETS_DrawCrossSecLine Error:" & ex.Message)
            Dim errString As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(errString, "ETS_DrawCrossSecLine_OnClick", False)
        Finally
            ET_ReleaseObject(Me.pMxDoc)
        End Try
        My.ArcMap.Application.CurrentTool = Nothing
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal arg As MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Me.pApp = CType(ETHelperFunctions.m_App, IApplication)
        Me.pMxDoc = CType(Me.pApp.Document, IMxDocument)
        Me.pMap = Me.pMxDoc.FocusMap
        Dim ptok As Boolean = True
        Dim rband As IRubberBand = New RubberLineClass
        Dim chkGeom As IPolyline
        Dim graphicsSR As ISpatialReference

        Try
            ' TrackNew lets the user rubber-band a line on the screen display and returns it as a
            ' polyline. A Nothing or zero-length result ends the handler without drawing or
            ' deleting anything.
            chkGeom = CType(rband.TrackNew(Me.pMxDoc.ActiveView.ScreenDisplay, Nothing), IPolyline)
            If chkGeom IsNot Nothing Then
                If chkGeom.Length > 0 Then
                    ' The old cross-section graphic is deleted only after a valid new line exists,
                    ' so a zero-length click keeps the previous line on the map.
                    Call ETS_DeleteGraphicElements("ETSCrossSectionLineGraphic", True, False)
                    Call ETS_DrawPolyline(chkGeom, True, "ETSCrossSectionLineGraphic", Color.Red.ToArgb(), 1, 0)
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            graphicsSR = Me.pMap.SpatialReference
            chkGeom.SpatialReference = graphicsSR

            Dim pGraphicsCtr As IGraphicsContainer = CType(Me.pMap, IGraphicsContainer)
            Dim graphicElement As IElement
            Dim pElProps As IElementProperties2
            Dim vProp As Object
            Dim sProp As String
            ' Walks every element in the map's graphics container. Elements tagged
            ' "ET_Profile_Graphic" lose that tag but stay on the map, so only the profile built
            ' next carries it.
            pGraphicsCtr.Reset()
            graphicElement = pGraphicsCtr.Next
            While graphicElement IsNot Nothing
                pElProps = CType(graphicElement, IElementProperties2)
                vProp = pElProps.CustomProperty
                If vProp IsNot Nothing Then
                    sProp = vProp.ToString
                    If sProp = "ET_Profile_Graphic" Then
                        pElProps.CustomProperty = Nothing
                    End If
                End If
                graphicElement = pGraphicsCtr.Next
            End While

            ' "Profile" selects cross-section mode in the shared profile display, as opposed to
            ' the "Visibility" mode used by the visibility tools.
            ETS_DisplayProfile(chkGeom, "Profile")
        Catch exc As Exception
            MsgBox("Error in ETS_DrawCrossSecLine Error:" & exc.Message)
            Dim errString As String = exc.Message & ET_GetVerString()
            ET_WriteLogEntry(errString, "ETS_DrawCrossSecLine_OnMouseDown", False)
        Finally
            ' These releases run on success, early exit and failure alike, for the document and
            ' map references taken at the start of the handler.
            ET_ReleaseObject(Me.pMxDoc)
            ET_ReleaseObject(Me.pMap)
        End Try
    End Sub
End Class
