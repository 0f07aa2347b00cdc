' Stand-in for the host's ESRI.ArcGIS.DataSourcesFile library, written from this project's calls; not the real library.
Namespace ESRI.ArcGIS.DataSourcesFile
    ''' <summary>A folder of shapefiles (read and written through OGR).</summary>
    <System.Runtime.InteropServices.ProgId("esriDataSourcesFile.ShapefileWorkspaceFactory")>
    Public Class ShapefileWorkspaceFactory
        Inherits Geodatabase.WorkspaceFactoryBase
    End Class
    ''' <summary>A folder of TIN text files (format in Tin.vb).</summary>
    <System.Runtime.InteropServices.ProgId("esriDataSourcesFile.TinWorkspaceFactory")>
    Public Class TinWorkspaceFactory
        Inherits Geodatabase.WorkspaceFactoryBase
    End Class
End Namespace
