' The chart window's settings and profile dialogs and its toolbar, driven as a user does (see ChartTest for the chart).
Imports ZaldeRia

''' <summary>
''' Each test gets from ChartTest a fresh host and a west-to-east profile over dem, from x 500005 to
''' 500195, 190 m long. Dispose closes whatever chart the field holds at the end.
''' </summary>
Public Class ChartDialogTests
    Inherits ChartTest

    ' Types the value into the dialog's text box and presses the button.
    Private Shared Sub Enter(f As Form, box As String, value As String, button As String)
        DirectCast(Part(f, box), TextBox).Text = value
        ' The Add Layer wizard's Finish lives on its wizard control, so for "addWizard" the button
        ' is pressed on that part rather than on the form.
        If button = "addWizard" Then Press(Part(f, button), "cmdFinish") Else Press(f, button)
    End Sub

    <Fact>
    Public Sub TheSampleDistanceIsSetAndTheProfileResampled()
        ' Both entries go into one dialog. 500 exceeds the 190 m profile, so the message appears
        ' and the dialog stays open for the second entry of 50.
        Dim shown = Answering(Sub() Press(chart, "tsmSampleDistance"), Sub(f)
                                                                            Enter(f, "txtValue", "500", "btnOK")
                                                                            Enter(f, "txtValue", "50", "btnOK")
                                                                        End Sub)
        Assert.Equal("The sample distance must be lower than the length of the profile! ", shown.Single())
        ' At 50 m the stations are 0, 50, 100, 150 and 190. Station s lies at x = 500005 + s, in
        ' column floor((5 + s) / 10), so the heights are 100.5 plus 0, 5, 10, 15 and 19.
        Assert.Equal({100.5, 105.5, 110.5, 115.5, 119.5}, Heights())
        Answering(Sub() Press(chart, "tsmSampleDistance"), Sub(f) Enter(f, "txtValue", "100", "btnOK"))
        ' At 100 m the stations are 0, 100 and 190.
        Assert.Equal(3, Heights().Length)
    End Sub

    <Fact>
    Public Sub TheTitleIsShownOnTheChartAndFollowsTheSettings()
        ' The title object and its starting text are kept so the Finally block can put the text
        ' back whether the asserts pass or fail.
        Dim title = chart.cControl.ChartTitle
        Dim text = title.titleText
        ' One pass through the settings dialog: set the title check box, type the text, press
        ' Apply, then Close.
        Dim setTitle = Sub(shown As Boolean, newText As String) Answering(Sub() Press(chart, "tsmProfileSettings"), Sub(f)
                                                                                                                        DirectCast(Part(f, "chkTitle"), CheckBox).Checked = shown
                                                                                                                        Enter(f, "txtTitle", newText, "btnApply")
                                                                                                                        Press(f, "btnClose")
                                                                                                                    End Sub)
        Try
            setTitle(False, "Slope")
            Assert.False(title.Visible)
            setTitle(True, "Slope")
            ' Showing the title again puts it back on the chart control.
            Assert.Same(chart.cControl, title.Parent)
            Assert.True(title.Visible)
            Assert.Equal("Slope", title.titleText)
        Finally
            setTitle(True, text)
        End Try
    End Sub

    ' Closes the profile chart and drags the line-of-sight tool west to east along y = 5000050: a line-of-sight chart.
    Private Sub DrawSight(x1 As Double, x2 As Double)
        ' The profile chart is closed first, answering No to saving. The chart field then points
        ' at the new line-of-sight window, so Dispose closes that one.
        CloseChart(chart)
        UseSurface(host, "dem")
        host.Press("ETS_DrawVisLine")
        Dim a = Px(host, x1, 5000050), b = Px(host, x2, 5000050)
        Answering(Sub()
                      host.MouseDown(a.X, a.Y)
                      host.MouseMove(b.X, b.Y)
                      host.MouseUp(b.X, b.Y)
                  End Sub)
        ' Single: exactly one such window is expected after the drag.
        chart = Application.OpenForms.OfType(Of frmETS_Profile)().Single()
    End Sub

    <Fact>
    Public Sub TheVisibilityToolbarRotatesTheSightAboutTheObserver()
        ' The sight runs 40 m east along y = 5000050, from an observer at x 500100.
        DrawSight(500100, 500140)
        Dim target = Function() chart.pPolyline.ToPoint
        Dim x = target().X, y = target().Y
        Press(chart, "visRotateClock")
        ' A clockwise turn of an eastward line swings its end south, so Y drops while the length
        ' stays 40 m.
        Assert.True(target().Y < y)
        Assert.Equal(40, chart.pPolyline.Length, 0)
        Press(chart, "visRotateBack")
        ' Rotating back, and a full 360-degree turn, each return the end to where it was, to 6
        ' decimals.
        Assert.Equal(x, target().X, 6) : Assert.Equal(y, target().Y, 6)
        Press(chart, "visRotClock360")
        Assert.Equal(x, target().X, 6) : Assert.Equal(y, target().Y, 6)
        Assert.NotEmpty(chart.cControl.visCollection)
    End Sub

    <Fact>
    Public Sub ALabelIsAddedAtAStationAndAllAreDeleted()
        ' Station 100 lies at x 500105, in column 10, so the label's height is 110.5.
        Answering(Sub() Press(chart, "tsmAddLabelAtStation"), Sub(f) Enter(f, "txtValue", "100", "btnOK"))
        ' ColLabelPoints holds one list of points per profile; the lists are flattened so every
        ' label is counted.
        Dim labels = Function() chart.cControl.ColLabelPoints.Cast(Of List(Of ZalsaZo.profPoint)).SelectMany(Function(l) l).ToList()
        Assert.Equal(110.5, labels().Single().Height)
        Press(chart, "tsmDeleteAllLabels")
        Assert.Empty(labels())
    End Sub

    <Fact>
    Public Sub AddSurfaceOffersTheSurfacesNotYetCharted()
        ' At first dem is the only surface and it is already charted, so nothing can be offered.
        Assert.Equal("There are no suitable surface layers in the map to be added. A surface can only be present once.", Answering(Sub() Press(chart, "tsmAddSurface")).Single())
        host.AddLayerFile(WriteSlope(dir, "dem2"))
        Answering(Sub() Press(chart, "tsmAddSurface"), Sub(f)
                                                            DirectCast(Part(f, "cmbSurface"), ComboBox).SelectedItem = "dem2.tif"
                                                            Press(f, "btnAdd")
                                                        End Sub)
        ' Order is not assumed, so the charted names are sorted before comparing.
        Assert.Equal({"dem.tif", "dem2.tif"}, chart.cControl.colNames.Select(Function(n) n.pName).OrderBy(Function(n) n))
    End Sub

    ' Adds the layer with the Add Layer wizard (layer, surface, label field, Finish); returns what the chart holds of it.
    Private Function AddLayer(name As String, field As String) As List(Of ZalsaZo.sInter)
        ' The wizard pages are filled in order: layer, surface, label field, then Finish on the
        ' wizard control. The result is the point list of the profile entry named after the layer.
        Answering(Sub() Press(chart, "tsmAddLayer"), Sub(f)
                                                          DirectCast(Part(f, "cmbLay"), ComboBox).SelectedItem = name
                                                          DirectCast(Part(f, "cmbSurface"), ComboBox).SelectedItem = "dem.tif"
                                                          DirectCast(Part(f, "lstFields"), ComboBox).SelectedItem = field
                                                          Press(Part(f, "addWizard"), "cmdFinish")
                                                      End Sub)
        Return DirectCast(chart.cControl.ColProfiles(name), ZalsaZo.pInter).pointList
    End Function

    <Fact>
    Public Sub AddedLineAndPolygonLayersGiveTheirCrossingsAndSegments()
        ' Two north-south roads at x 500050 and 500150 cross the profile 45 m and 145 m from its
        ' start at 500005.
        host.AddLayerFile(WriteShapefile(dir, "roads", ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline, False, {"Name"},
                                         {Shape(False, {500050, 5000000}, {500050, 5000100}), "a"}, {Shape(False, {500150, 5000000}, {500150, 5000100}), "b"}))
        ' The zone spans the same x range, so its one segment runs from station 45 to 145 with the
        ' label z.
        host.AddLayerFile(WriteShapefile(dir, "zones", ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon, False, {"Name"},
                                         {Shape(True, {500050, 5000000}, {500050, 5000100}, {500150, 5000100}, {500150, 5000000}, {500050, 5000000}), "z"}))
        Dim crossings = AddLayer("roads", "Name")
        Assert.Equal({"a", "b"}, crossings.Select(Function(c) c.Description))
        Assert.Equal({45, 145}, crossings.Select(Function(c) Math.Round(c.startStation)))
        Dim zone = AddLayer("zones", "Name").Single()
        Assert.Equal({"z", "45", "145"}, {zone.Description, Math.Round(zone.startStation).ToString(), Math.Round(zone.endStation).ToString()})
    End Sub

    <Fact>
    Public Sub TheProfileIsDrawnOnTheMapViewAndSavedAsALayer()
        ' A preview followed by Cancel must leave no on-view graphic behind.
        Answering(Sub() Press(chart, "tsmDrawProfileOnView"), Choose("dem.tif", "cmdPreview", "cmdCancel"))
        Assert.Empty(Graphics(host, "ETSProfileOnViewGraphic"))
        ' The queued path is what the catalog save dialog hands back when an output shapefile is
        ' asked for.
        ESRI.ArcGIS.CatalogUI.GxDialogClass.Answers.Enqueue(IO.Path.Combine(dir, "onview.shp"))
        ' Answers go to the modal forms in the order they open. The surface dialog gets preview,
        ' save and OK; the form after it gets result shape and save.
        Answering(Sub() Press(chart, "tsmDrawProfileOnView"), Choose("dem.tif", "cmdPreview", "cmdSave", "cmdOK"), Sub(f) Array.ForEach({"cmdResultShape", "btnSave"}, Sub(b) Press(f, b)))
        Assert.Single(Graphics(host, "ETSProfileOnViewGraphic_Saved"))
        ' The saved shapefile is in the map as a layer named after its file, with at least one
        ' feature.
        Dim layer = host.Map.LayerList.OfType(Of ESRI.ArcGIS.Carto.IFeatureLayer)().Single(Function(l) l.Name = "onview")
        Assert.True(layer.FeatureClass.FeatureCount(Nothing) > 0)
    End Sub

    <Fact>
    Public Sub TheProfileIsDrawnOnTheLayoutAsOneGroup()
        Dim layout = DirectCast(host.Document.PageLayout, ESRI.ArcGIS.Carto.PageLayout)
        ' A cancelled preview adds nothing to the layout. A confirmed one adds exactly one group
        ' element holding the drawn parts.
        Answering(Sub() Press(chart, "tsmDrawProfileOnLayout"), Sub(f) Array.ForEach({"cmdPreview", "cmdCancel"}, Sub(b) Press(f, b)))
        Assert.Empty(layout.Elements)
        Answering(Sub() Press(chart, "tsmDrawProfileOnLayout"), Sub(f) Array.ForEach({"cmdPreview", "cmdOK"}, Sub(b) Press(f, b)))
        Assert.NotEmpty(DirectCast(layout.Elements.Single(), ESRI.ArcGIS.Carto.GroupElement).Elements)
        ' Drawing on the layout makes it the active view; the test then switches back so later
        ' steps see the map.
        Assert.Same(layout, host.Document.ActiveView)
        host.Document.ActiveView = host.Map ' the user goes back to the data view
    End Sub

    ' Adds the made wells as a point layer with the Add Layer wizard (5 m buffer, or 5 km where the layer is in kilometres);
    ' returns what the chart holds of them. The well "past" lies beyond the line's east end.
    Private Function AddWells(Optional km As Double = 1) As List(Of ZalsaZo.sPoint)
        ' Each well is a point plus its Name value. km scales the coordinates, so with 0.001 they
        ' are in kilometres.
        Dim well = Function(x As Double, y As Double, name As String) New Object() {New ESRI.ArcGIS.Geometry.Point With {.X = x * km, .Y = y * km}, name}
        ' w1 and w2 lie 2 m off the line y = 5000050, at x 500055 and 500155. far is 40 m off.
        ' past lies at x 500250, beyond the line's end at 500195.
        Dim path = WriteShapefile(dir, "wells", ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint, False, {"Name"},
                                  well(500055, 5000052, "w1"), well(500155, 5000048, "w2"), well(500100, 5000090, "far"), well(500250, 5000050, "past"))
        ' For kilometres, the .prj beside the shapefile is Utm33 with two values replaced so that
        ' its unit is kilometres, matching the scaled coordinates.
        If km <> 1 Then File.WriteAllText(IO.Path.ChangeExtension(path, ".prj"), Utm33.Replace("500000.0", "500.0").Replace("""Meter"",1.0", """Kilometer"",1000.0"))
        host.AddLayerFile(path)
        Answering(Sub() Press(chart, "tsmAddLayer"), Sub(f)
                                                          DirectCast(Part(f, "cmbLay"), ComboBox).SelectedItem = "wells"
                                                          DirectCast(Part(f, "cmbSurface"), ComboBox).SelectedItem = "dem.tif"
                                                          DirectCast(Part(f, "lstFields"), ComboBox).SelectedItem = "Name"
                                                          Pick(f, "cmbDisplayType", "Point")
                                                          ' The buffer value is typed, then Finish is pressed
                                                          ' on the wizard control through Enter's addWizard
                                                          ' case.
                                                          Enter(f, "txtBuffer", "5", "addWizard")
                                                      End Sub)
        Return DirectCast(chart.cControl.ColProfiles("wells"), ZalsaZo.pPoint).pointList
    End Function

    <Fact>
    Public Sub AnAddedPointLayerGivesTheSurfaceValuesOfItsPointsNearTheLine()
        Dim wells = AddWells()
        Assert.Equal({"w1", "w2"}, wells.Select(Function(w) w.Description))
        ' Stations are the wells' x minus 500005, giving 50 and 150. They sit in columns 5 and 15,
        ' hence heights 105.5 and 115.5.
        Assert.Equal({50, 150}, wells.Select(Function(w) Math.Round(w.Station)))
        Assert.Equal({105.5, 115.5}, wells.Select(Function(w) CDbl(w.pHeight)))
    End Sub

    <Fact>
    Public Sub APointLayerInKilometresKeepsThePointsAlongTheLineOnly()
        ' With a 5 km buffer, far (40 m off) is kept too, but past still is not, since it lies
        ' beyond the line's end.
        Assert.Equal({"far", "w1", "w2"}, AddWells(0.001).Select(Function(w) w.Description).OrderBy(Function(d) d))
    End Sub

    <Fact>
    Public Sub AnAddedPointLayerIsDrawnAndKeptInTheProject()
        AddWells()
        Dim toc = DirectCast(Part(chart, "tlvTOC"), BrightIdeasSoftware.TreeListView)
        ' The added layer shows as a checked entry in the chart's table of contents.
        Assert.True(toc.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "wells").Checked)
        Dim project = IO.Path.Combine(dir, "p.xml")
        Answering(Sub() Press(chart, "tsmSaveProjectAs"), FileName(project))
        CloseChart(chart)
        ' The new line runs north to south along x 500055: w1 is on it, and the other wells are
        ' 100 m or more away.
        chart = DrawProfile(host, 500055, 5000005, 500055, 5000095) ' a new chart, north to south along column 5, past w1 only
        ' Opening the project re-adds wells to the new chart. The answers go to the forms in the
        ' order they open, the file dialog last.
        Answering(Sub() Press(chart, "tsmOpenProject"), Sub(f) Array.ForEach({"cmdResultShape", "btnSave"}, Sub(b) Press(f, b)), FileName(project))
        Assert.Equal({"w1"}, DirectCast(chart.cControl.ColProfiles("wells"), ZalsaZo.pPoint).pointList.Select(Function(w) w.Description))
    End Sub

    <Fact>
    Public Sub TheContentsMenuActsOnTheSelectedProfile()
        Dim toc = DirectCast(Part(chart, "tlvTOC"), BrightIdeasSoftware.TreeListView)
        ' The contents menu acts on the selected item, so the first entry, dem, is selected before
        ' each command.
        toc.Items(0).Selected = True
        Dim symbol = DirectCast(chart.cControl.ColSymbology("dem.tif"), ZalsaZo.profileSymbology).symbol
        Dim visible = symbol.visible
        Press(chart, "miShowDataPoints")
        Assert.NotEqual(visible, symbol.visible)
        Press(chart, "miActivateProfile")
        Assert.Equal("dem.tif", chart.cControl.activeProfile)
        ' The last surface is removed only with the chart window, after the user's OK.
        Dim shown = Answering(Sub() Press(chart, "miRemove"), Reply(DialogResult.Cancel))
        Assert.Equal("At least one surface has to exist for the profile. If you continue the profile form will be closed", shown.Single())
        Assert.Single(chart.cControl.colNames)
        ' OK agrees to close the window; the question after it, about saving the project, is
        ' answered No.
        Answering(Sub() Press(chart, "miRemove"), Reply(DialogResult.OK), Reply(DialogResult.No))
        Assert.True(chart.IsDisposed)
    End Sub

    ' The chart's pixel of a station and height.
    Private Function Pixel(station As Double, height As Double) As Drawing.Point
        Dim p = chart.cControl.chartPane
        Return New Drawing.Point(CInt(p.pxLeft + p.offsetX + station * p.scaleX), CInt(p.pxTop + p.paneHeight + p.offsetY - height * p.scaleY))
    End Function

    Private Sub ClickChart(tool As String, station As Double, height As Double)
        Dim p = Pixel(station, height)
        DragChart(chart, tool, p.X, p.Y, 0, 0)
    End Sub

    <Fact>
    Public Sub TheChartToolsActOnTheMouse()
        DirectCast(Part(chart, "tlvTOC"), BrightIdeasSoftware.TreeListView).Items(0).Selected = True
        Press(chart, "miActivateProfile")
        ' Station 100 on a profile starting at x 500005 is the map point (500105, 5000050).
        ClickChart("tIdentify", 100, 110.5)
        Dim identified = DirectCast(Graphics(host, "ETSPointIdentifyGraphic").Single().Geometry, ESRI.ArcGIS.Geometry.IPoint)
        Assert.Equal({500105, 5000050}, {Math.Round(identified.X), Math.Round(identified.Y)})
        ClickChart("tLabel", 100, 110.5)
        Dim labels = chart.cControl.ColLabelPoints.Cast(Of List(Of ZalsaZo.profPoint)).Single()
        Assert.Equal(110.5, labels.Single().Height, 1)
        ' Clicking the label's own point removes it. labels is the list the chart holds, so it
        ' empties.
        ClickChart("tDeleteLabel", labels(0).Station, labels(0).Height)
        Assert.Empty(labels)
        Dim a = Pixel(80, 105), b = Pixel(180, 115) ' not from station 0: with no window manager the table of contents covers the chart's left part
        ' The drag spans stations 80 to 180, which are 100 m apart along the chart.
        DragChart(chart, "tMeasure", a.X, a.Y, b.X - a.X, b.Y - a.Y)
        Dim box = DirectCast(Part(chart, "tsMeasureText"), ToolStripItem)
        Assert.Matches("^(99|100)\.\d\d$", box.Text) ' to the pixel
        Assert.True(box.Bounds.Width > 0, "the measure box is laid out with no width")
        Dim scale = chart.cControl.chartPane.scaleX
        ' One forward wheel step zooms in, raising the x scale.
        WheelChart(chart, b.X, b.Y)
        Assert.True(chart.cControl.chartPane.scaleX > scale)
    End Sub

    <Fact>
    Public Sub ThePropertiesOfASurfaceChangeItsLine()
        DirectCast(Part(chart, "tlvTOC"), BrightIdeasSoftware.TreeListView).Items(0).Selected = True
        Answering(Sub() Press(chart, "miProfileProperties"), Sub(f)
                                                                  ' The line width is picked as the item "4", then
                                                                  ' Apply and Close.
                                                                  DirectCast(Part(f, "cmbLineThickness"), ComboBox).SelectedItem = "4"
                                                                  Array.ForEach({"btnApply", "btnClose"}, Sub(b) Press(f, b))
                                                              End Sub)
        Assert.Equal(4, DirectCast(chart.cControl.ColSymbology("dem.tif"), ZalsaZo.profileSymbology).line.width)
    End Sub

    <Fact>
    Public Sub TheFixedZoomScalesTheChartAndZoomAllRestoresIt()
        Dim scale = chart.cControl.chartPane.scaleX
        ' The station at the pane's centre: half the pane width minus offsetX, divided by scaleX.
        Dim centre = Function() (chart.cControl.chartPane.paneWidth / 2 - chart.cControl.chartPane.offsetX) / chart.cControl.chartPane.scaleX
        Dim before = centre()
        Press(chart, "tZoomInFixed")
        ' A fixed zoom-in multiplies the x scale by 1.1.
        Assert.Equal(scale * 1.1, chart.cControl.chartPane.scaleX, 3)
        ' The chart point at the pane's centre stays there.
        Assert.Equal(before, centre(), 1)
        Press(chart, "tZoomAll")
        ' Zoom All returns the scale to its starting value.
        Assert.Equal(scale, chart.cControl.chartPane.scaleX, 3)
    End Sub
End Class
