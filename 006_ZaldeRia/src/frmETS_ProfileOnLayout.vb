' Copies the profile chart shown in the main profile form onto the ArcMap page layout as one named
' group of graphic elements, at a scale and vertical exaggeration the user types. The constructor
' reads the focus map's data-frame scale and page units through getDataframeScale and picks a
' group name no layout element uses yet. Preview then deletes any earlier group of that name,
' builds a new GroupElement and lets drawProfileOnLayout fill it with the backdrop, both axes,
' each visible layer and optionally the visibility lines. Every drawing routine converts chart
' values to page units with the shared fields dMapScale, zScale, chartBase and layoutUnits, so
' getDataframeScale and drawProfileOnLayout must set them before any of the routines run. Small
' converters turn the chart's .NET colours, dash styles and fonts into ArcObjects symbols; closing
' with OK keeps the last preview and any other close removes it.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ZaldeRia.ZalsaZo
Public Class frmETS_ProfileOnLayout
    Public pPolyline As IPolyline
    ''' <summary>
    ''' _mainForm is the profile form whose cControl supplies everything drawn here: chart pane
    ''' extents and chartBase, axis settings, the colNames order, the ColProfiles and ColSymbology
    ''' collections keyed by name, stored label points and visibility data. Its DisplayType decides
    ''' whether visibility lines are added.
    ''' </summary>
    Private _mainForm As frmETS_Profile
    Private _profileBase As Double = 0
    Private _side As String
    Private _profileBaseLine As IPolyline
    Private _profileLines As List(Of IPolyline)
    Private _profileVertices As List(Of IPolyline)
    Private _profileVerticals As List(Of IPolyline)
    Private _outFileName As String
    Private _saveProfile As Boolean
    Private _saveBaseLine As Boolean
    Private _saveVertices As Boolean
    Private _saveDataPoints As Boolean
    ''' <summary>
    ''' The same string is passed to every ETSGraphics draw call in this form. Removing a preview
    ''' goes through groupName in deleteGraphics, not through this constant.
    ''' </summary>
    Private Const constGraphics As String = "ETSProfile_LayoutGraphics"

    ''' <summary>
    ''' Holds a label's text and its anchor point in page units. drawProfile_Layout collects these
    ''' while it walks the profile points, so all labels can be drawn after the fill, the line and
    ''' the verticals.
    ''' </summary>
    Private Structure labelStruct
        Dim labeltext As String
        Dim labelPoint As IPoint
    End Structure

    ''' <summary>
    ''' These four values are shared by every draw routine. getDataframeScale sets layoutUnits and
    ''' dCoef, and drawProfileOnLayout sets zScale and dMapScale from the text boxes. A distance d
    ''' in map units lands at d / dMapScale on the page, and a height h lands at (h − chartBase) ×
    ''' zScale / dMapScale.
    ''' </summary>
    Private zScale As Double
    Private dMapScale As Double
    Private layoutUnits As Integer
    Private dCoef As Double
    ''' <summary>
    ''' dH and dW are the height and width of the chart frame in page units, set in
    ''' drawProfileOnLayout. The axes reuse them as the far end of grid lines, and
    ''' drawProfile_Layout uses dW to close its fill along the base.
    ''' </summary>
    Private dH As Double
    Private dW As Double
    ''' <summary>
    ''' chartBase is the chart value that maps to page y 0. It is copied from the chart pane at the
    ''' start of each drawing pass, before any Y conversion.
    ''' </summary>
    Private chartBase As Double
    ''' <summary>
    ''' pGroup is the group every element of one preview is added to. cmdPreview_Click creates a
    ''' fresh one for each pass, so the draw routines only work after that assignment.
    ''' </summary>
    Private pGroup As IGroupElement
    ''' <summary>
    ''' groupName is set once in the constructor to a name that no top-level layout element has yet.
    ''' It names each preview group and is the key deleteGraphics removes by.
    ''' </summary>
    Private groupName As String
    ''' <summary>
    ''' One converter handles all unit changes: page units to metres in getDataframeScale, and
    ''' points to page units for tick lengths, symbol sizes, bar widths and text sizes.
    ''' </summary>
    Private pUnitConverter As IUnitConverter = New UnitConverter
    '--------------------------------------------------------------------------
    ' Form Initialization
    '--------------------------------------------------------------------------
    Public Sub New(ByRef mainForm As frmETS_Profile)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            _mainForm = mainForm
            ' getDataframeScale receives the dCoef field by reference (its parameter has the same
            ' name), so this call writes the field. It also sets layoutUnits. Both must be in
            ' place before any drawing, so this call comes first.
            Dim dScale As Double = getDataframeScale(dCoef)
            ' The data-frame scale is shown as a ratio with six decimals. txtScale starts from the
            ' same value, so the first preview draws the profile at the map's own scale until the
            ' user types another.
            txtDataframe.Text = "1 : " + dScale.ToString("F6")
            txtScale.Text = dScale.ToString("F2")
            ' The vertical exaggeration is seeded from the chart's own zScale, so the layout copy
            ' matches the chart until it is edited.
            txtZFactor.Text = _mainForm.cControl.zScale.ToString("F2")
            ' Handling layout
            Dim pApp As IApplication
            Dim pDocument As IMxDocument
            Dim pActiveView As IActiveView
            Dim pGraphicsContainer As IGraphicsContainer
            pApp = m_App
            pDocument = pApp.Document
            ' The page layout object is used through two interfaces: IActiveView here, and
            ' IGraphicsContainer on the next line for scanning existing element names.
            pActiveView = pDocument.PageLayout
            pGraphicsContainer = pDocument.PageLayout

            Dim pElement As IElement
            Dim pElementProperties As IElementProperties
            Dim bFound As Boolean = True
            Dim pTemp As String
            pTemp = "ETSProfile_Layout"
            groupName = pTemp
            ' Searches for a free group name by rescanning the whole layout until no element
            ' carries the candidate name. With ETSProfile_Layout and ETSProfile_Layout1 already
            ' present, the first pass finds the base name and tries ETSProfile_Layout1. The second
            ' pass finds that and tries ETSProfile_Layout2. The third pass finds nothing and the
            ' loop stops.
            Dim i As Integer = 1
            While bFound = True
                ' Reset is needed on every pass because each new candidate must be checked from
                ' the layout's first element again.
                pGraphicsContainer.Reset()
                pElement = pGraphicsContainer.Next
                bFound = False
                While Not pElement Is Nothing
                    pElementProperties = pElement
                    ' Only the names of top-level elements returned by Next are compared; elements
                    ' nested inside other groups are not visited.
                    If pElementProperties.Name = groupName Then
                        bFound = True
                        Exit While
                    End If
                    pElement = pGraphicsContainer.Next
                End While
                If bFound = True Then
                    ' The suffix is appended to the base text in pTemp, not to the previous
                    ' candidate, so names go Layout1, Layout2 rather than Layout12.
                    groupName = pTemp & i.ToString
                    i = i + 1
                End If
            End While
            ' Both buttons are enabled once both text boxes hold values. validatePage keeps them
            ' in step with later edits.
            cmdPreview.Enabled = True
            cmdOK.Enabled = True
        Catch ex As Exception
            ' Errors are written to the log with the form name, the method and the version string,
            ' and the dialog stays open. The routines below follow the same pattern.
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":New", False)
        End Try
    End Sub
    Private Sub txtZScale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZFactor.KeyPress
        Try
            Dim key As Char
            Dim aTextBox As TextBox = sender
            key = e.KeyChar
            ' The result of ET_CheckNumber becomes e.Handled, so a True result discards the key
            ' before it reaches the box.
            e.Handled = ET_CheckNumber(aTextBox, key, False)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any edit of the scale box re-runs validatePage, so clearing the box disables Preview and OK
    ''' at once.
    ''' </summary>
    Private Sub txtBase_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale.TextChanged

        Try
            validatePage()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScale.KeyPress
        Try
            Dim key As Char
            Dim aTextBox As TextBox = sender
            key = e.KeyChar
            ' The scale box uses the same key filter as the z-factor box.
            e.Handled = ET_CheckNumber(aTextBox, key, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtZScale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZFactor.TextChanged
        Try
            ' Edits of the z-factor box re-check the buttons the same way.
            validatePage()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the layout graphics from the current chart and text-box values. The steps must run
    ''' in this order: remove the old graphics, create a new named group, fill it through
    ''' drawProfileOnLayout, add it to the layout, then redraw the page.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreview.Click
        Dim pApp As IApplication
        Dim pDoc As IMxDocument

        Dim pAcvView As IActiveView
        Dim pGraphicsContainer As IGraphicsContainer

        pApp = m_App
        pDoc = pApp.Document

        Try
            pAcvView = pDoc.PageLayout
            pGraphicsContainer = pDoc.PageLayout
            Dim pElementProperties As IElementProperties
            'create new graphics group
            Dim ext As IEnvelope = pAcvView.Extent
            ' Deleting by groupName first means repeated previews replace the earlier group
            ' instead of stacking copies on the page.
            deleteGraphics()
            pGroup = New GroupElement
            pElementProperties = pGroup
            ' The name lets the next preview, the close handler and a later instance's name search
            ' find this group.
            pElementProperties.Name = groupName
            ' All draw routines add their elements to pGroup, so the group must exist before this
            ' call. If drawing fails part way, the partly filled group is still added below.
            drawProfileOnLayout()
            ' The second argument of AddElement is the z-order value given to the new group.
            pGraphicsContainer.AddElement(pGroup, 0)
            ' Only the background drawing phase is refreshed, over the extent captured before
            ' drawing.
            pAcvView.PartialRefresh(esriViewDrawPhase.esriViewBackground, Nothing, ext)
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":cmdPreview_Click", False)
        End Try

    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            ' DialogResult is set before Close because the FormClosed handler reads it to decide
            ' whether the preview graphics stay. OK draws nothing itself; it keeps whatever the
            ' last preview added.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try
            ' A Cancel result makes the FormClosed handler delete the preview group.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Draws the whole chart into pGroup in page units, with the chart's lower-left corner at
    ''' (0,0): the backdrop, the X and Y axes, each visible layer from colNames, and visibility
    ''' lines when that display is active. It also sets zScale, dMapScale, dH, dW and chartBase,
    ''' which the routines it calls depend on.
    ''' </summary>
    Private Sub drawProfileOnLayout()
        Try
            ' start by drawing the dataframe outline

            Dim dchartHeight, dchartLength, dxmin, dxmax, dymin, dymax As Double

            ' The pane extents are in chart units: x as station distance in map units, y as height
            ' values.
            dchartLength = _mainForm.cControl.chartPane.paneWidth
            dchartHeight = _mainForm.cControl.chartPane.paneHeight
            dxmin = _mainForm.cControl.chartPane.xMin
            dxmax = _mainForm.cControl.chartPane.xMax
            dymin = _mainForm.cControl.chartPane.yMin
            dymax = _mainForm.cControl.chartPane.yMax

            ' Save fill color
            Dim lFillColor As Integer
            lFillColor = _mainForm.cControl.chartFill.pColor.ToArgb

            ' Save line color
            Dim lLineColor As Integer
            lLineColor = _mainForm.cControl.chartLine.color.ToArgb
            Dim lWidth As Integer = CInt(_mainForm.cControl.chartLine.width)
            ' chartBase must be copied before the axes and layers are drawn, because every Y
            ' conversion subtracts it.
            chartBase = _mainForm.cControl.chartPane.chartBase
            Dim pFill As IFillSymbol
            Dim pLine As ILineSymbol
            ' The backdrop uses the chart's fill with the chart line as its outline. If
            ' getFillSymbol returns Nothing, the Outline assignment throws and the handler below
            ' logs it, leaving the group empty.
            pFill = getFillSymbol(_mainForm.cControl.chartFill)
            pLine = getLineSymbol(_mainForm.cControl.chartLine)
            pFill.Outline = pLine

            ' validatePage only makes sure the boxes are not empty. Text that CDbl cannot read
            ' throws here and is logged, and nothing is drawn.
            zScale = CDbl(txtZFactor.Text)
            ' Example: a typed scale of 10000 on an inch page over a metre map gives dCoef 0.0254
            ' and dMapScale 254, so 2540 m of profile becomes 10 inches on the page.
            dMapScale = CDbl(txtScale.Text) * dCoef
            ' A zero scale ends the pass here, before any division by it. A failed
            ' getDataframeScale also leaves a zero scale.
            If dMapScale = 0 Then Exit Sub
            ' Continuing the example, heights from 100 to 300 with a z-factor of 2 give dH = 200 ×
            ' 2 / 254 ≈ 1.57 inches.
            dH = (dymax - dymin) * zScale / dMapScale
            dW = (dxmax - dxmin) / dMapScale

            ' Draw the backdrop first
            Dim pRing As IRing
            Dim pPol As IGeometryCollection
            Dim pPoints As IPointCollection
            Dim pPoint As IPoint
            ' The backdrop ring runs (0,0), (0,dH), (dW,dH), (dW,0). Close then adds the last edge
            ' back to the origin, so the ring forms a closed polygon part.
            pPoints = New Ring
            pPol = New Polygon
            pPoint = New Point
            pPoint.PutCoords(0, 0)
            pPoints.AddPoint(pPoint)
            pPoint = New Point
            pPoint.PutCoords(0, dH)
            pPoints.AddPoint(pPoint)
            pPoint = New Point
            pPoint.PutCoords(dW, dH)
            pPoints.AddPoint(pPoint)
            pPoint = New Point
            pPoint.PutCoords(dW, 0)
            pPoints.AddPoint(pPoint)
            'close polygon
            pRing = pPoints
            pRing.Close()
            ' The closed ring becomes the only part of the backdrop polygon. The backdrop is the
            ' first element added to the group, before the axes and layers.
            pPol.AddGeometry(pRing)
            'draw polygon on chart
            ETSGraphics.ETS_DrawPolygon1(pPol, False, constGraphics, pFill, pGroup)

            ' Plot the Chart Frame
            drawXAxis_Layout()
            ' The axes are drawn after the backdrop and before the layers. Both need dH, dW,
            ' zScale, dMapScale and chartBase set above.
            drawYAxis_Layout()

            Dim i As Integer
            Dim sNam As String
            Dim pProfile As profileSymbology
            Dim pProf As Profile
            Dim pIntersect As pInter
            Dim pPoint1 As ZalsaZo.pPoint

            ' Layers are visited from the last name in colNames to the first, so the first-listed
            ' layer is added to the group last.
            For i = _mainForm.cControl.colNames.Count - 1 To 0 Step -1
                ' reset name
                sNam = _mainForm.cControl.colNames.Item(i).pName
                ' reset profile
                If TypeOf (_mainForm.cControl.ColProfiles.Item(sNam)) Is Profile Then
                    pProfile = _mainForm.cControl.ColSymbology(sNam)
                    If pProfile.visible Then
                        pProf = _mainForm.cControl.ColProfiles(sNam)
                        drawProfile_Layout(sNam, pProf, pProfile)
                    End If
                ElseIf TypeOf (_mainForm.cControl.ColProfiles.Item(sNam)) Is pInter Then
                    pProfile = _mainForm.cControl.ColSymbology(sNam)
                    If pProfile.visible Then
                        pIntersect = _mainForm.cControl.ColProfiles(sNam)
                        drawInter_Layout(sNam, pIntersect, pProfile)
                    End If
                ElseIf TypeOf (_mainForm.cControl.ColProfiles.Item(sNam)) Is ZalsaZo.pPoint Then
                    pProfile = _mainForm.cControl.ColSymbology(sNam)
                    If pProfile.visible Then
                        pPoint1 = _mainForm.cControl.ColProfiles(sNam)
                        drawPoint_Layout(sNam, pPoint1, pProfile)
                    End If
                End If
            Next
            'draw visibility, if exists and is set as display type
            If _mainForm.DisplayType = "Visibility" Then
                drawVisibility_Layout(_mainForm.cControl.visCollection, _mainForm.cControl.visSymbology)
            End If

        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":drawProfileOnLayout", False)
        End Try
    End Sub
    ''' <summary>
    ''' Enables Preview and OK only when both text boxes are non-empty. Both are disabled first, so
    ''' any failure leaves them off.
    ''' </summary>
    Private Sub validatePage()
        Try
            cmdPreview.Enabled = False
            cmdOK.Enabled = False
            If Not txtZFactor.Text = String.Empty Then
                If Not txtScale.Text = String.Empty Then
                    cmdPreview.Enabled = True
                    cmdOK.Enabled = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes the elements named groupName through ETSGraphics. Any error is ignored, so a preview
    ''' or close still goes ahead when there is nothing to delete.
    ''' </summary>
    Private Sub deleteGraphics()
        Try
            ETSGraphics.ETS_DeleteGraphicElements(groupName, False, False)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the focus map's data-frame scale. As side results it sets layoutUnits and writes
    ''' dCoef (map units per page unit) through its by-reference argument. It also makes the page
    ''' layout the document's active view.
    ''' </summary>
    Function getDataframeScale(ByRef dCoef As Double) As Double
        Dim pApp As IApplication
        Dim pDocument As IMxDocument
        Dim pMap As IMap
        Dim pLayout As IPageLayout
        Dim pActiveView As IActiveView
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pMapFrame As IMapFrame
        Dim dScale As Double
        pApp = m_App
        pDocument = pApp.Document
        pMap = pDocument.FocusMap
        pLayout = pDocument.PageLayout
        pActiveView = pLayout
        pGraphicsContainer = pLayout

        Try
            ' FindFrame locates the layout frame that holds the focus map; that frame's MapScale
            ' is the value returned.
            pMapFrame = pGraphicsContainer.FindFrame(pMap)
            ' update active view to layout 
            pDocument.ActiveView = pLayout
            ' find layout units
            Dim pPage As IPage
            pPage = pLayout.Page
            ' Page units are kept in layoutUnits, and every later points-to-page conversion uses
            ' them.
            layoutUnits = pPage.Units
            ' find map scale 
            Dim pCS As ISpatialReference
            pCS = pMap.SpatialReference
            Dim pPROJ As IProjectedCoordinateSystem
            Dim pUnit As ILinearUnit
            Dim dToMeter As Double
            Dim dFromMeter As Double
            ' The map's spatial reference is treated as projected. With any other kind this cast
            ' throws and the error is logged. The function then returns 0 and dCoef keeps its
            ' previous value, so drawProfileOnLayout stops at its zero-scale check.
            pPROJ = pCS
            pUnit = pPROJ.CoordinateUnit
            ' MetersPerUnit is 1 for a metre-based projection and 0.3048 for international feet.
            ' With an inch page, dCoef therefore becomes 0.0254 or about 0.0833.
            dToMeter = pUnit.MetersPerUnit
            ' now transform that to layout units
            dFromMeter = pUnitConverter.ConvertUnits(1, CType(layoutUnits, esriUnits), esriUnits.esriMeters)
            ' dFromMeter is metres per layout unit, since ConvertUnits turns 1 layout unit into
            ' metres (0.0254 for an inch page). dCoef, set below, divides it by the map's
            ' metres per coordinate unit, and drawProfileOnLayout multiplies the typed profile
            ' scale by dCoef.
            dScale = pMapFrame.MapScale
            'now factor in meter conversion into scale
            dCoef = dFromMeter / dToMeter

            ' The returned scale is the data frame's own; dCoef is what adapts it to the profile's
            ' map units and the page units.
            Return dScale
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getDataframeScale", False)
        Finally
            ' The Finally block only clears local references and does not change the return value.
            pDocument = Nothing
            pActiveView = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Turns the chart's Fill settings into an ArcObjects fill symbol: solid, one of six hatch
    ''' patterns, a linear gradient, or a no-colour fill. Any other type gives Nothing. Only the RGB
    ''' parts of the .NET colours are copied, not their alpha channel.
    ''' </summary>
    Private Function getFillSymbol(ByVal pFill As Fill) As IFillSymbol
        Try
            If pFill.pType = fillType.Solid Then
                Dim pFillSymbol As ISimpleFillSymbol
                Dim pFillColor As IRgbColor
                pFillSymbol = New SimpleFillSymbol
                pFillColor = New RgbColor
                With pFill.pColor
                    pFillColor.Red = .R
                    pFillColor.Green = .G
                    pFillColor.Blue = .B
                End With
                pFillSymbol.Color = pFillColor
                pFillSymbol.Style = esriSimpleFillStyle.esriSFSSolid
                Return pFillSymbol
            ElseIf pFill.pType = fillType.Hatch Then
                Dim pFillSymbol As ISimpleFillSymbol
                Dim pFillColor As IRgbColor
                pFillSymbol = New SimpleFillSymbol
                pFillColor = New RgbColor
                With pFill.pColor
                    pFillColor.Red = .R
                    pFillColor.Green = .G
                    pFillColor.Blue = .B
                End With
                pFillSymbol.Color = pFillColor
                ' Only these six HatchStyle values are mapped; any other hatch leaves the symbol's
                ' default style in place.
                Select Case pFill.pHatch
                    Case Drawing2D.HatchStyle.Horizontal
                        pFillSymbol.Style = esriSimpleFillStyle.esriSFSHorizontal
                    Case Drawing2D.HatchStyle.Vertical
                        pFillSymbol.Style = esriSimpleFillStyle.esriSFSVertical
                    Case Drawing2D.HatchStyle.ForwardDiagonal
                        pFillSymbol.Style = esriSimpleFillStyle.esriSFSForwardDiagonal
                    Case Drawing2D.HatchStyle.BackwardDiagonal
                        pFillSymbol.Style = esriSimpleFillStyle.esriSFSBackwardDiagonal
                    Case Drawing2D.HatchStyle.Cross
                        pFillSymbol.Style = esriSimpleFillStyle.esriSFSCross
                    Case Drawing2D.HatchStyle.DiagonalCross
                        pFillSymbol.Style = esriSimpleFillStyle.esriSFSDiagonalCross
                End Select

                Return pFillSymbol
            ElseIf pFill.pType = fillType.Gradient Then
                ' Gradient fills use an HSV colour ramp between the two Fill colours.
                Dim pAlRamp As IAlgorithmicColorRamp
                Dim pFillSymbol As IGradientFillSymbol
                Dim pStartFillColor As IRgbColor
                Dim pEndFillColor As IRgbColor
                pFillSymbol = New GradientFillSymbol
                pStartFillColor = New RgbColor
                With pFill.pColor
                    pStartFillColor.Red = .R
                    pStartFillColor.Green = .G
                    pStartFillColor.Blue = .B
                End With
                pEndFillColor = New RgbColor
                With pFill.pColor2
                    pEndFillColor.Red = .R
                    pEndFillColor.Green = .G
                    pEndFillColor.Blue = .B
                End With
                Dim pGradientMode As Drawing2D.LinearGradientMode
                pGradientMode = pFill.pGradientMode
                pAlRamp = New AlgorithmicColorRamp
                ' The ramp runs from pColor2 as FromColor to pColor as ToColor.
                pAlRamp.FromColor = pEndFillColor
                pAlRamp.ToColor = pStartFillColor
                pAlRamp.Algorithm = esriColorRampAlgorithm.esriHSVAlgorithm
                pFillSymbol.ColorRamp = pAlRamp
                ' The .NET gradient direction becomes an angle: Horizontal 0, Vertical 90,
                ' BackwardDiagonal 45, ForwardDiagonal −45. Any other mode leaves the angle at its
                ' default.
                If pGradientMode = Drawing2D.LinearGradientMode.Horizontal Then
                    pFillSymbol.GradientAngle = 0
                ElseIf pGradientMode = Drawing2D.LinearGradientMode.Vertical Then
                    pFillSymbol.GradientAngle = 90
                ElseIf pGradientMode = Drawing2D.LinearGradientMode.BackwardDiagonal Then
                    pFillSymbol.GradientAngle = 45
                ElseIf pGradientMode = Drawing2D.LinearGradientMode.ForwardDiagonal Then
                    pFillSymbol.GradientAngle = -45
                End If
                ' GradientPercentage 0.75 and 32 intervals set how much of the shape the ramp
                ' covers and how many colour bands it is split into.
                pFillSymbol.GradientPercentage = 0.75
                pFillSymbol.IntervalCount = 32
                pFillSymbol.Style = esriGradientFillStyle.esriGFSLinear
                Return pFillSymbol
            ElseIf pFill.pType = fillType.None Then
                Dim pFillSymbol As ISimpleFillSymbol
                Dim pFillColor As IRgbColor
                pFillSymbol = New SimpleFillSymbol
                pFillColor = New RgbColor
                With pFill.pColor
                    pFillColor.Red = .R
                    pFillColor.Green = .G
                    pFillColor.Blue = .B
                    ' A Transparency of 0, which ArcObjects treats as no colour, makes the None
                    ' type draw an empty interior while the outline set by the caller remains.
                    pFillColor.Transparency = 0
                End With
                pFillSymbol.Color = pFillColor
                pFillSymbol.Style = esriSimpleFillStyle.esriSFSSolid
                Return pFillSymbol
            Else
                ' Unrecognised fill types return Nothing. drawProfile_Layout tests for this before
                ' drawing its polygon.
                Return Nothing
            End If
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getFillSymbol", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a solid fill for a category definition: pColor fills the shape and pColor2 becomes a
    ''' 1-point solid outline. The Bar form of drawPoint_Layout uses it.
    ''' </summary>
    Private Function getFillFromDef(ByVal pDef As graphDefinition) As IFillSymbol
        Try
            Dim pFillSymbol As ISimpleFillSymbol = New SimpleFillSymbol
            Dim pOutlineColor As IRgbColor
            Dim pFillColor As IRgbColor
            Dim pOutline As ISimpleLineSymbol = New SimpleLineSymbol

            pFillColor = New RgbColor
            pOutlineColor = New RgbColor
            With pDef.pColor
                pFillColor.Red = .R
                pFillColor.Green = .G
                pFillColor.Blue = .B
            End With
            pFillSymbol.Color = pFillColor
            With pDef.pColor2
                pOutlineColor.Red = .R
                pOutlineColor.Green = .G
                pOutlineColor.Blue = .B
            End With
            pOutline.Color = pOutlineColor
            pOutline.Style = esriSimpleLineStyle.esriSLSSolid
            pOutline.Width = 1
            pFillSymbol.Outline = pOutline
            pFillSymbol.Style = esriSimpleFillStyle.esriSFSSolid
            Return pFillSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getFillFromDef", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Turns a chart line setting into a simple line symbol: RGB colour, width as given, and a dash
    ''' style mapped from the .NET DashStyle. Custom and other unmapped dash styles keep the
    ''' symbol's default style.
    ''' </summary>
    Private Function getLineSymbol(ByVal pLine As BaseLine) As ILineSymbol
        Try
            Dim pLineSymbol As ISimpleLineSymbol
            Dim pLineColor As IRgbColor
            pLineSymbol = New SimpleLineSymbol
            pLineColor = New RgbColor
            With pLine.color
                pLineColor.Red = .R
                pLineColor.Green = .G
                pLineColor.Blue = .B
            End With
            pLineSymbol.Color = pLineColor
            Dim pStyle As Drawing2D.DashStyle
            Dim Lwidth As Single
            Lwidth = pLine.width
            pLineSymbol.Width = Lwidth
            pStyle = pLine.style
            If pStyle = Drawing2D.DashStyle.Solid Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSSolid
            ElseIf pStyle = Drawing2D.DashStyle.Dash Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDash
            ElseIf pStyle = Drawing2D.DashStyle.Dot Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDot
            ElseIf pStyle = Drawing2D.DashStyle.DashDot Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDashDot
            ElseIf pStyle = Drawing2D.DashStyle.DashDotDot Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDashDotDot
            End If
            Return pLineSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getLineSymbol", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Does the same conversion as getLineSymbol, but from a category definition: pColor, pSize as
    ''' width, and the dash style that profileHelper.getDashStyle derives from lineType. The Line
    ''' form of drawPoint_Layout uses it.
    ''' </summary>
    Private Function getLineFromDef(ByVal pDef As graphDefinition) As ILineSymbol
        Try
            Dim pLineSymbol As ISimpleLineSymbol
            Dim pLineColor As IRgbColor
            pLineSymbol = New SimpleLineSymbol
            pLineColor = New RgbColor
            With pDef.pColor
                pLineColor.Red = .R
                pLineColor.Green = .G
                pLineColor.Blue = .B
            End With
            pLineSymbol.Color = pLineColor
            Dim pStyle As Drawing2D.DashStyle
            Dim Lwidth As Single
            Lwidth = pDef.pSize
            pLineSymbol.Width = Lwidth
            pStyle = profileHelper.getDashStyle(pDef.lineType)
            If pStyle = Drawing2D.DashStyle.Solid Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSSolid
            ElseIf pStyle = Drawing2D.DashStyle.Dash Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDash
            ElseIf pStyle = Drawing2D.DashStyle.Dot Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDot
            ElseIf pStyle = Drawing2D.DashStyle.DashDot Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDashDot
            ElseIf pStyle = Drawing2D.DashStyle.DashDotDot Then
                pLineSymbol.Style = esriSimpleLineStyle.esriSLSDashDotDot
            End If
            Return pLineSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getLineFromDef", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a simple marker from a chart Symbol: fill from Fill.pColor, a 1-point outline in the
    ''' border colour, and the size as given.
    ''' </summary>
    Private Function getMarkerSymbol(ByVal pSymbol As Symbol) As IMarkerSymbol
        Try
            Dim pMarkerSymbol As ISimpleMarkerSymbol
            Dim pFillColor, pOutlineColor As IRgbColor
            pMarkerSymbol = New SimpleMarkerSymbol
            pFillColor = New RgbColor
            pOutlineColor = New RgbColor
            With pSymbol.Fill.pColor
                pFillColor.Red = .R
                pFillColor.Green = .G
                pFillColor.Blue = .B
            End With
            pMarkerSymbol.Color = pFillColor
            With pSymbol.Border.color
                pOutlineColor.Red = .R
                pOutlineColor.Green = .G
                pOutlineColor.Blue = .B
            End With
            pMarkerSymbol.OutlineColor = pOutlineColor
            pMarkerSymbol.Outline = True
            pMarkerSymbol.OutlineSize = 1
            Dim lSize As Single
            lSize = pSymbol.Size
            pMarkerSymbol.Size = lSize
            ' Plus maps to the cross style and XCross to the X style. Any unmapped type falls back
            ' to a circle.
            Select Case pSymbol.Type
                Case symbolType.Circle
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
                Case symbolType.Square
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSSquare
                Case symbolType.Diamond
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSDiamond
                Case symbolType.Plus
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCross
                Case symbolType.XCross
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSX
                Case Else
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
            End Select
            Return pMarkerSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getMarkerSymbol", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a marker from a category definition instead: pColor fill, pColor2 outline, pSize as
    ''' size, and the shape profileHelper.getSymbolType reads from pSymbol. It uses the same
    ''' fallback to a circle.
    ''' </summary>
    Private Function getMarkerFromDef(ByVal pDef As graphDefinition) As IMarkerSymbol
        Try
            Dim pMarkerSymbol As ISimpleMarkerSymbol
            Dim pFillColor, pOutlineColor As IRgbColor
            pMarkerSymbol = New SimpleMarkerSymbol
            pFillColor = New RgbColor
            pOutlineColor = New RgbColor
            With pDef.pColor
                pFillColor.Red = .R
                pFillColor.Green = .G
                pFillColor.Blue = .B
            End With
            pMarkerSymbol.Color = pFillColor
            With pDef.pColor2
                pOutlineColor.Red = .R
                pOutlineColor.Green = .G
                pOutlineColor.Blue = .B
            End With
            pMarkerSymbol.OutlineColor = pOutlineColor
            pMarkerSymbol.Outline = True
            pMarkerSymbol.OutlineSize = 1
            Dim lSize As Single
            lSize = pDef.pSize
            pMarkerSymbol.Size = lSize
            Dim sType As symbolType = profileHelper.getSymbolType(pDef.pSymbol)
            Select Case sType
                Case symbolType.Circle
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
                Case symbolType.Square
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSSquare
                Case symbolType.Diamond
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSDiamond
                Case symbolType.Plus
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCross
                Case symbolType.XCross
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSX
                Case Else
                    pMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
            End Select
            Return pMarkerSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getMarkerFromDef", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' This fill is drawn behind labels when labelBackDisplay is on: a solid labelBackground colour
    ''' with a 1-point solid labelBorder outline.
    ''' </summary>
    Private Function getLabelBackground(ByVal pSymbol As Symbol) As IFillSymbol
        Try
            Dim pFillSymbol As ISimpleFillSymbol
            Dim pLineSymbol As ISimpleLineSymbol
            Dim pFillColor, pOutlineColor As IRgbColor
            pFillSymbol = New SimpleFillSymbol
            pLineSymbol = New SimpleLineSymbol
            pFillColor = New RgbColor
            With pSymbol.labelBackground
                pFillColor.Red = .R
                pFillColor.Green = .G
                pFillColor.Blue = .B
            End With
            pFillSymbol.Color = pFillColor
            pOutlineColor = New RgbColor
            With pSymbol.labelBorder
                pOutlineColor.Red = .R
                pOutlineColor.Green = .G
                pOutlineColor.Blue = .B
            End With
            pLineSymbol.Color = pOutlineColor
            pLineSymbol.Width = 1
            pLineSymbol.Style = esriSimpleLineStyle.esriSLSSolid
            pFillSymbol.Outline = pLineSymbol
            pFillSymbol.Style = esriSimpleFillStyle.esriSFSSolid
            Return pFillSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getLabelBackground", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the text symbol for layer labels from the Symbol's label font and colour. Left and
    ''' bottom alignment put the text's lower-left corner on the given point, which is the corner
    ''' the label placement code computes.
    ''' </summary>
    Private Function getTextSymbol(ByVal pSymbol As Symbol) As ITextSymbol
        Try
            Dim pTextSymbol As ITextSymbol
            pTextSymbol = New TextSymbol
            Dim pFnt As stdole.IFontDisp
            Dim pColor As IRgbColor
            pFnt = New stdole.StdFont
            With pSymbol.labelFont
                pFnt.Name = .Name
                pFnt.Bold = .Bold
                pFnt.Italic = .Italic
                pFnt.Underline = .Underline
            End With
            pTextSymbol.Font = pFnt
            ' The size is copied as the font reports it; no unit conversion happens here.
            pTextSymbol.Size = pSymbol.labelFont.Size
            With pSymbol.labelColor
                pColor = New RgbColor()
                pColor.Red = .R
                pColor.Green = .G
                pColor.Blue = .B
            End With
            pTextSymbol.Color = pColor
            pTextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pTextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
            Return pTextSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getTextSymbol", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The axes use this overload and override its lower-left alignment after the call.
    ''' </summary>
    Private Function getTextSymbol(ByVal pFont As System.Drawing.Font, ByVal textColor As Drawing.Color) As ITextSymbol
        Try
            Dim pTextSymbol As ITextSymbol
            pTextSymbol = New TextSymbol
            Dim pFnt As stdole.IFontDisp
            pFnt = New stdole.StdFont
            With pFont
                pFnt.Name = pFont.Name
                pFnt.Bold = pFont.Bold
                pFnt.Italic = pFont.Italic
                pFnt.Underline = pFont.Underline
            End With
            pTextSymbol.Font = pFnt
            pTextSymbol.Size = pFont.Size
            Dim pColor As IRgbColor
            pColor = New RgbColor
            With textColor
                pColor.Red = .R
                pColor.Green = .G
                pColor.Blue = .B
            End With
            pTextSymbol.Color = pColor
            pTextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pTextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
            Return pTextSymbol
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":getTextSymbol", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Measures sText with the given text symbol on the layout's screen display. It returns an
    ''' envelope whose lower-left corner is pPoint and whose size is in page units. Callers use only
    ''' Width and Height; on error it returns Nothing.
    ''' </summary>
    Function ETS_GetTextSize(ByVal pPoint As IPoint, ByVal sText As String, ByRef pTextSymbol As ITextSymbol) As IEnvelope
        Dim pApp As IApplication
        Dim pDocument As IMxDocument
        Dim pActiveView As IActiveView
        Dim pScreenDisplay As IScreenDisplay

        pApp = m_App
        pDocument = pApp.Document
        pActiveView = pDocument.PageLayout
        pScreenDisplay = pActiveView.ScreenDisplay
        Dim sngWidth As Double
        Dim sngHieght As Double
        Try
            Dim pPageLayout As IPageLayout
            Dim pPage As IPage
            pPageLayout = pDocument.PageLayout
            pPage = pPageLayout.Page
            ' GetTextSize needs the display's device context, so the measurement is bracketed by
            ' StartDrawing and FinishDrawing.
            pScreenDisplay.StartDrawing(pScreenDisplay.hDC, pScreenDisplay.ActiveCache)
            pTextSymbol.GetTextSize(pScreenDisplay.hDC, pScreenDisplay.DisplayTransformation, sText, sngWidth, sngHieght)
            pScreenDisplay.FinishDrawing()
            Dim dWidth, dHeight As Double
            ' The measured size is treated as points and converted to page units. A string 36
            ' points wide on an inch page comes out 0.5 inch wide.
            dWidth = pUnitConverter.ConvertUnits(sngWidth, esriUnits.esriPoints, layoutUnits)
            dHeight = pUnitConverter.ConvertUnits(sngHieght, esriUnits.esriPoints, layoutUnits)
            Dim pEnv As IEnvelope
            pEnv = New Envelope
            ' The envelope's lower-left corner is the anchor point; the placement code shifts it
            ' later.
            pEnv.XMin = pPoint.X
            pEnv.YMin = pPoint.Y
            pEnv.Width = dWidth
            pEnv.Height = dHeight
            Return pEnv
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":ETS_GetTextSize", False)
            Return Nothing
        Finally
            pDocument = Nothing
            pActiveView = Nothing
            pScreenDisplay = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Draws the X axis along the chart base. It adds vertical grid lines across the frame and
    ''' downward ticks at round station values, with a label under each major tick.
    ''' </summary>
    Private Sub drawXAxis_Layout()
        Try
            Dim pPoint As IPoint
            pPoint = New Point
            Dim sngMin, sngInc, sngStart, sngEnd, sngW As Single
            Dim iExp As Integer
            sngMin = _mainForm.cControl.chartPane.xMin
            sngEnd = _mainForm.cControl.chartPane.xMax
            sngStart = sngMin

            Dim pf, ph, pr As Double
            ' The tick interval is a round number near range / numLabels. Example: stations 0 to
            ' 2500 with 5 labels give pr = 500, pf = floor(log10 500) = 2, ph = 100, and pr / ph =
            ' 5.
            pr = (sngEnd - sngMin) / _mainForm.cControl.xAxis.numLabels
            pf = Math.Floor(Math.Log10(pr))
            ph = 10 ^ pf
            pf = pr / ph
            ' The mantissa is rounded up to 2, 5 or 10; exactly 1 stays 1. With 5 the interval
            ' stays 500. A range giving pr = 730 has mantissa 7.3, which becomes 10, for an
            ' interval of 1000.
            If pf > 5 Then
                pf = 10
            ElseIf pf > 2 Then
                pf = 5
            ElseIf pf > 1 Then
                pf = 2
            End If
            sngInc = pf * ph
            ' minorScale is the number of steps per major interval. With 5 and an interval of 500,
            ' a mark falls every 100; with 1, every mark is major.
            sngW = _mainForm.cControl.xAxis.minorScale

            ' 10-21-05: DO NOT PLOT VALUES OUTSIDE OF FULL RANGE
            iExp = (CInt(sngMin / sngInc)) - 1
            ' The start is a multiple of the interval, one step below min / interval rounded by
            ' CInt, so major marks fall on round values. Example: min 120 and interval 500 give
            ' CInt(0.24) − 1 = −1 and a start of −500.
            sngStart = sngInc * iExp
            Dim pText As String
            Dim pGridMajor, pGridMinor, pTickMajor, pTickMinor As ILineSymbol
            Dim pTextSymbol As ITextSymbol

            pGridMajor = getLineSymbol(_mainForm.cControl.xAxis.majorGrid)
            pGridMinor = getLineSymbol(_mainForm.cControl.xAxis.minorGrid)
            pTickMajor = getLineSymbol(_mainForm.cControl.xAxis.majorTick)
            pTickMinor = getLineSymbol(_mainForm.cControl.xAxis.minorTick)
            pTextSymbol = getTextSymbol(_mainForm.cControl.xAxis.axizFont, _mainForm.cControl.xAxis.tColor)
            pTextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
            pTextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVATop

            Dim iCount As Integer = 0
            Dim dX As Double
            Dim dLayoutX As Double
            dX = sngStart
            ' The loop stops before reaching the maximum, so no mark is drawn exactly at xMax.
            While dX < sngEnd
                ' range check
                If dX >= sngMin And dX <= sngEnd Then
                    Dim pPline, pPLine2 As IPolyline
                    pPline = New Polyline
                    pPLine2 = New Polyline
                    ' find layout point
                    dLayoutX = dX / dMapScale
                    pPoint = New Point
                    pPoint.PutCoords(dLayoutX, 0)
                    pPline.FromPoint = pPoint
                    pPLine2.FromPoint = pPoint
                    pPoint = New Point
                    pPoint.PutCoords(dLayoutX, dH)
                    pPline.ToPoint = pPoint

                    Dim dHeight As Double
                    dHeight = _mainForm.cControl.xAxis.majorTickLength
                    Dim dMinorHeight As Double
                    dMinorHeight = _mainForm.cControl.xAxis.minorTickLength
                    ' Tick lengths are stored in points and converted to page units. These
                    ' converted values replace the raw ones read just above.
                    dHeight = pUnitConverter.ConvertUnits(_mainForm.cControl.xAxis.majorTickLength, esriUnits.esriPoints, layoutUnits)
                    dMinorHeight = pUnitConverter.ConvertUnits(_mainForm.cControl.xAxis.minorTickLength, esriUnits.esriPoints, layoutUnits)
                    If iCount = 0 Then
                        pPoint = New Point
                        ' Major ticks hang below the base, from y 0 down to minus the tick length.
                        ' The label is anchored at the tick's lower end.
                        pPoint.PutCoords(dLayoutX, -dHeight)
                        pPLine2.ToPoint = pPoint
                        If _mainForm.cControl.xAxis.majorGrid.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPline, False, constGraphics, pGridMajor, pGroup)
                        End If
                        If _mainForm.cControl.xAxis.majorTick.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPLine2, False, constGraphics, pTickMajor, pGroup)
                        End If
                        ' Labels show the station rounded to a whole number.
                        pText = dX.ToString("F0")
                        Dim pTextEnvelope As IEnvelope

                        pTextEnvelope = ETS_GetTextSize(pPoint, pText, pTextSymbol)

                        ' Centre and top alignment, set above, place the text horizontally centred
                        ' just below the tick end.
                        ETSGraphics.ETS_DrawText1(pPoint, pText, False, constGraphics, pTextSymbol, pGroup)

                    Else
                        pPoint = New Point
                        pPoint.PutCoords(dLayoutX, -dMinorHeight)
                        ' Minor ticks use the shorter length and their own symbols and visibility
                        ' switches, and they get no label.
                        pPLine2.ToPoint = pPoint
                        If _mainForm.cControl.xAxis.minorGrid.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPline, False, constGraphics, pGridMinor, pGroup)
                        End If
                        If _mainForm.cControl.xAxis.minorTick.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPLine2, False, constGraphics, pTickMinor, pGroup)
                        End If
                    End If
                End If 'range check

                iCount = iCount + 1
                ' iCount cycles from 0 to minorScale − 1, and each mark with count 0 is treated as
                ' major.
                If iCount = sngW Then iCount = 0
                dX = dX + (sngInc / sngW)
            End While
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":drawXAxis_Layout", False)
        End Try
    End Sub
    ''' <summary>
    ''' Draws the Y axis on the left edge: horizontal grid lines across the frame width, ticks
    ''' pointing left, and labels at major heights. It uses the same round interval and major/minor
    ''' cycle as the X axis.
    ''' </summary>
    Private Sub drawYAxis_Layout()
        Try
            Dim pPoint As IPoint
            pPoint = New Point
            Dim sngMin, sngInc, sngStart, sngEnd, sngW As Single
            Dim iExp As Integer
            sngMin = _mainForm.cControl.chartPane.yMin
            sngEnd = _mainForm.cControl.chartPane.yMax
            sngStart = sngMin

            Dim pf, ph, pr As Double
            ' This uses the same round-number interval as the X axis. Example: heights 100 to 300
            ' with 4 labels give pr = 50, mantissa 5, and an interval of 50.
            pr = (sngEnd - sngMin) / _mainForm.cControl.yAxis.numLabels
            pf = Math.Floor(Math.Log10(pr))
            ph = 10 ^ pf
            pf = pr / ph
            If pf > 5 Then
                pf = 10
            ElseIf pf > 2 Then
                pf = 5
            ElseIf pf > 1 Then
                pf = 2
            End If
            sngInc = pf * ph
            sngW = _mainForm.cControl.yAxis.minorScale

            ' 10-21-05: DO NOT PLOT VALUES OUTSIDE OF FULL RANGE
            iExp = (CInt(sngMin / sngInc)) - 1
            ' The start lies one interval below the rounded ratio. Min 100 and interval 50 give
            ' CInt(2) − 1 = 1 and a start at 50. The range check skips 50, so the first drawn mark
            ' is the major at 100.
            sngStart = sngInc * iExp
            Dim pText As String
            Dim pGridMajor, pGridMinor, pTickMajor, pTickMinor As ILineSymbol
            Dim pTextSymbol As ITextSymbol
            pGridMajor = getLineSymbol(_mainForm.cControl.yAxis.majorGrid)
            pGridMinor = getLineSymbol(_mainForm.cControl.yAxis.minorGrid)
            pTickMajor = getLineSymbol(_mainForm.cControl.yAxis.majorTick)
            pTickMinor = getLineSymbol(_mainForm.cControl.yAxis.minorTick)
            pTextSymbol = getTextSymbol(_mainForm.cControl.yAxis.axizFont, _mainForm.cControl.yAxis.tColor)
            pTextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHARight
            pTextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter

            Dim iCount As Integer = 0
            Dim dY As Double
            Dim dLayoutY As Double
            dY = sngStart
            While dY < sngEnd
                ' range check
                If dY >= sngMin And dY <= sngEnd Then
                    Dim pPline, pPLine2 As IPolyline
                    pPline = New Polyline
                    pPLine2 = New Polyline
                    ' find layout point
                    dLayoutY = ((dY - chartBase) * zScale) / dMapScale
                    pPoint = New Point
                    pPoint.PutCoords(0, dLayoutY)
                    pPline.FromPoint = pPoint
                    pPLine2.FromPoint = pPoint
                    pPoint = New Point
                    ' Grid lines span from x 0 to the frame width dW.
                    pPoint.PutCoords(dW, dLayoutY)
                    pPline.ToPoint = pPoint

                    Dim dHeight As Double
                    dHeight = _mainForm.cControl.yAxis.majorTickLength
                    Dim dMinorHeight As Double
                    dMinorHeight = _mainForm.cControl.yAxis.minorTickLength
                    dHeight = pUnitConverter.ConvertUnits(_mainForm.cControl.yAxis.majorTickLength, esriUnits.esriPoints, layoutUnits)
                    dMinorHeight = pUnitConverter.ConvertUnits(_mainForm.cControl.yAxis.minorTickLength, esriUnits.esriPoints, layoutUnits)
                    If iCount = 0 Then
                        pPoint = New Point
                        ' Major ticks point left from the frame edge, and the tick's left end
                        ' anchors the label.
                        pPoint.PutCoords(-dHeight, dLayoutY)
                        pPLine2.ToPoint = pPoint
                        If _mainForm.cControl.yAxis.majorGrid.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPline, False, constGraphics, pGridMajor, pGroup)
                        End If
                        If _mainForm.cControl.yAxis.majorTick.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPLine2, False, constGraphics, pTickMajor, pGroup)
                        End If
                        pText = dY.ToString("F0")
                        Dim pTextEnvelope As IEnvelope

                        pTextEnvelope = ETS_GetTextSize(pPoint, pText, pTextSymbol)

                        ' Right and centre alignment put the label's right edge on the tick end,
                        ' vertically centred on the grid line.
                        ETSGraphics.ETS_DrawText1(pPoint, pText, False, constGraphics, pTextSymbol, pGroup)

                    Else
                        pPoint = New Point
                        pPoint.PutCoords(-dMinorHeight, dLayoutY)
                        pPLine2.ToPoint = pPoint
                        If _mainForm.cControl.yAxis.minorGrid.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPline, False, constGraphics, pGridMinor, pGroup)
                        End If
                        If _mainForm.cControl.yAxis.minorTick.visible Then
                            ETSGraphics.ETS_DrawPolyline1(pPLine2, False, constGraphics, pTickMinor, pGroup)
                        End If
                    End If
                End If 'range check
                iCount = iCount + 1
                ' The major/minor cycle works as on the X axis.
                If iCount = sngW Then iCount = 0
                dY = dY + (sngInc / sngW)
            End While
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":drawYAxis_Layout", False)
        End Try
    End Sub
    ''' <summary>
    ''' Draws one surface profile: a line through its points and a fill between the line and the
    ''' chart base. When the symbol is visible it adds vertical drops, labels and markers for points
    ''' whose type flags are enabled. It then draws any label points stored for the profile. NoData
    ''' stretches run along the base, with vertical steps down and up at their edges.
    ''' </summary>
    Private Sub drawProfile_Layout(ByVal profName As String, ByVal tProfile As Profile, ByVal prSymbology As profileSymbology)
        Try
            Dim pPoint As IPoint
            pPoint = New Point
            Dim pPoints As List(Of profPoint)
            ' pointList supplies stations and heights in profile order, and both the line and the
            ' fill ring follow that order.
            pPoints = tProfile.pointList
            Dim pLine As IPointCollection
            ' pLine and pRingPoints receive the same points in the same order. The ring later
            ' gains two base corners to become the fill polygon.
            Dim pRingPoints As IPointCollection
            Dim pRing As IRing
            Dim pPoly As IGeometryCollection
            pLine = New Polyline
            pRingPoints = New Ring
            Dim pVertices As List(Of IPolyline)
            pVertices = New List(Of IPolyline)
            Dim pLayoutPoints As List(Of IPoint)
            pLayoutPoints = New List(Of IPoint)
            Dim pLBL As List(Of labelStruct)
            pLBL = New List(Of labelStruct)
            ' The label number format comes from labelPrecision: a precision of 2 gives "F2", so a
            ' height of 123.456 is labelled 123.46.
            Dim sFormat As String = "F" & prSymbology.symbol.labelPrecision.ToString

            Dim iCount As Integer
            Dim dLayoutX As Double
            Dim pNext As profPoint
            Dim bPreviousNoData As Boolean = False
            Dim dLayoutPrevX As Double
            ' enumerate through the list
            iCount = 0
            For Each pNext In pPoints
                ' convert to layout units
                dLayoutX = pNext.Station / dMapScale
                ' reset Y for potential no data
                Dim dLayoutY As Double
                If pNext.Height = dNoData Then
                    ' no data -- close straight line to bottom of chart and set flag
                    dLayoutY = 0
                    ' Example with chartBase 0, z-factor 1, dMapScale 10, and heights 50, NoData,
                    ' NoData, 60 at stations 0, 10, 20, 30: the first NoData adds (0,0) under the
                    ' previous point, then (1,0). The second NoData adds only (2,0). The point at
                    ' 30 adds (3,0) and then (3,6). A NoData first point gets no drop and just
                    ' sits on the base.
                    If iCount <> 0 And bPreviousNoData = False Then
                        ' code to close gap -- add vertical point on previous X
                        ' and one point on chart base
                        pPoint = New Point
                        pPoint.PutCoords(dLayoutPrevX, dLayoutY)
                        pLine.AddPoint(pPoint)
                        pRingPoints.AddPoint(pPoint)
                    End If
                    bPreviousNoData = True
                ElseIf bPreviousNoData = True Then

                    ' add point to close gap
                    pPoint = New Point
                    ' This is the rising edge of a NoData gap: a base point at the current station
                    ' before the real height, so the line climbs vertically.
                    pPoint.PutCoords(dLayoutX, 0.0)
                    pLine.AddPoint(pPoint)
                    pRingPoints.AddPoint(pPoint)
                    bPreviousNoData = False
                    dLayoutY = (pNext.Height - chartBase) * zScale / dMapScale

                Else
                    dLayoutY = (pNext.Height - chartBase) * zScale / dMapScale
                End If
                ' Every point, NoData or not, is added to both the line and the ring.
                pPoint = New Point
                pPoint.PutCoords(dLayoutX, dLayoutY)
                pLine.AddPoint(pPoint)
                pRingPoints.AddPoint(pPoint)
                ' Points whose Type is NotSet never get a vertical, a marker or a label.
                If pNext.Type <> profPoint.kData.NotSet Then
                    ' The test passes only when every bit of the point's Type is also set in the
                    ' symbol's verticalVisible mask. A point flagged only Minimum passes when that
                    ' mask includes Minimum, whatever other bits the mask holds. The marker and
                    ' label tests below work the same way with pointVisible and labelVisible.
                    If (pNext.Type And prSymbology.symbol.verticalVisible) = pNext.Type Then
                        ' draw vertical
                        Dim pPointBase As IPoint
                        Dim pPlineVert As IPolyline
                        pPlineVert = New Polyline
                        pPlineVert.FromPoint = pPoint
                        pPointBase = New Point
                        ' Verticals run from the point straight down to the chart base at y 0.
                        pPointBase.PutCoords(pPoint.X, 0)
                        pPlineVert.ToPoint = pPointBase
                        pVertices.Add(pPlineVert)
                    End If
                    If (pNext.Type And prSymbology.symbol.pointVisible) = pNext.Type Then
                        pLayoutPoints.Add(pPoint)
                    End If
                    If (pNext.Type And prSymbology.symbol.labelVisible) = pNext.Type Then
                        Dim sLabel As labelStruct
                        Dim sLBL As String
                        ' The label is "No Data" for NoData heights; otherwise it is the height,
                        ' with a Min: or Max: prefix when those flags are set. Minimum is tested
                        ' first, so a point carrying both flags is labelled Min.
                        If pNext.Height = dNoData Then
                            sLBL = "No Data"
                        ElseIf (pNext.Type And profPoint.kData.Minimum) = profPoint.kData.Minimum Then
                            sLBL = "Min:" + pNext.Height.ToString(sFormat)
                        ElseIf (pNext.Type And profPoint.kData.Maximum) = profPoint.kData.Maximum Then
                            sLBL = "Max:" + pNext.Height.ToString(sFormat)
                        Else
                            sLBL = pNext.Height.ToString(sFormat)
                        End If
                        sLabel.labeltext = sLBL
                        sLabel.labelPoint = pPoint
                        pLBL.Add(sLabel)
                    End If
                End If
                ' The previous page x is kept so that a following NoData point can drop to the
                ' base under this point.
                dLayoutPrevX = dLayoutX
                iCount = iCount + 1
            Next
            ' Add last segments  -- base line
            ' RING MUST BE CLOSED BEFORE IT IS AN IRING - (SEGMENTS MUST BE CONNECTED)
            pPoint = New Point
            ' The closing corners (dW,0) and then (0,0) run the ring back along the base, so the
            ' fill covers the area between the profile and the chart base.
            pPoint.PutCoords(dW, 0.0)
            pRingPoints.AddPoint(pPoint)
            pPoint = New Point
            pPoint.PutCoords(0.0, 0.0)
            pRingPoints.AddPoint(pPoint)
            pRing = pRingPoints
            pRing.Close()
            pPoly = New Polygon
            pPoly.AddGeometry(pRing)
            '
            ' set graphic symbols
            '
            Dim pLineSym As ILineSymbol
            Dim pFillSym As IFillSymbol
            Dim pVertex As ILineSymbol
            Dim pPointSym As IMarkerSymbol
            Dim pTextSymbol As ITextSymbol
            Dim pLblBack As IFillSymbol
            ' The symbols come from the layer's symbology: line and fill for the profile, the
            ' symbol's Vertical line for drops, its marker, its label font and its label
            ' background.
            pLineSym = getLineSymbol(prSymbology.line)
            pFillSym = getFillSymbol(prSymbology.fill)
            pVertex = getLineSymbol(prSymbology.symbol.Vertical)
            pPointSym = getMarkerSymbol(prSymbology.symbol)
            pTextSymbol = getTextSymbol(prSymbology.symbol)
            pLblBack = getLabelBackground(prSymbology.symbol)
            ' The fill is skipped when getFillSymbol returned Nothing for an unknown fill type;
            ' the line is always drawn.
            If Not pFillSym Is Nothing Then
                ETSGraphics.ETS_DrawPolygon1(pPoly, False, constGraphics, pFillSym, pGroup)
            End If
            ETSGraphics.ETS_DrawPolyline1(pLine, False, constGraphics, pLineSym, pGroup)
            ' Verticals, labels and markers all depend on the symbol's visible switch. The stored
            ' label points further down do not.
            If prSymbology.symbol.visible Then
                ' draw verticals
                If pVertices.Count > 0 Then
                    Dim pTemp As IPolyline
                    For Each pTemp In pVertices
                        ETSGraphics.ETS_DrawPolyline1(pTemp, False, constGraphics, pVertex, pGroup)
                    Next
                End If
                ' draw labels
                If pLBL.Count > 0 Then
                    Dim labelPosition As Integer
                    Dim labelBack As Boolean
                    Dim dSymbolSize As Double
                    labelPosition = prSymbology.symbol.labelPosition
                    labelBack = prSymbology.symbol.labelBackDisplay
                    ' The symbol size is in points. Half its page-unit size keeps labels clear of
                    ' the marker.
                    dSymbolSize = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)
                    Dim pLabel As labelStruct
                    Dim dX, dY As Double
                    Dim pLabelPoint As IPoint
                    Dim pText As String
                    Dim pRectEnv As IEnvelope
                    For Each pLabel In pLBL
                        ' Spaces on both sides widen the measured box, so the background rectangle
                        ' leaves a margin around the text.
                        pText = " " + pLabel.labeltext + " "
                        pRectEnv = ETS_GetTextSize(pLabel.labelPoint, pText, pTextSymbol)
                        ' adjust the ORIGIN of the envelope before rendering
                        If labelPosition = 1 Or labelPosition = 4 Or labelPosition = 7 Then ' Left
                            dX = pLabel.labelPoint.X - (dSymbolSize / 2) - pRectEnv.Width
                        ElseIf labelPosition = 2 Or labelPosition = 5 Or labelPosition = 8 Then 'center
                            dX = pLabel.labelPoint.X - (pRectEnv.Width / 2)
                        ElseIf labelPosition = 3 Or labelPosition = 6 Or labelPosition = 9 Then
                            dX = pLabel.labelPoint.X + (dSymbolSize / 2)
                        End If
                        If labelPosition = 1 Or labelPosition = 2 Or labelPosition = 3 Then 'Top
                            dY = pLabel.labelPoint.Y + (dSymbolSize / 2)
                        ElseIf labelPosition = 4 Or labelPosition = 5 Or labelPosition = 6 Then 'Middle
                            dY = pLabel.labelPoint.Y - (pRectEnv.Height / 2)
                        ElseIf labelPosition = 7 Or labelPosition = 8 Or labelPosition = 9 Then 'Bottom
                            dY = pLabel.labelPoint.Y - (dSymbolSize / 2) - pRectEnv.Height
                        End If
                        pLabelPoint = New Point
                        pLabelPoint.PutCoords(dX, dY)
                        Dim pEnv As IEnvelope
                        pEnv = New Envelope
                        pEnv.XMin = dX
                        pEnv.YMin = dY
                        pEnv.Width = pRectEnv.Width
                        pEnv.Height = pRectEnv.Height
                        ' The background rectangle, the same size as the measured text, is added
                        ' before its text, so the text follows it in the group.
                        If labelBack Then
                            Dim pSegments As ISegmentCollection
                            pSegments = New Polygon
                            pSegments.SetRectangle(pEnv)
                            Dim pEnvPoly As IPolygon
                            pEnvPoly = pSegments
                            ETSGraphics.ETS_DrawPolygon1(pEnvPoly, False, constGraphics, pLblBack, pGroup)
                        End If
                        ETSGraphics.ETS_DrawText1(pLabelPoint, pText, False, constGraphics, pTextSymbol, pGroup)
                    Next
                End If
                ' draw points 
                If pLayoutPoints.Count > 0 Then
                    Dim pDraw As IPoint
                    ' Markers are added after all labels.
                    For Each pDraw In pLayoutPoints
                        ETSGraphics.ETS_DrawPoint1(pDraw, False, constGraphics, pPointSym, pGroup)
                    Next
                End If
            End If
            ' draw point, if exists (and IF label point is part of this profile, not another layer!)
            If _mainForm.cControl.ColLabelPoints.Contains(profName) Then
                Dim pPointsList As List(Of profPoint) = _mainForm.cControl.ColLabelPoints.Item(tProfile.Name)
                If pPointsList.Count > 0 Then
                    Dim labelPosition As Integer
                    Dim labelBack As Boolean
                    Dim dSymbolSize As Double
                    labelPosition = prSymbology.symbol.labelPosition
                    labelBack = prSymbology.symbol.labelBackDisplay
                    dSymbolSize = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)
                    ' Each stored label point uses the usual conversion, and NoData heights sit on
                    ' the base.
                    For Each pLabelPoint As profPoint In pPointsList
                        ' convert to layout units
                        Dim dLabelX, dLabelY As Double
                        dLabelX = pLabelPoint.Station / dMapScale
                        If pLabelPoint.Height = dNoData Then
                            ' no data -- set on bottom of chart
                            dLabelY = 0
                        Else

                            dLabelY = (pLabelPoint.Height - chartBase) * zScale / dMapScale
                        End If
                        pPoint = New Point
                        pPoint.PutCoords(dLabelX, dLabelY)
                        Dim pText As String
                        ' These labels carry the bare height in the layer's format, with no
                        ' padding spaces or Min/Max prefix.
                        pText = pLabelPoint.Height.ToString(sFormat)
                        Dim pRectEnv As IEnvelope
                        pRectEnv = ETS_GetTextSize(pPoint, pText, pTextSymbol)
                        Dim dX, dY As Double
                        If labelPosition = 1 Or labelPosition = 4 Or labelPosition = 7 Then ' Left
                            dX = pPoint.X - (dSymbolSize / 2) - pRectEnv.Width
                        ElseIf labelPosition = 2 Or labelPosition = 5 Or labelPosition = 8 Then 'center
                            dX = pPoint.X - (pRectEnv.Width / 2)
                        ElseIf labelPosition = 3 Or labelPosition = 6 Or labelPosition = 9 Then
                            dX = pPoint.X + (dSymbolSize / 2)
                        End If
                        If labelPosition = 1 Or labelPosition = 2 Or labelPosition = 3 Then 'Top
                            dY = pPoint.Y + (dSymbolSize / 2)
                        ElseIf labelPosition = 4 Or labelPosition = 5 Or labelPosition = 6 Then 'Middle
                            dY = pPoint.Y - (pRectEnv.Height / 2)
                        ElseIf labelPosition = 7 Or labelPosition = 8 Or labelPosition = 9 Then 'Bottom
                            dY = pPoint.Y - (dSymbolSize / 2) - pRectEnv.Height
                        End If
                        Dim pLabelEnvPoint As IPoint
                        pLabelEnvPoint = New Point
                        pLabelEnvPoint.PutCoords(dX, dY)
                        Dim pEnv As IEnvelope
                        pEnv = New Envelope
                        pEnv.XMin = dX
                        pEnv.YMin = dY
                        pEnv.Width = pRectEnv.Width
                        pEnv.Height = pRectEnv.Height
                        If labelBack Then
                            Dim pSegments As ISegmentCollection
                            pSegments = New Polygon
                            pSegments.SetRectangle(pEnv)
                            Dim pEnvPoly As IPolygon
                            pEnvPoly = pSegments
                            ETSGraphics.ETS_DrawPolygon1(pEnvPoly, False, constGraphics, pLblBack, pGroup)
                        End If
                        ETSGraphics.ETS_DrawText1(pLabelEnvPoint, pText, False, constGraphics, pTextSymbol, pGroup)
                        ' Here each marker is added right after its own label.
                        ETSGraphics.ETS_DrawPoint1(pPoint, False, constGraphics, pPointSym, pGroup)
                    Next
                End If
            End If
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":drawProfile_Layout", False)
        End Try
    End Sub
    ''' <summary>
    ''' Draws an intersection layer in one of two forms. For the Point type it draws a marker and an
    ''' optional label at the first path point of each item. For the Polyline type it draws a line
    ''' per item through its path points, with an optional label at the start, middle or end. Path
    ''' points carry the station in X and the height in Y.
    ''' </summary>
    Private Sub drawInter_Layout(ByVal profName As String, ByVal tProfile As pInter, ByVal prSymbology As profileSymbology)
        Try
            If tProfile.Type = "Point" Then
                Dim pPoint As IPoint
                Dim pTextSymbol As ITextSymbol
                Dim pMarker As IMarkerSymbol
                Dim pLblBack As IFillSymbol

                pMarker = getMarkerSymbol(prSymbology.symbol)

                pTextSymbol = getTextSymbol(prSymbology.symbol)
                pLblBack = getLabelBackground(prSymbology.symbol)
                Dim labelPosition As Integer
                Dim labelBack As Boolean
                Dim dSymbolSize As Double
                labelPosition = prSymbology.symbol.labelPosition
                labelBack = prSymbology.symbol.labelBackDisplay
                dSymbolSize = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)
                Dim dX, dY As Double
                Dim pt As sInter
                For Each pt In tProfile.pointList
                    Dim pathPoints As Drawing2D.GraphicsPath
                    pathPoints = pt.grPath
                    Dim ptList() As Drawing.PointF
                    ' Only the first point of each item's path is used.
                    ptList = pathPoints.PathPoints
                    ' convert to layout units
                    Dim dLayoutX, dLayoutY As Double
                    ' Path X is a station in map units and is converted like every other station.
                    dLayoutX = ptList(0).X / dMapScale
                    If ptList(0).Y = dNoData Then
                        ' no data -- set on bottom of chart
                        dLayoutY = 0
                    Else
                        dLayoutY = (ptList(0).Y - chartBase) * zScale / dMapScale
                    End If
                    pPoint = New Point
                    pPoint.PutCoords(dLayoutX, dLayoutY)

                    ' check for layer color
                    If prSymbology.layerSymbol = True Then
                        Dim pColor As IRgbColor
                        pColor = New RgbColor
                        ' Color.FromArgb on the stored integer gives the .NET colour, and only its
                        ' RGB parts are copied.
                        Dim pNetColor As Drawing.Color = Drawing.Color.FromArgb(pt.Color)
                        pColor.Red = pNetColor.R
                        pColor.Green = pNetColor.G
                        pColor.Blue = pNetColor.B
                        pMarker.Color = pColor
                    End If

                    ' Here labelVisible is read as a number: any positive value turns labels on
                    ' for every item.
                    If prSymbology.symbol.labelVisible > 0 Then
                        Dim pText As String
                        pText = " " + pt.Description + " "
                        Dim pRectEnv As IEnvelope
                        pRectEnv = ETS_GetTextSize(pPoint, pText, pTextSymbol)
                        If labelPosition = 1 Or labelPosition = 4 Or labelPosition = 7 Then ' Left
                            dX = pPoint.X - (dSymbolSize / 2) - pRectEnv.Width
                        ElseIf labelPosition = 2 Or labelPosition = 5 Or labelPosition = 8 Then 'center
                            dX = pPoint.X - (pRectEnv.Width / 2)
                        ElseIf labelPosition = 3 Or labelPosition = 6 Or labelPosition = 9 Then
                            dX = pPoint.X + (dSymbolSize / 2)
                        End If
                        If labelPosition = 1 Or labelPosition = 2 Or labelPosition = 3 Then 'Top
                            dY = pPoint.Y + (dSymbolSize / 2)
                        ElseIf labelPosition = 4 Or labelPosition = 5 Or labelPosition = 6 Then 'Middle
                            dY = pPoint.Y - (pRectEnv.Height / 2)
                        ElseIf labelPosition = 7 Or labelPosition = 8 Or labelPosition = 9 Then 'Bottom
                            dY = pPoint.Y - (dSymbolSize / 2) - pRectEnv.Height
                        End If
                        Dim pLabelPoint As IPoint
                        pLabelPoint = New Point
                        pLabelPoint.PutCoords(dX, dY)
                        Dim pEnv As IEnvelope
                        pEnv = New Envelope
                        pEnv.XMin = dX
                        pEnv.YMin = dY
                        pEnv.Width = pRectEnv.Width
                        pEnv.Height = pRectEnv.Height
                        If labelBack Then
                            Dim ptSegments As ISegmentCollection
                            ptSegments = New Polygon
                            ptSegments.SetRectangle(pEnv)
                            Dim ptEnvPoly As IPolygon
                            ptEnvPoly = ptSegments
                            ETSGraphics.ETS_DrawPolygon1(ptEnvPoly, False, constGraphics, pLblBack, pGroup)
                        End If

                        ETSGraphics.ETS_DrawText1(pLabelPoint, pText, False, constGraphics, pTextSymbol, pGroup)
                    End If
                    ' The marker is drawn whether or not a label was.
                    ETSGraphics.ETS_DrawPoint1(pPoint, False, constGraphics, pMarker, pGroup)
                Next
            ElseIf tProfile.Type = "Polyline" Then
                Dim pLine As IPointCollection
                Dim pLineSym As ILineSymbol
                Dim pTextSymbol As ITextSymbol
                Dim pLblBack As IFillSymbol

                pLineSym = getLineSymbol(prSymbology.line)
                pTextSymbol = getTextSymbol(prSymbology.symbol)
                pLblBack = getLabelBackground(prSymbology.symbol)
                Dim labelPosition As Integer
                Dim mainPosition As Integer ' to compensate for menu issue
                Dim subPosition As Integer ' to compensate for menu issue
                Dim labelBack As Boolean
                labelPosition = prSymbology.symbol.labelPosition
                ' The position packs two digits. The tens digit chooses the anchor along the line
                ' (0 start, 1 midpoint, 2 end), and the units digit chooses the 3×3 placement
                ' around it. Example: 15 puts a centred label on the midpoint; 7 puts it
                ' below-left of the first point.
                mainPosition = labelPosition \ 10
                subPosition = labelPosition Mod 10
                labelBack = prSymbology.symbol.labelBackDisplay
                Dim dSymbolSize As Double = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)

                Dim pNext As sInter
                For Each pNext In tProfile.pointList
                    Dim pPoint As IPoint
                    ' Each item gets its own polyline.
                    pLine = New Polyline
                    Dim pNextPath As Drawing2D.GraphicsPath = pNext.grPath

                    Dim ppts() As Drawing.PointF = pNextPath.PathPoints

                    Dim iCount As Integer
                    Dim dLayoutX As Double
                    Dim dLayoutY As Double
                    Dim pNextF As Drawing.PointF
                    Dim bPreviousNoData As Boolean = False
                    ' to ensure that first point has surrounding vertical if on the side of the layout
                    Dim dPrevX As Double

                    ' Iterate the points; create Y values that represent attribute value
                    ' If no data, close gap with vertical line on prev x and one point on chart base
                    For iCount = 0 To ppts.Length - 1
                        pNextF = ppts(iCount)
                        ' convert to layout units
                        dLayoutX = pNextF.X / dMapScale
                        ' reset Y for potential no data
                        If pNextF.Y = dNoData Then
                            ' no data -- close straight line to bottom of chart and set flag
                            If iCount = 0 Then
                                ' A NoData first point starts the line on the base without a drop.
                                dLayoutY = 0
                            Else
                                If bPreviousNoData Then
                                    dLayoutY = 0
                                Else
                                    pPoint = New Point
                                    ' This is the drop under the previous point, added before the
                                    ' first NoData point of a run.
                                    pPoint.PutCoords(dPrevX, 0.0)
                                    pLine.AddPoint(pPoint)
                                    dLayoutY = 0
                                End If
                            End If
                            bPreviousNoData = True
                        Else
                            If bPreviousNoData Then
                                '
                                ' add point to close gap
                                pPoint = New Point
                                ' A base point at the current x makes the line rise vertically
                                ' after a gap.
                                pPoint.PutCoords(dLayoutX, 0.0)
                                pLine.AddPoint(pPoint)
                            End If
                            ' Heights use the same base-relative, exaggerated conversion as the
                            ' profile layers.
                            dLayoutY = (pNextF.Y - chartBase) * zScale / dMapScale
                            bPreviousNoData = False
                        End If
                        pPoint = New Point
                        pPoint.PutCoords(dLayoutX, dLayoutY)
                        pLine.AddPoint(pPoint)
                        ' The previous x is kept for the next possible drop.
                        dPrevX = dLayoutX
                    Next
                    ' add default check for layer line color
                    If prSymbology.layerSymbol = True Then
                        Dim pColor As IRgbColor
                        pColor = New RgbColor
                        Dim pNetColor As Drawing.Color = Drawing.Color.FromArgb(pNext.Color)
                        pColor.Red = pNetColor.R
                        pColor.Green = pNetColor.G
                        pColor.Blue = pNetColor.B
                        ' With layerSymbol on, the shared line symbol is recoloured for each item
                        ' before it is drawn.
                        pLineSym.Color = pColor
                    End If
                    ETSGraphics.ETS_DrawPolyline1(pLine, False, constGraphics, pLineSym, pGroup)

                    If prSymbology.symbol.labelVisible > 0 Then
                        ' determine location of text
                        Dim pTxtPoint As IPoint
                        pTxtPoint = New Point
                        If mainPosition = 0 Then
                            pTxtPoint = pLine.Point(0)
                        ElseIf mainPosition = 1 Then
                            Dim pQueryLine As IPolyline
                            pQueryLine = pLine
                            ' QueryPoint with asRatio True and a distance of 0.5 fills pTxtPoint
                            ' with the point halfway along the line's length.
                            pQueryLine.QueryPoint(esriSegmentExtension.esriNoExtension, 0.5, True, pTxtPoint)
                        ElseIf mainPosition = 2 Then
                            pTxtPoint = pLine.Point(pLine.PointCount - 1)
                        End If
                        Dim pText As String
                        pText = " " + pNext.Description + " "
                        Dim pRectEnv As IEnvelope
                        pRectEnv = ETS_GetTextSize(pTxtPoint, pText, pTextSymbol)
                        Dim dX, dY As Double
                        ' Unlike the point layers, no symbol-size offset is applied; the label box
                        ' simply touches the anchor on the chosen side.
                        If subPosition = 1 Or subPosition = 4 Or subPosition = 7 Then ' Left
                            dX = pTxtPoint.X - pRectEnv.Width
                        ElseIf subPosition = 2 Or subPosition = 5 Or subPosition = 8 Then 'center
                            dX = pTxtPoint.X - (pRectEnv.Width / 2)
                        ElseIf subPosition = 3 Or subPosition = 6 Or subPosition = 9 Then
                            dX = pTxtPoint.X
                        End If
                        If subPosition = 1 Or subPosition = 2 Or subPosition = 3 Then 'Top
                            dY = pTxtPoint.Y
                        ElseIf subPosition = 4 Or subPosition = 5 Or subPosition = 6 Then 'Middle
                            dY = pTxtPoint.Y - (pRectEnv.Height / 2)
                        ElseIf subPosition = 7 Or subPosition = 8 Or subPosition = 9 Then 'Bottom
                            dY = pTxtPoint.Y - (pRectEnv.Height)
                        End If
                        Dim pLabelPoint As IPoint
                        pLabelPoint = New Point
                        pLabelPoint.PutCoords(dX, dY)
                        Dim pEnv As IEnvelope
                        pEnv = New Envelope
                        pEnv.XMin = dX
                        pEnv.YMin = dY
                        pEnv.Width = pRectEnv.Width
                        pEnv.Height = pRectEnv.Height
                        If labelBack Then
                            Dim ptSegments As ISegmentCollection
                            ptSegments = New Polygon
                            ptSegments.SetRectangle(pEnv)
                            Dim ptEnvPoly As IPolygon
                            ptEnvPoly = ptSegments
                            ETSGraphics.ETS_DrawPolygon1(ptEnvPoly, False, constGraphics, pLblBack, pGroup)
                        End If
                        ETSGraphics.ETS_DrawText1(pLabelPoint, pText, False, constGraphics, pTextSymbol, pGroup)
                    End If
                Next
            End If
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":drawInter_Layout", False)
        End Try
    End Sub
    ''' <summary>
    ''' Draws a point-data layer in one of three forms chosen by its Type: markers, vertical
    ''' segments from pHeight to bHeight, or bars between those two heights. Category definitions
    ''' can replace each point's symbol and label. In every form, a point is drawn only after a
    ''' definition with a positive size has matched.
    ''' </summary>
    Private Sub drawPoint_Layout(ByVal profName As String, ByVal tProfile As ZalsaZo.pPoint, ByVal prSymbology As profileSymbology)
        Try
            ' Point form: a marker per point with an optional label, placed on the same grid as
            ' the profile labels.
            If tProfile.Type = "Point" Then
                Dim pMarker As IMarkerSymbol
                Dim pTextSymbol As ITextSymbol
                Dim pLblBack As IFillSymbol
                Dim iSym As Integer
                Dim pPoint As IPoint
                Dim pNext As sPoint
                pMarker = getMarkerSymbol(prSymbology.symbol)
                pTextSymbol = getTextSymbol(prSymbology.symbol)
                pLblBack = getLabelBackground(prSymbology.symbol)
                Dim labelPosition As Integer
                Dim labelBack As Boolean
                Dim dSymbolSize As Double
                labelPosition = prSymbology.symbol.labelPosition
                labelBack = prSymbology.symbol.labelBackDisplay
                dSymbolSize = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)
                Dim dLayoutX As Double
                Dim dLayoutY As Double
                Dim dX, dY As Double

                For Each pNext In tProfile.pointList
                    dLayoutX = pNext.Station / dMapScale
                    If pNext.pHeight = dNoData Then
                        ' no data -- set on bottom of chart
                        dLayoutY = 0
                    Else
                        dLayoutY = (pNext.pHeight - chartBase) * zScale / dMapScale
                    End If
                    pPoint = New Point
                    pPoint.PutCoords(dLayoutX, dLayoutY)

                    Dim pRectEnv As IEnvelope
                    ' in particular coded cases, allow Description to be used as label.
                    ' Use a string variable for this description rather than the point attribute code
                    ' for safety's sake
                    Dim sDescriptionText As String
                    ' The label defaults to the point's Description, padded with spaces.
                    sDescriptionText = " " + pNext.Description + " "

                    ' A NoData category changes only the label. Any other category is looked up by
                    ' pField in the layer's definitions, and the first match sets the label, the
                    ' marker and iSym.
                    If Not pNext.pCategory = String.Empty Then
                        Select Case pNext.pCategory
                            Case "NoData"
                                sDescriptionText = " NoData "
                            Case Else
                                For Each pDef As graphDefinition In tProfile.definitionList
                                    If pDef.pField = pNext.pCategory Then
                                        ' With labelFromName on, the Description stays as the
                                        ' label; otherwise the definition's pLabel is used.
                                        If prSymbology.symbol.labelFromName Then
                                            sDescriptionText = " " + pNext.Description + " "
                                        Else
                                            sDescriptionText = " " + pDef.pLabel + " "
                                        End If
                                        pMarker = getMarkerFromDef(pDef)
                                        iSym = pDef.pSize
                                        Exit For
                                    End If
                                Next
                        End Select
                    End If
                    ' iSym and pMarker are declared outside the loop and never reset. A point
                    ' whose category matches nothing is drawn with the last matched definition's
                    ' marker, and points before the first match with a positive size are not
                    ' drawn.
                    If iSym > 0 Then
                        If prSymbology.symbol.labelVisible > 0 Then
                            ' Placement uses the same 3×3 grid as the profile labels, offset by
                            ' half the layer symbol's size rather than the definition's size.
                            pRectEnv = ETS_GetTextSize(pPoint, sDescriptionText, pTextSymbol)
                            If labelPosition = 1 Or labelPosition = 4 Or labelPosition = 7 Then ' Left
                                dX = pPoint.X - (dSymbolSize / 2) - pRectEnv.Width
                            ElseIf labelPosition = 2 Or labelPosition = 5 Or labelPosition = 8 Then 'center
                                dX = pPoint.X - (pRectEnv.Width / 2)
                            ElseIf labelPosition = 3 Or labelPosition = 6 Or labelPosition = 9 Then
                                dX = pPoint.X + (dSymbolSize / 2)
                            End If
                            If labelPosition = 1 Or labelPosition = 2 Or labelPosition = 3 Then 'Top
                                dY = pPoint.Y + (dSymbolSize / 2)
                            ElseIf labelPosition = 4 Or labelPosition = 5 Or labelPosition = 6 Then 'Middle
                                dY = pPoint.Y - (pRectEnv.Height / 2)
                            ElseIf labelPosition = 7 Or labelPosition = 8 Or labelPosition = 9 Then 'Bottom
                                dY = pPoint.Y - (dSymbolSize / 2) - pRectEnv.Height
                            End If
                            Dim pLabelPoint As IPoint
                            pLabelPoint = New Point
                            pLabelPoint.PutCoords(dX, dY)
                            Dim pEnv As IEnvelope
                            pEnv = New Envelope
                            pEnv.XMin = dX
                            pEnv.YMin = dY
                            pEnv.Width = pRectEnv.Width
                            pEnv.Height = pRectEnv.Height
                            If labelBack Then
                                Dim ptSegments As ISegmentCollection
                                ptSegments = New Polygon
                                ptSegments.SetRectangle(pEnv)
                                Dim ptEnvPoly As IPolygon
                                ptEnvPoly = ptSegments
                                ETSGraphics.ETS_DrawPolygon1(ptEnvPoly, False, constGraphics, pLblBack, pGroup)
                            End If
                            ETSGraphics.ETS_DrawText1(pLabelPoint, sDescriptionText, False, constGraphics, pTextSymbol, pGroup)
                        End If
                        ETSGraphics.ETS_DrawPoint1(pPoint, False, constGraphics, pMarker, pGroup)
                    End If
                Next
            ElseIf tProfile.Type = "Line" Then
                Dim pLineSym As ILineSymbol
                Dim pTextSymbol As ITextSymbol
                Dim pLblBack As IFillSymbol
                Dim iSym As Integer
                pLineSym = getLineSymbol(prSymbology.line)
                pTextSymbol = getTextSymbol(prSymbology.symbol)
                pLblBack = getLabelBackground(prSymbology.symbol)
                Dim labelPosition As Integer
                Dim labelBack As Boolean
                Dim dSymbolSize As Double
                labelPosition = prSymbology.symbol.labelPosition
                labelBack = prSymbology.symbol.labelBackDisplay
                dSymbolSize = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)
                ' Points are visited from last to first.
                For iCount As Integer = (tProfile.pointList.Count - 1) To 0 Step -1
                    Dim pNext As sPoint
                    pNext = tProfile.pointList.Item(iCount)
                    ' Points in the Surface_Value category are not drawn in this form, and the Bar
                    ' form skips them too.
                    If pNext.pCategory <> "Surface_Value" Then
                        Dim pPoint As IPoint
                        Dim dLayoutX As Double = pNext.Station / dMapScale
                        Dim dLayoutY As Double
                        If pNext.pHeight = dNoData Then
                            dLayoutY = 0
                        Else
                            dLayoutY = (pNext.pHeight - chartBase) * zScale / dMapScale
                        End If
                        Dim dLy2 As Double
                        ' The two ends are converted separately, and a NoData end drops to the
                        ' base.
                        If pNext.bHeight = dNoData Then
                            dLy2 = 0
                        Else
                            dLy2 = (pNext.bHeight - chartBase) * zScale / dMapScale
                        End If
                        Dim p1, p2 As IPoint
                        p1 = New Point
                        p1.PutCoords(dLayoutX, dLayoutY)
                        p2 = New Point
                        p2.PutCoords(dLayoutX, dLy2)
                        Dim pLN As IPolyline
                        pLN = New Polyline
                        pLN.FromPoint = p1
                        pLN.ToPoint = p2
                        Dim sInterpretation As String 'added to have access to surface markers
                        pPoint = New Point
                        ' The label anchor is the segment's midpoint.
                        pPoint.PutCoords(dLayoutX, (dLayoutY + dLy2) / 2)
                        sInterpretation = " " + pNext.Description + " "
                        If Not pNext.pCategory = String.Empty Then

                            Select Case pNext.pCategory
                                Case "NoData"
                                    sInterpretation = " NoData "

                                Case Else

                                    For Each pDef As graphDefinition In tProfile.definitionList
                                        If pDef.pField = pNext.pCategory Then
                                            If prSymbology.symbol.labelFromName Then
                                                sInterpretation = " " + pNext.Description + " "
                                            Else
                                                sInterpretation = " " + pDef.pLabel + " "
                                            End If
                                            pLineSym = getLineFromDef(pDef)
                                            ' A matched definition also replaces the line symbol
                                            ' and the size used to offset labels. Both carry over
                                            ' to later points, like iSym.
                                            dSymbolSize = pUnitConverter.ConvertUnits(pDef.pSize, esriUnits.esriPoints, layoutUnits)
                                            iSym = pDef.pSize
                                            Exit For
                                        End If
                                    Next
                            End Select
                        End If
                        If iSym > 0 Then
                            ETSGraphics.ETS_DrawPolyline1(pLN, False, constGraphics, pLineSym, pGroup)
                            If prSymbology.symbol.labelVisible > 0 Then
                                Dim pRectEnv As IEnvelope
                                pRectEnv = ETS_GetTextSize(pPoint, sInterpretation, pTextSymbol)
                                Dim dX, dY As Double
                                If labelPosition = 1 Or labelPosition = 4 Or labelPosition = 7 Then ' Left
                                    dX = pPoint.X - (dSymbolSize / 2) - pRectEnv.Width
                                ElseIf labelPosition = 2 Or labelPosition = 5 Or labelPosition = 8 Then 'center
                                    dX = pPoint.X - (pRectEnv.Width / 2)
                                ElseIf labelPosition = 3 Or labelPosition = 6 Or labelPosition = 9 Then
                                    dX = pPoint.X + (dSymbolSize / 2)
                                End If
                                If labelPosition = 1 Or labelPosition = 2 Or labelPosition = 3 Then 'Top
                                    ' Top labels sit above p1 and bottom labels sit below p2,
                                    ' rather than around the midpoint. Example: p1 at y 2, p2 at y
                                    ' 1, half size 0.05, text height 0.15. Top gives y 2.05,
                                    ' middle 1.425, and bottom 0.80.
                                    dY = p1.Y + (dSymbolSize / 2)
                                ElseIf labelPosition = 4 Or labelPosition = 5 Or labelPosition = 6 Then 'Middle
                                    dY = pPoint.Y - (pRectEnv.Height / 2)
                                ElseIf labelPosition = 7 Or labelPosition = 8 Or labelPosition = 9 Then 'Bottom
                                    dY = p2.Y - (dSymbolSize / 2) - pRectEnv.Height
                                End If
                                Dim pLabelPoint As IPoint
                                pLabelPoint = New Point
                                pLabelPoint.PutCoords(dX, dY)
                                Dim pEnv As IEnvelope
                                pEnv = New Envelope
                                pEnv.XMin = dX
                                pEnv.YMin = dY
                                pEnv.Width = pRectEnv.Width
                                pEnv.Height = pRectEnv.Height
                                If labelBack Then
                                    Dim ptSegments As ISegmentCollection
                                    ptSegments = New Polygon
                                    ptSegments.SetRectangle(pEnv)
                                    Dim ptEnvPoly As IPolygon
                                    ptEnvPoly = ptSegments
                                    ETSGraphics.ETS_DrawPolygon1(ptEnvPoly, False, constGraphics, pLblBack, pGroup)
                                End If
                                ETSGraphics.ETS_DrawText1(pLabelPoint, sInterpretation, False, constGraphics, pTextSymbol, pGroup)
                            End If
                        End If
                    End If
                Next
            ElseIf tProfile.Type = "Bar" Then
                Dim pFillSym As IFillSymbol
                Dim pTextSymbol As ITextSymbol
                Dim pLblBack As IFillSymbol
                Dim iSym As Integer
                Dim labelPosition As Integer
                Dim labelBack As Boolean

                pFillSym = getFillSymbol(prSymbology.fill)
                pTextSymbol = getTextSymbol(prSymbology.symbol)
                pLblBack = getLabelBackground(prSymbology.symbol)

                labelPosition = prSymbology.symbol.labelPosition
                labelBack = prSymbology.symbol.labelBackDisplay
                Dim dSymbolSize As Double = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)
                For iCount As Integer = (tProfile.pointList.Count - 1) To 0 Step -1
                    Dim pNext As sPoint
                    pNext = tProfile.pointList.Item(iCount)
                    If pNext.pCategory <> "Surface_Value" Then
                        Dim pPoint As IPoint
                        Dim dLayoutX As Double = pNext.Station / dMapScale
                        Dim dLayoutY As Double
                        If pNext.pHeight = dNoData Then
                            dLayoutY = 0
                        Else
                            dLayoutY = (pNext.pHeight - chartBase) * zScale / dMapScale
                        End If
                        Dim dLy2 As Double
                        If pNext.bHeight = dNoData Then
                            dLy2 = 0
                        Else
                            dLy2 = (pNext.bHeight - chartBase) * zScale / dMapScale
                        End If
                        Dim pEnv As IEnvelope
                        Dim sInterpretation As String 'added to have access to surface markers
                        ' The bar width starts from the layer symbol's size in points; a matched
                        ' definition replaces it with its own size.
                        Dim dBarWidth As Double = pUnitConverter.ConvertUnits(prSymbology.symbol.Size, esriUnits.esriPoints, layoutUnits)
                        pEnv = New Envelope
                        sInterpretation = " " + pNext.Description + " "
                        If Not pNext.pCategory = String.Empty Then
                            Select Case pNext.pCategory
                                Case "NoData"
                                    sInterpretation = " NoData "

                                Case Else

                                    For Each pDef As graphDefinition In tProfile.definitionList
                                        If pDef.pField = pNext.pCategory Then
                                            If prSymbology.symbol.labelFromName Then
                                                sInterpretation = " " + pNext.Description + " "
                                            Else
                                                sInterpretation = " " + pDef.pLabel + " "
                                            End If
                                            pFillSym = getFillFromDef(pDef)
                                            iSym = pDef.pSize
                                            dBarWidth = pUnitConverter.ConvertUnits(pDef.pSize, esriUnits.esriPoints, layoutUnits)
                                            Exit For
                                        End If
                                    Next
                            End Select
                        End If
                        If iSym > 0 Then
                            ' The rectangle is centred on the station and starts at the bHeight
                            ' level. Example: a station at x 3, width 0.2, and heights at 2 and 1
                            ' give a box from (2.9, 1) that is 0.2 wide and 1 high.
                            pEnv.XMin = dLayoutX - (dBarWidth / 2)
                            pEnv.YMin = dLy2
                            pEnv.Width = dBarWidth
                            ' Math.Abs keeps the height positive whichever of the two levels is
                            ' higher.
                            pEnv.Height = Math.Abs(dLayoutY - dLy2)
                            Dim pPoly As IPolygon
                            Dim pBarSegments As ISegmentCollection
                            pBarSegments = New Polygon
                            pBarSegments.SetRectangle(pEnv)
                            pPoly = pBarSegments
                            ETSGraphics.ETS_DrawPolygon1(pPoly, False, constGraphics, pFillSym, pGroup)
                            pPoint = New Point
                            ' This point only serves as the origin for measuring the label text.
                            pPoint.PutCoords(dLayoutX + dBarWidth / 2, (dLayoutY + dLy2) / 2)
                            If prSymbology.symbol.labelVisible > 0 Then
                                Dim pRectEnv As IEnvelope
                                pRectEnv = ETS_GetTextSize(pPoint, sInterpretation, pTextSymbol)
                                Dim dX, dY As Double
                                ' Labels are placed against the bar's edges, not the symbol size.
                                ' Horizontally they go left of the left side, centred, or right of
                                ' the right side. Vertically they go above the pHeight level,
                                ' centred between the heights, or below the bHeight level.
                                If labelPosition = 1 Or labelPosition = 4 Or labelPosition = 7 Then ' Left
                                    dX = dLayoutX - (dBarWidth / 2) - pRectEnv.Width
                                ElseIf labelPosition = 2 Or labelPosition = 5 Or labelPosition = 8 Then 'center
                                    dX = dLayoutX - (pRectEnv.Width / 2)
                                ElseIf labelPosition = 3 Or labelPosition = 6 Or labelPosition = 9 Then
                                    dX = dLayoutX + (dBarWidth / 2)
                                End If
                                If labelPosition = 1 Or labelPosition = 2 Or labelPosition = 3 Then 'Top
                                    dY = dLayoutY
                                ElseIf labelPosition = 4 Or labelPosition = 5 Or labelPosition = 6 Then 'Middle
                                    dY = ((dLayoutY + dLy2) / 2) - (pRectEnv.Height / 2)
                                ElseIf labelPosition = 7 Or labelPosition = 8 Or labelPosition = 9 Then 'Bottom
                                    dY = dLy2 - (pRectEnv.Height)
                                End If
                                Dim pLabelPoint As IPoint
                                pLabelPoint = New Point
                                pLabelPoint.PutCoords(dX, dY)
                                Dim pEnv1 As IEnvelope
                                pEnv1 = New Envelope
                                pEnv1.XMin = dX
                                pEnv1.YMin = dY
                                pEnv1.Width = pRectEnv.Width
                                pEnv1.Height = pRectEnv.Height
                                If labelBack Then
                                    Dim ptSegments As ISegmentCollection
                                    ptSegments = New Polygon
                                    ptSegments.SetRectangle(pEnv1)
                                    Dim ptEnvPoly As IPolygon
                                    ptEnvPoly = ptSegments
                                    ETSGraphics.ETS_DrawPolygon1(ptEnvPoly, False, constGraphics, pLblBack, pGroup)
                                End If
                                ETSGraphics.ETS_DrawText1(pLabelPoint, sInterpretation, False, constGraphics, pTextSymbol, pGroup)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":drawPoint_Layout", False)
        End Try
    End Sub
    ''' <summary>
    ''' Draws visibility results with one line symbol per state (visible, invisible, no data), each
    ''' built from the visibility line style with a colour from My.Settings. Each item's points
    ''' become one polyline in its state's colour, plus an optional breakline polyline.
    ''' </summary>
    Private Sub drawVisibility_Layout(ByVal visCollection As Collection, ByVal visSymbology As profileSymbology)
        Try
            ' create symbols
            Dim visLineVisible, visLineInvisible, visLineNodata As ILineSymbol
            Dim pColor As IRgbColor
            ' default visibility line symbol
            visLineVisible = getLineSymbol(visSymbology.line)
            pColor = New RgbColor
            pColor.Red = My.Settings.VisColorVisible.R
            pColor.Green = My.Settings.VisColorVisible.G
            pColor.Blue = My.Settings.VisColorVisible.B
            visLineVisible.Color = pColor
            ' invisible line symbol
            visLineInvisible = getLineSymbol(visSymbology.line)
            pColor = New RgbColor
            pColor.Red = My.Settings.VisColorInvisible.R
            pColor.Green = My.Settings.VisColorInvisible.G
            pColor.Blue = My.Settings.VisColorInvisible.B
            visLineInvisible.Color = pColor
            ' nodata symbol
            visLineNodata = getLineSymbol(visSymbology.line)
            pColor = New RgbColor
            pColor.Red = My.Settings.VisColorNoData.R
            pColor.Green = My.Settings.VisColorNoData.G
            pColor.Blue = My.Settings.VisColorNoData.B
            visLineNodata.Color = pColor
            For Each item As Object In visCollection
                ' Each collection item is cast to sVisibility; its pList holds station/height
                ' points.
                Dim visProf As sVisibility = item
                Dim slist As List(Of Drawing.PointF)
                slist = visProf.pList
                ' draw polyline for visibility
                ' new point collection
                Dim pPointColl As IPointCollection
                pPointColl = New Polyline
                ' convert points and add to pPointColl
                For Each pPnt As Drawing.PointF In slist
                    ' Points are converted to page units as in the other layers.
                    Dim pointX As Double = pPnt.X / dMapScale
                    Dim pointY As Double
                    If pPnt.Y = dNoData Then
                        'close if no data
                        pointY = 0
                    Else
                        pointY = (pPnt.Y - chartBase) * zScale / dMapScale
                    End If
                    ' new point
                    Dim tpoint As IPoint
                    tpoint = New Point
                    ' add point to collection
                    tpoint.PutCoords(pointX, pointY)
                    pPointColl.AddPoint(tpoint)
                    ' end of loop through points
                Next
                ' set "weight" using breaklines option
                visLineVisible.Width = My.Settings.VisLineWidth
                visLineInvisible.Width = My.Settings.VisLineWidth

                ' Only Visible and Invisible items are drawn; NoData and any other description add
                ' nothing.
                If visProf.Description = "Visible" Then
                    ETSGraphics.ETS_DrawPolyline1(pPointColl, False, constGraphics, visLineVisible, pGroup)
                ElseIf visProf.Description = "Invisible" Then
                    ETSGraphics.ETS_DrawPolyline1(pPointColl, False, constGraphics, visLineInvisible, pGroup)
                ElseIf visProf.Description = "NoData" Then
                    ' skip drawing NoData at this time!
                End If
                ' draw verticals 
                If My.Settings.VisDrawBreaklines Then
                    ' should draw verticals as well!
                    If Not visProf.vList Is Nothing Then
                        Dim vPointColl As IPointCollection
                        vPointColl = New Polyline
                        ' convert points and add to vPointColl
                        For Each pt As Drawing.PointF In visProf.vList
                            Dim pointX As Double = pt.X / dMapScale
                            Dim pointY As Double 'no-data not possible here
                            pointY = (pt.Y - chartBase) * zScale / dMapScale
                            ' new point
                            Dim tpoint As IPoint
                            tpoint = New Point
                            ' add point to collection
                            tpoint.PutCoords(pointX, pointY)
                            vPointColl.AddPoint(tpoint)
                        Next
                        ' set "weight" for breaklines
                        visLineVisible.Width = 1
                        visLineInvisible.Width = 1
                        If visProf.Description = "Visible" Then
                            ETSGraphics.ETS_DrawPolyline1(vPointColl, False, constGraphics, visLineVisible, pGroup)
                        ElseIf visProf.Description = "Invisible" Then
                            ETSGraphics.ETS_DrawPolyline1(vPointColl, False, constGraphics, visLineInvisible, pGroup)
                        End If
                    End If
                End If
            Next item ' visibility profile
        Catch ex As Exception
            Dim sError As String = ex.Message + ETCommon.ET_GetVerString()
            ET_WriteLogEntry(sError, Me.Name + ":drawVisibility_Layout", False)
        End Try
    End Sub
    ''' <summary>
    ''' Closing by any route other than OK, including Cancel and the window's close box, removes the
    ''' preview group. OK leaves it on the layout.
    ''' </summary>
    Private Sub frmETS_ProfileOnLayout_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            If Not Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                deleteGraphics()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
