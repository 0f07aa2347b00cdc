' Stand-in for the host's ESRI.ArcGIS.Geodatabase library, written from this project's calls; not the real library.
Namespace ESRI.ArcGIS.Geodatabase
''' <summary>
''' Members are numbered alphabetically from 0, so their values do not match the ArcObjects enum;
''' code that stores or compares them as numbers gets other results here.
''' </summary>
Public Enum esriDatasetType
    esriDTAny
    esriDTCadDrawing
    esriDTFeatureClass
    esriDTFeatureDataset
    esriDTGeometricNetwork
    esriDTNetworkDataset
    esriDTRasterBand
    esriDTRasterCatalog
    esriDTRasterDataset
    esriDTRelationshipClass
    esriDTTable
    esriDTTerrain
    esriDTTin
    esriDTToolbox
    esriDTTopology
End Enum
Public Enum esriFeatureType
    esriFTAnnotation
    esriFTSimple
End Enum
' The numeric types come first: the code takes CInt(type) < 4 to mean a number field.
Public Enum esriFieldType
    esriFieldTypeSmallInteger
    esriFieldTypeInteger
    esriFieldTypeSingle
    esriFieldTypeDouble
    esriFieldTypeString
    esriFieldTypeDate
    esriFieldTypeOID
    esriFieldTypeGeometry
    esriFieldTypeBlob
    esriFieldTypeRaster
    esriFieldTypeGUID
    esriFieldTypeGlobalID
End Enum
''' <summary>
''' Only three relations exist here, numbered from 0, so an unset SpatialRel means Contains in this
''' stub, while in ArcObjects 0 is esriSpatialRelUndefined.
''' </summary>
Public Enum esriSpatialRelEnum
    esriSpatialRelContains
    esriSpatialRelIndexIntersects
    esriSpatialRelIntersects
End Enum
Public Enum esriTinElementType
    esriTinEdge
End Enum
Public Enum esriTinSelectionType
    esriTinSelectionCompletelyWithin
End Enum
Public Enum esriWorkspaceType
    esriFileSystemWorkspace
    esriLocalDatabaseWorkspace
    esriRemoteDatabaseWorkspace
End Enum
Public Interface IClassSchemaEdit3
    Sub AddGlobalID(p1 As String)
End Interface
Public Interface IDataset
    ReadOnly Property BrowseName As String
    ReadOnly Property CanDelete As Boolean
    Sub [Delete]()
    ReadOnly Property Name As String
    ReadOnly Property Workspace As IWorkspace
End Interface
Public Interface IDatasetName
    ReadOnly Property Name As String
End Interface
Public Interface IEnumDataset
    ReadOnly Property [Next] As IDataset
End Interface
Public Interface IEnumDatasetName
    ReadOnly Property [Next] As IDatasetName
End Interface
Public Interface IEnumFieldError
    ReadOnly Property [Next] As IFieldError
    Sub Reset()
End Interface
Public Interface IEnumTinEdge
    Sub QueryNext(p1 As ITinEdge)
    Sub Reset()
End Interface
Public Interface IFeature
    ReadOnly Property Fields As IFields
    ReadOnly Property HasOID As Boolean
    ReadOnly Property OID As Object
    ReadOnly Property Shape As Geometry.IGeometry
    ReadOnly Property ShapeCopy As Geometry.IGeometry
    Function Value(p1 As Integer) As Object
End Interface
Public Interface IFeatureBuffer
    ReadOnly Property Fields As IFields
    Property Shape As Geometry.IGeometry
    Property Value(p1 As Long) As Object
End Interface
Public Interface IFeatureClass
    Sub AddField(p1 As IField)
    Sub AddIndex(p1 As IIndex)
    ReadOnly Property AliasName As String
    Function CreateFeatureBuffer() As IFeatureBuffer
    Function FeatureCount(p1 As ISpatialFilter) As Integer
    ReadOnly Property FeatureType As esriFeatureType
    ReadOnly Property Fields As IFields
    Function FindField(p1 As String) As Long
    Function Insert(p1 As Boolean) As IFeatureCursor
    Function Search(p1 As ISpatialFilter, p2 As Boolean) As IFeatureCursor
    Function ShapeFieldName() As String
    ReadOnly Property ShapeType As Geometry.esriGeometryType
End Interface
Public Interface IFeatureCursor
    Sub Flush()
    ''' <summary>
    ''' InsertFeature returns nothing here, while in ArcObjects it returns the new row's OID; after
    ''' an insert in this stub the OID is only in field 0 of the buffer passed in.
    ''' </summary>
    Sub InsertFeature(p1 As IFeatureBuffer)
    Function NextFeature() As IFeature
End Interface
Public Interface IFeatureWorkspace
    Function CreateFeatureClass(p1 As String, p2 As IFields, p3 As Object, p4 As Object, p5 As esriFeatureType, p6 As String, p7 As String) As IFeatureClass
    Function OpenFeatureClass(p1 As String) As IFeatureClass
End Interface
Public Interface IFeatureWorkspaceManage
    Function CanDelete(p1 As IDatasetName) As Boolean
    Sub DeleteByName(p1 As IDatasetName)
End Interface
Public Interface IField
    ReadOnly Property DefaultValue As Object
    ReadOnly Property Editable As Boolean
    ReadOnly Property GeometryDef As IGeometryDef
    ReadOnly Property Length As Object
    ReadOnly Property Name As String
    ReadOnly Property Precision As Integer
    ReadOnly Property Scale As Object
    ReadOnly Property [Type] As esriFieldType
End Interface
Public Interface IFieldChecker
    Property InputWorkspace As IWorkspace
    Sub Validate(p1 As IFields, ByRef p2 As IEnumFieldError, ByRef p3 As IFields)
    Property ValidateWorkspace As IWorkspace
End Interface
Public Interface IFieldEdit
    Property DefaultValue As Object
    Property Editable As Boolean
    Property GeometryDef As IGeometryDef
    Property Length As Object
    Property Name As String
    Property Precision As Integer
    Property Scale As Integer
    Property [Type] As esriFieldType
End Interface
Public Interface IFieldError
    ReadOnly Property FieldIndex As Integer
End Interface
Public Interface IFields
    Function Field(p1 As Integer) As IField
    ReadOnly Property FieldCount As Integer
    Function FindField(p1 As String) As Integer
End Interface
Public Interface IFieldsEdit
    Sub AddField(p1 As IField)
    Property Field(p1 As Integer) As IField
    Property FieldCount As Integer
End Interface
Public Interface IGeoDataset
    ReadOnly Property Extent As Geometry.IEnvelope
    ReadOnly Property SpatialReference As Geometry.ISpatialReference
End Interface
Public Interface IGeometryDef
    ReadOnly Property AvgNumPoints As Object
    ReadOnly Property GeometryType As Geometry.esriGeometryType
    ReadOnly Property HasM As Boolean
    ReadOnly Property HasZ As Boolean
End Interface
Public Interface IGeometryDefEdit
    Property AvgNumPoints As Object
    Property GeometryType As Geometry.esriGeometryType
    Property GridCount As Integer
    Property HasM As Boolean
    Property HasZ As Boolean
    Property SpatialReference As Geometry.ISpatialReference
End Interface
Public Interface IIndex
End Interface
Public Interface IIndexEdit
    Property Fields As IFields
End Interface
Public Interface IPixelBlock
    Function GetVal(p1 As Short, p2 As Integer, p3 As Integer) As Double
End Interface
Public Interface IRaster
End Interface
Public Interface IRasterColormap
End Interface
Public Interface IRasterDataset
End Interface
Public Interface IRasterDataset2
    ReadOnly Property CompleteName As String
    ReadOnly Property CreateFullRaster As IRaster
    ReadOnly Property Format As String
End Interface
Public Interface IRasterDatasetEdit2
    Sub ComputeStats(p1 As Integer)
End Interface
Public Interface IRasterWorkspaceEx
    Function OpenRasterDataset(p1 As String) As IRasterDataset2
End Interface
Public Interface IRow
End Interface
Public Interface IRowCursor
End Interface
Public Interface ISaveAs2
    Function CanSaveAs(p1 As String) As Boolean
    Function SaveAs(p1 As String, p2 As IWorkspace, p3 As String) As IRasterDataset2
End Interface
Public Interface ISpatialFilter
    Property Geometry As Geometry.IGeometry
    Property GeometryField As String
    Property SpatialRel As esriSpatialRelEnum
End Interface
Public Interface ITin
    ReadOnly Property Extent As Geometry.IEnvelope
End Interface
Public Interface ITinEdge
    ReadOnly Property IsEmpty As Boolean
    Sub QueryAsLine(p1 As Geometry.ILine)
End Interface
Public Interface ITinSelection
    Sub ClearSelection(p1 As esriTinElementType)
    Function GetSelection(p1 As esriTinElementType) As IEnumTinEdge
    Sub SelectByArea(p1 As esriTinElementType, p2 As Geometry.IPolygon, p3 As Boolean, p4 As Boolean, p5 As esriTinSelectionType)
End Interface
Public Interface ITinWorkspace
    Function IsTin(p1 As String) As Boolean
    Function OpenTin(p1 As String) As ITin
End Interface
Public Interface IWorkspace
    Function DatasetNames(p1 As esriDatasetType) As IEnumDatasetName
    Function Datasets(p1 As esriDatasetType) As IEnumDataset
    ReadOnly Property IsDirectory As Boolean
    ReadOnly Property PathName As String
    ReadOnly Property [Type] As esriWorkspaceType
End Interface
Public Interface IWorkspace2
    Function NameExists(p1 As esriDatasetType, p2 As String) As Boolean
    ReadOnly Property PathName As String
    ReadOnly Property [Type] As esriWorkspaceType
End Interface
Public Interface IWorkspaceFactory
    Function Create(p1 As String, p2 As String, p3 As Object, p4 As Integer) As IWorkspaceName
    Function Open(p1 As esriSystem.IPropertySet, p2 As Integer) As IWorkspace
    Function OpenFromFile(p1 As String, p2 As Integer) As IWorkspace
End Interface
Public Interface IWorkspaceName
    Property ConnectionProperties As esriSystem.IPropertySet
    ReadOnly Property WorkspaceFactory As IWorkspaceFactory
    Property WorkspaceFactoryProgID As String
End Interface
''' <summary>
''' Members are alphabetical, so their numbers differ from ArcObjects, where PT_U1 is 0; compare
''' them only by name.
''' </summary>
Public Enum rstPixelType
    PT_CHAR
    PT_DOUBLE
    PT_FLOAT
    PT_LONG
    PT_SHORT
    PT_U1
    PT_U2
    PT_U4
    PT_UCHAR
    PT_ULONG
    PT_USHORT
End Enum
End Namespace
