' Draws, groups, selects and deletes ArcMap graphic elements, and tests layers and the edit target
' for suitability. Each draw routine builds an ArcObjects symbol, wraps the input geometry in a
' matching element and names it. It then either adds the element to the focus map or page layout
' and refreshes, or, in the variants ending in 1, adds it to a group element the caller supplies.
' The element names are what ETS_DeleteGraphicElements, ETS_GroupGraphicsByName and
' ET_SelectGraphicsByName match on later, so callers must reuse the exact name string. Routines
' that touch the map reach the document through ETHelperFunctions.m_App, and failures inside their
' Try blocks are logged through ET_WriteLogEntry rather than rethrown.
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Exception = System.Exception
Imports stdole

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

''' <summary>
''' The module holds no fields, so nothing carries over between calls; each routine fetches the
''' application, document and view afresh from ETHelperFunctions.m_App.
''' </summary>
Module ETSGraphics

    'this function draws input graphic element named sName in color
    'lFillColor, outline color lLineColor, with the specific size
    '-----------------------------------------------------------------
    Public Sub ETS_DrawPoint(pPoint As IPoint, bMap As Boolean, sName As String, _
                         Optional iSize As Integer = 3, Optional lFillColor As Integer = 16711680, _
                         Optional lLineColor As Integer = 0)

        ' Adds a circle marker of size iSize with an outline of size 1 as a named element, on the
        ' focus map when bMap is True or on the page layout otherwise. A Nothing point adds
        ' nothing, but the symbol and colors are still built first.
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pMarkerEl As IMarkerElement

        Try
            Dim pSimpleMarker As ISimpleMarkerSymbol = New SimpleMarkerSymbol
            pSimpleMarker.Style = esriSimpleMarkerStyle.esriSMSCircle

            ' Color.FromArgb reads the Integer as 0xAARRGGBB, and only R, G and B are copied
            ' below, so the top byte is dropped. Example: &H00102030 gives Red 16, Green 32 and
            ' Blue 48.
            Dim newLFillColor As Color = Color.FromArgb(lFillColor)
            Dim newLLineColor As Color = Color.FromArgb(lLineColor)

            'create a new RGB color
            Dim pMarkerColor As IRgbColor = New RgbColor
            pMarkerColor.Red = newLFillColor.R
            pMarkerColor.Green = newLFillColor.G
            pMarkerColor.Blue = newLFillColor.B

            Dim pOutColor As IRgbColor = New RgbColor
            pOutColor.Red = newLLineColor.R
            pOutColor.Green = newLLineColor.G
            pOutColor.Blue = newLLineColor.B

            'MarkerSymbol size
            pSimpleMarker.Size = iSize
            ' Turning Outline on is what makes OutlineSize and OutlineColor take effect; without
            ' it the circle is drawn as a plain fill in the marker color.
            pSimpleMarker.Outline = True
            pSimpleMarker.OutlineSize = 1
            'marker symbol color
            pSimpleMarker.Color = pMarkerColor
            pSimpleMarker.OutlineColor = pOutColor

            ' The view and the container are cast from the same object, so the view refreshed
            ' below is always the one that received the element.
            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            'set new extent
            pEnv = pActiveView.Extent

            ' The extent is read before the point check, so a Nothing point still requires the
            ' chosen view to be reachable.
            If pPoint Is Nothing = False Then
                'draw new element
                pMarkerEl = New MarkerElement
                pMarkerEl.Symbol = pSimpleMarker
                pElement = pMarkerEl
                pElement.Geometry = pPoint

                pElProps = pMarkerEl
                pElProps.Name = sName

                ' The name set above is the key that later deletes, groups and selections by name
                ' compare against, so it has to match their sElName strings exactly.
                pGraphicsContainer.AddElement(pElement, 0)

                If bMap = True Then
                    ' The refresh area is the visible extent read before the add, so the whole
                    ' view's graphics phase is redrawn, not just the marker. On the layout nothing
                    ' is refreshed here, so a layout marker shows when that view next redraws.
                    pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
                End If
            End If

        Catch ex As Exception
            ' The error text is the exception message with ETCommon.ET_GetVerString appended. The
            ' exception is swallowed, so the caller gets no sign that the marker was not drawn.
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPoint", False)
        Finally
            ' Finally runs on success and on failure alike. It hands the document to
            ' ET_ReleaseObject and clears the interface locals.
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pMarkerEl = Nothing
            pElProps = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Builds a named marker from the caller's symbol and adds it to pGroupEl instead of a graphics
    ''' container, with no refresh. The marker reaches the map or layout only when the caller adds
    ''' the group to a container, so many markers can be batched into one element.
    ''' </summary>
    Public Sub ETS_DrawPoint1(pPoint As IPoint, bMap As Boolean, sName As String, _
                            pSimpleMarker As IMarkerSymbol, pGroupEl As IGroupElement)

        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pMarkerEl As IMarkerElement

        Try
            ' bMap still picks a view here, and its extent is read below, so the chosen view must
            ' exist even though the marker goes into the group.
            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            'set new extent
            pEnv = pActiveView.Extent

            If pPoint Is Nothing = False Then
                'draw new element
                pMarkerEl = New MarkerElement
                ' The symbol object is taken as given. Its size, color and style are whatever the
                ' caller set before the call.
                pMarkerEl.Symbol = pSimpleMarker
                pElement = pMarkerEl
                pElement.Geometry = pPoint

                pElProps = pMarkerEl
                pElProps.Name = sName

                ' Each call adds one child to the same group. Deleting or selecting that group
                ' later acts on all of its children together.
                pGroupEl.AddElement(pElement)
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPoint1", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pMarkerEl = Nothing
            pElProps = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Draws pPl as a named line element with a simple line symbol. lColor is read as 0xAARRGGBB as
    ''' in ETS_DrawPoint, so only its low three bytes matter. The default lColor 0 gives black.
    ''' </summary>
    Public Sub ETS_DrawPolyline(pPl As IPolyline, bMap As Boolean, sName As String, _
                           Optional lColor As Integer = 0, _
                           Optional iWidth As Integer = 1, _
                           Optional iLineStyle As Integer = 0)

        'this draws a map element based on input polyline using color and width specified
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pLineEl As ILineElement

        Try
            'specify outline color
            Dim pOutColor As IRgbColor = New RgbColor

            Dim newColor As Color = Color.FromArgb(lColor)

            pOutColor.Red = newColor.R
            pOutColor.Green = newColor.G
            pOutColor.Blue = newColor.B

            'set line symbol
            Dim pLineSymbol As ISimpleLineSymbol
            pLineSymbol = New SimpleLineSymbol
            pLineSymbol.Color = pOutColor
            ' iLineStyle is converted to esriSimpleLineStyle, whose value 0, the default here, is
            ' esriSLSSolid.
            pLineSymbol.Style = iLineStyle
            ' iWidth becomes the symbol width in points. The default 1 gives a thin line at any
            ' map scale.
            pLineSymbol.Width = iWidth

            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            'only draw if input geometry is valid
            If pPl Is Nothing = False Then

                'set new extent
                pEnv = pActiveView.Extent

                'draw new element
                pLineEl = New LineElement
                pLineEl.Symbol = pLineSymbol
                pElement = pLineEl
                pElement.Geometry = pPl
                pElProps = pLineEl
                pElProps.Name = sName

                ' The element goes into the chosen container's element list, where
                ' ETS_DeleteGraphicElements and ET_SelectGraphicsByName enumerate it by name.
                pGraphicsContainer.AddElement(pElement, 0)

                ' Only the map view gets a partial refresh over the whole visible extent. A line
                ' placed on the layout appears when the layout next redraws.
                If bMap = True Then
                    pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
                End If
            End If

        Catch ex As Exception
            ' Any failure is logged and the routine returns normally, so callers cannot tell a
            ' skipped line from a drawn one.
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPolyline", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pLineEl = Nothing
            pEnv = Nothing
            pElProps = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Works like ETS_DrawPolyline but uses the caller's line symbol and adds the element to
    ''' pGroupEl only. Nothing is drawn until the caller adds that group to a graphics container and
    ''' refreshes.
    ''' </summary>
    Public Sub ETS_DrawPolyline1(pPl As IPolyline, bMap As Boolean, sName As String, _
                            pLineSymbol As ILineSymbol, pGroupEl As IGroupElement)

        'this draws a map element based on input polyline using the given line symbol
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pLineEl As ILineElement

        Try
            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            'only draw if input geometry is valid
            If pPl Is Nothing = False Then

                'set new extent
                pEnv = pActiveView.Extent

                'draw new element
                pLineEl = New LineElement
                ' The caller's symbol is shared by reference with the caller, so later changes the
                ' caller makes to it can affect this element.
                pLineEl.Symbol = pLineSymbol
                pElement = pLineEl
                pElement.Geometry = pPl
                pElProps = pLineEl
                pElProps.Name = sName

                ' Adding to the group, not to the container, is why no refresh follows here.
                pGroupEl.AddElement(pElement)
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPolyline1", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pLineEl = Nothing
            pEnv = Nothing
            pElProps = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Draws pPolygon as a named filled element. The fill color is lColor and the outline is a
    ''' solid line of width iWidth in lOutColor. Both colors are read as 0xAARRGGBB through
    ''' Color.FromArgb.
    ''' </summary>
    Public Sub ETS_DrawPolygon(pPolygon As IPolygon, _
                                   bMap As Boolean, _
                                   sName As String, _
                               Optional lColor As Integer = 16711680, _
                               Optional lOutColor As Integer = 0, _
                               Optional iWidth As Integer = 1, _
                               Optional iFillStyle As Integer = 0)
        '#############################################################
        ' Access Level:  Public

        '1. add the polygon to the map
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMxDocument As IMxDocument = pApp.Document

        Try
            'Set Fill Color
            Dim pFillColor As IRgbColor = New RgbColor
            ' As in the other draw routines, the top byte of the Integer is ignored. Example:
            ' &H00FF8000 gives Red 255, Green 128 and Blue 0.
            Dim newColor As Color = Color.FromArgb(lColor)
            pFillColor.Red = newColor.R
            pFillColor.Green = newColor.G
            pFillColor.Blue = newColor.B

            'set outline color
            Dim pOutColor As IRgbColor = New RgbColor
            Dim newColorOut As Color = Color.FromArgb(lOutColor)
            pOutColor.Red = newColorOut.R
            pOutColor.Green = newColorOut.G
            pOutColor.Blue = newColorOut.B

            ' Build Line Symbol (to make an outlined polygon)
            Dim pLineSymbol As ISimpleLineSymbol
            pLineSymbol = New SimpleLineSymbol
            pLineSymbol.Color = pOutColor
            pLineSymbol.Style = esriSimpleLineStyle.esriSLSSolid
            pLineSymbol.Width = iWidth

            ' Build Fill Symbol
            Dim pFillSymbol As ISimpleFillSymbol
            pFillSymbol = New SimpleFillSymbol
            pFillSymbol.Color = pFillColor
            ' iFillStyle is converted to esriSimpleFillStyle, where 0, the default, is
            ' esriSFSSolid. A hollow style still draws the outline set next.
            pFillSymbol.Style = iFillStyle
            ' The fill symbol carries the line symbol as its border, so one element draws both the
            ' fill and the outline in their own colors.
            pFillSymbol.Outline = pLineSymbol

            ' The same bMap switch as in the point and line routines decides both the target
            ' container and the view to refresh.
            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            'only draw if input geometry is valid (at least 0 area)
            If pPolygon Is Nothing = False Then
                'set new extent
                pEnv = pActiveView.Extent

                'draw new element
                Dim pPolygonElement As IFillShapeElement
                pPolygonElement = New PolygonElement

                pPolygonElement.Symbol = pFillSymbol
                pElement = pPolygonElement
                pElement.Geometry = pPolygon
                pElProps = pPolygonElement
                pElProps.Name = sName
                ' The name given to the element is what delete and select routines compare against
                ' later.
                pGraphicsContainer.AddElement(pElement, 0)

                ' Unlike the point and line routines, a layout target gets a full Refresh here, so
                ' a polygon added to the page layout shows at once.
                If bMap = True Then
                    pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
                Else
                    pActiveView.Refresh()
                End If
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPolygon", False)
        Finally

            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            ' Clearing pPolygon affects only this routine's ByVal copy of the reference; the
            ' caller's variable still holds the polygon.
            pPolygon = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pEnv = Nothing
            pElProps = Nothing

        End Try
    End Sub
    ''' <summary>
    ''' Builds a named polygon element from the caller's fill symbol and adds it to pGroupEl, with
    ''' no container add and no refresh. It pairs with ETS_DrawPoint1, ETS_DrawPolyline1 and
    ''' ETS_DrawText1 to assemble one composite group.
    ''' </summary>
    Public Sub ETS_DrawPolygon1(pPolygon As IPolygon, bMap As Boolean, _
                                 sName As String, pFillSymbol As IFillSymbol, pGroupEl As IGroupElement)

        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pPolygonElement As IFillShapeElement

        Try
            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            'only draw if input geometry is valid (at least 0 area)
            If pPolygon Is Nothing = False Then
                'set new extent
                pEnv = pActiveView.Extent

                'draw new element
                pPolygonElement = New PolygonElement
                ' Whatever outline the caller's fill symbol carries is the only border drawn; this
                ' routine sets none.
                pPolygonElement.Symbol = pFillSymbol
                pElement = pPolygonElement
                pElement.Geometry = pPolygon
                pElProps = pPolygonElement
                pElProps.Name = sName

                ' The element exists only inside pGroupEl until the caller places that group in a
                ' graphics container.
                pGroupEl.AddElement(pElement)

            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPolygon1", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pPolygonElement = Nothing
            pEnv = Nothing
            pElProps = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Draws pPl on the focus map with the document's default line symbol, got through
    ''' ETS_GetDefaultSymbol. Unlike ETS_DrawPolyline, the refresh covers only the line's own
    ''' envelope rather than the whole view.
    ''' </summary>
    Public Sub ETS_DrawPolylineGraphic(ByVal pPl As IPolyline, Optional ByVal sName As String = "")
        'draws polyline in focus map
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pLineEl As ILineElement
        Dim pScreenDisplay As IScreenDisplay

        Try
            ' The symbol comes from the document defaults under the exact key Polyline, so it
            ' follows whatever default line symbol the document holds.
            Dim pLineSymbol As ILineSymbol = ETS_GetDefaultSymbol("Polyline")
            ' The envelope is read from the input line and later serves as the refresh area.
            Dim pEnv As IEnvelope = pPl.Envelope()
            Dim pActiveView As IActiveView = pMap
            Dim pGraphicsContainer As IGraphicsContainer = pMxDoc.FocusMap

            'can only draw if input geometry is valid
            If pPl Is Nothing = False Then
                pLineEl = New LineElement
                pLineEl.Symbol = pLineSymbol
                pElement = pLineEl
                pElement.Geometry = pPl
                pElProps = pLineEl
                pElProps.Name = sName
                ' The sName default is an empty string, so unnamed calls add elements that
                ' name-based deletes can reach only by passing that same empty string.
                pGraphicsContainer.AddElement(pElement, 0)

                ' Only the graphics phase inside the line's envelope is redrawn, which keeps the
                ' redraw to the area the line covers.
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPolylineGraphic", False)
        Finally
            ET_ReleaseObject(pMxDoc)
            pScreenDisplay = Nothing
            pElement = Nothing
            pLineEl = Nothing
            pElProps = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Draws pPolygon on the focus map with the document's default fill symbol. Only the polygon's
    ''' envelope is refreshed.
    ''' </summary>
    Public Sub ETS_DrawPolygonGraphic(ByVal pPolygon As IPolygon, Optional ByVal sName As String = "")
        '#############################################################
        ' Access Level:  Public

        '1. add the polygon to the focus map
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pPolygonElement As IFillShapeElement
        Dim pScreenDisplay As IScreenDisplay

        Try
            ' The polygon envelope is taken first and becomes the refresh area after the add.
            Dim pEnv As IEnvelope = pPolygon.Envelope
            ' The key Polygon selects the document's default fill symbol in ETS_GetDefaultSymbol.
            ' Any other key would give Nothing.
            Dim pFillSymbol As IFillSymbol = ETS_GetDefaultSymbol("Polygon")
            Dim pActiveView As IActiveView = pMap
            Dim pGraphicsContainer As IGraphicsContainer = pMxDoc.FocusMap

            'only draw if input geometry is valid (at least 0 area)
            If pPolygon Is Nothing = False Then
                pPolygonElement = New PolygonElement
                pPolygonElement.Symbol = pFillSymbol
                pElement = pPolygonElement
                pElement.Geometry = pPolygon
                pElProps = pPolygonElement
                pElProps.Name = sName
                ' The element lands in the focus map's container, where a later delete or select
                ' by sName will find it.
                pGraphicsContainer.AddElement(pElement, 0)

                ' The refresh is limited to the graphics phase inside the polygon's envelope
                ' rather than the full extent.
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawPolygonGraphic", False)

        Finally

            ET_ReleaseObject(pMxDoc)
            pScreenDisplay = Nothing
            pElement = Nothing
            pPolygonElement = Nothing
            pElProps = Nothing

        End Try
    End Sub
    ''' <summary>
    ''' Marks the spot at distance pStation along pPolyline. The distance is in the line's own units
    ''' because asRatio is False, so 120 on a 500-unit line gives the point 120 units from its
    ''' start. The point is drawn by ETS_DrawSymbol under sName.
    ''' </summary>
    Friend Sub ETS_DrawIdentify(pPolyline As IPolyline, pStation As Double, sName As String)
        'this places a point onto a map based on the location on a polyline at specific station
        Try
            ' QueryPoint writes into an existing point, so a new point object has to be created
            ' before the call.
            Dim pNewPoint As IPoint = New ESRI.ArcGIS.Geometry.Point

            'get a point on a polyline
            pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pStation, False, pNewPoint)
            ' The marker takes the document's default point symbol and goes to the focus map only.
            If pNewPoint Is Nothing = False Then ETS_DrawSymbol(pNewPoint, sName)

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawIdentify", False)

        End Try
    End Sub
    ''' <summary>
    ''' Draws pPoint on the focus map with the document's default marker symbol and refreshes the
    ''' whole visible extent. There is no layout option.
    ''' </summary>
    Public Sub ETS_DrawSymbol(pPoint As IPoint, Optional sName As String = "")
        'this draws the default marker symbol at the end of a polyline as defined by the MXD default
        'symbol of a point
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMarkerEl As IMarkerElement
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pColor As IRgbColor
        Dim pScreenDisplay As IScreenDisplay

        Try
            ' The key Point selects the document's default marker symbol in ETS_GetDefaultSymbol.
            Dim pMarkerSymbol As IMarkerSymbol = ETS_GetDefaultSymbol("Point")

            pActiveView = pMxDocument.FocusMap
            pGraphicsContainer = pMxDocument.FocusMap

            'only draw if input geometry is valid (at least 0 area)
            If pPoint Is Nothing = False Then
                ' The visible extent, read only when a point exists, becomes the refresh area
                ' after the add.
                pEnv = pActiveView.Extent

                'draw new element
                pMarkerEl = New MarkerElement

                pMarkerEl.Symbol = pMarkerSymbol
                pElement = pMarkerEl
                pElement.Geometry = pPoint
                pElProps = pMarkerEl
                pElProps.Name = sName

                ' The element is added under sName, so ETS_DeleteGraphicElements with the same
                ' name and bMap True removes it.
                pGraphicsContainer.AddElement(pElement, 0)

                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)

            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawSymbol", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pScreenDisplay = Nothing
            pColor = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pMarkerEl = Nothing
            pEnv = Nothing
            pElProps = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Places a red character marker of size 16, rotated by 90 degrees, on the focus map. sName
    ''' chooses the glyph: ETVisibilityObserver and ETVisibilityTarget each get their own character
    ''' index, and any other name keeps the symbol's default index.
    ''' </summary>
    Public Sub ETS_DrawVisibilitySymbol(pPoint As IPoint, sName As String)
        Dim newFont As IFontDisp
        Dim pSymbol As ICharacterMarkerSymbol
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMxDocument As IMxDocument = pApp.Document
        ' These lines run before the Try, so a failure to reach the document or focus map here is
        ' not logged by this routine and propagates to the caller.
        pActiveView = pMxDocument.FocusMap
        pGraphicsContainer = pMxDocument.FocusMap
        pSymbol = New CharacterMarkerSymbol
        Dim newRgbColor As IRgbColor = New RgbColor
        newFont = New StdFont

        Try
            Dim pElement As IElement
            Dim pProps As IElementProperties2

            ' The font is set to the same name before the branches, so names other than the two
            ' visibility names still draw with that font.
            newFont.Name = "ESRI Default Marker"
            newRgbColor.Red = 255
            newRgbColor.Green = 0
            newRgbColor.Blue = 0
            With pSymbol
                .Angle = 90
                If sName = "ETVisibilityObserver" Then
                    newFont.Name = "ESRI Default Marker"
                    .CharacterIndex = 107
                ElseIf sName = "ETVisibilityTarget" Then
                    newFont.Name = "ESRI Default Marker"
                    .CharacterIndex = 79
                End If
                ' Color, font and size are assigned after the glyph choice, so every name gets the
                ' same red, 16-sized character.
                .Color = newRgbColor
                .Font = newFont
                .Size = 16
                .XOffset = 0
                .YOffset = 0
            End With

            If pPoint Is Nothing = False Then
                ' The visible extent is read only when a point is given and serves as the refresh
                ' area.
                Dim pEnv As IEnvelope = pActiveView.Extent
                Dim pMarkerEl As IMarkerElement = New MarkerElement

                pMarkerEl.Symbol = pSymbol
                pElement = pMarkerEl
                pElement.Geometry = pPoint
                pProps = pMarkerEl
                pProps.Name = sName
                ' The name is stored both as Name and as CustomProperty, so code that reads either
                ' property finds the marker.
                pProps.CustomProperty = sName

                pGraphicsContainer.AddElement(pElement, 0)

                ' Only the graphics phase is redrawn, over the whole visible extent.
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawVisibilitySymbol", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Walks every element of the chosen container and removes those whose Name equals sElName,
    ''' then partially refreshes the combined bounds of what was removed. With bLast True, only the
    ''' first match the enumeration reaches is removed and later matches stay.
    ''' </summary>
    Public Sub ETS_DeleteGraphicElements(sElName As String, bMap As Boolean, Optional bLast As Boolean = False)
        'this deletes elements with a name sElName if on map bMap is true; otherwise, this deletes elements in a layout
        'parameter bLast = true means only delete last element (in case there are more than 1 elements with a user specified name)

        Dim bDeleted As Boolean
        Dim iCount As Long
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pProp As IElementProperties
        Dim pEnv As IEnvelope
        Dim pMxDocument As IMxDocument = pApp.Document

        Try
            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            ' The screen display is needed by QueryBounds below, which measures each element as
            ' drawn on that display.
            Dim pDisplay As IDisplay = pActiveView.ScreenDisplay
            'now check existing graphics - there should not be too many of them
            pGraphicsContainer.Reset()
            pElement = pGraphicsContainer.Next
            ' pEnv starts empty and grows by Union with each removed element. If nothing matches,
            ' it stays empty.
            pEnv = New ESRI.ArcGIS.Geometry.EnvelopeClass
            iCount = 0
            bDeleted = False

            While Not pElement Is Nothing
                iCount = iCount + 1
                pProp = pElement
                If pProp.Name = sElName Then
                    ' In single-delete mode bDeleted lets only one element go. Its geometry
                    ' envelope, not its drawn bounds, is added to the refresh area.
                    If bLast = True Then
                        If bDeleted = False Then
                            pEnv.Union(pElement.Geometry.Envelope)
                            pGraphicsContainer.DeleteElement(pElement)
                            bDeleted = True
                        End If
                    Else
                        ' In delete-all mode each match's drawn bounds are measured into a fresh
                        ' envelope and merged before the element is deleted, so the refresh covers
                        ' every removed symbol.
                        Dim pNewEnv As IEnvelope = New ESRI.ArcGIS.Geometry.EnvelopeClass
                        pElement.QueryBounds(pDisplay, pNewEnv)
                        pEnv.Union(pNewEnv)
                        pGraphicsContainer.DeleteElement(pElement)
                    End If
                End If
                pElement = pGraphicsContainer.Next
            End While

            ' Either branch redraws only the graphics phase over the union of the removed
            ' elements' bounds.
            If sElName = "ETSProfileOnViewGraphic" Then
                'profile line graphic might be the only thing on the view
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            Else
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DeleteGraphicElements", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pEnv = Nothing
            pProp = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Checks whether pLayer is a surface whose coordinate system fits the focus map. It returns
    ''' True only when the map and the layer both have known spatial references, the layer is a
    ''' raster, TIN or ET TIN layer, the layer is not geographic, and the name of the geographic
    ''' system under the layer's projection matches the map's. Example: map and layer both projected
    ''' on the same geographic system give True, while different ones give False with
    ''' bNotValidSurface True.
    ''' </summary>
    Public Function ETS_IsValidSurfaceCS(pLayer As ILayer, ByRef bNotValidSurface As Boolean) As Boolean
        'similar to IsValidSurface but do not require Spatial Analyst extension in check for raster OR TIN extension availability
        Dim bValid As Boolean
        Dim sDatum As String
        Dim pProjGCS As IGeographicCoordinateSystem
        Dim sGCS As String
        Dim pProjCS As IProjectedCoordinateSystem
        Dim pMapSpatRef As ISpatialReference
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim sProjDatum As String
        Dim pEnumLayer As IEnumLayer
        Dim pGeoDataset As IGeoDataset
        Dim pDatGCS As IGeographicCoordinateSystem
        Dim sGCSProj As String
        Dim pMap As IMap
        Dim pMxDocument As IMxDocument = pApp.Document
        pMap = pMxDocument.FocusMap
        pMapSpatRef = pMap.SpatialReference
        ' Both names start empty, so a spatial reference that is neither geographic nor projected
        ' compares as an empty string.
        sGCS = String.Empty
        sGCSProj = String.Empty
        Dim pDatProjCS As IProjectedCoordinateSystem
        Dim pDatSpatRef As ISpatialReference
        Dim pUID As IUID
        Const sProc As String = "ETS_IsValidSurfaceCS"

        Try
            bValid = True

            ' These early returns leave bNotValidSurface unchanged, so callers should set it
            ' before the call if they read it after a False.
            If pMapSpatRef Is Nothing Then Return False
            If TypeOf pMapSpatRef Is IUnknownCoordinateSystem Then Return False

            ' A geographic map contributes its own name, and a projected map the name of its
            ' underlying geographic system. So a geographic map and a layer projected on that same
            ' system compare equal.
            If TypeOf pMapSpatRef Is IGeographicCoordinateSystem Then
                pProjGCS = pMapSpatRef
                sDatum = pProjGCS.Datum.Name
                sGCS = pProjGCS.Name
            ElseIf TypeOf pMapSpatRef Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                pProjCS = pMapSpatRef
                sGCS = pProjCS.GeographicCoordinateSystem.Name
                sDatum = pProjCS.GeographicCoordinateSystem.Datum.Name
            End If

            ' An invalid layer is reported as not a surface at all, with bNotValidSurface False.
            If pLayer.Valid = False Then
                bNotValidSurface = False
                Return False
            End If

            'check spat ref of the surface
            pGeoDataset = pLayer
            pDatSpatRef = pGeoDataset.SpatialReference

            If pDatSpatRef Is Nothing Then Return False
            If TypeOf pDatSpatRef Is IUnknownCoordinateSystem Then Return False

            ' Or rather than OrElse evaluates all three tests, so ETS_IsETTINLayer runs even for
            ' raster and TIN layers.
            If TypeOf pLayer Is IRasterLayer Or TypeOf pLayer Is ITinLayer _
                Or ETS_IsETTINLayer(pLayer) Then

                ' A geographic surface is rejected outright, and bNotValidSurface is set so the
                ' caller can tell this from a layer that is not a surface.
                If TypeOf pDatSpatRef Is IGeographicCoordinateSystem Then
                    bNotValidSurface = True
                    Return False

                ElseIf TypeOf pDatSpatRef Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                    pDatProjCS = pDatSpatRef
                    sGCSProj = pDatProjCS.GeographicCoordinateSystem.Name
                    sProjDatum = pDatProjCS.GeographicCoordinateSystem.Datum.Name
                End If

                'compare geographic coord systems
                If sGCS <> sGCSProj Then
                    bNotValidSurface = True 'this is to catch the ones displayed in non-common geographic coord systems
                    bValid = False
                End If
            Else
                ' Layers that are neither raster, TIN nor ET TIN fail with bNotValidSurface False,
                ' meaning not a surface rather than a surface in the wrong system.
                bNotValidSurface = False
                bValid = False
            End If
            Return bValid

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_IsValidSurfaceCS", False)
            Return False
        Finally
            ET_ReleaseObject(pMxDocument)
            ET_ReleaseObject(pMap)
            pMapSpatRef = Nothing
            pDatGCS = Nothing
            pDatProjCS = Nothing
            pProjGCS = Nothing
            pProjCS = Nothing
            pGeoDataset = Nothing
            pDatSpatRef = Nothing
            pUID = Nothing
            pEnumLayer = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Recognises a layer as an ET TIN layer by its structure: a valid feature layer over a
    ''' Z-enabled polygon class that is not annotation, with an ET_Slope_D field and at least one of
    ''' ET_ElMin or ET_ElMax. FindField gives -1 for a missing field, so a class with ET_ElMax and
    ''' ET_Slope_D but no ET_ElMin gives M1 = -1 and M2 &gt;= 0, and returns True.
    ''' </summary>
    Public Function ETS_IsETTINLayer(pLayer As ILayer) As Boolean
        'this verifies that pLayer is ET_TIN
        Dim pFieldsEWG As IFields
        Dim M2 As Long
        Dim M1 As Long
        Dim idx As Integer
        Dim pField As IField
        Dim pFLayer As IFeatureLayer
        Dim pFCls As IFeatureClass
        Dim pGeomDef As IGeometryDef

        Try
            If pLayer.Valid = False Then Return False
            ' Non-feature layers such as rasters or TINs return False here, before any feature
            ' class is read.
            If Not TypeOf pLayer Is IFeatureLayer Then Return False

            pFLayer = pLayer
            pFCls = pFLayer.FeatureClass

            'need also to verify that is a polygon feature class
            If pFCls.ShapeType <> esriGeometryType.esriGeometryPolygon _
                Or pFCls.FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                Return False
            Else
                Dim sShapeField As String = pFCls.ShapeFieldName()
                pFieldsEWG = pFCls.Fields
                ' The shape field is looked up by the class's own shape field name, and its
                ' geometry definition tells whether the stored shapes carry Z.
                idx = pFieldsEWG.FindField(sShapeField)
                pField = pFieldsEWG.Field(idx)
                pGeomDef = pField.GeometryDef
                If pGeomDef.HasZ = False Then
                    Return False
                Else
                    M1 = pFCls.FindField("ET_ElMin")
                    M2 = pFCls.FindField("ET_ElMax")
                    Dim idX2 As Long = pFCls.FindField("ET_Slope_D")
                    ' Either elevation field is enough, but the slope field is always required. A
                    ' class with only ET_ElMin and ET_ElMax returns False.
                    If (M1 > -1 Or M2 > -1) And idX2 > -1 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure while reading the layer, such as a broken data source, counts as not an
            ' ET TIN layer.
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_IsETTINLayer", False)
            Return False
        Finally
            pFLayer = Nothing
            pGeomDef = Nothing
            pFCls = Nothing
            pFieldsEWG = Nothing
            pField = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Turns a profile into a 3D polyline. Each profile point's Station is a distance along
    ''' pPolyline in its units, and its Height becomes the vertex Z, in pointList order. Example:
    ''' station 250 with height 12.5 becomes the vertex 250 units along pPolyline with Z 12.5.
    ''' pPolyline is only read, although it is passed ByRef.
    ''' </summary>
    Public Function ETS_ProfileAsPolyline(ByRef pProfile As ZalsaZo.Profile, ByRef pPolyline As IPolyline) As IPolyline
        Dim pPointTemplate As IPoint = New ESRI.ArcGIS.Geometry.Point
        Dim pZAware As IZAware = pPointTemplate
        Try
            Dim pPointTmp As ZalsaZo.profPoint
            ' The template is made Z-aware before the loop so each point queried into it carries a
            ' Z value set from the profile height.
            pZAware.ZAware = True

            ' The new polyline is filled through IPointCollection, so vertices are appended in
            ' profile order and the result follows the stations as listed.
            Dim pNewPoline As IPointCollection = New ESRI.ArcGIS.Geometry.Polyline
            For Each pPointTmp In pProfile.pointList
                'get the point on the polyline
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pPointTmp.Station, False, pPointTemplate)
                'assign height
                pPointTemplate.Z = pPointTmp.Height
                pNewPoline.AddPoint(pPointTemplate)
            Next

            Dim pOutPolyline As IPolyline = pNewPoline
            ' Marking the result Z-aware makes it a 3D polyline whose vertices keep the heights
            ' set above.
            pZAware = pOutPolyline
            pZAware.ZAware = True
            Return pOutPolyline

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_ProfileAsPolyline", False)
            ' On failure the caller gets Nothing, so every caller must test the result before
            ' using it.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a 3D polygon from the same station and height pairs as ETS_ProfileAsPolyline, then
    ''' keeps only the first ring so the result is one simple shape.
    ''' </summary>
    Public Function ETS_ProfileAsPolygon(ByRef pProfile As ZalsaZo.Profile, ByRef pPolyline As IPolyline) As IPolygon
        Dim pPointTemplate As IPoint = New ESRI.ArcGIS.Geometry.Point
        Dim pZAware As IZAware = pPointTemplate
        Try
            Dim pPointTmp As ZalsaZo.profPoint
            pZAware.ZAware = True

            ' The points are added to a Polygon collection, which closes the vertex sequence into
            ' a ring.
            Dim pNewPolygon As IPointCollection = New ESRI.ArcGIS.Geometry.Polygon
            For Each pPointTmp In pProfile.pointList
                'get the point on the polyline
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pPointTmp.Station, False, pPointTemplate)
                'assign height
                pPointTemplate.Z = pPointTmp.Height
                pNewPolygon.AddPoint(pPointTemplate)
            Next

            Dim pOutPolygon As IPolygon = pNewPolygon
            'instead of converting to polygon - we need to convert it to simple polygon by leving out all
            'interior rings
            '-------------------------------------------------------------------------------------------
            Dim pGeoColl As IGeometryCollection  ' hold collection of all rings if any
            pGeoColl = pOutPolygon
            ' An empty profile gives a polygon with no rings, and Nothing is returned.
            If pGeoColl.GeometryCount = 0 Then Return Nothing
            ' Only ring 0 is kept; any later rings are dropped. A ring oriented as interior is
            ' reversed so the single ring is an exterior boundary.
            Dim pRing As IRing = pGeoColl.Geometry(0)
            Dim pNewGeoColl As IGeometryCollection = New ESRI.ArcGIS.Geometry.Polygon
            If pRing.IsExterior = False Then
                pRing.ReverseOrientation()
            End If
            pNewGeoColl.AddGeometry(pRing)
            pOutPolygon = pNewGeoColl
            ' The rebuilt polygon is made Z-aware again because it is a new object, separate from
            ' the collection whose points had heights.
            pZAware = pOutPolygon
            pZAware.ZAware = True
            Return pOutPolygon

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_ProfileAsPolygon", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Each entry in pCollection is an ZalsaZo.sVisibility whose pList holds PointF values. X is
    ''' a station along pPl; Y is not used here. Each entry becomes one unnamed line inside a group
    ''' named ETSVisibilityGraphic, so a delete by that name removes the whole set at once.
    ''' </summary>
    Public Sub ETS_DrawVisibilityOnMap(pPl As IPolyline, pCollection As Collection)
        'create a group element for the visible and invisible parts of the line
        Dim pApp As IApplication = ETHelperFunctions.m_App
        ' The document is read before the input checks, so it is fetched even when the routine
        ' exits early.
        Dim pMxDoc As IMxDocument = pApp.Document

        Try
            ' A missing line, or a missing or empty collection, exits before any settings are read
            ' or earlier graphics removed.
            If pPl Is Nothing Then Exit Sub
            If pCollection Is Nothing Then Exit Sub
            If pCollection.Count = 0 Then Exit Sub

            Dim pPt As IPoint = New ESRI.ArcGIS.Geometry.Point
            Dim pGroup As IGroupElement = New GroupElement
            Dim pElProps As IElementProperties = pGroup
            Dim pSimpleLnSym As ISimpleLineSymbol = New SimpleLineSymbol
            Dim pVisibleClr As IRgbColor = New RgbColor
            ' Colors come from My.Settings. Only the red, green and blue parts are copied, so any
            ' transparency in the setting is dropped.
            pVisibleClr.Red = My.Settings.VisColorVisible.R
            pVisibleClr.Green = My.Settings.VisColorVisible.G
            pVisibleClr.Blue = My.Settings.VisColorVisible.B

            Dim pInvisibleClr As IRgbColor = New RgbColor
            pInvisibleClr.Red = My.Settings.VisColorInvisible.R
            pInvisibleClr.Green = My.Settings.VisColorInvisible.G
            pInvisibleClr.Blue = My.Settings.VisColorInvisible.B

            pSimpleLnSym.Color = pVisibleClr
            pSimpleLnSym.Style = esriSimpleLineStyle.esriSLSSolid
            ' The line width is read once from My.Settings and applies to both visible and
            ' invisible segments.
            pSimpleLnSym.Width = My.Settings.VisLineWidth

            ' The group carries the name, while its child lines stay unnamed, so a delete by
            ' ETSVisibilityGraphic removes the group together with all its lines.
            pElProps.Name = "ETSVisibilityGraphic"

            'delete previous elements
            If My.Settings.VisDeletePrev = True Then
                ' When VisDeletePrev is set, the previous visibility group on the focus map is
                ' removed first. Otherwise each call adds another group on top.
                ETS_DeleteGraphicElements("ETSVisibilityGraphic", True)
            End If
            'now draw it
            For Each pTmp As Object In pCollection
                Dim pVis As ZalsaZo.sVisibility = pTmp
                ' Entries with no points, or described as NoData, are skipped. And evaluates both
                ' sides here.
                If pVis.pList.Count > 0 And pVis.Description <> "NoData" Then
                    Dim pNewPoint As PointF
                    Dim pNewPl As IPointCollection = New ESRI.ArcGIS.Geometry.Polyline
                    For Each pNewPoint In pVis.pList
                        ' Each PointF.X is a distance along pPl, so a list with X values 0 and 150
                        ' gives a two-vertex line from the start to 150 units along pPl. The Y
                        ' values are ignored.
                        pPl.QueryPoint(esriSegmentExtension.esriNoExtension, pNewPoint.X, False, pPt)
                        pNewPl.AddPoint(pPt)
                    Next
                    Dim pElement As IElement
                    Dim pLineElement As ILineElement = New LineElement
                    ' Only the exact description Visible gets the visible color. Every other kept
                    ' description is drawn in the invisible color.
                    If pVis.Description = "Visible" Then
                        pSimpleLnSym.Color = pVisibleClr
                    Else
                        pSimpleLnSym.Color = pInvisibleClr
                    End If
                    pLineElement.Symbol = pSimpleLnSym
                    pElement = pLineElement
                    pElement.Geometry = pNewPl
                    ' The line joins the group rather than the container, so all segments of this
                    ' call appear and disappear together.
                    pGroup.AddElement(pElement)
                End If
            Next
            Dim pGraphicsContainer As IGraphicsContainer = pMxDoc.FocusMap
            ' The group is added even when every entry was skipped, so an empty group with that
            ' name can land on the map.
            pGraphicsContainer.AddElement(pGroup, 0)
            Dim pActiveView As IActiveView = pMxDoc.FocusMap
            ' The graphics phase is redrawn over the whole visible extent, because the lines can
            ' span the full length of pPl.
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pActiveView.Extent)
        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawVisibilityOnMap", False)
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try
    End Sub
    'this function test2s a layer based on it geoemtry type if the layer (featurelayer)
    'is in edit mode and if it is a current layer
    '#####################################################################
    Public Function ETS_IsSuitableAll(sTyp As String) As Boolean
        ' Tests the editor's current target layer against a shape code: pl is polyline, pg is
        ' polygon, pgpl either, pnt point, and all any type. A trailing z also requires
        ' ETCommon.ET_FCHasZ to be True, and plpntz accepts point or polyline. Any other code
        ' returns False.
        Dim pUID As New UID
        Dim bSuit As Boolean = False
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pActLayer As IFeatureLayer
        Dim pFcls As IFeatureClass
        Dim pEditor As IEditor
        Dim pEdLayers As IEditLayers
        Const sProc As String = "ETS_IsSuitableAll"

        Try
            ' The editor extension is looked up by this ProgID. If it is not found, the interface
            ' reads below fail and the Catch returns False.
            pUID.Value = "esriEditor.Editor"
            pEditor = pApp.FindExtensionByCLSID(pUID)
            pEdLayers = pEditor

            'get current layer
            pActLayer = pEdLayers.CurrentLayer
            ' With no current editing layer there is nothing to test, so the answer is False
            ' rather than an error.
            If pActLayer Is Nothing Then Return False

            'Get the feature class from the current layer
            pFcls = pActLayer.FeatureClass
            If pFcls Is Nothing Then Return False

            'test2 them based on sTyp parameter
            Select Case sTyp
                Case "pl"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPolyline Then bSuit = True
                Case "pg"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPolygon Then bSuit = True
                Case "pgpl"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPolygon _
                    Or pFcls.ShapeType = esriGeometryType.esriGeometryPolyline Then bSuit = True
                Case "pnt"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPoint Then bSuit = True
                ' all accepts any shape without checking Z, while allz accepts any shape only when
                ' the class has Z.
                Case "all"
                    bSuit = True
                Case "plz"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        If ETCommon.ET_FCHasZ(pFcls) = True Then bSuit = True
                    End If
                Case "pgz"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        If ETCommon.ET_FCHasZ(pFcls) = True Then bSuit = True
                    End If
                Case "pgplz"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPolygon _
                    Or pFcls.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        If ETCommon.ET_FCHasZ(pFcls) = True Then bSuit = True
                    End If
                Case "plpntz"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPoint _
                    Or pFcls.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        If ETCommon.ET_FCHasZ(pFcls) = True Then bSuit = True
                    End If
                Case "pntz"
                    If pFcls.ShapeType = esriGeometryType.esriGeometryPoint Then
                        If ETCommon.ET_FCHasZ(pFcls) = True Then bSuit = True
                    End If
                Case "allz"
                    If ETCommon.ET_FCHasZ(pFcls) = True Then bSuit = True
            End Select
            ' bSuit stays False for unknown codes and for shapes that fail their code's test.
            Return bSuit

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_IsSuitableAll", False)
            Return False
        Finally
            pEditor = Nothing
            pActLayer = Nothing
            pFcls = Nothing
            pEdLayers = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Draws sText as a text element at pPoint with the given font and color, on the map or the
    ''' layout. lColor goes straight to IRgbColor.RGB, which holds red in the low byte, unlike the
    ''' FromArgb reading in the shape routines. Example: &amp;H302010 gives Red 16, Green 32 and
    ''' Blue 48.
    ''' </summary>
    Public Sub ETS_DrawText(pPoint As IPoint, sText As String, bMap As Boolean, sName As String, _
                        Optional lColor As Integer = 255, _
                        Optional sFontName As String = "Arial", _
                        Optional iFontSize As Integer = 8, _
                        Optional bBold As Boolean = False, _
                        Optional bItalic As Boolean = False, _
                        Optional bUnderline As Boolean = False)

        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMxDocument As IMxDocument = pApp.Document

        Try
            'define a text symbol
            Dim pColor As IRgbColor = New RgbColor
            pColor.RGB = lColor

            'text element
            Dim pTextElement As ITextElement
            pTextElement = New TextElement
            Dim pElement As IElement
            pElement = pTextElement
            ' The point is set as geometry before the symbol, and a Nothing point is not checked,
            ' so it reaches AddElement unchanged.
            pElement.Geometry = pPoint

            Dim oFont As stdole.IFontDisp
            ' A new OLE font is built per call from the name and style flags. The size is set on
            ' the text symbol, not on the font.
            oFont = New stdole.StdFont
            oFont.Name = sFontName
            oFont.Bold = bBold
            oFont.Underline = bUnderline
            oFont.Italic = bItalic

            Dim ptextSymbol As ITextSymbol
            ptextSymbol = New TextSymbol
            ptextSymbol.Font = oFont
            ptextSymbol.Color = pColor
            'text size
            ptextSymbol.Size = iFontSize
            ' Left and bottom alignment anchor the text's lower-left corner at pPoint, so the
            ' label reads to the right of and above the point.
            ptextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            ptextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVABottom

            pTextElement.Symbol = ptextSymbol
            pTextElement.Text = "  " & sText '-----with blank to let places better pointing

            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            Dim pElProp As IElementProperties = pTextElement
            ' The element name lets a later delete or select by sName find this label.
            pElProp.Name = sName

            pGraphicsContainer.AddElement(pElement, 0)

            ' Only the map view gets a partial refresh. Text placed on the layout shows when the
            ' layout next redraws.
            If bMap = True Then
                pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pActiveView.Extent)
            End If

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawText", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Adds a text element with the caller's symbol to pGroupEl, with no leading spaces and no
    ''' refresh. The label appears only after the caller adds the group to a container.
    ''' </summary>
    Public Sub ETS_DrawText1(pPoint As IPoint, sText As String, bMap As Boolean, sName As String, _
                            pTextSymbol As ITextSymbol, pGroupEl As IGroupElement)

        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMxDocument As IMxDocument = pApp.Document

        Try
            'text element
            Dim pTextElement As ITextElement
            pTextElement = New TextElement
            Dim pElement As IElement
            pElement = pTextElement
            pElement.Geometry = pPoint

            pTextElement.Symbol = pTextSymbol
            ' Unlike ETS_DrawText, the text is used exactly as given, so any offset from the point
            ' must come from the caller's symbol.
            pTextElement.Text = sText

            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            Dim pElProp As IElementProperties = pTextElement
            pElProp.Name = sName

            ' Only the group receives the element, so nothing is drawn until the group itself is
            ' placed.
            pGroupEl.AddElement(pElement)

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_DrawText1", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Moves every element whose name is in grNames into one new group named sElName with _Saved
    ''' appended. Each match is cloned into the group, the original is deleted, and the group is
    ''' added to the container. Example: sElName Profile with grNames A and B leaves one group named
    ''' Profile_Saved holding copies of all A and B elements. sElName is not matched itself.
    ''' </summary>
    Public Sub ETS_GroupGraphicsByName(sElName As String, grNames As List(Of String), bMap As Boolean)
        Dim iCount As Integer
        Dim pActiveView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pClone As IClone
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pProp As IElementProperties
        Dim pEnv As IEnvelope
        Dim pGroup As IGroupElement
        Dim pMxDocument As IMxDocument = pApp.Document

        Try
            If bMap = True Then
                pActiveView = pMxDocument.FocusMap
                pGraphicsContainer = pMxDocument.FocusMap
            Else
                pActiveView = pMxDocument.PageLayout
                pGraphicsContainer = pMxDocument.PageLayout
            End If

            ' Reset starts the enumeration from the first element. Next then returns elements one
            ' by one until Nothing.
            pGraphicsContainer.Reset()
            pElement = pGraphicsContainer.Next
            pEnv = New ESRI.ArcGIS.Geometry.EnvelopeClass

            pGroup = New GroupElement
            iCount = 0

            While Not pElement Is Nothing
                iCount = iCount + 1
                pProp = pElement
                ' List.Contains compares each element name against grNames exactly, so names that
                ' differ in case or spacing are not grouped.
                If grNames.Contains(pProp.Name) Then
                    pClone = pElement
                    'add to group
                    pGroup.AddElement(pClone.Clone())
                    'delete original
                    pEnv.Union(pElement.Geometry.Envelope)
                    pGraphicsContainer.DeleteElement(pElement)
                End If
                pElement = pGraphicsContainer.Next
            End While

            pProp = pGroup
            pProp.Name = sElName & "_Saved"
            ' The group is added even when nothing matched, so an empty _Saved group can be
            ' created.
            pGraphicsContainer.AddElement(pGroup, 0)
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_GroupGraphicsByName", False)
        Finally
            ET_ReleaseObject(pMxDocument)
            pActiveView = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pEnv = Nothing
            pProp = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the document's default marker, line or fill symbol for the exact keys Point,
    ''' Polyline and Polygon. Any other key, or a failure, returns Nothing. ETS_DrawSymbol,
    ''' ETS_DrawPolylineGraphic and ETS_DrawPolygonGraphic rely on these keys.
    ''' </summary>
    Public Function ETS_GetDefaultSymbol(sType As String) As ESRI.ArcGIS.Display.ISymbol
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDocument As IMxDocument
        Dim pSymbol As ESRI.ArcGIS.Display.ISymbol = Nothing
        pApp = ETHelperFunctions.m_App
        pMxDocument = pApp.Document

        Try
            ' The document itself is cast to its default-symbol interface. A document that does
            ' not provide it throws here and the routine returns Nothing.
            Dim pBasicDefaults As IBasicDocumentDefaultSymbols = pMxDocument
            Select Case sType
                Case "Point"
                    pSymbol = pBasicDefaults.MarkerSymbol
                Case "Polyline"
                    pSymbol = pBasicDefaults.LineSymbol
                Case "Polygon"
                    pSymbol = pBasicDefaults.FillSymbol
            End Select
            Return pSymbol
        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_GetDefaultSymbol", False)
            Return Nothing
        Finally
            pMxDocument = Nothing
        End Try

    End Function
    Public Sub ETS_PopulateGraphicsDialog()
        '####################################################################
        ' Access Level:  Public
        '1. first check if there are any elements in the map
        ' -  if there are none - display a msgbox and exit sub
        '2. get current extent
        '3. enumerate all graphic elements on the map and update names array
        '4. populate the selection dialog combo box
        '5. update type arrays
        '6. show dialog
        '####################################################################
        Dim bIsArea As Boolean
        ' cName gathers each distinct non-blank element name, and only its keys are used. cType
        ' gathers one key per element kind found, plus AllTypes and, when any area kind was seen,
        ' Area. These keys fill the type box.
        Dim oForm As frmETS_SelectGraphics
        Dim pActView As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement = Nothing
        Dim pElProp As IElementProperties
        Dim pEnv As IEnvelope
        Dim pGraphicSelect As IGraphicsContainerSelect
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDocument.FocusMap
        Dim cName As New Dictionary(Of String, Integer)
        Dim pTemp As IPoint
        Dim sName As String
        Dim sTyp As String
        Dim [cType] As New Dictionary(Of String, Integer)
        oForm = New frmETS_SelectGraphics
        Dim iCounter As Integer

        Try
            ' pTemp takes the upper-left corner of the current map extent.
            pActView = pMap
            pEnv = pActView.Extent
            pTemp = pEnv.UpperLeft

            pGraphicSelect = pMap
            pGraphicsContainer = pMap
            pGraphicsContainer.Reset()
            pElement = pGraphicsContainer.Next
            ' An empty map shows a message and leaves through Exit Sub, and the Finally block
            ' still disposes the form.
            If pElement Is Nothing Then
                MsgBox("No graphic elements in the map")
                Exit Sub
            Else
                [cType].Add("AllTypes", 1)
                bIsArea = False
                Do While Not pElement Is Nothing
                    pElProp = pElement
                    sName = pElProp.Name
                    ' Blank or space-only names are left out of the name list, because the blank
                    ' entry added later already stands for no name filter.
                    If Len(Trim(sName)) > 0 Then
                        If cName.ContainsKey(sName) = False Then cName.Add(sName, 1)
                    End If

                    ' The order of these TypeOf tests decides the label when an element implements
                    ' several interfaces. The first match wins.
                    If TypeOf pElement Is ICircleElement Then
                        sTyp = "Circle"
                        bIsArea = True
                    ElseIf TypeOf pElement Is IEllipseElement Then
                        sTyp = "Ellipse"
                        bIsArea = True
                    ElseIf TypeOf pElement Is IRectangleElement Then
                        sTyp = "Rectangle"
                        bIsArea = True
                    ElseIf TypeOf pElement Is IPictureElement Then
                        sTyp = "Picture"
                    ElseIf TypeOf pElement Is ILineElement Then
                        sTyp = "Line"
                    ElseIf TypeOf pElement Is IMarkerElement Then
                        sTyp = "Marker"
                    ElseIf TypeOf pElement Is IPolygonElement Then
                        sTyp = "Polygon"
                        bIsArea = True
                    ElseIf TypeOf pElement Is IGroupElement Then
                        sTyp = "Group"
                    ElseIf TypeOf pElement Is IInkGraphic Then
                        sTyp = "InkGraphic"
                    ElseIf TypeOf pElement Is ITextElement Then
                        sTyp = "Text"
                    Else
                        sTyp = "Other"
                    End If

                    ' The first element of a kind adds its key with value 1, and later ones add to
                    ' its count. Only the keys are passed to the dialog.
                    If [cType].ContainsKey(sTyp) = False Then
                        [cType].Add(sTyp, 1)
                    Else
                        [cType](sTyp) = [cType](sTyp) + 1
                        [cType]("AllTypes") = [cType]("AllTypes") + 1
                    End If

                    pElement = pGraphicsContainer.Next
                Loop
                ' The Area key matches the Area case in ET_SelectGraphicsByName, which selects
                ' every fill-shape element.
                If bIsArea = True Then
                    If [cType].ContainsKey("Area") = False Then [cType].Add("Area", 1)
                End If
            End If

            ' Setting GWL_HWNDPARENT makes the application's main window the dialog's owner, so it
            ' stays above that window.
            ' Where the Windows API is absent (Mono on Linux) the dialog is shown without that owner.
            Try : SetWindowLong(oForm.Handle.ToInt32, GWL_HWNDPARENT, pApp.hWnd) : Catch ex As EntryPointNotFoundException : End Try

            ' The label shows how many graphics are already selected before the user acts, through
            ' ET_CountSelectedGraphics.
            oForm.labSelected.Text = ET_CountSelectedGraphics().ToString

            ' ET_SelectGraphicsByName compares its option argument against New and Remove, and any
            ' other value adds to the selection.
            oForm.cmbHow.Items.Add("New Selection")
            oForm.cmbHow.Items.Add("Add to Selection")
            oForm.cmbHow.Items.Add("Remove from Selection")
            oForm.cmbHow.Text = "New Selection"
            'there are actually elements in a map at this point
            'add empty names first
            oForm.cmbNames.Items.Add(" ")
            oForm.cmbNames.Text = " "
            For Each sName In cName.Keys
                oForm.cmbNames.Items.Add(sName)
            Next

            'now types
            For Each sTyp In [cType].Keys
                oForm.cmbTypes.Items.Add(sTyp)
            Next
            ' AllTypes is the default so that, with the blank name, the dialog starts by matching
            ' every graphic.
            oForm.cmbTypes.Text = "AllTypes"
            'now show the form
            oForm.ShowDialog()

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ETS_PopulateGraphicsDialog", False)
        Finally
            ' The form is disposed in Finally so its window handle is freed on the empty-map exit,
            ' after the dialog closes and on failure.
            oForm.Dispose()
            ET_ReleaseObject(pMxDocument)
            ET_ReleaseObject(pMap)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the focus-map graphic selection with one group holding clones of the selected
    ''' elements. It returns False when nothing is selected or on failure. The selection bounds are
    ''' captured before any delete so the refresh still covers the removed elements.
    ''' </summary>
    Public Function ET_GroupSelectedGraphics() As Boolean
        '###################################################################################
        ' Access Level:  Public
        '1. get a reference to the currently selected graphic (Usually only one)
        '2. create a group element
        '3. add element to the group element
        '4. delete original graphic
        '###################################################################################
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDocument.FocusMap
        Dim pActiveView As IActiveView
        Dim pScreenDisplay As IScreenDisplay
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEnv As IEnvelope
        Dim pGraphicSelect As IGraphicsContainerSelect
        Dim iCount As Long
        Dim jCount As Long
        Dim pClone As IClone
        Dim pNewElement As IElement
        Dim pGeom As IGeometry
        Dim pGroupElement As IGroupElement


        Try
            pActiveView = pMap
            pScreenDisplay = pActiveView.ScreenDisplay
            pGraphicsContainer = pMap
            pGraphicSelect = pMap

            pGroupElement = New GroupElement

            ' The count is read once, before any delete, and sets how many passes the loop makes.
            iCount = pGraphicSelect.ElementSelectionCount
            If iCount = 0 Then Return False

            pEnv = pGraphicSelect.SelectionBounds(pScreenDisplay)
            ' Index 0 is read on every pass, so the loop depends on each delete removing that
            ' element from the selection and moving the next one to index 0. With 3 selected,
            ' three passes each take index 0.
            For jCount = 0 To iCount - 1
                pElement = pGraphicSelect.SelectedElement(0)
                pClone = pElement
                ' A clone goes into the group because the original is deleted from the container
                ' right after.
                pNewElement = pClone.Clone
                pGroupElement.AddElement(pNewElement)
                pGraphicsContainer.DeleteElement(pElement)
            Next

            ' The new group is unnamed, so name-based deletes and selects do not find it by any
            ' name set earlier.
            pGraphicsContainer.AddElement(pGroupElement, 0)
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            Return True

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ET_GroupSelectedGraphics", False)
            Return False
        Finally
            ET_ReleaseObject(pMxDocument)
            ET_ReleaseObject(pMap)
            pActiveView = Nothing
            pScreenDisplay = Nothing
            pGraphicSelect = Nothing
            pElement = Nothing
            pGeom = Nothing
            pEnv = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Deletes every selected graphic on the focus map, then refreshes the whole view. It returns
    ''' False when nothing was selected or on failure.
    ''' </summary>
    Public Function ET_DeleteSelectedGraphics() As Boolean
        '###################################################################################
        ' Access Level:  Public
        '1. get a reference to the currently selected graphic (Usually only one)
        '2. delete original graphic
        '###################################################################################
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDocument.FocusMap
        Dim pActiveView As IActiveView
        Dim pScreenDisplay As IScreenDisplay
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEnv As IEnvelope
        Dim pGraphicSelect As IGraphicsContainerSelect
        Dim iCount As Long
        Dim jCount As Long
        Dim pGeom As IGeometry

        Try
            pActiveView = pMap
            pScreenDisplay = pActiveView.ScreenDisplay
            pGraphicsContainer = pMap
            pGraphicSelect = pMap

            ' With nothing selected the routine stops before touching the container or the view.
            iCount = pGraphicSelect.ElementSelectionCount
            If iCount = 0 Then Return False

            pEnv = pGraphicSelect.SelectionBounds(pScreenDisplay)
            ' As in ET_GroupSelectedGraphics, index 0 is read on every pass, and the count taken
            ' before the loop caps the passes.
            For jCount = 0 To iCount - 1
                pElement = pGraphicSelect.SelectedElement(0)
                pGraphicsContainer.DeleteElement(pElement)
            Next

            pGraphicsContainer = pMap
            ' A full refresh redraws every phase of the view, not just the graphics, after the
            ' deletes.
            pActiveView.Refresh()

            Return True

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ET_DeleteSelectedGraphics", False)
            Return False
        Finally
            ET_ReleaseObject(pMxDocument)
            ET_ReleaseObject(pMap)
            pActiveView = Nothing
            pScreenDisplay = Nothing
            pGraphicSelect = Nothing
            pElement = Nothing
            pGeom = Nothing
            pEnv = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Changes the focus-map graphic selection by type filter sType and optional exact name
    ''' sElName, and returns the resulting selection count. New clears the selection first, Remove
    ''' unselects matches, and any other value adds matches to the current selection.
    ''' </summary>
    Public Function ET_SelectGraphicsByName(sElName As String, sType As String, sSelectOption As String) As Long
        '######################################################################
        ' Access Level:  Public

        '1. create new instances of objects required
        '2. get a collection of selected graphics
        '----------------------------------------------

        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDocument.FocusMap
        Dim pActiveView As IActiveView
        Dim pScreenDisplay As IScreenDisplay
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProp As IElementProperties
        Dim pEnv As IEnvelope
        Dim pCurEnv As IEnvelope
        Dim pGraphicSelect As IGraphicsContainerSelect
        Dim iCount As Long
        Dim jCount As Long
        Dim bIs As Boolean

        Try
            pActiveView = pMap
            pScreenDisplay = pActiveView.ScreenDisplay
            pEnv = New ESRI.ArcGIS.Geometry.EnvelopeClass
            pCurEnv = New ESRI.ArcGIS.Geometry.EnvelopeClass
            pGraphicSelect = pMap

            iCount = pGraphicSelect.ElementSelectionCount
            ' The bounds of the selection before the change are kept so the refresh can also erase
            ' highlights of elements that end up unselected.
            If iCount > 0 Then pEnv = pGraphicSelect.SelectionBounds(pScreenDisplay)

            If sSelectOption = "New" Then pGraphicSelect.UnselectAllElements()

            'now check existing graphics
            pGraphicsContainer = pMap
            pGraphicsContainer.Reset()
            pElement = pGraphicsContainer.Next
            Do While Not pElement Is Nothing
                bIs = False
                ' An sType outside these cases matches nothing, so only the New clearing can
                ' change the selection.
                Select Case sType
                    Case "Picture"
                        If TypeOf pElement Is IPictureElement Then bIs = True
                    Case "Ellipse"
                        If TypeOf pElement Is IEllipseElement Then bIs = True
                    Case "Circle"
                        If TypeOf pElement Is ICircleElement Then bIs = True
                    Case "Group"
                        If TypeOf pElement Is IGroupElement Then bIs = True
                    Case "InkGraphic"
                        If TypeOf pElement Is IInkGraphic Then bIs = True
                    Case "Line"
                        If TypeOf pElement Is ILineElement Then bIs = True
                    Case "Marker"
                        If TypeOf pElement Is IMarkerElement Then bIs = True
                    Case "Text"
                        If TypeOf pElement Is ITextElement Then bIs = True
                    Case "Polygon"
                        If TypeOf pElement Is IPolygonElement Then bIs = True
                    Case "Rectangle"
                        If TypeOf pElement Is IRectangleElement Then bIs = True
                    Case "Area"
                        ' Area tests for IFillShapeElement, which covers polygons as well as
                        ' rectangles, circles and ellipses.
                        If TypeOf pElement Is IFillShapeElement Then bIs = True
                    Case "AllTypes"
                        bIs = True
                End Select

                If bIs = True Then
                    ' A blank or space-only name disables the name filter, so every element of the
                    ' chosen type is selected or unselected.
                    If Len(Trim(sElName)) <> 0 Then
                        pElProp = pElement
                        If pElProp.Name = sElName Then
                            If sSelectOption = "Remove" Then
                                pGraphicSelect.UnselectElement(pElement)
                            Else
                                pGraphicSelect.SelectElement(pElement)
                            End If
                        End If
                    Else
                        If sSelectOption = "Remove" Then
                            pGraphicSelect.UnselectElement(pElement)
                        Else
                            pGraphicSelect.SelectElement(pElement)
                        End If
                    End If
                End If
                pElement = pGraphicsContainer.Next
            Loop

            ' The count after the change is both the return value and the test for which area to
            ' refresh.
            jCount = pGraphicSelect.ElementSelectionCount
            If jCount > 0 Then
                ' When elements remain selected, the refresh area is their bounds merged with the
                ' earlier selection's bounds, so both new and dropped highlights are redrawn.
                pCurEnv = pGraphicSelect.SelectionBounds(pScreenDisplay)
                If iCount > 0 Then
                    'if already existing selection
                    If pEnv.IsEmpty = False Then pCurEnv.Union(pEnv)
                End If
                If pCurEnv.IsEmpty = False Then
                    ' Expand with asRatio True scales the envelope about its centre, so a 100 by
                    ' 50 envelope becomes 120 by 60. That margin keeps selection handles at the
                    ' edges inside the redraw.
                    pCurEnv.Expand(1.2, 1.2, True)
                    pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pCurEnv)
                End If
            Else
                ' When the selection ends up empty but was not before, only the old bounds are
                ' refreshed, which clears the handles that were removed.
                If iCount > 0 Then
                    If pEnv.IsEmpty = False Then
                        pCurEnv = pEnv
                        pCurEnv.Expand(1.2, 1.2, True)
                        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pCurEnv)
                    End If
                End If
            End If
            ' The returned count reflects the selection after this call.
            Return jCount

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ET_SelectGraphicsByName", False)
            ' A failure returns 0, which looks the same as an empty selection to the caller.
            Return 0
        Finally
            ET_ReleaseObject(pMxDocument)
            ET_ReleaseObject(pMap)

            pActiveView = Nothing
            pScreenDisplay = Nothing
            pGraphicsContainer = Nothing
            pElement = Nothing
            pEnv = Nothing

            pCurEnv = Nothing
            pElProp = Nothing
            pGraphicSelect = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns how many graphics are selected on the focus map, or 0 on failure.
    ''' ETS_PopulateGraphicsDialog shows this number in its labSelected label.
    ''' </summary>
    Public Function ET_CountSelectedGraphics() As Long

        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDocument.FocusMap

        Try
            Dim pGraphicSelect As IGraphicsContainerSelect
            Dim iCount As Long

            ' The map is cast to its graphics-selection interface, which holds the element
            ' selection separately from any feature selection.
            pGraphicSelect = pMap
            iCount = pGraphicSelect.ElementSelectionCount
            Return iCount

        Catch ex As Exception
            Dim strProc As String = ex.Message & ETCommon.ET_GetVerString()
            ET_WriteLogEntry(strProc, "ET_CountSelectedGraphics", False)
            Return 0
        Finally
            ET_ReleaseObject(pMxDocument)
            ET_ReleaseObject(pMap)

        End Try
    End Function
End Module
