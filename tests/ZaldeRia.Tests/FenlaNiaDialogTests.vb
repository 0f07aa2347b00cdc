' FenlaNiaMainDialog: the button starts the FenlaNiaWin replacement from the install path with the layer entries.
Imports ESRI.ArcGIS.Geometry
Imports Microsoft.Win32

''' <summary>
''' Checks that the FenlaNiaMainDialog button launches FenlaNiaWin.exe from the install path set in
''' the current user's registry, passing the map's layers as arguments. When that key is gone, the
''' button shows a message instead. New processes are found by comparing process ids taken before
''' and after the press, and their command lines are read from /proc.
''' </summary>
Public Class FenlaNiaDialogTests
    Private Const Key = "SOFTWARE\MiviLin\FenlaNia"

    <Fact>
    Public Sub TheButtonStartsFenlaNiaWinWithTheLayerEntriesOrSaysItIsNotInstalled()
        Dim dir = NewFolder()
        Dim host = StartHost(WriteShapefile(dir, "roads", esriGeometryType.esriGeometryPolyline, False, {"NAME"}, {Shape(False, {500010, 5000050}, {500190, 5000050}), "a"}), WriteSlope(dir))
        Dim before = Process.GetProcesses().Select(Function(p) p.Id).ToList()
        ' The install path is the test's base directory without a trailing slash.
        Registry.CurrentUser.CreateSubKey(Key).SetValue("InstallPath", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        Try
            Assert.Empty(Answering(Sub() host.Press("FenlaNiaMainDialog")))
        Finally
            ' Deleting the key here also sets up the second press, which must find no install.
            Registry.CurrentUser.DeleteSubKeyTree(Key)
        End Try
        ' The program started, with its command line (arguments after the exe's path).
        Dim started = Process.GetProcesses().Where(Function(p) Not before.Contains(p.Id)).
            Select(Function(p) (p, File.ReadAllText("/proc/" & p.Id & "/cmdline").Replace(vbNullChar, " "))).Where(Function(p) p.Item2.Contains("FenlaNiaWin.exe ")).ToList()
        For Each p In started
            ' Every matching process is killed before the assertions, so a failing check leaves
            ' none running.
            p.Item1.Kill()
        Next
        ' The expected arguments use backslashes, so the folder's slashes are converted to match.
        Dim args = started.Single().Item2, w = dir.Replace("/"c, "\"c)
        ' Entries are separated by *, and fields by | (name, 0, source type, geometry, path). The
        ' raster's name appears as dem_tif, and the argument string ends with a space.
        Assert.Equal("roads|0|Shapefile|Polyline|" & w & "\roads.shp*dem_tif|0|Raster|Raster|" & w & "\dem.tif ", args.Substring(args.IndexOf(".exe ") + 5))
        Assert.Equal({"ET Surface not installed or not correctly configured!" & vbNewLine & "Open ET Surface dialog from Windows ==> Settings to correct."},
                     Answering(Sub() host.Press("FenlaNiaMainDialog")))
    End Sub
End Class
