' Stand-in for the host's ESRI.ArcGIS.DataSourcesRaster library, written from this project's calls; not the real library.
Namespace ESRI.ArcGIS.DataSourcesRaster
Public Interface IRaster2
    Function GetPixelValue(p1 As Integer, p2 As Integer, p3 As Integer) As Object
    Function ToMapX(p1 As Integer) As Double
    Function ToMapY(p1 As Integer) As Double
    Function ToPixelColumn(p1 As Double) As Integer
    Function ToPixelRow(p1 As Double) As Integer
End Interface
Public Interface IRasterBand
    Sub ComputeStatsAndHist()
    ReadOnly Property Statistics As IRasterStatistics
End Interface
Public Interface IRasterBandCollection
    ReadOnly Property Count As Integer
    Function Item(p1 As Integer) As IRasterBand
End Interface
Public Interface IRasterProps
    ReadOnly Property Extent As Geometry.IEnvelope
    ReadOnly Property Height As Integer
    ReadOnly Property IsInteger As Boolean
    ReadOnly Property MeanCellSize As Object
    Property NoDataValue(Optional p1 As Integer = 0) As Double
    ReadOnly Property PixelType As Geodatabase.rstPixelType
    ReadOnly Property SpatialReference As Geometry.ISpatialReference2
    ReadOnly Property Width As Integer
End Interface
Public Interface IRasterPyramid
    Sub Create()
    ReadOnly Property Present As Boolean
End Interface
Public Interface IRasterPyramid2
    Sub Create()
    ReadOnly Property Present As Boolean
End Interface
Public Interface IRasterStatistics
    ReadOnly Property Maximum As Double
    ReadOnly Property Minimum As Double
    Sub Recalculate()
End Interface
Public Interface IRasterWorkspace
    Function OpenRasterDataset(p1 As String) As Geodatabase.IRasterDataset2
End Interface
''' <summary>
''' Declares no members here, unlike the library's IRawPixels, which reads and writes blocks of
''' raster pixels.
''' </summary>
Public Interface IRawPixels
End Interface
<System.Runtime.InteropServices.ProgId("esriDataSourcesRaster.RasterWorkspaceFactory")>
Public Class RasterWorkspaceFactory
    Inherits Geodatabase.WorkspaceFactoryBase
End Class
End Namespace
