' Draws terrain profiles and related point and intersection layers as a station-versus-height
' chart with zoom, pan, measuring, identify, label points and a line-of-sight visibility analysis.
' The owner fills ColProfiles and sets chartPane, then configChart or addProfile runs
' calculateExtent (raw data range) and then configExtent (padded Y range, chart base, scales,
' offsets). OnPaint reads that chartPane state, sizes the margins from measured label text and
' draws every layer through one matrix from data to pixels. ColProfiles, ColSymbology, _colNames
' and _colLabelPoints are all keyed by profile name and must stay in step, because drawing looks
' each layer up in each of them by name. The mouse handlers latch the current Tool on press and
' finish the action on move or release, changing scales and offsets directly or through
' recalcScales before a Refresh.
Imports System.Drawing.Drawing2D

Namespace ZalsaZo
Public Class chartControl
    ''' <summary>
    ''' Outer pane over the whole client area. OnPaint resets its Rect to ClientSize on every pass,
    ''' and its left and bottom margins are recomputed from label sizes in OnPaint and configChart,
    ''' which decides where the plot area starts.
    ''' </summary>
    Dim _controlPane As BasePane
    ''' <summary>
    ''' Holds the plot area's pixel bounds, the data extents (xMin, xMax, yMin, yMax), the chart
    ''' base, and the scales and offsets that every drawing and hit-test matrix in this class is
    ''' built from. Within this class it is assigned only through the chartPane property.
    ''' </summary>
    Dim _chartPane As chartDetails
    Dim _xAxis As AxisX
    Dim _yAxis As AxisY
    ''' <summary>
    ''' Layers keyed by name, holding Profile, pPoint or pInter objects. The owner assigns it, and
    ''' it must be set before configChart, addProfile or any paint, because they enumerate it or add
    ''' to it directly.
    ''' </summary>
    Dim _colProfiles As Collection
    ''' <summary>
    ''' One profileSymbology per layer name, using the same keys as ColProfiles. Drawing fetches the
    ''' entry by key without checking Contains first, so every drawn name needs an entry here.
    ''' </summary>
    Dim _colSymbology As Collection
    ''' <summary>
    ''' Maps a Profile name to a List(Of profPoint) of label points. addLabels fills it.
    ''' deleteAllLabels empties the lists but keeps the keys.
    ''' </summary>
    Dim _colLabelPoints As Collection
    ''' <summary>
    ''' Legend and draw order. OnPaint walks it from the last entry to the first, so index 0 is
    ''' painted last and ends up on top. addProfile inserts new layers at 0, and configChart appends
    ''' at the end.
    ''' </summary>
    Dim _colNames As List(Of layerDef)
    ''' <summary>
    ''' Visibility segments produced by calculateVisibility. They are drawn only while this field is
    ''' not Nothing.
    ''' </summary>
    Dim _visCollection As Collection
    Dim _visSymbology As profileSymbology
    Dim _title As Title
    ''' <summary>
    ''' Height range of the data. calculateExtent sets it from the profiles. addProfile,
    ''' configAnimationExtent and calculateVisibility only ever widen it.
    ''' </summary>
    Dim _minHeight As Single
    Dim _maxHeight As Single
    ''' <summary>
    ''' Tool name that the mouse handlers compare as a string: "Pan", "Measure", "ZoomIn",
    ''' "ZoomOut", "Identify", "Label" and "DeleteLabel". Any other value makes a press do nothing
    ''' beyond taking focus.
    ''' </summary>
    Dim _tool As String
    Dim _chartLine As BaseLine
    Dim _chartFill As Fill
    ''' <summary>
    ''' A wheel step up or ZoomIn multiplies the scales by 1.25, and a wheel step down or ZoomOut
    ''' multiplies them by 1/1.25 = 0.8.
    ''' </summary>
    Dim _zoomFactor As Single = 1.25F
    ''' <summary>
    ''' Zoom limits that configExtent sets to 1000 times and 1/1000 of the fit-all scaleX.
    ''' recalcScales checks only the new X scale against them.
    ''' </summary>
    Dim _maxScale As Double
    Dim _minScale As Double
    ''' <summary>
    ''' Client pixel positions of the press and of the latest mouse position. Pan uses _EndPoint as
    ''' the previous position when it computes each delta.
    ''' </summary>
    Dim _StartPoint As Point
    Dim _EndPoint As Point
    ''' <summary>
    ''' Action in progress, copied from _tool on a left press. An empty value means no left drag is
    ''' active, so MouseMove does nothing. MouseUp clears it before it acts.
    ''' </summary>
    Dim _formAction As String
    ''' <summary>
    ''' Set by calculateVisibility before earthCurv runs. A value of 0 makes earthCurv return no
    ''' correction.
    ''' </summary>
    Dim _dUnitsPerMeter As Double
    Dim _toolTip As ToolTip
    'Public Properties
    Public zScale As Double
    ''' <summary>
    ''' Name of the layer that Identify reads. configChart sets it to the first profile, and
    ''' removeProfile clears it when that layer is removed.
    ''' </summary>
    Public activeProfile As String

    ''' <summary>
    ''' Starts with empty symbology, layer list and label points and the chart styles of
    ''' My.Settings (initChart). The owner sets ColProfiles.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _colSymbology = New Collection
        _colNames = New List(Of layerDef)
        _colLabelPoints = New Collection
        ' Runs after InitializeComponent because it adds the title as a child control and sizes
        ' the outer pane from ClientSize.
        Call initChart()
    End Sub

#Region "Class Properties"
    Public Property controlPane() As BasePane
        Get
            Return _controlPane
        End Get
        Set(ByVal Value As BasePane)
            _controlPane = Value
        End Set
    End Property
    Public Property chartPane() As chartDetails
        Get
            Return _chartPane
        End Get
        Set(ByVal Value As chartDetails)
            _chartPane = Value
        End Set
    End Property
    Public Property xAxis() As AxisX
        Get
            Return _xAxis
        End Get
        Set(ByVal Value As AxisX)
            _xAxis = Value
        End Set
    End Property
    Public Property yAxis() As AxisY
        Get
            Return _yAxis
        End Get
        Set(ByVal Value As AxisY)
            _yAxis = Value
        End Set
    End Property
    ''' <summary>
    ''' Replacing this collection does not rebuild ColSymbology or _colNames. configChart must run
    ''' afterwards so that every name gets symbology and a legend entry before the next paint.
    ''' </summary>
    Public Property ColProfiles() As Collection
        Get
            Return _colProfiles
        End Get
        Set(ByVal Value As Collection)
            _colProfiles = Value
        End Set
    End Property
    Public Property ColSymbology() As Collection
        Get
            Return _colSymbology
        End Get
        Set(ByVal Value As Collection)
            _colSymbology = Value
        End Set
    End Property
    Public Property ColLabelPoints() As Collection
        Get
            Return _colLabelPoints
        End Get
        Set(ByVal Value As Collection)
            _colLabelPoints = Value
        End Set
    End Property
    Public Property colNames() As List(Of layerDef)
        Get
            Return _colNames
        End Get
        Set(ByVal Value As List(Of layerDef))
            _colNames = Value
        End Set
    End Property
    Public Property visCollection() As Collection
        Get
            Return _visCollection
        End Get
        Set(ByVal Value As Collection)
            _visCollection = Value
        End Set
    End Property
    Public Property visSymbology() As profileSymbology
        Get
            Return _visSymbology
        End Get
        Set(ByVal Value As profileSymbology)
            _visSymbology = Value
        End Set
    End Property
    Public Property ChartTitle() As Title
        Get
            Return _title
        End Get
        Set(ByVal Value As Title)
            _title = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only outside the class. Only the extent and visibility methods change these values.
    ''' </summary>
    Public ReadOnly Property minHeight() As Single
        Get
            Return _minHeight
        End Get
    End Property
    Public ReadOnly Property maxHeight() As Single
        Get
            Return _maxHeight
        End Get
    End Property
    Public Property Tool() As String
        Get
            Return _tool
        End Get
        Set(ByVal Value As String)
            _tool = Value
        End Set
    End Property
    Public Property chartLine() As BaseLine
        Get
            Return _chartLine
        End Get
        Set(ByVal Value As BaseLine)
            _chartLine = Value
        End Set
    End Property
    Public Property chartFill() As Fill
        Get
            Return _chartFill
        End Get
        Set(ByVal Value As Fill)
            _chartFill = Value
        End Set
    End Property
#End Region
#Region "Class Events"
    ''' <summary>
    ''' Each pass lays out margins, detects a change in plot size and rescales, builds the
    ''' data-to-pixel matrix, then draws the background, axes, layers, visibility and border in that
    ''' order. The empty Catch ends the pass with whatever was already drawn and logs nothing.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Call MyBase.OnPaint(e)
        Try
            Dim pane As RectangleF
            Dim chartMask As RectangleF
            Dim Matrix As Matrix
            Dim strMethod As String
            Dim frmtString As String
            Dim paneTopValue As Integer
            Dim paneBottomValue As Integer
            Dim ySize As SizeF
            Dim xzSize As SizeF
            Dim strTopValue As String
            Dim strBottomValue As String
            Dim yOffset As Integer
            Dim chartRealWidth As Integer
            Dim chartRealHeight As Integer
            Dim dWidth As Double
            Dim dHeight As Double
            Dim o As Profile
            Dim ptList As List(Of profPoint)
            Dim x As Integer
            Dim AprofName As String
            Dim aSymbol As profileSymbology
            Dim p As pPoint
            Dim np As pInter
            Dim ps As sInter
            Dim ns As profileSymbology
            Dim s As GraphicsPath
            Dim Scolor As Color
            Dim setBreak As Boolean = False
            Dim mPath As GraphicsPath
            Dim pPoints As List(Of PointF)
            Dim prevX As Single
            Dim currentPoint As PointF
            Dim i As Integer
            Dim tmpVisibility As sVisibility

            'Draw Control Pane
            chartMask = New RectangleF(0, 0, ClientSize.Width, ClientSize.Height)
            ' The outer pane follows the current client size on every paint, so the margin and
            ' plot-size arithmetic below always uses the live size.
            _controlPane.Rect = chartMask
            Call _controlPane.Draw(e.Graphics)

            'Find the appropriate string format for the Y values
            strMethod = "F"
            ' The decimals setting becomes a fixed-point format. For example, decimals 2 gives
            ' "F2".
            frmtString = strMethod & yAxis.decimals.ToString

            'Compute the pixel size of the maximum Y value.
            strTopValue = ((_chartPane.offsetY + _chartPane.paneHeight) / _chartPane.scaleY).ToString(frmtString)
            ySize = e.Graphics.MeasureString(strTopValue, _yAxis.axizFont)

            'Compute the pixel size of the minimum Y value.
            strBottomValue = (_chartPane.offsetY / _chartPane.scaleY).ToString(frmtString)
            xzSize = e.Graphics.MeasureString(strBottomValue, _yAxis.axizFont)

            'Set the margins of the Control Pane so everything fits.
            yOffset = CInt(Math.Max(ySize.Width, xzSize.Width))
            paneTopValue = Math.Max(_yAxis.majorTickLength, _yAxis.minorTickLength)
            ' Rounds the needed width up to a multiple of 10. For example, a label 37 px wide with
            ' a 5 px tick gives (37 + 5 + 5) \ 10 = 4, then (4 + 1) * 10 = 50 px.
            _controlPane.Margin.Left = (((yOffset + paneTopValue) + 5) \ 10 + 1) * 10
            'Determine the Control Pane Margin bottom
            strBottomValue = _chartPane.xMax.ToString("F0")
            ySize = e.Graphics.MeasureString(strBottomValue, _xAxis.axizFont)
            paneBottomValue = Math.Max(_xAxis.majorTickLength, _xAxis.minorTickLength)
            ' Same rounding for the bottom margin with a 10 px allowance. For example, a label 14
            ' px high with a 6 px tick gives (14 + 6 + 10) \ 10 = 3, then 40 px.
            _controlPane.Margin.Bottom = (((CInt(ySize.Height) + paneBottomValue) + 10) \ 10 + 1) * 10

            'Compute the chart area pixel size
            _chartPane.pxLeft = CInt(_controlPane.Rect.Left + _controlPane.Margin.Left)
            _chartPane.pxTop = CInt(_controlPane.Rect.Top + _controlPane.Margin.Top)
            chartRealWidth = CInt(_controlPane.Rect.Width - _controlPane.Margin.Left - _controlPane.Margin.Right)
            chartRealHeight = CInt(_controlPane.Rect.Height - _controlPane.Margin.Top - _controlPane.Margin.Bottom)
            'Verify if window was resized
            If chartRealWidth <> _chartPane.paneWidth Or chartRealHeight <> chartPane.paneHeight Then
                'WIndow was resized, set the new scales
                dWidth = chartRealWidth / _chartPane.paneWidth
                dHeight = chartRealHeight / _chartPane.paneHeight
                recalcScales(0, 0, dWidth, dHeight)
            End If
            'Adjust Z Scale
            zScale = chartPane.scaleY / chartPane.scaleX
            'Compute the chart area pixel size
            _chartPane.paneWidth = CInt(_controlPane.Rect.Width - _controlPane.Margin.Left - _controlPane.Margin.Right)
            _chartPane.paneHeight = CInt(_controlPane.Rect.Height - _controlPane.Margin.Top - _controlPane.Margin.Bottom)
            _chartPane.pxRight = _chartPane.pxLeft + _chartPane.paneWidth
            _chartPane.pxBottom = _chartPane.pxTop + _chartPane.paneHeight

            ' Pixel centre of the plot area, kept on chartPane.
            _chartPane.midX = _chartPane.pxLeft + _chartPane.paneWidth / 2
            _chartPane.midY = _chartPane.pxTop + _chartPane.paneHeight / 2

            'Draw chart area
            pane = New RectangleF(_chartPane.pxLeft, _chartPane.pxTop, _chartPane.paneWidth, _chartPane.paneHeight)
            Call _chartFill.Draw(e.Graphics, pane)

            'Draw the X and Y axis.
            Matrix = New Matrix(_chartPane.scaleX, 0, 0, -_chartPane.scaleY, _chartPane.pxLeft + _chartPane.offsetX, _chartPane.pxTop + _chartPane.paneHeight + _chartPane.offsetY)
            ' The axes draw from the chartPane state, not from the matrix.
            Call _xAxis.Draw(e.Graphics, chartPane)
            Call _yAxis.Draw(e.Graphics, chartPane)
            '
            'Draw profiles with active symbology
            'Set clip to avoid passing the XY rectangle area
            e.Graphics.SetClip(New RectangleF(_chartPane.pxLeft + 1, _chartPane.pxTop, _chartPane.paneWidth - 1, _chartPane.paneHeight))
            ' Reverse order, so the entry at index 0 is painted last and sits on top.
            For x = _colNames.Count - 1 To 0 Step -1
                AprofName = _colNames(x).pName
                ' Collection lookup by key. A name in _colNames that has no ColProfiles entry
                ' throws, which ends the paint pass through the Catch.
                If TypeOf ColProfiles(AprofName) Is Profile Then
                    o = ColProfiles(AprofName)
                    aSymbol = ColSymbology(AprofName)
                    ' chartBase and the profile's Type are passed so the symbology can draw
                    ' relative to the base line.
                    Call aSymbol.DrawProfile(e.Graphics, o.pointList, Matrix, chartPane.chartBase, o.Type)
                    'label points on testing
                    If _colLabelPoints.Contains(o.Name) Then
                        ptList = ColLabelPoints(o.Name)
                        If ptList.Count > 0 AndAlso aSymbol.visible Then
                            Call aSymbol.symbol.DrawLabelPoints(e.Graphics, ptList, Matrix, chartPane.chartBase, String.Empty)
                        End If
                    End If
                ElseIf TypeOf ColProfiles(AprofName) Is pPoint Then
                    p = ColProfiles(AprofName)
                    aSymbol = ColSymbology(AprofName)
                    ' The pPoint Type string picks the drawing method. A Type other than "Point",
                    ' "Line" or "Bar" draws nothing.
                    If p.Type = "Point" Then
                        Call aSymbol.DrawPoints(e.Graphics, p.pointList, p.definitionList, Matrix, chartPane.chartBase)
                    ElseIf p.Type = "Line" Then
                        Call aSymbol.DrawLines(e.Graphics, p.pointList, p.definitionList, Matrix, chartPane.chartBase)
                    ElseIf p.Type = "Bar" Then
                        Call aSymbol.DrawBars(e.Graphics, p.pointList, p.definitionList, Matrix, chartPane.chartBase)
                    End If
                ElseIf TypeOf ColProfiles(AprofName) Is pInter Then
                    np = ColProfiles(AprofName)
                    ' For an intersection layer, "Point" draws each sInter on its own, while
                    ' "Polyline" rebuilds each path so that gaps in the data run along the base
                    ' line.
                    If np.Type = "Point" Then
                        aSymbol = ColSymbology(AprofName)
                        For Each ps In np.pointList
                            Call aSymbol.DrawPointInter(e.Graphics, ps, Matrix, chartPane.chartBase)
                        Next
                    ElseIf np.Type = "Polyline" Then
                        s = New GraphicsPath
                        ns = ColSymbology(AprofName)
                        ' The line color is saved because per-segment colors overwrite it below.
                        ' It is restored after the loop so the stored symbology keeps its own
                        ' color.
                        Scolor = ns.line.color
                        For Each ps In np.pointList
                            mPath = New GraphicsPath
                            pPoints = New List(Of PointF)
                            setBreak = False
                            ' Worked example with base 0 and heights 5, 7, no data, no data, 6 at
                            ' X = 0 to 4: the result is (0,5), (1,7), then a drop to (1,0), then
                            ' (2,0), (3,0), (4,0), then a rise to (4,6). The no-data test is an
                            ' exact comparison with dNoData.
                            For i = 0 To ps.grPath.PathPoints.Length - 1
                                currentPoint = ps.grPath.PathPoints(i)
                                If currentPoint.Y = dNoData Then
                                    'We have a gap in the profile, modify the Y points to draw the gap with the base line
                                    If i = 0 Then
                                        ' Move Y to the baseline
                                        currentPoint.Y = chartPane.chartBase
                                        pPoints.Add(currentPoint)
                                    ElseIf setBreak Then
                                        'this is a consecutive nodata point, just change the Y value to base
                                        currentPoint.Y = chartPane.chartBase
                                        pPoints.Add(currentPoint)
                                    Else
                                        'Close the previous polygon first.
                                        pPoints.Add(New PointF(prevX, chartPane.chartBase))
                                        'Start the nex polyline
                                        currentPoint.Y = chartPane.chartBase
                                        pPoints.Add(currentPoint)
                                    End If
                                    setBreak = True
                                Else
                                    If setBreak Then
                                        'This is the first point after a null point
                                        pPoints.Add(New PointF(currentPoint.X, chartPane.chartBase))
                                        pPoints.Add(currentPoint)
                                    Else
                                        pPoints.Add(currentPoint)
                                    End If
                                    setBreak = False
                                End If
                                ' Keeps the X of the last point handled, so a gap can drop
                                ' straight down at that station.
                                prevX = currentPoint.X
                            Next
                            ' The path is built in data units and transformed to pixels here. The
                            ' matrix is still passed to DrawPathInter.
                            mPath.AddLines(pPoints.ToArray)
                            mPath.Transform(Matrix)
                            ' With layerSymbol set, each segment is drawn in its own ARGB color
                            ' from ps.Color instead of the layer line color.
                            If ns.layerSymbol Then
                                ns.line.color = Color.FromArgb(ps.Color)
                            End If
                            Call ns.DrawPathInter(e.Graphics, mPath, Matrix)
                        Next
                        'Set the original color
                        ns.line.color = Scolor
                        ' Labels are drawn after all segments, using the restored layer color.
                        Call ns.DrawLabelInter(e.Graphics, np.pointList, Matrix, chartPane.chartBase)
                    End If
                End If
            Next
            'Draw visibility if calculated
            If Not _visCollection Is Nothing Then
                For Each tmpVisibility In _visCollection
                    Call _visSymbology.DrawVisibility(e.Graphics, tmpVisibility, Matrix)
                Next
            End If
            ' The clip is cleared so the border can be drawn over the full plot rectangle,
            ' including the excluded left column.
            e.Graphics.ResetClip()
            'Draw chart borders
            Call _chartLine.Draw(e.Graphics, pane)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps zScale current and repaints. The actual rescaling for the new size happens in
    ''' OnPaint's size check. Any exception, for example before chartPane is set, is swallowed.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Call MyBase.OnResize(e)
        Try
            zScale = chartPane.scaleY / chartPane.scaleX
            Call Me.Refresh()
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Class Methods"
    ''' <summary>
    ''' Zooms about a point given in pixels from pxLeft and from pxBottom. The offset changes so
    ''' that the data under that point stays put. In X, the new offset is offset*f + xCoor*(1 - f).
    ''' For example, with xCoor 100, offset 0 and f 1.25, the offset becomes -25, and the station
    ''' that was at 100 px is at 1.25*100 - 25 = 100 px again.
    ''' </summary>
    Friend Sub recalcScales(ByVal xCoor As Double, ByVal yCoor As Double, ByVal xZoomFactor As Double, ByVal yZoomFactor As Double)
        'Set the zoom offsets to avoid displacing the originin a wrong way
        Dim xZoomOffset As Single = CSng(xCoor * (1 - xZoomFactor))
        Dim yZoomOffset As Single
        Dim tmpScale As Double
        Dim newYZoomFactor As Double

        'Offset and compute the new zoom
        tmpScale = chartPane.scaleX * xZoomFactor
        ' Only the X scale is checked. A refused zoom shows a message and changes neither axis.
        If tmpScale > _maxScale Then
            'maximum scale reached
            MsgBox("Maximum scale reached!")
            Return
        ElseIf tmpScale < _minScale Then
            'minimum scale reached
            MsgBox("Minimum scale reached!")
            Return
        Else
            _chartPane.offsetX = CSng(chartPane.offsetX * xZoomFactor) + xZoomOffset
            _chartPane.scaleX = chartPane.scaleX * xZoomFactor
        End If
        'Compute the Z scale only if Z is not auto
        If Not _chartPane.zScaleAuto Then
            newYZoomFactor = Me.zScale * _chartPane.scaleX / _chartPane.scaleY
            ' The Y term uses (f - 1) where X uses (1 - f), because Y pixels are measured up from
            ' the bottom: the height under yCoor satisfies scaleY*h - offsetY = yCoor before and
            ' after the change.
            yZoomOffset = CSng(yCoor * (newYZoomFactor - 1))
            _chartPane.offsetY = CSng(chartPane.offsetY * newYZoomFactor) + yZoomOffset
            _chartPane.scaleY = chartPane.scaleY * newYZoomFactor
        Else
            'Zoom offset in Y
            yZoomOffset = CSng(yCoor * (yZoomFactor - 1))
            _chartPane.offsetY = CSng(chartPane.offsetY * yZoomFactor) + yZoomOffset
            _chartPane.scaleY = chartPane.scaleY * yZoomFactor
        End If
    End Sub
    ''' <summary>
    ''' Builds the title, border, background, outer pane and both axes from My.Settings. The initial
    ''' pane size is only a start, because OnPaint resets the outer pane to ClientSize on every
    ''' paint.
    ''' </summary>
    Public Sub initChart()
        Try
            Dim pane As RectangleF

            'Create chart pane
            pane = New RectangleF(0, 0, ClientSize.Width, ClientSize.Height)
            'Initialize the control titile
            _title = New Title
            _title.titleText = My.Settings.TitleText
            _title.titleFont = My.Settings.TitleFont
            _title.titleColor = My.Settings.TitleColor
            _title.Fill = New Fill(My.Settings.TitleBackColor)
            _title.Fill.pType = profileHelper.getFillStyle(My.Settings.TitleBackFillType)
            _title.Border = New BaseLine(My.Settings.TitleBackLineColor, 2, True)
            _title.displayBack = My.Settings.TitleBackDisplay
            _title.Visible = My.Settings.TitleVisible
            _title.Left = My.Settings.TitleLeft
            _title.Top = My.Settings.TitleTop
            ' The title is a child control, so it paints itself over the chart at
            ' TitleLeft/TitleTop rather than inside OnPaint.
            Controls.Add(_title)
            'Initialize the chart's border
            _chartLine = New BaseLine(My.Settings.ChartLineColor)
            _chartLine.style = profileHelper.getDashStyle(My.Settings.ChartLineStyle)
            _chartLine.width = My.Settings.ChartLineWidth
            _chartLine.visible = True
            'Initialize the chart's background
            _chartFill = New Fill(My.Settings.ChartFillColor)
            _chartFill.pColor2 = My.Settings.ChartFillColor2
            _chartFill.pType = profileHelper.getFillStyle(My.Settings.ChartFillType)
            _chartFill.pHatch = profileHelper.getHatchStyle(My.Settings.ChartFillHatchStyle)
            _chartFill.pGradientMode = profileHelper.getGradientStyle(My.Settings.ChartFillGradientStyle)

            'Initialize the control pane and properties
            _controlPane = New BasePane(My.Settings.TitleText, pane)
            ' Top and right margins are fixed here. The left and bottom margins are recomputed
            ' from label sizes in configChart and OnPaint.
            _controlPane.Margin.Top = 50
            _controlPane.Margin.Right = 20
            _controlPane.Border.width = 2
            _controlPane.Border.color = Color.Blue
            _controlPane.Fill.pColor = My.Settings.ControlFillColor
            _controlPane.Fill.pColor2 = My.Settings.ControlFillColor2
            _controlPane.Fill.pType = profileHelper.getFillStyle(My.Settings.ControlFillType)
            _controlPane.Fill.pGradientMode = profileHelper.getGradientStyle(My.Settings.ControlFillGradientStyle)
            _controlPane.Fill.pHatch = profileHelper.getHatchStyle(My.Settings.ControlFillHatchStyle)

            'Initialize axis
            initXAxis()
            initYAxis()
        Catch ex As Exception
            ' Errors are logged with the method name and not rethrown, so a failed setting leaves
            ' the remaining parts at their previous values.
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":initChart", False)

        End Try
    End Sub
    ''' <summary>
    ''' Full setup after ColProfiles is filled. It recalculates extents, sizes the margins from the
    ''' widest labels, sets the plot rectangle and Z-scale settings, fits the view with
    ''' configExtent, then makes sure every profile has symbology and a legend entry before
    ''' redrawing.
    ''' </summary>
    Public Sub configChart()
        Try
            'Adjust scales for the new label values
            Call calculateExtent()
            'Determine the string format for the label values
            Dim frmtString As String
            Dim oRectangle As Graphics
            Dim dRange As Double
            Dim paneTopValue As Integer
            Dim paneBottomValue As Integer
            Dim topValueSize As SizeF
            Dim bottomValueSize As SizeF
            Dim tmpTopValue As String
            Dim tmpBottomValue As String
            Dim yOffset As Integer
            Dim p As Profile
            Dim pName As String
            Dim myImage As Bitmap
            Dim dRecord As layerDef
            Dim dExist As Boolean
            Dim rec As layerDef

            'Set the rectangle
            oRectangle = CreateGraphics()

            ' Decimal places come from the size of one label step. For example, heights 100 to 102
            ' with 8 labels give a step of 0.25, Log10 is about -0.6, the floor is -1, and the
            ' format is "F1". Steps of 1 or more give "F0".
            dRange = (_maxHeight - _minHeight) / yAxis.numLabels
            Dim dLog As Double = Math.Floor(Math.Log10(Math.Abs(dRange)))
            If dLog < 0 Then
                frmtString = "F" & Math.Abs(CInt(dLog)).ToString
            Else
                frmtString = "F0"
            End If
            tmpTopValue = _maxHeight.ToString(frmtString)
            topValueSize = oRectangle.MeasureString(tmpTopValue, _yAxis.axizFont)
            tmpBottomValue = _minHeight.ToString(frmtString)
            bottomValueSize = oRectangle.MeasureString(tmpBottomValue, _yAxis.axizFont)
            'Set the margins of the Control Pane so everything fits.

            yOffset = CInt(Math.Max(topValueSize.Width, bottomValueSize.Width))
            paneTopValue = Math.Max(_yAxis.majorTickLength, _yAxis.minorTickLength)

            ' Same rounding to multiples of 10 as OnPaint, so the first paint finds the same
            ' margins.
            _controlPane.Margin.Left = (((yOffset + paneTopValue) + 5) \ 10 + 1) * 10

            'Determine the Control Pane Margin bottom
            tmpBottomValue = _chartPane.xMax.ToString("F0")
            topValueSize = oRectangle.MeasureString(tmpBottomValue, _xAxis.axizFont)
            paneBottomValue = Math.Max(_xAxis.majorTickLength, _xAxis.minorTickLength)
            _controlPane.Margin.Bottom = (((CInt(topValueSize.Height) + paneBottomValue) + 10) \ 10 + 1) * 10
            oRectangle.Dispose()


            'Compute the chart area pixel size
            _chartPane.pxLeft = CInt(_controlPane.Rect.Left + _controlPane.Margin.Left)
            _chartPane.pxTop = CInt(_controlPane.Rect.Top + _controlPane.Margin.Top)
            ' The plot size is stored here, so the first OnPaint sees no resize unless the control
            ' size has changed since then.
            _chartPane.paneWidth = CInt(_controlPane.Rect.Width - _controlPane.Margin.Left - _controlPane.Margin.Right)
            _chartPane.paneHeight = CInt(_controlPane.Rect.Height - _controlPane.Margin.Top - _controlPane.Margin.Bottom)
            _chartPane.pxRight = _chartPane.pxLeft + _chartPane.paneWidth
            _chartPane.pxBottom = _chartPane.pxTop + _chartPane.paneHeight
            ' Read before configExtent, which chooses between auto and manual Y scaling from these
            ' values.
            _chartPane.zScaleAuto = My.Settings.ZScaleAuto
            _chartPane.userZScale = My.Settings.UserZScale
            Call configExtent()

            'Set the active profile
            activeProfile = String.Empty


            For Each p In _colProfiles
                pName = p.Name
                'Validate active profile
                If activeProfile = String.Empty Then activeProfile = pName
                'Set symbology for this profile
                If Not ColSymbology.Contains(pName) Then
                    Dim line As BaseLine
                    Dim fill As Fill
                    Dim sym As Symbol
                    Dim ps As profileSymbology
                    line = New BaseLine(profileHelper.GetRandomColor, 1, True)
                    fill = New Fill(profileHelper.GetRandomColor)
                    sym = New Symbol(symbolType.Circle, profileHelper.GetRandomColor)
                    sym.Size = 4
                    sym.Border = New BaseLine(Color.Black, 1, True)
                    sym.Fill = New Fill(profileHelper.GetRandomColor, profileHelper.GetRandomColor, LinearGradientMode.Horizontal)
                    sym.pointVisible = ShowFieldValues.profileValue
                    sym.labelFont = New Font("Arial", 8)
                    sym.labelColor = Color.Red
                    sym.labelBackground = Color.Azure
                    sym.labelBorder = Color.Blue
                    sym.labelPrecision = 1
                    sym.labelBackDisplay = True
                    sym.labelVisible = ShowFieldValues.profileValue
                    sym.Vertical = New BaseLine(Color.Blue, 1, True)
                    sym.verticalVisible = ShowFieldValues.profileValue
                    sym.visible = False
                    If p.Type = "Point" Then
                        'Since this is a points profile, no need for lines
                        sym.pointVisible = ShowFieldValues.symbol
                        sym.labelVisible = ShowFieldValues.none
                        sym.verticalVisible = ShowFieldValues.none
                    End If
                    ps = New profileSymbology(pName, line, fill)
                    ps.Type = "Surface"
                    ps.symbol = sym
                    ps.visible = True
                    ps.labelPoints = True
                    'Flag to identify if this symbol was set by using layer symbols
                    ps.layerSymbol = True
                    ColSymbology.Add(ps, pName)
                End If
                'Add to the collection if not exist
                myImage = createProfileImage(pName)
                dRecord = New layerDef(pName, "Surface", myImage)
                dExist = False
                ' Duplicates are detected by name, so calling configChart again adds nothing new.
                ' New entries are appended, which puts them under the existing layers in OnPaint's
                ' order.
                For Each rec In _colNames
                    If rec.pName = dRecord.pName Then
                        dExist = True
                        Exit For
                    End If
                Next
                If Not dExist Then
                    _colNames.Add(dRecord)
                End If
            Next
            ' Redraw the chart
            Call Me.Refresh()

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":configChart", False)
        End Try
    End Sub
    ''' <summary>
    ''' Tick scales, decimals and label count are fixed values here. Fonts, colors, tick lengths and
    ''' grid styles come from My.Settings.
    ''' </summary>
    Private Sub initXAxis()
        Try
            _xAxis = New AxisX
            _xAxis.axizFont = My.Settings.AxisXFont
            _xAxis.tColor = My.Settings.AxisXFontColor
            _xAxis.majorScale = 200
            _xAxis.minorScale = 5
            _xAxis.decimals = 0
            _xAxis.numLabels = 8
            _xAxis.majorTick = New BaseLine(My.Settings.XmajorTickColor)
            _xAxis.majorTick.style = DashStyle.Solid
            _xAxis.majorTickLength = My.Settings.XmajorTickLength
            _xAxis.majorTick.visible = My.Settings.XmajorTickVisible
            _xAxis.minorTick = New BaseLine(My.Settings.XminorTickColor)
            _xAxis.minorTick.style = DashStyle.Solid
            _xAxis.minorTickLength = My.Settings.XminorTickLength
            _xAxis.minorTick.visible = My.Settings.XminorTickVisible
            _xAxis.majorGrid = New BaseLine(My.Settings.XmajorGridColor)
            _xAxis.majorGrid.style = profileHelper.getDashStyle(My.Settings.XmajorGridStyle)
            _xAxis.majorGrid.width = My.Settings.XmajorGridWidth
            _xAxis.majorGrid.visible = My.Settings.XmajorGridVisible
            _xAxis.minorGrid = New BaseLine(My.Settings.XminorGridColor)
            _xAxis.minorGrid.style = profileHelper.getDashStyle(My.Settings.XminorGridStyle)
            _xAxis.minorGrid.width = My.Settings.XminorGridWidth
            _xAxis.minorGrid.visible = My.Settings.XminorGridVisible
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":initXAxis", False)
        End Try
    End Sub
    ''' <summary>
    ''' Same structure as initXAxis, using the Y-axis settings.
    ''' </summary>
    Private Sub initYAxis()
        Try
            _yAxis = New AxisY
            _yAxis.axizFont = My.Settings.AxisYFont
            _yAxis.tColor = My.Settings.AxisYFontColor
            _yAxis.majorScale = 200
            _yAxis.minorScale = 5
            _yAxis.decimals = 0
            _yAxis.numLabels = 8
            _yAxis.majorTick = New BaseLine(My.Settings.YmajorTickColor)
            _yAxis.majorTick.style = DashStyle.Solid
            _yAxis.majorTick.visible = My.Settings.YmajorTickVisible
            _yAxis.majorTickLength = My.Settings.YmajorTickLength
            _yAxis.minorTick = New BaseLine(My.Settings.YminorTickColor)
            _yAxis.minorTick.style = DashStyle.Solid
            _yAxis.minorTickLength = My.Settings.YminorTickLength
            _yAxis.minorTick.visible = My.Settings.YminorTickVisible
            _yAxis.majorGrid = New BaseLine(My.Settings.YmajorGridColor)
            _yAxis.majorGrid.style = profileHelper.getDashStyle(My.Settings.YmajorGridStyle)
            _yAxis.majorGrid.width = My.Settings.YmajorGridWidth
            _yAxis.majorGrid.visible = My.Settings.YmajorGridVisible
            _yAxis.minorGrid = New BaseLine(My.Settings.YminorGridColor)
            _yAxis.minorGrid.style = profileHelper.getDashStyle(My.Settings.YminorGridStyle)
            _yAxis.minorGrid.width = My.Settings.YminorGridWidth
            _yAxis.minorGrid.visible = My.Settings.YminorGridVisible
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":initYAxis", False)
        End Try
    End Sub
    ''' <summary>
    ''' Combines stationing and height ranges over the Profile entries. The first Profile seeds the
    ''' values and later ones only widen them. If ColProfiles holds no Profile, the X extent and
    ''' heights keep their previous values. pInter entries are not considered.
    ''' </summary>
    Public Sub calculateExtent()
        Try
            'Calculate Max and Min heights and stationing
            Dim iCount As Integer
            Dim pProfile As Object
            Dim p As Profile
            Dim pt As pPoint
            iCount = 0
            For Each pProfile In _colProfiles
                If TypeOf pProfile Is Profile Then
                    p = pProfile
                    If iCount = 0 Then
                        ' Initialize _minHeight and _maxHeight in the first pass
                        _chartPane.xMin = CSng(p.MinStationing)
                        _chartPane.xMax = CSng(p.MaxStationing)
                        _minHeight = CSng(p.MinHeight)
                        _maxHeight = CSng(p.MaxHeight)
                    Else
                        If p.MinStationing < _chartPane.xMin Then _chartPane.xMin = CSng(p.MinStationing)
                        If p.MaxStationing > _chartPane.xMax Then _chartPane.xMax = CSng(p.MaxStationing)
                        If p.MinHeight < _minHeight Then _minHeight = CSng(p.MinHeight)
                        If p.MaxHeight > _maxHeight Then _maxHeight = CSng(p.MaxHeight)
                    End If
                    iCount = iCount + 1
                End If
            Next
            'For control purposes only
            If _minHeight = 1000000000 Then _minHeight = 0
            ' Guarantees a range of at least 1. For example, a flat profile at 50 becomes 50 to
            ' 51, which keeps the later Log10 and divisions in configExtent finite.
            If _maxHeight <= _minHeight Then _maxHeight = _minHeight + 1
            'Verify Min and Max Heights for point profiles
            For Each pProfile In _colProfiles
                If TypeOf pProfile Is pPoint Then
                    pt = pProfile
                    'Check for only useful extents
                    If pt.MinHeight <> dNoData Then
                        If pt.MinHeight < _minHeight Then _minHeight = CSng(pt.MinHeight)
                    End If
                    'Check for only useful extents
                    If pt.MaxHeight <> dNoData Then
                        If pt.MaxHeight > _maxHeight Then _maxHeight = CSng(pt.MaxHeight)
                    End If
                End If
            Next


        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":calculateExtent", False)
        End Try
    End Sub
    ''' <summary>
    ''' Configures extent based on profiles added, labels, break line position and symbols.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub configExtent()
        Try
            Dim dRange As Single
            Dim yMinPad As Single
            Dim yMaxPad As Single
            Dim digitIndex As Double
            Dim labelInterval As Double
            Dim yBeginDigit As Double
            Dim yEndDigit As Double

            ' Verify Min and Max Heights
            ' Calculate extent given the Min and Max heights, with some padding (margin) 
            dRange = (_maxHeight - _minHeight) * 0.1F
            ' Add padding
            yMinPad = _minHeight - dRange
            yMaxPad = _maxHeight + dRange
            ' Calculate a integer interval size for the Y axis. It will be power of 10.
            digitIndex = Math.Floor(Math.Log10(dRange))
            labelInterval = Math.Pow(10, digitIndex)
            ' Choose start and end of label values
            yBeginDigit = Math.Floor(yMinPad / labelInterval)
            yEndDigit = Math.Floor(yMaxPad / labelInterval)
            ' multiply by the interval and save the values
            _chartPane.yMin = CSng(yBeginDigit * labelInterval)
            _chartPane.yMax = CSng((yEndDigit + 1) * labelInterval)

            'Set the chars base
            If My.Settings.ChartBaseAuto Then
                _chartPane.chartBase = _chartPane.yMin
            Else
                _chartPane.chartBase = My.Settings.ChartBase
            End If

            'Set the scale for X to fit all. We can not use scale Y 
            ' or it will affect the updateZoom function
            _chartPane.scaleX = _chartPane.paneWidth / _chartPane.xMax
            'Consider chart base on z scale calc
            Dim yMaxTmp As Double
            Dim yMinTmp As Double
            ' The vertical span always includes the chart base. For example, yMin 90, yMax 220 and
            ' a base of 0 give a span of 0 to 220.
            yMaxTmp = Math.Max(_chartPane.yMax, _chartPane.chartBase)
            yMinTmp = Math.Min(_chartPane.yMin, _chartPane.chartBase)
            If _chartPane.zScaleAuto Then
                ' An automatic Z scale fills the plot height. For example, a span of 90 to 220 in
                ' 260 px gives scaleY = 2.
                _chartPane.scaleY = _chartPane.paneHeight / (yMaxTmp - yMinTmp)
            Else
                ' A manual Z scale sets the vertical exaggeration to userZScale times the
                ' horizontal scale.
                _chartPane.scaleY = _chartPane.userZScale * _chartPane.scaleX
            End If
            'Avoid to zoom more than 1,000 times the default extent
            _maxScale = _chartPane.scaleX * 1000
            _minScale = _chartPane.scaleX / 1000
            'Set the origin to match the bottom left corner extent
            _chartPane.offsetX = 0
            ' Places yMinTmp on the plot's bottom edge (see the paint matrix). For example, 90 * 2
            ' = 180.
            _chartPane.offsetY = CSng(yMinTmp * _chartPane.scaleY)
            ' Redraw the chart
            Call Me.Refresh()

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":configExtent", False)
        End Try
    End Sub
    ''' <summary>
    ''' Configures extent while animations are being played
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub configAnimationExtent(ByVal minHeight As Single, ByVal maxHeight As Single)
        Try
            'Determine if we need to adjust min and max heights, in case objects are being used in the animation
            If minHeight < _minHeight Then _minHeight = minHeight
            If maxHeight > _maxHeight Then _maxHeight = maxHeight

            Dim dRange As Single
            Dim yMinPad As Single
            Dim yMaxPad As Single
            Dim digitIndex As Double
            Dim labelInterval As Double
            Dim yBeginDigit As Double
            Dim yEndDigit As Double

            ' Verify Min and Max Heights
            ' Calculate extent given the Min and Max heights, with some padding (margin) 
            dRange = (_maxHeight - _minHeight) * 0.1F
            ' Add padding
            yMinPad = _minHeight - dRange
            yMaxPad = _maxHeight + dRange
            ' Calculate a integer interval size for the Y axis. It will be power of 10.
            digitIndex = Math.Floor(Math.Log10(dRange))
            labelInterval = Math.Pow(10, digitIndex)
            ' Choose start and end of label values
            yBeginDigit = Math.Floor(yMinPad / labelInterval)
            yEndDigit = Math.Floor(yMaxPad / labelInterval)
            ' multiply by the interval and save the values
            _chartPane.yMin = CSng(yBeginDigit * labelInterval)
            _chartPane.yMax = CSng((yEndDigit + 1) * labelInterval)

            'Set the chars base
            If My.Settings.ChartBaseAuto Then
                _chartPane.chartBase = _chartPane.yMin
            Else
                _chartPane.chartBase = My.Settings.ChartBase
            End If
            'Consider chart base on z scale calc
            Dim yMaxTmp As Double
            Dim yMinTmp As Double
            yMaxTmp = Math.Max(_chartPane.yMax, _chartPane.chartBase)
            yMinTmp = Math.Min(_chartPane.yMin, _chartPane.chartBase)

            If _chartPane.zScaleAuto Then
                _chartPane.scaleY = _chartPane.paneHeight / (yMaxTmp - yMinTmp)
            Else
                _chartPane.scaleY = _chartPane.userZScale * _chartPane.scaleX
            End If
            _chartPane.offsetY = CSng(yMinTmp * _chartPane.scaleY)
            ' Redraw the chart
            Call Me.Refresh()

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":configExtent", False)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one layer by runtime type. A name already in ColProfiles is ignored, although for
    ''' Profile and pPoint the extent is still recalculated and the view refitted, which resets any
    ''' zoom. New legend entries go to index 0 so the new layer draws on top.
    ''' </summary>
    Public Sub addProfile(ByRef newProfile As Object)
        Try
            If TypeOf newProfile Is Profile Then
                Dim p As Profile
                Dim myImage As Bitmap
                Dim dRecord As layerDef
                p = newProfile
                'Check if the new profile already exists. Wrong action, nothing can be done. 
                If Not _colProfiles.Contains(p.Name) Then
                    _colProfiles.Add(p, p.Name)
                    'Verify Min and Max heights
                    If p.MinHeight < _minHeight Then _minHeight = CSng(p.MinHeight)
                    If p.MaxHeight > _maxHeight Then _maxHeight = CSng(p.MaxHeight)
                    'Set symbology for this profile
                    If Not ColSymbology.Contains(p.Name) Then
                        'Create a new symbology entry based on description
                        Dim line As BaseLine
                        Dim fill As Fill
                        Dim sym As Symbol
                        Dim ps As profileSymbology
                        line = New BaseLine(profileHelper.GetRandomColor, 1, True)
                        fill = New Fill(profileHelper.GetRandomColor)
                        sym = New Symbol(symbolType.Circle, profileHelper.GetRandomColor)
                        sym.Size = 4
                        sym.Border = New BaseLine(Color.Black, 1, True)
                        sym.Fill = New Fill(profileHelper.GetRandomColor, profileHelper.GetRandomColor, LinearGradientMode.Horizontal)
                        sym.pointVisible = ShowFieldValues.profileValue
                        sym.labelFont = New Font("Arial", 8)
                        sym.labelColor = Color.Red
                        sym.labelBackground = Color.Azure
                        sym.labelBorder = Color.Blue
                        sym.labelPrecision = 1
                        sym.labelBackDisplay = True
                        sym.labelVisible = ShowFieldValues.profileValue
                        sym.Vertical = New BaseLine(Color.Blue, 1, True)
                        sym.verticalVisible = ShowFieldValues.profileValue
                        sym.visible = False
                        ' Unlike configChart's defaults, these symbols also set labelPosition to
                        ' 3.
                        sym.labelPosition = 3
                        ps = New profileSymbology(p.Name, line, fill)
                        ps.Type = "Surface"
                        ps.symbol = sym
                        ps.visible = True
                        ps.labelPoints = True
                        'Flag to identify if this symbol was set by using layer symbols
                        ps.layerSymbol = True
                        ColSymbology.Add(ps, p.Name)
                    End If
                    'Add to the collection if not exist
                    myImage = createProfileImage(p.Name)
                    dRecord = New layerDef(p.Name, "Surface", myImage)
                    If Not _colNames.Contains(dRecord) Then
                        _colNames.Insert(0, dRecord)
                    End If
                End If
                'Calculate new extent and redraw
                Call calculateExtent()
                Call configExtent()
            ElseIf TypeOf newProfile Is pPoint Then
                Dim p As pPoint
                p = newProfile
                'Check if the new profile already exists. Wrong action, nothing can be done. 
                If Not _colProfiles.Contains(p.Name) Then
                    Dim myImage As Bitmap
                    Dim dRecord As layerDef
                    _colProfiles.Add(p, p.Name)
                    'Set symbology for this profile
                    If Not ColSymbology.Contains(p.Name) Then
                        'Create a new symbology entry based on description
                        Dim ps As profileSymbology = Nothing
                        ' pPoint symbology depends on its Type. Points show symbols with labels
                        ' and no verticals. Bars and lines show profile values with verticals.
                        If p.Type = "Point" Then
                            Dim sym As Symbol
                            Dim line As BaseLine
                            Dim fill As Fill
                            sym = New Symbol(symbolType.Circle, profileHelper.GetRandomColor)
                            line = New BaseLine(profileHelper.GetRandomColor, 1, True)
                            fill = New Fill(profileHelper.GetRandomColor)
                            sym.Size = 4
                            sym.Border = New BaseLine(Color.Black, 1, True)
                            sym.Fill = New Fill(profileHelper.GetRandomColor, profileHelper.GetRandomColor, LinearGradientMode.Horizontal)
                            sym.pointVisible = ShowFieldValues.symbol
                            sym.labelFont = New Font("Arial", 8)
                            sym.labelColor = Color.Red
                            sym.labelBackground = Color.Azure
                            sym.labelBorder = Color.Blue
                            sym.labelPrecision = 1
                            sym.labelBackDisplay = True
                            sym.labelVisible = ShowFieldValues.symbol
                            sym.Vertical = New BaseLine(Color.Blue, 1, True)
                            sym.verticalVisible = ShowFieldValues.none
                            sym.labelPosition = 3
                            ps = New profileSymbology(p.Name, line, fill)
                            ps.Type = "Point"
                            ps.symbol = sym
                            ps.visible = True
                            ps.labelPoints = False
                        ElseIf p.Type = "Bar" Then
                            Dim sym As Symbol
                            Dim line As BaseLine
                            Dim fill As Fill
                            line = New BaseLine(profileHelper.GetRandomColor, 1, True)
                            fill = New Fill(profileHelper.GetRandomColor)
                            sym = New Symbol(symbolType.Circle, profileHelper.GetRandomColor)
                            sym.Size = 4
                            sym.Border = New BaseLine(Color.Black, 1, True)
                            sym.Fill = New Fill(profileHelper.GetRandomColor, profileHelper.GetRandomColor, LinearGradientMode.Horizontal)
                            sym.pointVisible = ShowFieldValues.profileValue
                            sym.labelFont = New Font("Arial", 8)
                            sym.labelColor = Color.Red
                            sym.labelBackground = Color.Azure
                            sym.labelBorder = Color.Blue
                            sym.labelPrecision = 1
                            sym.labelBackDisplay = True
                            sym.labelVisible = ShowFieldValues.profileValue
                            sym.Vertical = New BaseLine(Color.Blue, 1, True)
                            sym.verticalVisible = ShowFieldValues.profileValue
                            sym.labelPosition = 3
                            ps = New profileSymbology(p.Name, line, fill)
                            ps.Type = "Bar"
                            ps.symbol = sym
                            ps.visible = True
                            ps.labelPoints = False
                        ElseIf p.Type = "Line" Then
                            Dim line As BaseLine
                            Dim fill As Fill
                            line = New BaseLine(profileHelper.GetRandomColor, 1, True)
                            fill = New Fill(profileHelper.GetRandomColor)
                            Dim sym As Symbol = New Symbol(symbolType.Circle, profileHelper.GetRandomColor)
                            sym.Size = 4
                            sym.Border = New BaseLine(Color.Black, 1, True)
                            sym.Fill = New Fill(profileHelper.GetRandomColor, profileHelper.GetRandomColor, LinearGradientMode.Horizontal)
                            sym.pointVisible = ShowFieldValues.profileValue
                            sym.labelFont = New Font("Arial", 8)
                            sym.labelColor = Color.Red
                            sym.labelBackground = Color.Azure
                            sym.labelBorder = Color.Blue
                            sym.labelPrecision = 1
                            sym.labelBackDisplay = True
                            sym.labelVisible = ShowFieldValues.profileValue
                            sym.Vertical = New BaseLine(Color.Blue, 1, True)
                            sym.verticalVisible = ShowFieldValues.profileValue
                            sym.labelPosition = 3
                            ps = New profileSymbology(p.Name, line, fill)
                            ps.Type = "Line"
                            ps.symbol = sym
                            ps.visible = True
                            ps.labelPoints = False
                        End If
                        ColSymbology.Add(ps, p.Name)
                    End If
                    'Add to the collection if not exist
                    myImage = createProfileImage(p.Name)
                    dRecord = New layerDef(p.Name, "Point", myImage)
                    If Not _colNames.Contains(dRecord) Then
                        _colNames.Insert(0, dRecord)
                    End If
                End If
                'Calculate new extent and redraw
                Call calculateExtent()
                Call configExtent()
            ElseIf TypeOf newProfile Is pInter Then
                Dim p As pInter = newProfile
                'Check if the new profile already exists. Wrong action, nothing can be done. 
                If Not _colProfiles.Contains(p.Name) Then
                    Dim myImage As Bitmap
                    Dim dRecord As layerDef
                    ' The intersection layer needs its Surface profile already loaded. The paths
                    ' are computed from that profile before the layer is added, so a missing
                    ' surface throws before anything changes and is only logged.
                    Dim prof As Profile = _colProfiles(p.Surface)
                    Call ETSProfiles.ETS_calculateInterPaths(p, prof)
                    _colProfiles.Add(p, p.Name)
                    'Set symbology for this profile
                    If Not ColSymbology.Contains(p.Name) Then
                        'Create a new symbology entry based on description
                        Dim line As BaseLine
                        Dim fill As Fill
                        line = New BaseLine(profileHelper.GetRandomColor, 3, True)
                        fill = New Fill(profileHelper.GetRandomColor)
                        Dim sym As Symbol = New Symbol(symbolType.Circle, profileHelper.GetRandomColor)
                        sym.Size = 4
                        sym.Border = New BaseLine(Color.Black, 1, True)
                        sym.Fill = New Fill(profileHelper.GetRandomColor, profileHelper.GetRandomColor, LinearGradientMode.Horizontal)
                        sym.pointVisible = ShowFieldValues.profileValue
                        sym.labelFont = New Font("Arial", 8)
                        sym.labelColor = Color.Red
                        sym.labelBackground = Color.Azure
                        sym.labelBorder = Color.Blue
                        sym.labelPrecision = 1
                        sym.labelBackDisplay = True
                        sym.labelVisible = ShowFieldValues.profileValue
                        sym.Vertical = New BaseLine(Color.Blue, 1, True)
                        sym.verticalVisible = ShowFieldValues.profileValue
                        sym.labelPosition = 3
                        Dim ps As profileSymbology = New profileSymbology(p.Name, line, fill)
                        ps.Type = p.Type
                        ps.symbol = sym
                        ps.visible = True
                        ps.labelPoints = False
                        'Flag to identify if this symbol was set by using layer symbols
                        ps.layerSymbol = True
                        ' This branch neither recalculates the extent nor calls Refresh, so the
                        ' layer appears on the next paint.
                        ColSymbology.Add(ps, p.Name)
                    End If
                    'Add to the collection if not exist
                    myImage = createProfileImage(p.Name)
                    dRecord = New layerDef(p.Name, "Inter", myImage)
                    If Not _colNames.Contains(dRecord) Then
                        _colNames.Insert(0, dRecord)
                    End If
                End If
            End If

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":addProfile", False)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the layer from ColProfiles and _colNames only. Its ColSymbology and label-point
    ''' entries remain, so adding the same name again reuses the old symbology. The view is then
    ''' refitted.
    ''' </summary>
    Public Sub removeProfile(ByVal prName As String)
        Try
            If _colProfiles.Contains(prName) Then
                _colProfiles.Remove(prName)
                'Remove from the colnames - layer def collection.
                Dim aName As layerDef = Nothing
                Dim dRecord As layerDef
                For Each dRecord In _colNames
                    If dRecord.pName = prName Then
                        aName = dRecord
                        Exit For
                    End If
                Next
                _colNames.Remove(aName)
                If activeProfile = prName Then activeProfile = String.Empty
            End If
            'recalc extent and refresh the chart
            Call calculateExtent()
            Call configExtent()
            Call Me.Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":removeProfile", False)
        End Try
    End Sub
    ''' <summary>
    ''' Zooms about the cursor. Y is measured up from pxBottom to match recalcScales. The control
    ''' receives wheel events only while focused, which MouseDown arranges.
    ''' </summary>
    Private Sub chartControl_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        Try
            Dim zoomX As Single
            Dim zoomY As Single
            Dim zoomFactor As Double

            zoomX = CSng(e.X - chartPane.pxLeft)
            zoomY = CSng(chartPane.pxBottom - e.Y)
            If e.Delta > 0 Then
                zoomFactor = _zoomFactor
            Else
                zoomFactor = 1 / _zoomFactor
            End If
            Call recalcScales(zoomX, zoomY, zoomFactor, zoomFactor)

            'Redraw the chart
            Call Me.Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":chartControl_MouseWheel", False)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a tool action at the pressed point. The control takes the focus so that it gets the
    ''' mouse wheel.
    ''' </summary>
    Private Sub chartControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        Me.Focus()
        ' Only the left button starts an action, but any button takes focus.
        If e.Button <> MouseButtons.Left Then Exit Sub
        _StartPoint = e.Location
        _EndPoint = e.Location
        ' The tool is latched at press time, so changing Tool during a drag does not affect that
        ' drag.
        _formAction = _tool
    End Sub
    ''' <summary>
    ''' Pan moves the chart with the mouse; Measure shows the distance along the profile from the
    ''' pressed point in the parent form's measure box.
    ''' </summary>
    Private Sub chartControl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        Try
            If String.IsNullOrEmpty(_formAction) Then Exit Sub
            If _formAction = "Pan" Then
                ' Adds the pixel movement since the last event to the offsets, so the chart
                ' follows the mouse. For example, dragging 10 px right adds 10 to offsetX. In Y
                ' the offset enters the matrix unscaled, so a downward drag moves the chart down.
                _chartPane.offsetX = _chartPane.offsetX + e.X - _EndPoint.X
                _chartPane.offsetY = _chartPane.offsetY + e.Y - _EndPoint.Y
                _EndPoint = e.Location
                Call Me.Refresh()
            ElseIf _formAction = "Measure" Then
                _EndPoint = e.Location
                ' Only the horizontal distance is measured, in data units. For example, 150 px at
                ' scaleX 0.5 reads 300.00.
                Dim dDist As Double = (_EndPoint.X - _StartPoint.X) / _chartPane.scaleX
                Dim frm As frmETS_Profile = TryCast(FindForm(), frmETS_Profile)
                If Not frm Is Nothing Then frm.tsMeasureText.Text = Math.Abs(dDist).ToString("F2")
                ' The chart is repainted first and the line is drawn directly on the control, so
                ' the line disappears at the next paint.
                Call Me.Refresh()
                Using g As Graphics = CreateGraphics()
                    g.DrawLine(Pens.Black, _StartPoint, _EndPoint)
                End Using
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":chartControl_MouseMove", False)
        End Try
    End Sub
    ''' <summary>
    ''' Ends the tool action: ZoomIn/ZoomOut zoom by _zoomFactor about the released point, Identify
    ''' shows the active profile at that station, Label adds label points there and DeleteLabel
    ''' removes the label point under the mouse.
    ''' </summary>
    Private Sub chartControl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        Try
            Dim sAction As String = _formAction
            ' _formAction is cleared before dispatch, so an action that throws still leaves no
            ' drag active.
            _formAction = String.Empty
            _EndPoint = e.Location
            Select Case sAction
                Case "ZoomIn", "ZoomOut"
                    Dim zoomFactor As Double = If(sAction = "ZoomIn", _zoomFactor, 1 / _zoomFactor)
                    Call recalcScales(e.X - chartPane.pxLeft, chartPane.pxBottom - e.Y, zoomFactor, zoomFactor)
                    Call Me.Refresh()
                Case "Identify"
                    ' The identify graphics are drawn outside OnPaint, so the chart is repainted
                    ' first to remove the previous identify mark.
                    Call Me.Refresh()
                    Call drawIdentify(_EndPoint)
                Case "Label"
                    ' Inverse of the matrix in X: station = (pixel - pxLeft - offsetX) / scaleX.
                    Dim station As Double = (e.X - chartPane.pxLeft - chartPane.offsetX) / chartPane.scaleX
                    Call addLabels(station)
                Case "DeleteLabel"
                    Dim labelInfo As labelDetails
                    ' findLabel fills labelInfo by reference with the profile name and the point
                    ' index to remove.
                    If findLabel(_EndPoint, labelInfo) Then Call deleteLabel(labelInfo.labelProfile, labelInfo.labelIndex)
            End Select
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":chartControl_MouseUp", False)
        End Try
    End Sub
    ''' <summary>
    ''' Restores the fit-all view from the current yMin, yMax and base after zooming or panning. It
    ''' does not recompute the extents or the zoom limits.
    ''' </summary>
    Public Sub zoomAll()
        Try
            'Set the scale for X to fit all. We can not use scaleY 
            ' or it will affect the updateZoom function
            _chartPane.scaleX = _chartPane.paneWidth / _chartPane.xMax

            'Set scale for Y
            Dim yMaxTmp As Double
            Dim yMinTmp As Double
            yMaxTmp = Math.Max(_chartPane.yMax, _chartPane.chartBase)
            yMinTmp = Math.Min(_chartPane.yMin, _chartPane.chartBase)

            If _chartPane.zScaleAuto Then
                _chartPane.scaleY = _chartPane.paneHeight / (yMaxTmp - yMinTmp)
            Else
                _chartPane.scaleY = _chartPane.userZScale * _chartPane.scaleX
            End If

            'Set the origin to match the bottom left corner extent
            _chartPane.offsetX = 0
            _chartPane.offsetY = CSng(yMinTmp * _chartPane.scaleY)
            ' Redraw the chart
            Call Me.Refresh()

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":zoomAll", False)
        End Try
    End Sub
    ''' <summary>
    ''' Draws identify vertical line and elevation label.
    ''' </summary>
    ''' <param name="iPoint">Screen point clicked.</param>
    Private Sub drawIdentify(ByRef iPoint As Point)
        Try
            Dim identifyHeight As Double
            ' Same inverse mapping as the Label tool. Clicks outside xMin to xMax do nothing.
            Dim itemStationing As Double = (iPoint.X - chartPane.pxLeft - chartPane.offsetX) / chartPane.scaleX
            'Verify if is between the stationing range
            If itemStationing < chartPane.xMin Or itemStationing > chartPane.xMax Then
                Exit Sub
            End If
            'Verify active profile
            If Not ColProfiles.Contains(activeProfile) Then
                MsgBox("Activate a profile in order to use the Identify tool")
                Exit Sub
            End If
            'Identify the height value for the profile
            Dim o As Profile
            Dim pobj As Object = ColProfiles(activeProfile)
            If TypeOf pobj Is Profile Then
                o = CType(pobj, Profile)
            ElseIf TypeOf pobj Is pPoint Then
                Dim p As pPoint = CType(pobj, pPoint)
                Dim cp As profileSymbology = ColSymbology(activeProfile)
                If cp.visible Then
                    If cp.Type = "Point" Then
                    ElseIf cp.Type = "Line" Then
                    ElseIf cp.Type = "Bar" Then
                    End If
                End If
            End If

            o = ColProfiles(activeProfile)
            Dim cs As profileSymbology = ColSymbology(activeProfile)
            If cs.visible Then
                Dim lstring As String = String.Empty
                Dim Slopestring As String = String.Empty

                'The identify line was drawn with the real station. The user picked only the actual profile station. To find 
                'the Y values, we need to search for the surronding point.
                Dim prevPoint As profPoint
                Dim itemSlope As Double
                ' Walks the points in list order and remembers the last one left of the click. An
                ' exact station match uses that point's height and leaves the slope text empty.
                ' Otherwise the segment that crosses the click is interpolated. For example,
                ' points (100, 50) and (200, 70) with a click at 150 give a slope of 0.2, a height
                ' of 60.00 and a slope of 20.00%.
                For Each p As profPoint In o.pointList
                    If itemStationing > p.Station Then
                        prevPoint = p
                    ElseIf itemStationing = p.Station Then
                        'Found an exact match
                        identifyHeight = p.Height
                        lstring = identifyHeight.ToString("F2")
                        Exit For
                    Else
                        'The new point is bigger that the identify, interpolate the heights
                        'First make sure that there is data for slope calculation
                        If p.Height <> dNoData And prevPoint.Height <> dNoData Then
                            'Calculate the slope of the current segment that will be used
                            ' to find out the elevation that matches the clicked station
                            Dim tmpSlope As Double = (p.Height - prevPoint.Height) / (p.Station - prevPoint.Station)
                            identifyHeight = tmpSlope * (itemStationing - prevPoint.Station) + prevPoint.Height
                            'Additionally, calculate the slope percent for the status bar
                            itemSlope = tmpSlope * 100
                            lstring = identifyHeight.ToString("F2")
                            Slopestring = itemSlope.ToString("F2")
                        Else
                            'No data for slope calculation.
                            identifyHeight = chartPane.chartBase
                            itemSlope = 0
                            lstring = "No data"
                            Slopestring = "No data"
                        End If
                        Exit For
                    End If
                Next
                'Draw the identify line
                Dim oRectangle As Graphics = CreateGraphics()
                Dim iRect As New RectangleF
                Dim pList As New List(Of profPoint)
                Dim iLabel As String = "Station: " & itemStationing.ToString("F2") & ControlChars.CrLf
                iLabel = iLabel & "Height: " & lstring & ControlChars.CrLf
                iLabel = iLabel & "Slope: " & Slopestring
                'Build the identify line
                Dim iPt As New profPoint
                ' Built the same way as OnPaint's matrix, so the mark lines up with the drawn
                ' profile.
                Dim iMatrix As New Matrix(CSng(_chartPane.scaleX), 0, 0, CSng(-_chartPane.scaleY), _chartPane.pxLeft + _chartPane.offsetX, _chartPane.pxTop + _chartPane.paneHeight + _chartPane.offsetY)
                iPt.Station = CSng(itemStationing)
                iPt.Height = CSng(identifyHeight)
                iPt.Type = profPointType.ptVertice
                pList.Add(iPt)
                oRectangle.SetClip(New RectangleF(_chartPane.pxLeft + 1, _chartPane.pxTop, _chartPane.paneWidth - 1, _chartPane.paneHeight))
                Call cs.symbol.DrawLabelPoints(oRectangle, pList, iMatrix, chartPane.chartBase, iLabel)
                oRectangle.ResetClip()
                oRectangle.Dispose()
            Else
                MsgBox("The active profile is not visible")
                Exit Sub
            End If
            ' The same station is also passed with the chart form's polyline to ETS_DrawIdentify.
            ETSGraphics.ETS_DrawIdentify(ETSDeclarations.chartForm.pPolyline, itemStationing, "ETSPointIdentifyGraphic")
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":drawIdentify", False)
        End Try
    End Sub
    ''' <summary>
    ''' Place label points for each active profile.
    ''' </summary>
    ''' <param name="idPosition">Station to label.</param>
    ''' <remarks></remarks>
    Friend Sub addLabels(ByRef idPosition As Double)
        Try
            'Calculate label point given stationing for each profile
            Dim pHeight As Double
            Dim pSlope As Double

            For Each pobj As Object In ColProfiles
                If TypeOf pobj Is Profile Then
                    Dim myProfile As Profile = pobj
                    'Search only for profiles marked as visible and labeled
                    Dim cs As profileSymbology = ColSymbology(myProfile.Name)
                    If cs.visible And cs.labelPoints Then
                        Dim findPoint As Boolean = False
                        Dim prevPoint As profPoint
                        For Each p As profPoint In myProfile.pointList
                            If idPosition > p.Station Then
                                prevPoint = p
                            ElseIf idPosition = p.Station Then
                                'Found an exact match
                                If p.Height <> dNoData And prevPoint.Height <> dNoData Then
                                    'Calculate the slope of the current segment that will be used
                                    Dim tmpSlope As Double = (p.Height - prevPoint.Height) / (p.Station - prevPoint.Station)
                                    pHeight = p.Height
                                    pSlope = tmpSlope * 100
                                    findPoint = True
                                    Exit For
                                End If
                            Else
                                'The new point is bigger that the identify, interpolate the heights
                                'First make sure that there is data for slope calculation
                                If p.Height <> dNoData And prevPoint.Height <> dNoData Then
                                    'Calculate the slope of the current segment that will be used
                                    ' to find out the elevation that matches the clicked station
                                    Dim tmpSlope As Double = (p.Height - prevPoint.Height) / (p.Station - prevPoint.Station)
                                    pHeight = tmpSlope * (idPosition - prevPoint.Station) + prevPoint.Height
                                    'Additionally, calculate the slope percent for the status bar
                                    pSlope = tmpSlope * 100
                                    findPoint = True
                                    Exit For
                                End If
                            End If
                        Next
                        'Draw label only if a point could be identified
                        If findPoint Then
                            Dim p As New profPoint
                            p.Station = CSng(idPosition)
                            p.Height = CSng(pHeight)
                            p.Type = profPointType.ptVertice
                            If _colLabelPoints.Contains(myProfile.Name) Then
                                'Add the point to the collection for this profile
                                Dim ps As List(Of profPoint) = _colLabelPoints(myProfile.Name)
                                ps.Add(p)
                            Else
                                'Add a new profile to the collection
                                Dim ps As New List(Of profPoint)
                                ps.Add(p)
                                _colLabelPoints.Add(ps, myProfile.Name)
                            End If
                        End If
                    End If
                End If
            Next
            'Update the view (All screen)
            Call Me.Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":addLabels", False)
        End Try
    End Sub
    ''' <summary>
    ''' labelIndex comes from the hit test. An index outside the list throws in RemoveAt and is only
    ''' logged.
    ''' </summary>
    Private Sub deleteLabel(ByVal profName As String, ByVal labelIndex As Integer)
        Try
            If _colLabelPoints.Contains(profName) Then
                Dim prPoints As List(Of profPoint) = _colLabelPoints(profName)
                prPoints.RemoveAt(labelIndex)
                Call Me.Refresh()
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":deleteLabel", False)
        End Try
    End Sub
    ''' <summary>
    ''' The lists are emptied but their keys are kept. OnPaint skips empty lists, and addLabels
    ''' reuses them.
    ''' </summary>
    Friend Sub deleteAllLabels()
        Try
            Dim pPoints As List(Of profPoint)
            For Each pPoints In _colLabelPoints
                pPoints.Clear()
            Next
            Call Me.Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":deleteAllLabels", False)
        End Try
    End Sub
    ''' <summary>
    ''' Tests the point against the label points of every visible Profile. The loop does not stop at
    ''' the first hit, so when several profiles match, the last one in ColProfiles order sets
    ''' labelProfile.
    ''' </summary>
    Private Function findLabel(ByRef iPoint As Point, ByRef labelInfo As labelDetails) As Boolean
        Try
            Dim Matrix As Matrix
            Dim result As Boolean
            Dim oRectangle As Graphics = CreateGraphics()
            ' Same matrix as OnPaint, so hit-testing uses the positions where the labels were
            ' drawn.
            Matrix = New Matrix(_chartPane.scaleX, 0, 0, -_chartPane.scaleY, _chartPane.pxLeft + _chartPane.offsetX, _chartPane.pxTop + _chartPane.paneHeight + _chartPane.offsetY)
            For Each pobj As Object In _colProfiles
                If TypeOf pobj Is Profile Then
                    Dim myProfile As Profile = pobj
                    Dim cs As profileSymbology = ColSymbology(myProfile.Name)
                    'Search for points in the current profile.
                    If _colLabelPoints.Contains(myProfile.Name) Then
                        Dim ptList As List(Of profPoint) = ColLabelPoints(myProfile.Name)
                        If ptList.Count > 0 AndAlso cs.visible Then
                            If cs.symbol.hitTest(iPoint, oRectangle, ptList, Matrix, labelInfo) Then
                                result = True
                                labelInfo.labelProfile = myProfile.Name
                            End If
                        End If
                    End If
                End If
            Next
            oRectangle.Dispose()
            Return result
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":findLabel", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Calculates the visibility line to the target.
    ''' </summary>
    ''' <param name="iProfile">Profile needed to calculate visibility.</param>
    Friend Sub calculateVisibility(ByRef iProfile As Profile)
        Try
            Dim bEarthCurv As Boolean
            Dim dEc As Double 'earth curvature
            Dim org As profPoint
            Dim i As Integer
            Dim slopeObserver As Double
            Dim tmpSlope As Double
            Dim terrainSlope As Double
            Dim s As String
            Dim ls As String
            Dim yTarget, yObserver As Double
            Dim observerOffset As Double
            Dim targetOffset As Double
            Dim tmpPoint As PointF

            'New variables for v7.0
            Dim visCollection As Collection
            Dim tmpVisible As sVisibility
            Dim pVisible As List(Of PointF)
            Dim vInvisible As List(Of PointF)
            Dim myFill As Fill
            Dim myLine As BaseLine
            Dim mySymbol As Symbol
            Dim myVisSymbol As profileSymbology

            visCollection = New Collection
            pVisible = New List(Of PointF)
            bEarthCurv = My.Settings.VisEarthCurv
            dEc = 0
            observerOffset = My.Settings.VisObserverOffset
            targetOffset = My.Settings.VisTargetOffset
            org = iProfile.pointList(0)
            yObserver = org.Height + observerOffset
            i = 0
            ' Starts far below any slope the terrain produces in practice, so the first data point
            ' after the observer compares as visible.
            slopeObserver = -999999
            s = String.Empty
            ls = "Visible"

            Dim prevStat As Double
            Dim prevHeight As Double
            Dim prevY As Double
            Dim horizonStat As Double
            Dim horizonHeight As Double

            ' earthCurv reads the units-per-meter value. A value of 0 meters per unit turns the
            ' curvature correction off.
            Dim dMetersPerUnit As Double = ETSProfiles.ETS_MetersPerCoordUnit(iProfile.Name)
            _dUnitsPerMeter = If(dMetersPerUnit = 0, 0, 1 / dMetersPerUnit)
            For Each p As profPoint In iProfile.pointList
                'Determine if we actually calculate the curvature and refraction index
                If bEarthCurv Then
                    dEc = earthCurv(p.Station)
                Else
                    dEc = 0
                End If
                If i = 0 Then
                    ' Initialize the observer position
                    If p.Height = dNoData Then
                        ' When the observer point has no data, the method returns before replacing
                        ' visCollection, so the previous result stays on screen.
                        Exit Sub
                    Else
                        yTarget = yObserver
                        s = "Visible"
                        terrainSlope = -999999
                    End If
                ElseIf p.Height = dNoData Then
                    ' A no-data point sits on the base line in its own "NoData" state.
                    yTarget = Me.chartPane.chartBase
                    s = "NoData"
                Else
                    'Set target
                    prevY = p.Height - dEc
                    'Slope of the terrain from the observer
                    terrainSlope = (prevY - yObserver) / p.Station
                    'Calculate slope to determine visibility
                    yTarget = prevY + targetOffset
                    ' Visibility test. For example, with the observer at 102, a point at station
                    ' 100 and height 110 has slope 0.08 and becomes the horizon. A later target at
                    ' station 200 and height 112 has slope 0.05, which is below 0.08, so it is
                    ' Invisible.
                    tmpSlope = (yTarget - yObserver) / p.Station
                    If tmpSlope > slopeObserver Then
                        s = "Visible"
                    Else
                        s = "Invisible"
                    End If
                End If

                ' Targets above the data are kept in the height range, so later extent
                ' computations include them.
                If yTarget > _maxHeight Then _maxHeight = CSng(yTarget)


                'Decide if something must be drawn
                If s = ls Then
                    'Don't do nothing in this pass, just save the values for the next pass
                    pVisible.Add(New PointF(p.Station, yTarget))
                Else
                    'Something must be drawn
                    If s <> "NoData" And ls <> "NoData" Then
                        'Normal change, calculate intersect
                        tmpPoint = lineIntersection(0, yObserver, horizonStat, horizonHeight, prevStat, prevHeight, p.Station, yTarget)
                        If tmpPoint.X <> 0 And tmpPoint.Y <> 0 Then
                            pVisible.Add(tmpPoint)
                        End If
                    Else
                        'Draw immediately
                        If ls <> "NoData" Then
                            tmpPoint = New PointF(prevStat, chartPane.chartBase)
                        ElseIf s <> "NoData" Then
                            tmpPoint = New PointF(p.Station, chartPane.chartBase)
                            pVisible.Add(tmpPoint)
                            tmpPoint = Nothing
                        End If
                    End If

                    'Save the current results and reset the temporal collections
                    tmpVisible.pList = pVisible
                    vInvisible = New List(Of PointF)
                    ' vList marks the shadow. A run that was Visible stores the sight line from
                    ' the observer to the horizon. A run that was Invisible stores the line from
                    ' the horizon to the point where the target reappears.
                    If s <> "NoData" And ls <> "NoData" Then
                        If ls = "Visible" Then
                            ' Starting an invisible area
                            vInvisible.Add(New PointF(0, yObserver))
                            vInvisible.Add(New PointF(horizonStat, horizonHeight))
                        ElseIf ls = "Invisible" Then
                            'bordering the invisible area
                            vInvisible.Add(New PointF(horizonStat, horizonHeight))
                            vInvisible.Add(tmpPoint)
                        End If
                    End If
                    tmpVisible.vList = vInvisible
                    ' The finished run is labelled with the previous state, ls, because the change
                    ' is detected only at the first point of the new state.
                    tmpVisible.Description = ls
                    visCollection.Add(tmpVisible)
                    pVisible = New List(Of PointF)
                    'Add the middle point
                    If tmpPoint <> Nothing Then pVisible.Add(tmpPoint)
                    pVisible.Add(New PointF(p.Station, yTarget))
                End If

                ls = s
                prevStat = p.Station
                prevHeight = yTarget
                'Save the parameters for line intersection calculation
                If terrainSlope > slopeObserver Then
                    'Save the slope only if is an increase
                    slopeObserver = terrainSlope
                    horizonStat = p.Station
                    horizonHeight = prevY
                End If
                i = i + 1
            Next
            ' Reset so the last run does not carry the previous run's vList. The last run gets the
            ' final state and, if it ends Invisible, a shadow line from the horizon to the last
            ' boundary point.
            tmpVisible = Nothing
            tmpVisible.pList = pVisible
            If s = "Invisible" Then
                'Draw the last collection of points if it belongs to an invisible section
                If tmpPoint.X <> 0 And tmpPoint.Y <> 0 Then
                    vInvisible = New List(Of PointF)
                    vInvisible.Add(New PointF(horizonStat, horizonHeight))
                    vInvisible.Add(tmpPoint)
                    tmpVisible.vList = vInvisible
                End If
            End If
            tmpVisible.Description = s
            visCollection.Add(tmpVisible)
            'Add the visibility collection to the object
            Me.visCollection = visCollection
            'Configure the symbology
            If visSymbology Is Nothing Then
                myLine = New BaseLine(profileHelper.GetRandomColor, 1, True)
                myFill = New Fill(profileHelper.GetRandomColor)
                mySymbol = New Symbol(symbolType.Circle, profileHelper.GetRandomColor)
                mySymbol.Size = 4
                mySymbol.Border = New BaseLine(Color.Black, 1, True)
                mySymbol.Fill = New Fill(profileHelper.GetRandomColor, profileHelper.GetRandomColor, LinearGradientMode.Horizontal)
                mySymbol.pointVisible = ShowFieldValues.profileValue
                mySymbol.labelFont = New Font("Arial", 8)
                mySymbol.labelColor = Color.Red
                mySymbol.labelBackground = Color.Azure
                mySymbol.labelBorder = Color.Blue
                mySymbol.labelPrecision = 1
                mySymbol.labelBackDisplay = True
                mySymbol.labelVisible = ShowFieldValues.profileValue
                mySymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                mySymbol.verticalVisible = ShowFieldValues.profileValue
                myVisSymbol = New profileSymbology("Visibility", myLine, myFill)
                myVisSymbol.Type = "Visibility"
                myVisSymbol.symbol = mySymbol
                myVisSymbol.visible = True
                myVisSymbol.labelPoints = False
                'Update the symbologyObject
                visSymbology = myVisSymbol
            End If

            'redraw the profile
            Call Me.Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":calculateVisibility", False)
        End Try
    End Sub
    ''' <summary>
    ''' Calculates earth curvature given a distance
    ''' </summary>
    ''' <param name="dDist">Distance from the observer.</param>
    ''' <returns>Height correction for the given distance.</returns>
    ''' <remarks></remarks>
    Private Function earthCurv(ByVal dDist As Double) As Double
        'h = (1 - k) * R * (1 - cos (d / R))
        Try
            Dim k As Boolean
            Dim refraction As Double
            Dim radio As Boolean
            Dim radioValue As Double
            Dim R As Double
            Dim r1 As Double
            k = My.Settings.VisRefraction
            refraction = My.Settings.VisRefractionValue
            radio = My.Settings.VisRadio
            radioValue = My.Settings.VisRadioValue
            If _dUnitsPerMeter = 0 Then
                Return 0
            End If
            R = 6370 * 2000 * _dUnitsPerMeter
            If k Then
                r1 = refraction
            Else
                r1 = 0
            End If
            If radio Then
                R = R * radioValue
            End If
            Return (1 - r1) * dDist * dDist / R
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":calculateVisibility", False)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Intersects the infinite lines through (x1,y1)-(x2,y2) and (x3,y3)-(x4,y4), written as a x +
    ''' b y = c and solved by Cramer's rule. For example, (0,0)-(2,2) and (0,2)-(2,0) give denom -8
    ''' and the point (1,1). Parallel lines return the default PointF (0,0), which the callers
    ''' filter out.
    ''' </summary>
    Private Function lineIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double) As PointF
        Try
            Dim a1, a2, b1, b2, c1, c2 As Double
            Dim denom As Double
            Dim xi, yi As Double
            Dim tmpResult As PointF
            'Update values
            a1 = y2 - y1
            b1 = x1 - x2
            c1 = a1 * x1 + b1 * y1
            a2 = y4 - y3
            b2 = x3 - x4
            c2 = a2 * x3 + b2 * y3
            'Calc the denominator so we can check for parallel lines
            denom = a1 * b2 - a2 * b1
            If denom = 0 Then
                Return Nothing
            End If

            'Calc the intersect point
            xi = (b2 * c1 - b1 * c2) / denom
            yi = (a1 * c2 - a2 * c1) / denom

            tmpResult = New PointF(CSng(xi), CSng(yi))
            Return tmpResult
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":calculateVisibility", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Legend picture (80 x 20) of the ColSymbology entry name: a filled profile for surfaces, the
    ''' symbol for point layers, a line for line and polyline layers, a bar for bar layers. Nothing
    ''' when the entry is missing.
    ''' </summary>
    Friend Function createProfileImage(ByVal name As String) As Bitmap
        Try
            ' A name with no symbology throws on the Collection lookup, and the Catch then returns
            ' Nothing.
            Dim ps As profileSymbology = ColSymbology(name)
            Dim bmp As New Bitmap(80, 20)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' A fixed zigzag across the 80 x 20 picture, shared by the surface case.
                Dim pts() As PointF = {New PointF(0, 14), New PointF(20, 6), New PointF(40, 12), New PointF(60, 4), New PointF(79, 10)}
                Select Case ps.Type
                    Case "Surface"
                        Using area As New GraphicsPath
                            area.AddLines(pts)
                            ' Closing the figure along the bottom row turns the zigzag into a
                            ' filled area under the line, like a drawn surface.
                            area.AddLine(79, 19, 0, 19)
                            area.CloseFigure()
                            ps.fill.Draw(g, area)
                        End Using
                        ps.line.Draw(g, pts)
                    Case "Point"
                        ps.symbol.Draw(g, New Point(40, 10))
                    Case "Bar"
                        ps.fill.Draw(g, New RectangleF(30, 2, 20, 16))
                        ps.line.Draw(g, New RectangleF(30, 2, 20, 16))
                    Case Else
                        ps.line.Draw(g, New PointF() {New PointF(0, 10), New PointF(79, 10)})
                End Select
            End Using
            ' The bitmap is returned to the caller, which stores it in the legend record.
            Return bmp
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":createProfileImage", False)
            Return Nothing
        End Try
    End Function
#End Region
End Class
End Namespace
