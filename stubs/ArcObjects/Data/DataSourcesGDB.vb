' Stand-in for the host's ESRI.ArcGIS.DataSourcesGDB library, written from this project's calls; not the real library.
' A geodatabase here is a folder named *.gdb or *.mdb holding shapefiles and raster files, like a plain folder workspace.
Namespace ESRI.ArcGIS.DataSourcesGDB
    <System.Runtime.InteropServices.ProgId("esriDataSourcesGDB.FileGDBWorkspaceFactory")>
    Public Class FileGDBWorkspaceFactory
        Inherits Geodatabase.WorkspaceFactoryBase
        Protected Overrides ReadOnly Property Kind As Geodatabase.esriWorkspaceType = Geodatabase.esriWorkspaceType.esriLocalDatabaseWorkspace
        Protected Overrides ReadOnly Property Extension As String = ".gdb"
    End Class
    <System.Runtime.InteropServices.ProgId("esriDataSourcesGDB.AccessWorkspaceFactory")>
    Public Class AccessWorkspaceFactory
        Inherits Geodatabase.WorkspaceFactoryBase
        Protected Overrides ReadOnly Property Kind As Geodatabase.esriWorkspaceType = Geodatabase.esriWorkspaceType.esriLocalDatabaseWorkspace
        Protected Overrides ReadOnly Property Extension As String = ".mdb"
    End Class
End Namespace
