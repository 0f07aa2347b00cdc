' The chart window's file jobs (project save/open, data and statistics export, image, new Z layer), driven as a user does:
' the cross-section tool dragged over the made slope (height 100.5 + column, 10 m cells from x = 500000), then the menus.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ZaldeRia

''' <summary>
''' Exercises the chart window's project, export, image and layer-saving menu items on the profile
''' of the made slope. Each test answers the dialogs that a menu item opens, then checks the files
''' written, the messages shown or the features in the map. Project tests begin with Save Project
''' As. That call also sets the path that the later Save, Open and Close steps use.
''' </summary>
Public Class ChartProjectTests
    Inherits ChartTest

    <Fact>
    Public Sub AProjectSavedAndOpenedIsResampledAlongTheCurrentLine()
        Dim project = IO.Path.Combine(dir, "p.xml")
        ' FileName supplies the path that the save dialog returns; after saving, the window title
        ' starts with that path.
        Answering(Sub() Press(chart, "tsmSaveProjectAs"), FileName(project))
        Assert.StartsWith(project, chart.Text)
        ' The first Name element in the saved XML is the surface layer, so the project records the
        ' surfaces by their map names.
        Assert.Equal("dem.tif", Xml.Linq.XDocument.Load(project).Descendants("Name").First().Value)
        ' Column 5 spans x 500050 to 500060, so every point of this new line has height 100.5 + 5
        ' = 105.5.
        DrawProfile(host, 500055, 5000005, 500055, 5000095) ' north to south along column 5
        Dim message = ""
        ' The open dialog is checked with cmdResultShape, then accepted with btnSave; the profile
        ' is then rebuilt along the line just drawn, not the saved one.
        Answering(Sub() Press(chart, "tsmOpenProject"), Sub(f)
                                                             Press(f, "cmdResultShape")
                                                             message = DirectCast(Part(f, "labMessage"), Label).Text
                                                             Press(f, "btnSave")
                                                         End Sub, FileName(project))
        Assert.StartsWith("All layers in the Project file are valid", message)
        ' Both heights are 105.5, the column-5 height, which shows the project was resampled along
        ' the new line rather than its saved one.
        Assert.Equal({105.5, 105.5}, Heights())
    End Sub

    <Fact>
    Public Sub AProjectWhoseSurfacesAreNotInTheMapCannotBeOpened()
        Dim project = IO.Path.Combine(dir, "p.xml")
        Answering(Sub() Press(chart, "tsmSaveProjectAs"), FileName(project))
        ' Renaming the surface in the XML makes the project name a layer that the map does not
        ' hold.
        File.WriteAllText(project, File.ReadAllText(project).Replace(">dem.tif<", ">gone.tif<"))
        Dim message = "", canContinue = True
        Answering(Sub() Press(chart, "tsmOpenProject"), Sub(f)
                                                             Press(f, "cmdResultShape")
                                                             message = DirectCast(Part(f, "labMessage"), Label).Text
                                                             ' btnSave is read before Cancel is pressed, so the
                                                             ' check sees the dialog's state after validation
                                                             ' failed.
                                                             canContinue = DirectCast(Part(f, "btnSave"), Button).Enabled
                                                             Press(f, "btnCancel")
                                                         End Sub, FileName(project))
        Assert.Equal("All layers in the Project file are not valid in the current Map. Project can not be loaded.", message)
        Assert.False(canContinue)
    End Sub

    <Fact>
    Public Sub ClosingAsksToSaveTheProject()
        Dim project = IO.Path.Combine(dir, "p.xml")
        Answering(Sub() Press(chart, "tsmSaveProjectAs"), FileName(project))
        ' Deleting the file means the File.Exists check below can only pass if closing wrote the
        ' file again.
        File.Delete(project)
        ' Answering Yes to the close prompt saves to the path set by Save Project As, which gives
        ' the two messages in order.
        Dim shown = Answering(AddressOf chart.Close, Reply(DialogResult.Yes))
        Assert.Equal({"Do you want to save the project?", "Project saved in file " & project}, shown)
        Assert.True(File.Exists(project))
    End Sub

    <Fact>
    Public Sub TheProfileDataIsExportedAsText()
        Dim csv = IO.Path.Combine(dir, "data.csv")
        Dim shown = Answering(Sub() Press(chart, "tsmExportProfileAsTextFile"), Choose("dem.tif", "btnExport"), FileName(csv))
        Assert.Equal("Data exported to " & csv, shown.Single())
        ' The header row is skipped, and every remaining cell must parse as a Double. Column 3 is
        ' the height.
        Dim rows = File.ReadAllLines(csv).Skip(1).Select(Function(l) l.Split(","c).Select(AddressOf Double.Parse).ToArray()).ToArray()
        ' The three profile points fall in columns 0, 10 and 19, so their heights are 100.5, 110.5
        ' and 119.5.
        Assert.Equal({100.5, 110.5, 119.5}, rows.Select(Function(r) r(3)))
        ' The middle row is at x 500105 (column 10) and y 5000050, and its third value rounds to
        ' 100.
        Assert.Equal({500105, 5000050, 100}, rows(1).Take(3).Select(Function(v) Math.Round(v)))
    End Sub

    <Fact>
    Public Sub TheProfileStatisticsAreExported()
        Dim csv = IO.Path.Combine(dir, "stats.csv")
        Answering(Sub() Press(chart, "tsmExportStatistics"), Choose("dem.tif", "btnExport"), FileName(csv))
        Dim text = File.ReadAllText(csv)
        ' The statistics are written with two decimals and a decimal point.
        Assert.Contains("2D Length,190.05", text)
        Assert.Contains("Z Max,119.50", text)
        Assert.Contains("Z Min,100.50", text)
        host.AddLayerFile(WriteSlope(dir, "gap", 3)) ' no data in its first three columns: the profile starts without a height
        Answering(Sub() Press(chart, "tsmAddSurface"), Choose("gap.tif", "btnAdd"))
        csv = IO.Path.Combine(dir, "gap.csv")
        Answering(Sub() Press(chart, "tsmExportStatistics"), Choose("gap.tif", "btnExport"), FileName(csv))
        ' The gap layer has no data at the first point, so only 110.5 and 119.5 remain. The
        ' minimum is 110.50, which shows the no-data value does not count as a height.
        Assert.Contains("Z Min,110.50", File.ReadAllText(csv)) ' the height after the no-data point
    End Sub

    <Fact>
    Public Sub AProjectSavedUnderACommaDecimalCultureOpensWithTheSameSizes()
        Dim project = IO.Path.Combine(dir, "p.xml"), culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The add-in's settings object is reached by reflection through its Default property, so
        ' the axis font size can be read before and after.
        Dim settings = GetType(frmETS_Profile).Assembly.GetType("ZaldeRia.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim axisFontSize = Function() CType(CallByName(settings, "AxisXFont", CallType.Get), Drawing.Font).Size
        Dim size = axisFontSize()
        Try
            ' Saving under de-DE and opening under en-US means that a size written with a decimal
            ' comma would be read back as a different number.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Answering(Sub() Press(chart, "tsmSaveProjectAs"), FileName(project))
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Answering(Sub() Press(chart, "tsmOpenProject"), Sub(f) Array.ForEach({"cmdResultShape", "btnSave"}, Sub(b) Press(f, b)), FileName(project))
        Finally
            ' The thread culture is restored even when a dialog step throws, so later tests run
            ' under the culture they started with.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(8.25F, size)
        ' After the project is reopened, the axis font size must still be the 8.25 read before
        ' saving.
        Assert.Equal(size, axisFontSize())
    End Sub

    <Fact>
    Public Sub TheChartIsSavedAsAnImageOfAKnownType()
        Dim png = IO.Path.Combine(dir, "chart.png"), jpeg = IO.Path.Combine(dir, "chart.jpeg")
        Assert.Equal("Image exported to " & png, Answering(Sub() Press(chart, "tsmSaveAsImage"), FileName(png)).Single())
        Using img = Drawing.Image.FromFile(png)
            ' The file must hold real PNG data, not only carry a .png name.
            Assert.Equal(Drawing.Imaging.ImageFormat.Png, img.RawFormat)
        End Using
        ' A .jpeg extension is refused with the message shown, and nothing is written.
        Assert.Equal("The file extension .jpeg is invalid.  Image was not saved.", Answering(Sub() Press(chart, "tsmSaveAsImage"), FileName(jpeg)).Single())
        Assert.False(File.Exists(jpeg))
    End Sub

    <Fact>
    Public Sub TheProfileIsSavedInTheEditedPointZLayer()
        ' With no editing session started, the only result is the message asking for a PointZ or
        ' PolylineZ target.
        Assert.Equal("Start an editing session and set as a target layer in the editor a PointZ or PolylineZ layer", Answering(Sub() Press(chart, "tsmSaveInCurrentLayer")).Single())
        ' The layer starts with one point at Z 0, so the saved profile points must come after it.
        Dim layer = DirectCast(host.AddLayerFile(WriteShapefile(dir, "pts", esriGeometryType.esriGeometryPoint, True, {"ET_Station"}, {New Point With {.X = 500000, .Y = 5000000, .Z = 0}, 0.0})), IFeatureLayer)
        host.StartEditing("pts")
        Assert.Equal("Data saved as Points to pts", Answering(Sub() Press(chart, "tsmSaveInCurrentLayer"), Choose("dem.tif", "btnSave")).Single())
        ' The existing Z 0 comes first, followed by the three profile heights, which shows that
        ' saving appends to the edited layer.
        Assert.Equal({0, 100.5, 110.5, 119.5}, Zs(layer))
    End Sub

    ''' <summary>
    ''' Walks every feature (the filter is Nothing) in cursor order and collects its Z. Every shape
    ''' must be a point, or the cast throws.
    ''' </summary>
    Private Shared Function Zs(layer As IFeatureLayer) As List(Of Double)
        Dim cursor = layer.FeatureClass.Search(Nothing, False), z As New List(Of Double)
        Dim feature = cursor.NextFeature()
        Do Until feature Is Nothing
            z.Add(DirectCast(feature.Shape, IPoint).Z)
            feature = cursor.NextFeature()
        Loop
        Return z
    End Function

    <Fact>
    Public Sub TheProfileIsSavedAsANewPointZShapefile()
        ' The queued path is what the new-layer save dialog returns.
        ESRI.ArcGIS.CatalogUI.GxDialogClass.Answers.Enqueue(IO.Path.Combine(dir, "prof.shp"))
        Dim shown = Answering(Sub() Press(chart, "tsmSaveInNewLayer"), Choose("dem.tif", "cmdResultShape", "btnSave"))
        Assert.Equal("Data saved as Points to prof", shown.Single())
        Assert.Equal({100.5, 110.5, 119.5}, Zs(host.Map.LayerList.OfType(Of IFeatureLayer)().Single(Function(l) l.Name = "prof")))
    End Sub

    <Fact>
    Public Sub AFailedSaveKeepsTheProjectSavedBefore()
        Dim project = IO.Path.Combine(dir, "p.xml")
        Answering(Sub() Press(chart, "tsmSaveProjectAs"), FileName(project))
        Dim saved = File.ReadAllText(project)
        ' The extra chart layer "gone" has no profile, so building the project document throws
        ' before anything is written.
        chart.cControl.colNames.Add(New ZalsaZo.layerDef("gone", "Surface", Nothing)) ' a chart layer with no profile: building the document throws
        Try
            Assert.Equal({"Error saving the project. See Log file for details."}, Answering(Sub() Press(chart, "tsmSaveProject")))
        Finally
            ' The extra layer is removed in Finally, so the chart is back to its own layers even
            ' when the assertion fails.
            chart.cControl.colNames.RemoveAt(chart.cControl.colNames.Count - 1)
        End Try
        ' The file still matches what the first save wrote, so a failed save leaves the earlier
        ' project in place.
        Assert.Equal(saved, File.ReadAllText(project))
    End Sub

    <Fact>
    Public Sub TheProfileSavedInAPolylineZLayerOfAnotherZoneIsProjectedIntoIt()
        ' A Z-aware polyline shapefile with no fields and no features. The field loop in
        ' WriteShapefile runs zero times, so the empty rows are never read.
        Dim path = WriteShapefile(dir, "lz", esriGeometryType.esriGeometryPolyline, True, New String() {})
        ' The .prj is switched to zone 34N, whose central meridian is 21, so saving must project
        ' the profile out of zone 33.
        File.WriteAllText(IO.Path.ChangeExtension(path, ".prj"), Utm33.Replace("Zone_33N", "Zone_34N").Replace("""Central_Meridian"",15.0", """Central_Meridian"",21.0"))
        Dim layer = DirectCast(host.AddLayerFile(path), IFeatureLayer)
        host.StartEditing("lz")
        Assert.Equal("Data saved as Polyline to lz", Answering(Sub() Press(chart, "tsmSaveInCurrentLayer"), Choose("dem.tif", "btnSave")).Single())
        Dim line = DirectCast(layer.FeatureClass.Search(Nothing, False).NextFeature().Shape, IPointCollection)
        ' 500005 m east in zone 33 lies about 470 km west of zone 34's central meridian
        Assert.InRange(line.Point(0).X, 0, 100000)
    End Sub
End Class
