Imports System.IO
Imports System.Reflection
Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Mapping
Imports FenlaNiaForPro
Imports Microsoft.Win32

' The add-in as the Pro host stand-in loads it from Config.daml; each test presses one of its buttons.
Public Class ProAddInTests
    Implements IDisposable

    ''' <summary>
    ''' A new random folder under the temp path. xUnit builds one instance per test, so each test
    ''' gets its own folder, and Dispose deletes it with all its files.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ' Where ETS_Results looks, built as it builds it (under Mono: \ET_Temp\ETS_History.xml, with MONO_IOMAP=all /ET_Temp/ETS_History.xml).
    Private ReadOnly histFile As String = Environment.GetEnvironmentVariable("temp", EnvironmentVariableTarget.User) & "\ET_Temp\ETS_History.xml"
    ''' <summary>
    ''' Built in the constructor and disposed first in Dispose; its Map holds the layer opened from
    ''' roads.shp.
    ''' </summary>
    Private ReadOnly host As ProHost.ProHost

    ''' <summary>
    ''' roads.shp is written, empty, before the host is built, because the host is handed its path
    ''' to open. The tests then expect one layer named "roads" in host.Map.
    ''' </summary>
    Public Sub New()
        File.WriteAllText(Path.Combine(dir, "roads.shp"), "")
        host = New ProHost.ProHost(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config.daml"), {Path.Combine(dir, "roads.shp")})
    End Sub

    ''' <summary>
    ''' Removes what any test may have made: the history file, the registry key tree (False means no
    ''' error when a test never made it) and the temp folder with all its files. The host goes
    ''' first, before the folder it was given.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
        File.Delete(histFile)
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\MiviLin\FenlaNia", False)
        Directory.Delete(dir, True)
    End Sub

    ' Presses the button; a history dialog it opens is answered by answer, a message box is read and closed.
    Private Function Press(id As String, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        ' The press blocks while a modal form is open, so only this 50 ms timer reaches the
        ' dialog. Using stops and frees the timer once the press returns.
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   ' ToList copies the open modal forms first, because closing one
                                   ' changes Application.OpenForms while it is being walked.
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                       If TypeOf f Is GarteMex.EtHistoryViewForm Then
                                           ' This runs on every tick while the history view stays
                                           ' open, so a caller that expects that view must pass an
                                           ' answer that ends it.
                                           answer(f)
                                       Else ' Mono's message box keeps its text in this field
                                           shown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            ' Command ids carry the add-in prefix: "ETS_Results" is pressed as
            ' "FenlaNiaForPro_ETS_Results".
            host.Press("FenlaNiaForPro_" & id)
        End Using
        Return shown
    End Function

    Private Function LayerNames() As String()
        Return host.Map.GetLayersAsFlattenedList().Select(Function(l) l.Name).ToArray()
    End Function

    Private Sub WriteHistory(output As String)
        If Path.GetDirectoryName(histFile) <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(histFile))
        ' Writes one successful Buffer record whose Output attribute is the given path.
        File.WriteAllText(histFile, $"<History><Buffer Input=""in.shp"" Input2="""" Output=""{output}"" Success=""True"" Parameters="""" /></History>")
    End Sub

    <Fact>
    Public Sub ResultsAddsTheChosenOutputToTheActiveMap()
        File.WriteAllText(Path.Combine(dir, "roads_buf.shp"), "")
        WriteHistory(Path.Combine(dir, "roads_buf.shp"))
        Dim shown = Press("ETS_Results", Sub(f)
                                             Dim tree = DirectCast(f.Controls.Find("tvHistory", True)(0), TreeView)
                                             ' Child 4 of the first record node is the Output
                                             ' entry. It holds roads_buf.shp, which exists on disk
                                             ' so it can be opened.
                                             tree.SelectedNode = tree.Nodes(0).Nodes(4)   ' Output
                                             DirectCast(f.Controls.Find("bAddToMap", True)(0), Button).PerformClick()
                                         End Sub)
        Assert.Empty(shown)
        ' The chosen output is added after the layer the host started with.
        Assert.Equal({"roads", "roads_buf"}, LayerNames())
    End Sub

    <Fact>
    Public Sub ResultsWithoutHistoryFileSaysSo()
        ' No WriteHistory here, and Dispose deleted any earlier file, so there is none to find.
        Assert.Equal({"No history file found"}, Press("ETS_Results"))
    End Sub

    <Fact>
    Public Sub ResultsWithoutActiveMapSaysSo()
        WriteHistory("out.shp")
        MapView.Active = Nothing
        Assert.Equal({"Make a Map Active and try again"}, Press("ETS_Results"))
    End Sub

    <Fact>
    Public Sub UserGuideStartsTheGuideFromTheInstallFolder()
        ' The trailing separator matters: ET_GetInstallPath's result is joined with
        ' "\FenlaNia.chm" below, and the file that gets started must be the script written here.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\MiviLin\FenlaNia").SetValue("InstallPath", dir & "\")
        ' The guide as the code finds it; an executable stand-in that notes it was started.
        Dim guide As String = ESFunc.ET_GetInstallPath() & "\FenlaNia.chm"
        Dim marker As String = Path.Combine(dir, "started")
        File.WriteAllText(guide, "#!/bin/sh" & vbLf & "touch '" & marker & "'" & vbLf)
        ' The guide becomes an executable shell script, so starting it leaves a marker file.
        ' SpinUntil waits up to 5 s because the process runs apart from the press.
        Process.Start("chmod", "+x """ & Path.GetFullPath(guide) & """").WaitForExit()
        Assert.Empty(Press("ETS_UG"))
        Assert.True(System.Threading.SpinWait.SpinUntil(Function() File.Exists(marker), 5000))
    End Sub

    <Fact>
    Public Sub UserGuideMissingSaysSo()
        ' No guide file is written, so the press reports a single message ending in the not-found
        ' text.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\MiviLin\FenlaNia").SetValue("InstallPath", dir)
        Assert.EndsWith("User Guide not found.", Press("ETS_UG").Single())
    End Sub

    <Fact>
    Public Sub RunCollectsTheLayersOfEveryMap()
        ' Adds a second map with its own layer on the same shapefile. The project-wide list must
        ' hold both this layer and the main map's only layer.
        Dim other = MapFactory.Instance.CreateMap("Other")
        Dim lyr = LayerFactory.Instance.CreateLayer(New Uri(Path.Combine(dir, "roads.shp")), other)
        Assert.Empty(Press("RunFenlaNiaForPro"))
        Dim all = ESFunc.ET_GetAllLayersInProject()
        Assert.Contains(lyr, all)
        Assert.Contains(host.Map.GetLayersAsFlattenedList().Single(), all)
    End Sub

    <Fact>
    Public Sub ModuleIsFoundByItsId()
        ' Finding the module by its id gives the very instance that RunETS.Current exposes.
        Assert.Same(FrameworkApplication.FindModule("FenlaNiaForPro_Module"), RunETS.Current)
        Assert.IsType(Of RunETS)(RunETS.Current)
    End Sub
End Class
