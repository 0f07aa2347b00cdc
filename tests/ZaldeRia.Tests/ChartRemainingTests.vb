' The chart window's cross-section animation, the property dialogs of added layers and the pan/zoom tools, driven as a user
' does (see ChartTest for the chart).
Imports ESRI.ArcGIS.Geometry
Imports ZaldeRia

''' <summary>
''' Drives the chart's cross-section animation, the properties dialog of layers added through the
''' wizard, and the pan and zoom tools. Each test reads the result back from the chart control's
''' state or from the host graphics. The animation test relies on the profile running west to east
''' across the slope. Each cross-section then lies in a single column, and all of its heights are
''' equal.
''' </summary>
Public Class ChartRemainingTests
    Inherits ChartTest

    <Fact>
    Public Sub TheCrossSectionAnimationStepsPlaysPausesAndStops()
        Answering(Sub() Press(chart, "tsmCrossSections"), Sub(f) Press(f, "btnOK")) ' 19 m sections every 10 m (the defaults)
        Assert.Single(Graphics(host, "ETSCrossSectionLineRoute"))
        ' The first section sits at the line's start in column 0, so every height is 100.5.
        Assert.All(Heights(), Sub(x) Assert.Equal(100.5, x))
        Press(chart, "aniStepFore")
        ' One step moves the section 10 m east into column 1, so every height becomes 101.5.
        Assert.All(Heights(), Sub(x) Assert.Equal(101.5, x))
        Assert.Equal(3, Graphics(host, "ETSCrossSectionLineGraphic").Count) ' the new section's line and end marks, none of the old
        Dim paused = False ' the user presses Pause once the first section is drawn
        ' The handler is never removed, but the flag makes only its first call press Pause, so
        ' playing again is not stopped.
        AddHandler chart.cControl.Paint, Sub()
                                             If paused Then Return
                                             paused = True
                                             Press(chart, "aniPause")
                                         End Sub
        Press(chart, "aniPlayFore")
        Dim h = Heights()(0)
        ' A height strictly between 101.5 and 119.5 shows that play stopped partway, after at
        ' least one more section.
        Assert.True(paused AndAlso h > 101.5 AndAlso h < 119.5)
        Press(chart, "aniPlayFore")
        ' Playing again runs to the last column, where every height is 119.5.
        Assert.All(Heights(), Sub(x) Assert.Equal(119.5, x))
        Press(chart, "aniStop")
        Assert.Empty(Graphics(host, "ETSCrossSectionLineRoute"))
        ' Stop removes the route graphic and restores the full profile, with its three heights
        ' back.
        Assert.Equal({100.5, 110.5, 119.5}, Heights())
    End Sub

    ' Adds a layer with the wizard, selects it in the contents and opens its properties, which the answer changes.
    Private Sub AddAndChange(layer As String, shape As esriGeometryType, answer As Action(Of Form), ParamArray rows As Object()())
        ' The layer has no Z and one text field, Name, which the wizard uses as its label field.
        host.AddLayerFile(WriteShapefile(dir, layer, shape, False, {"Name"}, rows))
        Answering(Sub() Press(chart, "tsmAddLayer"), Sub(f)
                                                          DirectCast(Part(f, "cmbLay"), ComboBox).SelectedItem = layer
                                                          DirectCast(Part(f, "cmbSurface"), ComboBox).SelectedItem = "dem.tif"
                                                          DirectCast(Part(f, "lstFields"), ComboBox).SelectedItem = "Name"
                                                          ' The Point display type is picked only for point
                                                          ' layers; lines and polygons keep the wizard's
                                                          ' default.
                                                          If shape = esriGeometryType.esriGeometryPoint Then Pick(f, "cmbDisplayType", "Point")
                                                          Press(Part(f, "addWizard"), "cmdFinish")
                                                      End Sub)
        Dim toc = DirectCast(Part(chart, "tlvTOC"), BrightIdeasSoftware.TreeListView)
        For Each i As ListViewItem In toc.Items
            ' Only the row of the new layer stays selected, so the properties dialog opens for
            ' that layer alone.
            i.Selected = i.Text = layer
        Next
        Answering(Sub() Press(chart, "miProfileProperties"), Sub(f)
                                                                  answer(f)
                                                                  ' Apply comes before Close; the checks on the layer
                                                                  ' only see the changes after Apply.
                                                                  Array.ForEach({"btnApply", "btnClose"}, Sub(b) Press(f, b))
                                                              End Sub)
    End Sub

    Private Function Symbology(layer As String) As ZalsaZo.profileSymbology
        ' Looks up the chart control's symbology entry by layer name and casts it to
        ' profileSymbology.
        Return DirectCast(chart.cControl.ColSymbology(layer), ZalsaZo.profileSymbology)
    End Function

    <Fact>
    Public Sub ThePropertiesOfAddedLayersChangeTheirSymbolsAndPoints()
        AddAndChange("zones", esriGeometryType.esriGeometryPolygon, Sub(f) DirectCast(Part(f, "cmbLineThickness"), ComboBox).SelectedItem = "5",
                     {Shape(True, {500050, 5000000}, {500050, 5000100}, {500150, 5000100}, {500150, 5000000}, {500050, 5000000}), "z"})
        ' The line thickness picked in the dialog becomes the layer line's width.
        Assert.Equal(5, Symbology("zones").line.width)
        AddAndChange("roads", esriGeometryType.esriGeometryPolyline, Sub(f) DirectCast(Part(f, "cmbPointSize"), ComboBox).SelectedItem = "7",
                     {Shape(False, {500050, 5000000}, {500050, 5000100}), "a"})
        ' The point size picked for the line layer becomes its symbol's size.
        Assert.Equal(7, Symbology("roads").symbol.Size)
        AddAndChange("wells", esriGeometryType.esriGeometryPoint, Sub(f)
                                                                      DirectCast(Part(f, "txtBuffer"), TextBox).Text = "50"
                                                                      Pick(f, "cmbGraphType", "Bar")
                                                                  End Sub,
                     {New Point With {.X = 500055, .Y = 5000052}, "w1"}, {New Point With {.X = 500100, .Y = 5000090}, "far"})
        Dim wells = DirectCast(chart.cControl.ColProfiles("wells"), ZalsaZo.pPoint)
        Assert.Equal({"w1", "far"}, wells.pointList.Select(Function(w) w.Description))
        ' The Bar graph type picked in the dialog is stored on the point profile.
        Assert.Equal("Bar", wells.Type)
    End Sub

    <Fact>
    Public Sub PanMovesAndTheZoomToolsScaleTheChart()
        Dim pane = Function() chart.cControl.chartPane
        ' The pane is read through a function each time, so every check sees the pane's current
        ' values. The drag starts from the pane's middle, rounded to whole pixels.
        Dim x = pane().offsetX, y = pane().offsetY, scale = pane().scaleX, mx = CInt(pane().midX), my = CInt(pane().midY)
        DragChart(chart, "tPan", mx, my, 30, -20)
        ' A pan drag of (30, -20) moves the offsets by exactly that amount.
        Assert.Equal({x + 30, y - 20}, {pane().offsetX, pane().offsetY})
        DragChart(chart, "tZoomIn", mx, my, 0, 0)
        Assert.True(pane().scaleX > scale)
        DragChart(chart, "tZoomOut", mx, my, 0, 0)
        ' Zooming out at the same spot after zooming in brings scaleX back, checked to 3 decimals.
        Assert.Equal(scale, pane().scaleX, 3)
    End Sub
End Class

' The symbols' own drawing of line labels and categorised line points, on a bitmap.
Public Class ChartSymbolTests
    <Fact>
    Public Sub ALineLabelAtTheMidpointFollowsALineDrawnWestward()
        ' With Size 0 only the label is drawn. Every label colour is lime, so any covered pixel is
        ' lime.
        Dim sym As New ZalsaZo.Symbol(ZalsaZo.symbolType.Circle, Drawing.Color.Red) With {.Size = 0, .labelFont = New Drawing.Font("Arial", 8), .labelVisible = 1, .labelPosition = 15,
            .labelBackDisplay = True, .labelBackground = Drawing.Color.Lime, .labelBorder = Drawing.Color.Lime, .labelColor = Drawing.Color.Lime}
        Dim path As New Drawing.Drawing2D.GraphicsPath
        ' With an identity matrix the path's coordinates are pixels. The second segment runs from
        ' (60, 90) down-left to (0, 10), so at x 50 it is at y 90 − 80 × 10/60 ≈ 76.7.
        path.AddLines({New Drawing.PointF(100, 100), New Drawing.PointF(60, 90), New Drawing.PointF(0, 10)})
        Dim lines As New List(Of ZalsaZo.sInter) From {New ZalsaZo.sInter With {.grPath = path, .Description = "x"}}
        Using bmp As New Drawing.Bitmap(120, 120), g = Drawing.Graphics.FromImage(bmp)
            sym.DrawLineLabels(g, lines, New Drawing.Drawing2D.Matrix(), 0)
            Assert.Equal(Drawing.Color.Lime.ToArgb(), bmp.GetPixel(50, 77).ToArgb()) ' at X 50 the line is at 76.7
        End Using
    End Sub

    <Fact>
    Public Sub ALinePointWithoutACategoryKeepsTheLayerLine()
        ' The layer line is blue and 3 wide; only category A has its own red definition.
        Dim ps As New ZalsaZo.profileSymbology("w", New ZalsaZo.BaseLine(Drawing.Color.Blue, 3, True), New ZalsaZo.Fill(Drawing.Color.Blue)) With {.visible = True}
        Dim cats As New List(Of ZalsaZo.graphDefinition) From {New ZalsaZo.graphDefinition("A", "Line", "A", "Circle", "Solid", Drawing.Color.Red.ToArgb(), Drawing.Color.Red.ToArgb(), 5)}
        ' With an identity matrix each station is a pixel column, and y 50 lies between heights 10
        ' and 90.
        Dim pts As New List(Of ZalsaZo.sPoint) From {New ZalsaZo.sPoint With {.Station = 20, .pHeight = 10, .bHeight = 90, .pCategory = ""},
                                                     New ZalsaZo.sPoint With {.Station = 60, .pHeight = 10, .bHeight = 90, .pCategory = "A"}}
        Using bmp As New Drawing.Bitmap(100, 100), g = Drawing.Graphics.FromImage(bmp)
            ps.DrawLines(g, pts, cats, New Drawing.Drawing2D.Matrix(), 0)
            Assert.Equal(Drawing.Color.Red.ToArgb(), bmp.GetPixel(60, 50).ToArgb())
            ' The point with an empty category matches no definition and is drawn in the layer's
            ' blue.
            Assert.Equal(Drawing.Color.Blue.ToArgb(), bmp.GetPixel(20, 50).ToArgb())
        End Using
    End Sub
End Class
