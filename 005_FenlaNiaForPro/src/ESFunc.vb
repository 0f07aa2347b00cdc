Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Framework.Threading.Tasks
Imports ArcGIS.Desktop.Mapping
Imports Microsoft.Win32

''' <summary>
''' Map and install helpers the add-in's buttons call.
''' </summary>
Friend Module ESFunc

    ''' <summary>The map of the active map view, or Nothing when no map view is active.</summary>
    Friend Function GetCurrentMap() As Map
        If MapView.Active Is Nothing Then Return Nothing
        Return MapView.Active.Map
    End Function

    ''' <summary>Adds the dataset at sPath to the active map as a layer (nothing to add for an empty path).</summary>
    Friend Sub ET_AddLayerToCurrentMap(ByVal sPath As String)
        Dim aMap As Map = GetCurrentMap()
        If String.IsNullOrEmpty(sPath) Then Exit Sub
        ' Layers are created on the host's worker thread; waiting lets errors reach the caller.
        QueuedTask.Run(Sub() LayerFactory.Instance.CreateLayer(New Uri(sPath), aMap)).GetAwaiter().GetResult()
    End Sub

    ''' <summary>Every layer of every map in the current project.</summary>
    Friend Function ET_GetAllLayersInProject() As List(Of Layer)
        Return QueuedTask.Run(Function()
                                  Dim layers As New List(Of Layer)
                                  For Each item As MapProjectItem In Project.Current.GetItems(Of MapProjectItem)()
                                      layers.AddRange(item.GetMap().GetLayersAsFlattenedList())
                                  Next
                                  Return layers
                              End Function).Result
    End Function

    ''' <summary>The install folder without a trailing backslash, from the machine's then the user's registry.</summary>
    Friend Function ET_GetInstallPath() As String
        For Each hive As RegistryKey In {Registry.LocalMachine, Registry.CurrentUser}
            Dim key As RegistryKey = hive.OpenSubKey("SOFTWARE\MiviLin\FenlaNia")
            If key IsNot Nothing Then Return CStr(key.GetValue("InstallPath")).TrimEnd("\"c)
        Next
        Return ""
    End Function

End Module
