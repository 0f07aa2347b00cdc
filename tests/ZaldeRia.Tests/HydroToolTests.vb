' ETS_FlowTrace and ETS_PointWatershed through the add-in as the host stand-in starts it, on WriteD8's raster (every
' cell flows east); the tools run the ETSRun replacement from the install path the registry names.
Imports ArcMap
Imports ZaldeRia
Imports Microsoft.Win32

Public Class HydroToolTests
    Private Const Key = "SOFTWARE\MiviLin\FenlaNia"

    ''' <summary>Clicks the tool on the D8 raster's cell (column 2, row 2) with the install path set; returns the messages shown.</summary>
    Private Shared Function Run(host As ArcMapHost, tool As String) As List(Of String)
        Dim folder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        Registry.CurrentUser.CreateSubKey(Key).SetValue("InstallPath", folder)
        ' Mono starts "<folder>\ETSRun.exe" with the folder above as its base; its OSGeo library is found through MONO_PATH.
        Environment.SetEnvironmentVariable("MONO_PATH", folder)
        Try
            Assert.True(host.Press(tool))
            Return Answering(Sub() ClickAt(host, 500025, 5000025))
        Finally
            Registry.CurrentUser.CreateSubKey(Key).DeleteValue("InstallPath", False)
        End Try
    End Function

    ''' <summary>The cells of the raster layer the tool added (1 on the marked cells), row by row.</summary>
    Private Shared Function Marked(host As ArcMapHost) As String()
        Dim layer = host.Map.LayerList.OfType(Of ESRI.ArcGIS.Carto.IRasterLayer)().Single(Function(l) l.Name.StartsWith("ETSHydro"))
        Dim raster = DirectCast(layer.Raster, ESRI.ArcGIS.DataSourcesRaster.IRaster2)
        Return Enumerable.Range(0, 5).Select(Function(r) String.Concat(Enumerable.Range(0, 10).Select(
            Function(c) If(raster.GetPixelValue(0, c, r) Is Nothing, ".", CStr(raster.GetPixelValue(0, c, r)))))).ToArray()
    End Function

    Private Shared Function Start() As ArcMapHost
        CloseCharts()
        Dim host = StartHost(WriteD8(NewFolder()))
        UseSurface(host, "d8")
        Return host
    End Function

    <Fact>
    Public Sub AClickInTheD8RasterTracesTheFlowPathIntoANewLayer()
        Dim host = Start()
        Dim shown = Run(host, "ETS_FlowTrace")
        Assert.Equal(3, shown.Count) ' the add-raster steps' own messages
        Assert.Equal({"..........", "..........", "..11111111", "..........", ".........."}, Marked(host))
    End Sub

    <Fact>
    Public Sub AClickInTheD8RasterGivesThePointsWatershedAsANewLayer()
        Dim host = Start()
        Run(host, "ETS_PointWatershed")
        Assert.Equal({"..........", "..........", "111.......", "..........", ".........."}, Marked(host))
    End Sub

    <Fact>
    Public Sub ARasterThatIsNotD8GivesItsMessage()
        CloseCharts()
        Dim host = StartHost(WriteSlope(NewFolder()))
        UseSurface(host, "dem")
        Dim shown = Run(host, "ETS_FlowTrace")
        Assert.EndsWith(" is not a valid Flow Direction (D8) raster.", shown.Single())
        Assert.Equal(1, host.Map.LayerCount)
    End Sub

    <Fact>
    Public Sub UnderACommaDecimalCultureBothToolsStillFindTheClickedCell()
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim host = Start()
            Run(host, "ETS_FlowTrace")
            Assert.Equal({"..........", "..........", "..11111111", "..........", ".........."}, Marked(host))
            host = Start()
            Run(host, "ETS_PointWatershed")
            Assert.Equal({"..........", "..........", "111.......", "..........", ".........."}, Marked(host))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub
End Class
