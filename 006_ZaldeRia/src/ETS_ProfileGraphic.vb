' An ArcMap add-in tool that lets the user click a polygon or polyline graphic in the focus map
' and draws a profile along it, then keeps that profile current when the graphic is edited.
' OnUpdate enables the tool only while the active view is a map, using the shared rlCount and
' chartForm state. Activating the tool subscribes to element events of the focus map's basic
' graphics layer. A click selects the graphic under the cursor, tags it with the custom property
' "ET_Profile_Graphic" and passes its outline to ETS_DisplayProfile. When a tagged element is
' updated, the event handler reprojects its outline and redraws the profile.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Desktop.AddIns

Public Class ETS_ProfileGraphic : Inherits ESRI.ArcGIS.Desktop.AddIns.Tool
    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    Dim m_bEnabled As Boolean = True
    Private m_pActiveView As IActiveView

    ''' <summary>
    ''' Each assignment in OnClick rebinds this WithEvents field, which re-targets the
    ''' ElementUpdated handler to the current focus map's basic graphics layer.
    ''' </summary>
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event

    ''' <summary>
    ''' Stores the application in ETHelperFunctions.m_App, which every other method here reads back
    ''' instead of calling My.ArcMap again.
    ''' </summary>
    Public Sub New()
        Try
            'Retrieve the ArcMap application object
            ETHelperFunctions.m_App = My.ArcMap.Application
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Protected Overrides Sub OnUpdate()
        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document    'returns the current open document (MxDocument)
            Dim pView As IActiveView
            pView = pMxDoc.ActiveView
            Dim pSurfaceLayers As Collection = New Collection
            If TypeOf (pView) Is IMap Then
                ' While rlCount is zero, the layer query runs on every update; once it returns a
                ' non-zero count, that count is kept and later updates go straight to the chart
                ' form check.
                If rlCount = 0 Then
                    pSurfaceLayers = ET_GfenlaNiaLayers("RTETT", True, 0)
                    ' A Nothing result disables the tool and leaves rlCount at zero, so the query
                    ' is tried again on the next update.
                    If pSurfaceLayers Is Nothing Then
                        m_bEnabled = False
                        Exit Try
                    End If
                    rlCount = pSurfaceLayers.Count
                    If rlCount = 0 Then
                        m_bEnabled = False
                    Else
                        m_bEnabled = True
                    End If
                    ' Exit Try skips the chart form test in this call only; Me.Enabled below still
                    ' receives the value just chosen.
                    Exit Try
                End If

                If chartForm Is Nothing Then
                    m_bEnabled = True
                ElseIf chartForm.IsDisposed Then
                    m_bEnabled = True
                Else
                    ' An open, undisposed chart form that shows a "Visibility" display disables
                    ' the tool; in every other case a map view enables it.
                    If chartForm.DisplayType = "Visibility" Then
                        m_bEnabled = False
                    Else
                        m_bEnabled = True
                    End If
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
        MyBase.OnActivate()
        ' Calling OnClick on activation renews the event subscription each time the user picks the
        ' tool.
        OnClick()
    End Sub

    Protected Sub OnClick()
        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document    'returns the current open document (MxDocument)
            m_pActiveView = pMxDoc.FocusMap
            'Register for element events from the basic graphics layer
            m_pGraphicsContainerEvents = pMxDoc.FocusMap.BasicGraphicsLayer
        Catch ex As Exception
            MsgBox("Error in ETS_ProfileGraphic_OnClick Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal arg As MouseEventArgs)
        MyBase.OnMouseDown(arg)
        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document    'returns the current open document (MxDocument)
            pMap = pMxDoc.FocusMap
            m_pActiveView = pMap
            Dim pPoint As IPoint
            'Get the current point from the MouseDown event
            pPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            Dim pGraCon As IGraphicsContainer
            pGraCon = pMap
            'Search for a graphic
            Dim pEnumElement As IEnumElement
            ' Elements within the document's search tolerance of the clicked map point are
            ' returned; if none are found, the result is Nothing and the click only beeps.
            pEnumElement = pGraCon.LocateElements(pPoint, pMxDoc.SearchTolerance)
            If pEnumElement Is Nothing Then
                Beep()
                Exit Sub
            End If
            pEnumElement.Reset()
            'Get the next element
            Dim pElement As IElement
            ' Only the first located element is used, even when several overlap the click.
            pElement = pEnumElement.Next()
            If pElement Is Nothing Then
                Beep()
                Exit Sub
            End If
            'Select the correct graphic
            Dim pGraCsel As IGraphicsContainerSelect
            pGraCsel = pMap
            pGraCsel.UnselectAllElements()
            pGraCsel.SelectElement(pElement)
            'Redraw
            Dim pEnv As IEnvelope
            pEnv = m_pActiveView.Extent
            ' Redraws only the graphics phase over the current extent, so the new selection
            ' appears without a full map redraw.
            m_pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            Dim pGeom As IGeometry
            Dim pLine As IPolyline
            Dim pGeomColl As IGeometryCollection
            pGeom = pElement.Geometry
            ' A polygon is turned into its boundary polyline. For example, a polygon with one hole
            ' has a boundary of two paths, so GeometryCount is 2 and the click is rejected.
            If pGeom.GeometryType = esriGeometryType.esriGeometryPolygon Then
                Dim pTopoOp As ITopologicalOperator2
                pTopoOp = pGeom
                pLine = pTopoOp.Boundary
                pGeomColl = pLine
                If pGeomColl.GeometryCount > 1 Then
                    MsgBox("A single part graphic should be selected!!")
                    Exit Sub
                End If
            ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pLine = pGeom
                pGeomColl = pLine
                If pGeomColl.GeometryCount > 1 Then
                    MsgBox("A single part graphic should be selected!!")
                    Exit Sub
                End If
            Else
                MsgBox("Polygon or Polyline graphic supported only!!")
                Exit Sub
            End If

            Dim pElementProps As IElementProperties2
            Dim pNextElement As IElement
            ' Clears the tag from every element in the map's graphics container first, so that
            ' only the newly clicked graphic carries it afterward.
            pGraCon.Reset()
            pNextElement = pGraCon.Next()
            Dim pCustomProperty As Object
            Dim sCustomProp As String
            While Not pNextElement Is Nothing
                pElementProps = pNextElement
                pCustomProperty = pElementProps.CustomProperty
                If Not pCustomProperty Is Nothing Then
                    sCustomProp = pCustomProperty.ToString
                    If sCustomProp = "ET_Profile_Graphic" Then
                        pElementProps.CustomProperty = Nothing
                    End If
                End If

                pNextElement = pGraCon.Next()
            End While
            pElementProps = pElement
            ' This tag is what the ElementUpdated handler looks for when deciding whether to
            ' redraw the profile.
            pElementProps.CustomProperty = "ET_Profile_Graphic"
            ETS_DisplayProfile(pLine, "Profile")
        Catch ex As Exception
            MsgBox("Error in ETS_ProfileGraphic_OnMouseDown Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the profile for an edited, tagged graphic. Unlike the click path, it does not
    ''' reject multipart outlines, and it projects the line into the map's spatial reference before
    ''' drawing.
    ''' </summary>
    Private Sub UpdateProfileForGraphic(ByRef pElement As IElement)
        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document    'returns the current open document (MxDocument)
            pMap = pMxDoc.FocusMap
            Dim pGeom As IGeometry
            Dim pLine As IPolyline
            pGeom = pElement.Geometry
            If pGeom.GeometryType = esriGeometryType.esriGeometryPolygon Then
                Dim pTopoOp As ITopologicalOperator3
                pTopoOp = pGeom
                pLine = pTopoOp.Boundary
            ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pLine = pGeom
            End If
            ' Any geometry type other than a polygon or polyline leaves pLine as Nothing, so
            ' nothing is drawn.
            If Not pLine Is Nothing Then
                ' Assigns the element's own spatial reference to the line so that Project has a
                ' source system to convert from.
                pLine.SpatialReference = pGeom.SpatialReference
                Dim pSpatialReference As ISpatialReference
                pSpatialReference = pMap.SpatialReference
                pLine.Project(pSpatialReference)
                ETS_DisplayProfile(pLine, "Profile")
            End If
        Catch ex As Exception
            MsgBox("Error in ETS_ProfileGraphic_UpdateProfileForGraphic Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Sub
    ''' <summary>
    ''' Fires for every updated element in the subscribed layer, but only elements tagged
    ''' "ET_Profile_Graphic" trigger a redraw. Exceptions are discarded without a message, unlike
    ''' the other handlers.
    ''' </summary>
    Private Sub m_pGraphicsContainerEvents_ElementUpdated(ByVal Element As ESRI.ArcGIS.Carto.IElement) Handles m_pGraphicsContainerEvents.ElementUpdated
        Try
            Dim pElementProperties As IElementProperties2
            Dim pCustProp As String
            pElementProperties = Element
            Dim pObj As Object = pElementProperties.CustomProperty
            If Not pObj Is Nothing Then
                pCustProp = pObj.ToString
                If pCustProp = "ET_Profile_Graphic" Then
                    UpdateProfileForGraphic(Element)
                End If
            End If
        Catch
        End Try
    End Sub

End Class
