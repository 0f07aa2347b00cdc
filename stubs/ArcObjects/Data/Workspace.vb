' Stand-in for the host's ESRI.ArcGIS.Geodatabase workspaces, written from this project's calls; not the real library.
' A workspace is a folder of files: shapefiles (through OGR), rasters (through GDAL) and TIN text files (see Tin.vb).
' The FileGDB and Access factories treat a .gdb/.mdb path as such a folder too.
Imports System.IO

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>Opens and creates folder workspaces; the subclasses carry the ProgIds the code creates them by.</summary>
    Public MustInherit Class WorkspaceFactoryBase
        Implements IWorkspaceFactory
        ''' <summary>esriFileSystemWorkspace for plain folders, esriLocalDatabaseWorkspace for .gdb/.mdb folders.</summary>
        Protected Overridable ReadOnly Property Kind As esriWorkspaceType = esriWorkspaceType.esriFileSystemWorkspace
        Protected Overridable ReadOnly Property Extension As String = ""

        Public Function OpenFromFile(path As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            path = Workspace.Local(path)
            ' A missing folder throws DirectoryNotFoundException here, while ArcObjects reports a
            ' failed open as COMException.
            If Not Directory.Exists(path) Then Throw New DirectoryNotFoundException("No workspace at " & path)
            Return New Workspace(path, Kind)
        End Function
        Public Function Open(props As esriSystem.IPropertySet, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CStr(props.GetProperty("DATABASE")), hWnd)
        End Function
        ''' <summary>Makes the folder (name plus .gdb/.mdb for geodatabases) and names it.</summary>
        Public Function Create(path As String, name As String, props As Object, hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            If Extension <> "" AndAlso Not name.EndsWith(Extension, StringComparison.OrdinalIgnoreCase) Then name &= Extension
            Dim full = IO.Path.Combine(Workspace.Local(path), name)
            Directory.CreateDirectory(full)
            Dim ps As New esriSystem.PropertySet
            ps.SetProperty("DATABASE", full)
            Return New WorkspaceName With {.ConnectionProperties = ps, .WorkspaceFactoryProgID = CType(Attribute.GetCustomAttribute(Me.GetType(), GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute).Value}
        End Function
    End Class

    Public Class WorkspaceName
        Implements IWorkspaceName
        Public Property ConnectionProperties As esriSystem.IPropertySet Implements IWorkspaceName.ConnectionProperties
        Public Property WorkspaceFactoryProgID As String Implements IWorkspaceName.WorkspaceFactoryProgID
        ''' <summary>The factory class carrying that ProgId (letter case aside).</summary>
        Public ReadOnly Property WorkspaceFactory As IWorkspaceFactory Implements IWorkspaceName.WorkspaceFactory
            Get
                For Each t In GetType(WorkspaceName).Assembly.GetTypes()
                    Dim a = CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
                    If a IsNot Nothing AndAlso String.Equals(a.Value, WorkspaceFactoryProgID, StringComparison.OrdinalIgnoreCase) Then Return CType(Activator.CreateInstance(t), IWorkspaceFactory)
                Next
                Throw New ArgumentException("No workspace factory " & WorkspaceFactoryProgID)
            End Get
        End Property
    End Class

    ''' <summary>A dataset's name in a workspace listing.</summary>
    Public Class DatasetName
        Implements IDatasetName
        Public Property Name As String Implements IDatasetName.Name
        Friend Kind As esriDatasetType
    End Class

    ''' <summary>Walks a list (of dataset names or datasets); Next is Nothing at the end.</summary>
    Friend Class ListEnum(Of T As Class)
        Inherits esriSystem.ListWalker(Of T)
        Implements IEnumDatasetName, IEnumDataset
        Sub New(items As IEnumerable(Of T))
            MyBase.New(items)
        End Sub
        Public ReadOnly Property NextName As IDatasetName Implements IEnumDatasetName.Next
            Get
                Return CType(CObj(NextItem()), IDatasetName)
            End Get
        End Property
        Public ReadOnly Property NextDataset As IDataset Implements IEnumDataset.Next
            Get
                Return CType(CObj(NextItem()), IDataset)
            End Get
        End Property
    End Class

    Public Class Workspace
        Implements IWorkspace, IWorkspace2, IFeatureWorkspace, IFeatureWorkspaceManage, IRasterWorkspaceEx, DataSourcesRaster.IRasterWorkspace, ITinWorkspace
        ''' <summary>The folder in this system's form; the code is given it in the host's form, with backslashes (PathName).</summary>
        Friend ReadOnly Dir As String
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName, IWorkspace2.PathName
            Get
                Return Dir.Replace("/"c, "\"c)
            End Get
        End Property
        Public ReadOnly Property Type As esriWorkspaceType Implements IWorkspace.Type, IWorkspace2.Type
        Shared Sub New()
            OSGeo.GdalNative.GDALAllRegister()
        End Sub
        Friend Sub New(path As String, kind As esriWorkspaceType)
            Dir = Local(path).TrimEnd("/"c) : Type = kind
        End Sub

        ''' <summary>A path with the code's backslashes turned into this system's separator.</summary>
        Friend Shared Function Local(path As String) As String
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function
        Friend Function FullPath(name As String, ext As String) As String
            name = Local(name)
            If ext <> "" AndAlso Not name.EndsWith(ext, StringComparison.OrdinalIgnoreCase) Then name &= ext
            Return IO.Path.Combine(Dir, name)
        End Function
        ''' <summary>The file GDAL opens for a raster name: the file itself, or for a folder (GRID) its hdr.adf folder or the name.tif inside.</summary>
        Friend Function RasterPath(name As String) As String
            Dim p = FullPath(name, "")
            If File.Exists(p) Then Return p
            If Directory.Exists(p) Then
                If File.Exists(IO.Path.Combine(p, "hdr.adf")) Then Return p
                Dim t = IO.Path.Combine(p, IO.Path.GetFileName(p) & ".tif")
                If File.Exists(t) Then Return t
            End If
            Return Nothing
        End Function

        Public ReadOnly Property IsDirectory As Boolean Implements IWorkspace.IsDirectory
            Get
                Return Type = esriWorkspaceType.esriFileSystemWorkspace
            End Get
        End Property

        Public Function NameExists(kind As esriDatasetType, name As String) As Boolean Implements IWorkspace2.NameExists
            Select Case kind
                Case esriDatasetType.esriDTFeatureClass : Return File.Exists(FullPath(name, ".shp"))
                Case esriDatasetType.esriDTTable : Return File.Exists(FullPath(name, ".dbf"))
                Case esriDatasetType.esriDTRasterDataset : Return RasterPath(name) IsNot Nothing
                Case esriDatasetType.esriDTTin : Return IsTin(name)
                Case Else : Return False
            End Select
        End Function

        ''' <summary>Shapefiles, rasters GDAL reads and TIN files in the folder.</summary>
        Private Function Names(kind As esriDatasetType) As List(Of DatasetName)
            Dim r As New List(Of DatasetName)
            For Each f In Directory.GetFileSystemEntries(Dir).OrderBy(Function(s) s)
                Dim n = IO.Path.GetFileName(f), ext = IO.Path.GetExtension(f).ToLowerInvariant()
                Dim k = esriDatasetType.esriDTAny
                If ext = ".shp" Then
                    k = esriDatasetType.esriDTFeatureClass : n = IO.Path.GetFileNameWithoutExtension(f)
                ElseIf IsTin(n) Then
                    k = esriDatasetType.esriDTTin
                ElseIf {".tif", ".img", ".asc", ".bmp", ".jpg", ".png"}.Contains(ext) OrElse (Directory.Exists(f) AndAlso RasterPath(n) IsNot Nothing) OrElse (ext = "" AndAlso Not IsDirectory AndAlso File.Exists(f)) Then
                    k = esriDatasetType.esriDTRasterDataset
                End If
                If k <> esriDatasetType.esriDTAny AndAlso (kind = esriDatasetType.esriDTAny OrElse kind = k) Then r.Add(New DatasetName With {.Name = n, .Kind = k})
            Next
            Return r
        End Function
        Public Function DatasetNames(kind As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Return New ListEnum(Of DatasetName)(Names(kind))
        End Function
        Public Function Datasets(kind As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Return New ListEnum(Of Object)(Names(kind).Select(Function(n) Open(n)))
        End Function
        Private Function Open(n As DatasetName) As Object
            Select Case n.Kind
                Case esriDatasetType.esriDTFeatureClass : Return OpenFeatureClass(n.Name)
                Case esriDatasetType.esriDTTin : Return OpenTin(n.Name)
                Case Else : Return OpenRasterDataset(n.Name)
            End Select
        End Function

        Public Function CanDelete(n As IDatasetName) As Boolean Implements IFeatureWorkspaceManage.CanDelete
            Return True
        End Function
        Public Sub DeleteByName(n As IDatasetName) Implements IFeatureWorkspaceManage.DeleteByName
            CType(Open(CType(n, DatasetName)), IDataset).Delete()
        End Sub

        Public Function OpenFeatureClass(name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim p = FullPath(name, ".shp")
            If Not File.Exists(p) Then Throw New FileNotFoundException("No feature class " & p)
            Return New FeatureClass(Me, p)
        End Function
        Public Function CreateFeatureClass(name As String, fields As IFields, clsid As Object, extClsid As Object, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Return FeatureClass.Create(Me, FullPath(name, ".shp"), fields)
        End Function

        Public Function OpenRasterDataset(name As String) As IRasterDataset2 Implements IRasterWorkspaceEx.OpenRasterDataset, DataSourcesRaster.IRasterWorkspace.OpenRasterDataset
            Dim p = RasterPath(name)
            If p Is Nothing Then Throw New FileNotFoundException("No raster " & FullPath(name, ""))
            Return New RasterDataset(Me, p, IO.Path.GetFileName(FullPath(name, "")))
        End Function

        Public Function IsTin(name As String) As Boolean Implements ITinWorkspace.IsTin
            Return Tin.IsTinFile(FullPath(name, ""))
        End Function
        Public Function OpenTin(name As String) As ITin Implements ITinWorkspace.OpenTin
            Return Tin.Load(Me, FullPath(name, ""))
        End Function
    End Class
End Namespace
