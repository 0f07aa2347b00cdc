' Defines the small data holders the AppCore code passes around: vertex lists grouped as rings or
' parts, envelopes, statistics records, grid cell records, and the comparers used to sort them.
' Many of these types only store constructor arguments behind read/write properties with no
' validation. Several keep references to the lists they are given rather than copies, so changes
' made through a property are shared with whoever built the object. The types that call GDAL/OGR
' directly are VectorSource, RasterBandInfo and RasterSource. VectorSource creates a shapefile
' layer, and RasterBandInfo reads a band's no-data value, range and metadata. RasterSource opens a
' raster, derives its extent from the geotransform and builds one RasterBandInfo per band; when a
' projection needs it, it writes a temporary shapefile through VectorSource and reads the
' projection text back from the .prj file.
Imports System.IO
Imports OSGeo

Namespace AppCore
''' <summary>
'''  A generic class that holds an integer ID and a reference to a list of Vertices via an intermediary List of Lists structure.
''' </summary>
''' <remarks></remarks>
Friend Class RingSet

    Protected _ID As Integer
    ''' <summary>
    ''' The outer list holds one entry per ring, and each inner list is the vertex sequence of that
    ''' ring.
    ''' </summary>
    Protected _BLine As List(Of List(Of Vertex))

    Sub New()
        '   Create a new object

        _ID = 0
        _BLine = New List(Of List(Of Vertex))

    End Sub

    ''' <summary>
    ''' Wraps a single vertex list as the only ring. The outer list is new, but the inner list is
    ''' the caller's own object, so edits made through either side are seen by both.
    ''' </summary>
    Sub New(ByVal bID As Integer, ByRef bLine As List(Of Vertex))
        '   Create a new object

        _ID = bID
        _BLine = New List(Of List(Of Vertex))
        _BLine.Add(bLine)

    End Sub

    ''' <summary>
    ''' Keeps the caller's list of rings itself, not a copy. Adding or removing rings through Rings
    ''' later changes the caller's list too.
    ''' </summary>
    Sub New(ByVal bID As Integer, ByRef bLines As List(Of List(Of Vertex)))
        '   Create a new object

        _ID = bID
        _BLine = bLines

    End Sub


    Public Property Index() As Integer
        '   Integer ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Public Property Rings() As List(Of List(Of Vertex))
        '   List of Lists of LineVertices
        Get
            Return _BLine
        End Get
        Set(ByVal value As List(Of List(Of Vertex)))
            _BLine = value
        End Set
    End Property

End Class
''' <summary>
''' A generic class that holds an integer ID and a reference to a list of Vertices via an intermediary List of Lists structure.
''' </summary>
''' <remarks></remarks>
Friend Class PartSet

    Protected _ID As Integer
    Protected _PLine As List(Of List(Of Vertex))

    Sub New()
        '   Create a new object

        _ID = 0
        _PLine = New List(Of List(Of Vertex))

    End Sub

    ''' <summary>
    ''' Wraps a single vertex list as the only part. The outer list is new, but the inner list is
    ''' the caller's object and stays shared.
    ''' </summary>
    Sub New(ByVal pID As Integer, ByRef pLine As List(Of Vertex))
        '   Create a new object

        _ID = pID
        _PLine = New List(Of List(Of Vertex))
        _PLine.Add(pLine)

    End Sub

    ''' <summary>
    ''' Stores the caller's list of parts directly, so later edits through Parts and edits by the
    ''' caller affect the same list.
    ''' </summary>
    Sub New(ByVal pID As Integer, ByRef pLines As List(Of List(Of Vertex)))
        '   Create a new object

        _ID = pID
        _PLine = pLines

    End Sub

    Public Property Index() As Integer
        '   Integer ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Public Property Parts() As List(Of List(Of Vertex))
        '   List of Lists of LineVertices
        Get
            Return _PLine
        End Get
        Set(ByVal value As List(Of List(Of Vertex)))
            _PLine = value
        End Set
    End Property

End Class
''' <summary>
''' Generic class for holding four doubles defining a Bounding Box, which can be instantiated manually or by passing a list of vertices
''' </summary>
''' <remarks></remarks>
Friend Class Envelope

    Protected _MinX As Double
    Protected _MaxX As Double
    Protected _MinY As Double
    Protected _MaxY As Double

    ''' <summary>
    ''' Stores the four edges exactly as given; nothing checks that each minimum is below its
    ''' maximum.
    ''' </summary>
    Sub New(ByVal mnX As Double, ByVal mxX As Double, ByVal mnY As Double, ByVal mxY As Double)
        '   Create a new object (Manual)

        _MinX = mnX
        _MaxX = mxX
        _MinY = mnY
        _MaxY = mxY

    End Sub

    ''' <summary>
    ''' Scans every vertex once, keeping running minima and maxima of X and Y. For vertices (2,5),
    ''' (7,1) and (4,9) the result is MinX 2, MaxX 7, MinY 1, MaxY 9.
    ''' </summary>
    Sub New(ByVal nodes As List(Of Vertex), ByVal BufferDist As Double)
        '   Create a new object (from Nodelist)

        Dim nd As Vertex
        Dim mnX As Double
        Dim mxX As Double
        Dim mnY As Double
        Dim mxY As Double
        Dim idx As Integer

        ' Each minimum starts at the largest double and each maximum at Double.MinValue, the most
        ' negative finite double in .NET, so the first vertex replaces all four. With an empty
        ' list the loop never runs and these starting values remain, leaving MinX greater than
        ' MaxX and MinY greater than MaxY.
        mnX = Double.MaxValue
        mxX = Double.MinValue
        mnY = Double.MaxValue
        mxY = Double.MinValue

        For idx = 0 To nodes.Count - 1
            nd = nodes(idx)
            mnX = Math.Min(mnX, nd.X)
            mxX = Math.Max(mxX, nd.X)
            mnY = Math.Min(mnY, nd.Y)
            mxY = Math.Max(mxY, nd.Y)
        Next

        ' A zero-width or zero-height extent, as from a single vertex or an axis-aligned line, is
        ' widened by BufferDist on the max side only. One vertex at (3,4) with a buffer of 10
        ' gives X from 3 to 13 and Y from 4 to 14. A BufferDist of 0 leaves the extent flat.
        If mnX = mxX Then mxX += BufferDist
        If mnY = mxY Then mxY += BufferDist

        _MinX = mnX
        _MaxX = mxX
        _MinY = mnY
        _MaxY = mxY

    End Sub

    Public Property MinX() As Double
        Get
            Return _MinX
        End Get
        Set(ByVal value As Double)
            _MinX = value
        End Set
    End Property

    Public Property MaxX() As Double
        Get
            Return _MaxX
        End Get
        Set(ByVal value As Double)
            _MaxX = value
        End Set
    End Property

    Public Property MinY() As Double
        Get
            Return _MinY
        End Get
        Set(ByVal value As Double)
            _MinY = value
        End Set
    End Property

    Public Property MaxY() As Double
        Get
            Return _MaxY
        End Get
        Set(ByVal value As Double)
            _MaxY = value
        End Set
    End Property

End Class

Friend Class FieldDefinition
    '   Simple class to hold an individual attribute field and its default value

    Protected _FldID As String
    Protected _FldType As OGR.FieldType
    Protected _FldValue As String

    ''' <summary>
    ''' Picks a placeholder value from the OGR field type once, at construction. Assigning FieldType
    ''' afterwards does not recompute Description.
    ''' </summary>
    Public Sub New(ByVal fld As String, ByVal fldType As OGR.FieldType)

        _FldID = fld
        _FldType = fldType

        ' Integer and 64-bit integer fields get "-999". Real fields get "-999.9", and so do string
        ' and wide string fields. Date, time and datetime fields get "1970-01-01", and every other
        ' type, such as a binary or list field, gets "NULL". A field built with OFTReal therefore
        ' reports Description "-999.9".
        If _FldType = OGR.FieldType.OFTInteger Or fldType = OGR.FieldType.OFTInteger64 Then
            '   Integer
            _FldValue = "-999"
        ElseIf fldType = OGR.FieldType.OFTReal Then
            '   Float
            _FldValue = "-999.9"
        ElseIf fldType = OGR.FieldType.OFTString Or fldType = OGR.FieldType.OFTWideString Then
            '   String
            _FldValue = "-999.9"
        ElseIf fldType = OGR.FieldType.OFTDate Or fldType = OGR.FieldType.OFTTime Or fldType = OGR.FieldType.OFTDateTime Then
            '   Date
            _FldValue = "1970-01-01"
        Else
            '   Other
            _FldValue = "NULL"
        End If

    End Sub

    Public Property FieldName() As String
        Get
            Return _FldID
        End Get
        Set(ByVal value As String)
            _FldID = value
        End Set
    End Property

    Public Property FieldType() As OGR.FieldType
        Get
            Return _FldType
        End Get
        Set(ByVal value As OGR.FieldType)
            _FldType = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the placeholder value chosen by the constructor, or whatever was assigned later,
    ''' rather than descriptive text.
    ''' </summary>
    Public Property Description() As String
        Get
            Return _FldValue
        End Get
        Set(ByVal value As String)
            _FldValue = value
        End Set
    End Property

End Class

''' <summary>
''' Holds an OGR data source, one of its layers and details about them. The properties are
''' independent, so setting one never updates another; only ExportToShapefile fills several of them
''' together.
''' </summary>
Friend Class VectorSource

    Protected _layer_path As String
    Protected _dsBLayer As OGR.DataSource
    Protected _lyrBLayer As OGR.Layer
    Protected _fdBLayer As OGR.FeatureDefn
    Protected _geomType As OGR.wkbGeometryType
    Protected _Layer As String
    Protected _File As String
    Protected _driver As OGR.Driver
    Protected _drvName As String
    Protected _Fields As Dictionary(Of String, String)
    Protected _wktProj As String = String.Empty
    Protected _srs_prj As OSR.SpatialReference

    Sub New()
        '   Create an empty object

        _layer_path = String.Empty

        _dsBLayer = Nothing
        _lyrBLayer = Nothing
        _fdBLayer = Nothing
        ' Assigning Nothing to the enum field gives its zero value, which in OGR's wkbGeometryType
        ' is wkbUnknown.
        _geomType = Nothing
        _Layer = String.Empty
        _File = String.Empty
        _driver = Nothing
        _drvName = String.Empty
        _Fields = Nothing
        _wktProj = String.Empty
        _srs_prj = Nothing

    End Sub

    Public Property Path() As String
        Get
            Return _layer_path
        End Get
        Set(ByVal value As String)
            _layer_path = value
        End Set
    End Property

    Public Property DataSource() As OGR.DataSource
        Get
            Return _dsBLayer
        End Get
        Set(ByVal value As OGR.DataSource)
            _dsBLayer = value
        End Set
    End Property

    Public Property Layer() As OGR.Layer
        Get
            Return _lyrBLayer
        End Get
        Set(ByVal value As OGR.Layer)
            _lyrBLayer = value
        End Set
    End Property

    Public Property GeometryType() As OGR.wkbGeometryType
        Get
            Return _geomType
        End Get
        Set(ByVal value As OGR.wkbGeometryType)
            _geomType = value
        End Set
    End Property

    Public Property LayerName() As String
        Get
            Return _Layer
        End Get
        Set(ByVal value As String)
            _Layer = value
        End Set
    End Property

    Public Property SourcePath() As String
        Get
            Return _File
        End Get
        Set(ByVal value As String)
            _File = value
        End Set
    End Property

    Public Property Driver() As OGR.Driver
        Get
            Return _driver
        End Get
        Set(ByVal value As OGR.Driver)
            _driver = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes _drvName. Nothing in this class derives it from a path or a driver.
    ''' </summary>
    Public Property FileExtension() As String
        Get
            Return _drvName
        End Get
        Set(ByVal value As String)
            _drvName = value
        End Set
    End Property

    Public Property Attributes() As Dictionary(Of String, String)
        Get
            Return _Fields
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _Fields = value
        End Set
    End Property

    Public Property Wkt() As String
        Get
            Return _wktProj
        End Get
        Set(ByVal value As String)
            _wktProj = value
        End Set
    End Property

    Public Property SpatialReference() As OSR.SpatialReference
        Get
            Return _srs_prj
        End Get
        Set(ByVal value As OSR.SpatialReference)
            _srs_prj = value
        End Set
    End Property

    ''' <summary>
    ''' Creates an empty shapefile layer of the geometry type at pth, with srs written as its .prj,
    ''' and keeps its data source and layer open in DataSource and Layer. value is not used.
    ''' </summary>
    Public Function ExportToShapefile(ByVal pth As String, ByVal srs As OSR.SpatialReference, ByVal geomType As OGR.wkbGeometryType, ByVal value As Double) As Boolean
        ' Drivers must be registered before GetDriverByName can find the shapefile driver by name.
        OGR.Ogr.RegisterAll()
        _driver = OGR.Ogr.GetDriverByName("ESRI Shapefile")
        ' If creation fails, the method returns False before touching the path, name or projection
        ' fields. _driver has already been replaced and _dsBLayer is now Nothing, so IsValid
        ' reports False afterwards.
        _dsBLayer = _driver.CreateDataSource(pth, Nothing)
        If _dsBLayer Is Nothing Then Return False
        _layer_path = pth
        _File = pth
        ' The layer is named after the file without its folder or extension, so "out\roads.shp"
        ' gives a layer called "roads".
        _Layer = IO.Path.GetFileNameWithoutExtension(pth)
        _geomType = geomType
        _srs_prj = srs
        ' The data source and layer stay open after return. RasterSource syncs and disposes them
        ' before reading the .prj that the driver writes beside the .shp.
        _lyrBLayer = _dsBLayer.CreateLayer(_Layer, srs, geomType, Nothing)
        ' Returns True only when both the data source and the layer were created.
        Return _lyrBLayer IsNot Nothing
    End Function

    ''' <summary>
    ''' True when a data source and a layer are held.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _dsBLayer IsNot Nothing AndAlso _lyrBLayer IsNot Nothing
        End Get
    End Property

End Class

Friend Class RunningStats
    '   Accumulates running sums and statistics over a set of values

    Protected _minX As Double
    Protected _maxX As Double
    Protected _sum As Double
    Protected _sumOfSquares As Double
    Protected _sumX As Double
    Protected _sumY As Double
    Protected _sumXY As Double
    Protected _sumXX As Double
    Protected _sumYY As Double
    Protected _weight As Double
    Protected _mean As Double
    Protected _variance As Double
    Protected _covariance As Double
    Protected _correlation As Double

    ''' <summary>
    ''' The minimum starts at the largest double and the maximum at the most negative, so MinX
    ''' exceeds MaxX until values are stored. All sums, the weight and the derived statistics start
    ''' at zero.
    ''' </summary>
    Public Sub New()
        _minX = Double.MaxValue
        _maxX = Double.MinValue
        _sum = 0.0
        _sumOfSquares = 0.0
        _sumX = 0.0
        _sumY = 0.0
        _sumXY = 0.0
        _sumXX = 0.0
        _sumYY = 0.0
        _weight = 0.0
        _mean = 0.0
        _variance = 0.0
        _covariance = 0.0
        _correlation = 0.0
    End Sub

    Public Property MinX() As Double
        Get
            Return _minX
        End Get
        Set(ByVal value As Double)
            _minX = value
        End Set
    End Property

    Public Property MaxX() As Double
        Get
            Return _maxX
        End Get
        Set(ByVal value As Double)
            _maxX = value
        End Set
    End Property

    Public Property Sum() As Double
        Get
            Return _sum
        End Get
        Set(ByVal value As Double)
            _sum = value
        End Set
    End Property

    Public Property SumOfSquares() As Double
        Get
            Return _sumOfSquares
        End Get
        Set(ByVal value As Double)
            _sumOfSquares = value
        End Set
    End Property

    Public Property SumX() As Double
        Get
            Return _sumX
        End Get
        Set(ByVal value As Double)
            _sumX = value
        End Set
    End Property

    Public Property SumY() As Double
        Get
            Return _sumY
        End Get
        Set(ByVal value As Double)
            _sumY = value
        End Set
    End Property

    Public Property SumXY() As Double
        Get
            Return _sumXY
        End Get
        Set(ByVal value As Double)
            _sumXY = value
        End Set
    End Property

    Public Property SumXX() As Double
        Get
            Return _sumXX
        End Get
        Set(ByVal value As Double)
            _sumXX = value
        End Set
    End Property

    Public Property SumYY() As Double
        Get
            Return _sumYY
        End Get
        Set(ByVal value As Double)
            _sumYY = value
        End Set
    End Property

    Public Property Weight() As Double
        Get
            Return _weight
        End Get
        Set(ByVal value As Double)
            _weight = value
        End Set
    End Property

    Public Property Mean() As Double
        Get
            Return _mean
        End Get
        Set(ByVal value As Double)
            _mean = value
        End Set
    End Property

    Public Property Variance() As Double
        Get
            Return _variance
        End Get
        Set(ByVal value As Double)
            _variance = value
        End Set
    End Property

    Public Property Covariance() As Double
        Get
            Return _covariance
        End Get
        Set(ByVal value As Double)
            _covariance = value
        End Set
    End Property

    Public Property Correlation() As Double
        Get
            Return _correlation
        End Get
        Set(ByVal value As Double)
            _correlation = value
        End Set
    End Property

End Class

Friend Class ClassStats
    '   Holds summary statistics for a single class of values

    Protected _minimumValue As Double
    Protected _maximumValue As Double
    Protected _sum As Double
    Protected _sumSquares As Double
    Protected _units As String
    Protected _mean As Double
    Protected _deviation As Double
    Protected _weight As Double

    ''' <summary>
    ''' As in RunningStats, the minimum starts at the largest double and the maximum at the most
    ''' negative, so MinimumValue exceeds MaximumValue until values are stored. Units starts as an
    ''' empty string.
    ''' </summary>
    Public Sub New()
        _minimumValue = Double.MaxValue
        _maximumValue = Double.MinValue
        _sum = 0.0
        _sumSquares = 0.0
        _units = ""
        _mean = 0.0
        _deviation = 0.0
        _weight = 0.0
    End Sub

    Public Property MinimumValue() As Double
        Get
            Return _minimumValue
        End Get
        Set(ByVal value As Double)
            _minimumValue = value
        End Set
    End Property

    Public Property MaximumValue() As Double
        Get
            Return _maximumValue
        End Get
        Set(ByVal value As Double)
            _maximumValue = value
        End Set
    End Property

    Public Property Sum() As Double
        Get
            Return _sum
        End Get
        Set(ByVal value As Double)
            _sum = value
        End Set
    End Property

    Public Property SumSquares() As Double
        Get
            Return _sumSquares
        End Get
        Set(ByVal value As Double)
            _sumSquares = value
        End Set
    End Property

    Public Property Units() As String
        Get
            Return _units
        End Get
        Set(ByVal value As String)
            _units = value
        End Set
    End Property

    Public Property Mean() As Double
        Get
            Return _mean
        End Get
        Set(ByVal value As Double)
            _mean = value
        End Set
    End Property

    Public Property Deviation() As Double
        Get
            Return _deviation
        End Get
        Set(ByVal value As Double)
            _deviation = value
        End Set
    End Property

    Public Property Weight() As Double
        Get
            Return _weight
        End Get
        Set(ByVal value As Double)
            _weight = value
        End Set
    End Property

End Class

Friend Class IndexGroups
    '   Holds an integer ID and a list of lists of integers

    Protected _index As Integer
    Protected _groups As List(Of List(Of Integer))

    Public Sub New()
        _index = 0
        _groups = New List(Of List(Of Integer))
    End Sub

    ''' <summary>
    ''' Stores the caller's list of groups itself, so later changes through Groups and by the caller
    ''' touch the same lists.
    ''' </summary>
    Public Sub New(ByVal index As Integer, ByRef groups As List(Of List(Of Integer)))
        _index = index
        _groups = groups
    End Sub

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property Groups() As List(Of List(Of Integer))
        Get
            Return _groups
        End Get
        Set(ByVal value As List(Of List(Of Integer)))
            _groups = value
        End Set
    End Property

End Class

Friend Class WindowHost
    '   Hosts a progress window placed at the position given by the native helper

    Private Shared _instance As WindowHost
    Private _progressForm As ProgressForm
    Private _left As Integer
    Private _top As Integer
    Private _width As Integer
    Private _height As Integer
    Private _isShown As Boolean

    ''' <summary>
    ''' The constructor is Private, so only code inside WindowHost can create an instance.
    ''' </summary>
    Private Sub New()
        _progressForm = New ProgressForm
        Dim posX, posY As Integer
        ' The form's left and top are taken from posX and posY after the native helper is called
        ' with 0 as its first argument. If the helper leaves them unset, both stay 0.
        WindowNative.GetWindowPosition(0, posX, posY)
        _progressForm.Left = posX
        _progressForm.Top = posY
    End Sub

End Class

Friend Class ViewExtent
    '   Holds the edges and scale of a view

    Protected _left As Double
    Protected _top As Double
    Protected _right As Double
    Protected _bottom As Double
    Protected _scale As Double

    ''' <summary>
    ''' Stores the four edges and the scale as given, with no check on their order or sign.
    ''' </summary>
    Friend Sub New(ByVal left As Double, ByVal top As Double, ByVal right As Double, ByVal bottom As Double, ByVal scale As Double)
        _left = left
        _top = top
        _right = right
        _bottom = bottom
        _scale = scale
    End Sub

    Friend Property Left() As Double
        Get
            Return _left
        End Get
        Set(ByVal value As Double)
            _left = value
        End Set
    End Property

    Friend Property Top() As Double
        Get
            Return _top
        End Get
        Set(ByVal value As Double)
            _top = value
        End Set
    End Property

    Friend Property Right() As Double
        Get
            Return _right
        End Get
        Set(ByVal value As Double)
            _right = value
        End Set
    End Property

    Friend Property Bottom() As Double
        Get
            Return _bottom
        End Get
        Set(ByVal value As Double)
            _bottom = value
        End Set
    End Property

    Friend Property Scale() As Double
        Get
            Return _scale
        End Get
        Set(ByVal value As Double)
            _scale = value
        End Set
    End Property

End Class

Friend Class LayerStats
    '   Holds dimensions and cells of a single layer

    Protected _width As Integer
    Protected _height As Integer
    Protected _bandCount As Integer
    Protected _level As Integer
    Protected _index As Integer
    Protected _scale As Double
    Protected _offset As Double
    Protected _cells As List(Of List(Of Vertex))

    ''' <summary>
    ''' Only the width and the cell lists are set here. Height, BandCount, Level, Index, Scale and
    ''' Offset stay 0 until assigned, and the cell list is the caller's own object.
    ''' </summary>
    Public Sub New(ByVal width As Integer, ByVal cells As List(Of List(Of Vertex)))
        _width = width
        _cells = cells
    End Sub

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property BandCount() As Integer
        Get
            Return _bandCount
        End Get
        Set(ByVal value As Integer)
            _bandCount = value
        End Set
    End Property

    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property Scale() As Double
        Get
            Return _scale
        End Get
        Set(ByVal value As Double)
            _scale = value
        End Set
    End Property

    Public Property Offset() As Double
        Get
            Return _offset
        End Get
        Set(ByVal value As Double)
            _offset = value
        End Set
    End Property

    Public Property Cells() As List(Of List(Of Vertex))
        Get
            Return _cells
        End Get
        Set(ByVal value As List(Of List(Of Vertex)))
            _cells = value
        End Set
    End Property

End Class

Friend Class FeatureGroup
    '   Groups half edges and vertices that make up a feature

    Protected _edge As HalfEdge
    Protected _children As List(Of Vertex2)
    Protected _members As List(Of HalfEdge)
    Protected _isValid As Boolean
    Protected _parent As FeatureGroup

    ''' <summary>
    ''' Children and Members start as Nothing and IsValid as False, so callers must assign lists
    ''' before adding items through these properties.
    ''' </summary>
    Friend Sub New(ByVal edge As HalfEdge)
        _children = Nothing
        _members = Nothing
        _isValid = False
    End Sub

    Friend Property Children() As List(Of Vertex2)
        Get
            Return _children
        End Get
        Set(ByVal value As List(Of Vertex2))
            _children = value
        End Set
    End Property

    Friend Property Members() As List(Of HalfEdge)
        Get
            Return _members
        End Get
        Set(ByVal value As List(Of HalfEdge))
            _members = value
        End Set
    End Property

    Friend Property IsValid() As Boolean
        Get
            Return _isValid
        End Get
        Set(ByVal value As Boolean)
            _isValid = value
        End Set
    End Property

End Class

Friend Class GeoTransform
    '   Holds the six coefficients of a raster geotransform

    Protected _originX As Double
    Protected _pixelWidth As Double
    Protected _rotationX As Double
    Protected _originY As Double
    Protected _rotationY As Double
    Protected _pixelHeight As Double

    ''' <summary>
    ''' All six coefficients start at 0, including both pixel sizes. Nothing in this class checks
    ''' that the pixel sizes are non-zero.
    ''' </summary>
    Public Sub New()
        _originX = 0.0
        _pixelWidth = 0.0
        _rotationX = 0.0
        _originY = 0.0
        _rotationY = 0.0
        _pixelHeight = 0.0
    End Sub

    Public Property OriginX() As Double
        Get
            Return _originX
        End Get
        Set(ByVal value As Double)
            _originX = value
        End Set
    End Property

    Public Property PixelWidth() As Double
        Get
            Return _pixelWidth
        End Get
        Set(ByVal value As Double)
            _pixelWidth = value
        End Set
    End Property

    Public Property RotationX() As Double
        Get
            Return _rotationX
        End Get
        Set(ByVal value As Double)
            _rotationX = value
        End Set
    End Property

    Public Property OriginY() As Double
        Get
            Return _originY
        End Get
        Set(ByVal value As Double)
            _originY = value
        End Set
    End Property

    Public Property RotationY() As Double
        Get
            Return _rotationY
        End Get
        Set(ByVal value As Double)
            _rotationY = value
        End Set
    End Property

    Public Property PixelHeight() As Double
        Get
            Return _pixelHeight
        End Get
        Set(ByVal value As Double)
            _pixelHeight = value
        End Set
    End Property

End Class

Friend Class RasterBandInfo
    '   Holds information on individual bands

    Protected _dsRaster As OSGeo.GDAL.Band
    Protected _dtpRaster As OSGeo.GDAL.DataType
    Protected _noData As Double
    Protected _noDataDefined As Integer
    Protected _datMin As Double
    Protected _datMax As Double
    Protected _hasColors As Boolean = False

    ''' <summary>
    ''' Reads the no-data value, the minimum and the maximum from the band, then scans the band's
    ''' metadata and sets HasMetadataFlag when an entry matches. Any exception is shown in a message
    ''' box and the fields read so far are kept.
    ''' </summary>
    Friend Sub New(ByRef dsBand As OSGeo.GDAL.Band)

        _dsRaster = dsBand
        ' DataType is read before the Try block, so a Nothing band throws out of the constructor
        ' instead of reaching the message box.
        _dtpRaster = _dsRaster.DataType
        Dim mx, mn As Integer
        Dim mtds() As String
        Dim idx As Integer
        Dim uz As Boolean

        Try
            '   Get the band information
            _dsRaster.GetNoDataValue(_noData, _noDataDefined)
            ' mn and mx receive GDAL's flags for whether each bound is known for the band; Minimum
            ' and Maximum keep the returned values either way.
            _dsRaster.GetMinimum(_datMin, mn)
            _dsRaster.GetMaximum(_datMax, mx)

            uz = (mn = 0) Or (mx = 0)

            '   And get metadata for the band
            mtds = _dsRaster.GetMetadata(EmbeddedResources.GetString(5880))
            ' Each metadata entry is compared whole against one resource string. Any match sets
            ' the flag, and later matches change nothing.
            For idx = 0 To mtds.Length - 1
                If mtds(idx) = EmbeddedResources.GetString(5911) Then _hasColors = True
            Next

        Catch ex As Exception
            ' The message joins the exception text with CheckErrorMsg's text. The constructor then
            ' finishes normally, so the caller gets an object whose fields may be only partly
            ' filled.
            DisplayHandleErrorMessageBox(ex.Message & CheckErrorMsg(), "Error Getting Raster Number Format", False)
        End Try

    End Sub
    ''' <summary>
    ''' Writes the given no-data value into the band itself, not only into this object. The band is
    ''' not queried, so Minimum, Maximum and MaskFlags stay 0 and HasMetadataFlag stays False.
    ''' </summary>
    Friend Sub New(ByRef dsBand As OSGeo.GDAL.Band, ByVal noData As Double)
        '   Create the band.  This would be used primarily for something where a no Data Value is defined in the instantiation rather than in the dataset

        _dsRaster = dsBand
        _dtpRaster = _dsRaster.DataType
        _noData = noData
        Dim ns As OSGeo.GDAL.CPLErr = _dsRaster.SetNoDataValue(noData)

    End Sub

    Friend Property Band() As OSGeo.GDAL.Band
        Get
            Return _dsRaster
        End Get
        Set(ByVal value As OSGeo.GDAL.Band)
            _dsRaster = value
        End Set
    End Property

    Friend Property DataType() As OSGeo.GDAL.DataType
        Get
            Return _dtpRaster
        End Get
        Set(ByVal value As OSGeo.GDAL.DataType)
            _dtpRaster = value
        End Set
    End Property

    Friend Property NoDataValue() As Double
        Get
            Return _noData
        End Get
        Set(ByVal value As Double)
            _noData = value
        End Set
    End Property

    Friend Property MaskFlags() As Integer
        Get
            Return _noDataDefined
        End Get
        Set(ByVal value As Integer)
            _noDataDefined = value
        End Set
    End Property

    Friend Property Minimum() As Double
        Get
            Return _datMin
        End Get
        Set(ByVal value As Double)
            _datMin = value
        End Set
    End Property

    Friend Property Maximum() As Double
        Get
            Return _datMax
        End Get
        Set(ByVal value As Double)
            _datMax = value
        End Set
    End Property

    Friend Property HasMetadataFlag() As Boolean
        Get
            Return _hasColors
        End Get
        Set(ByVal value As Boolean)
            _hasColors = value
        End Set
    End Property

End Class
Friend Class Segment

    Protected _gX As Integer
    Protected _gY As Integer
    Protected _pxlSize As Single
    Protected _dataGrid As List(Of Vertex)

    ''' <summary>
    ''' Links stays Nothing until assigned. Weight reads and writes the PixelSize given here.
    ''' </summary>
    Public Sub New(ByVal gX As Integer, ByVal gY As Integer, ByVal PixelSize As Single)
        _gX = gX
        _gY = gY
        _pxlSize = PixelSize
    End Sub

    Friend Property X() As Integer
        Get
            Return _gX
        End Get
        Set(ByVal value As Integer)
            _gX = value
        End Set
    End Property

    Friend Property Y() As Integer
        Get
            Return _gY
        End Get
        Set(ByVal value As Integer)
            _gY = value
        End Set
    End Property

    Friend Property Weight() As Single
        Get
            Return _pxlSize
        End Get
        Set(ByVal value As Single)
            _pxlSize = value
        End Set
    End Property

    Friend Property Links() As List(Of Vertex)
        Get
            Return _dataGrid
        End Get
        Set(ByVal value As List(Of Vertex))
            _dataGrid = value
        End Set
    End Property

End Class
Friend Class WeightedPair

    Protected _gridID As Integer
    Protected _gridY As Integer
    Protected _distX As Double

    Public Sub New()
        _gridID = 0
        _gridY = 0
        _distX = 0.0
    End Sub
    ''' <summary>
    ''' Row takes the first argument and Column the second. Distance is the key WeightedPairComparer
    ''' sorts on.
    ''' </summary>
    Public Sub New(ByVal gridID As Integer, ByVal gridY As Integer, ByVal distX As Double)
        _gridID = gridID
        _gridY = gridY
        _distX = distX
    End Sub

    Public Property Row() As Integer
        Get
            Return _gridID
        End Get
        Set(ByVal value As Integer)
            _gridID = value
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return _gridY
        End Get
        Set(ByVal value As Integer)
            _gridY = value
        End Set
    End Property

    Public Property Distance() As Double
        Get
            Return _distX
        End Get
        Set(ByVal value As Double)
            _distX = value
        End Set
    End Property

End Class
Friend Class WeightedPairComparer
    Implements IComparer(Of WeightedPair)

    ''' <summary>
    ''' Orders pairs by ascending Distance, and equal distances give 0, so List.Sort may leave tied
    ''' pairs in any order. For distances 2.5 and 1.0 the result is 1, which places the 1.0 pair
    ''' first.
    ''' </summary>
    Public Function Compare(ByVal d1 As WeightedPair, ByVal d2 As WeightedPair) As Integer Implements IComparer(Of WeightedPair).Compare
        If d1.Distance = d2.Distance Then Return 0
        If d1.Distance < d2.Distance Then Return -1
        Return 1
    End Function

End Class
Friend Class ScanGroup

    Protected _refElev As Single
    Protected _cntNode As List(Of IndexTriple)

    ''' <summary>
    ''' Stores the caller's list, not a copy. Scale reads and writes refElev.
    ''' </summary>
    Friend Sub New(ByVal refElev As Single, ByRef cntNode As List(Of IndexTriple))
        _refElev = refElev
        _cntNode = cntNode
    End Sub

    Friend Property Scale() As Single
        Get
            Return _refElev
        End Get
        Set(ByVal value As Single)
            _refElev = value
        End Set
    End Property

    Friend Property Entries() As List(Of IndexTriple)
        Get
            Return _cntNode
        End Get
        Set(ByVal value As List(Of IndexTriple))
            _cntNode = value
        End Set
    End Property

End Class
Friend Class IndexTriple

    Protected _eX As Integer
    Protected _eY As Integer
    Protected _eIndex As Integer

    ''' <summary>
    ''' x becomes Row, y becomes Column and index becomes Index.
    ''' </summary>
    Friend Sub New(ByVal x As Integer, ByVal y As Integer, ByVal index As Integer)
        _eX = x
        _eY = y
        _eIndex = index
    End Sub

    Friend Property Row() As Integer
        Get
            Return _eX
        End Get
        Set(ByVal value As Integer)
            _eX = value
        End Set
    End Property

    Friend Property Column() As Integer
        Get
            Return _eY
        End Get
        Set(ByVal value As Integer)
            _eY = value
        End Set
    End Property

    Friend Property Index() As Integer
        Get
            Return _eIndex
        End Get
        Set(ByVal value As Integer)
            _eIndex = value
        End Set
    End Property

End Class
Friend Class IndexTripleComparer
    Implements IComparer(Of IndexTriple)

    ''' <summary>
    ''' Sorts by Row, then by Column, both ascending. Index is ignored, so two triples at the same
    ''' cell with different indices compare as 0. For example, (1,5) sorts before (2,0), and (2,3)
    ''' sorts before (2,4).
    ''' </summary>
    Friend Function Compare(ByVal e1 As IndexTriple, ByVal e2 As IndexTriple) As Integer Implements IComparer(Of IndexTriple).Compare
        If e1.Row < e2.Row Then Return -1
        If e1.Row > e2.Row Then Return 1
        If e1.Column < e2.Column Then Return -1
        If e1.Column > e2.Column Then Return 1
        Return 0
    End Function

End Class
Friend Class RasterSource
    '   Holds information on a single raster

    Protected _Path As String
    Protected _Dataset As OSGeo.GDAL.Dataset
    Protected _dtType As OSGeo.GDAL.DataType
    Protected _XSize As Integer
    Protected _YSize As Integer
    Protected _Count As Integer
    Protected _Projection As String
    ''' <summary>
    ''' The bound 5 declares six elements, indices 0 to 5, which is the size GetGeoTransform fills.
    ''' </summary>
    Protected _geot(5) As Double
    Protected _srs_prj As OSGeo.OSR.SpatialReference
    Protected _pixelWidth As Double
    Protected _originX As Double
    Protected _maxX As Double
    Protected _minY As Double
    Protected _originY As Double
    Protected _bands As List(Of RasterBandInfo)
    ''' <summary>
    ''' Holds the .prj text read back from the temporary shapefile. It stays empty when there is no
    ''' projection or the projection matches the NAD 1983 default.
    ''' </summary>
    Protected _worldFile As String = String.Empty

    ''' <summary>
    ''' Creates an empty holder with no dataset and no bands. Sizes, extent values and geotransform
    ''' entries stay at 0.
    ''' </summary>
    Friend Sub New()
        _Dataset = Nothing
        _Count = 0
        _Path = String.Empty
        _Projection = String.Empty
        _bands = New List(Of RasterBandInfo)
    End Sub

    Friend Sub New(ByVal fle As String)
        '   Import the existing raster and get basic information

        OSGeo.GDAL.Gdal.AllRegister()

        ' The raster is opened read-only. The dataset stays open in Dataset, and each
        ' RasterBandInfo in Bands refers to a band of it.
        _Dataset = OSGeo.GDAL.Gdal.Open(fle, OSGeo.GDAL.Access.GA_ReadOnly)
        _Path = fle

        ' The width and height are pixel counts, and RasterCount is the number of bands.
        _XSize = _Dataset.RasterXSize
        _YSize = _Dataset.RasterYSize
        _Count = _Dataset.RasterCount
        ' GetProjectionRef returns the projection as WKT text, which is empty when the raster has
        ' none.
        _Projection = _Dataset.GetProjectionRef

        Dim prjres As Boolean
        Dim hdrcnt As Boolean
        Dim idx As Integer
        ' There are three cases. No projection leaves SpatialReference Nothing and WorldFile
        ' empty. Projection text equal to the stored NAD 1983 default also leaves both that way.
        ' Any other text is parsed and then written out to obtain its .prj form.
        If _Projection = String.Empty Then
            '   Empty projection

            _srs_prj = Nothing

        ElseIf _Projection = Defaults.Projection_NAD_1983 Then
            '   NAD 1983

            _srs_prj = Nothing

        Else
            '   Add projection information

            _srs_prj = New OSGeo.OSR.SpatialReference(_Projection)
            ' MorphFromESRI converts the spatial reference in place from ESRI-style naming to
            ' OGR's form before it is written.
            If _srs_prj IsNot Nothing Then _srs_prj.MorphFromESRI()

            '   Write a temporary shapefile to obtain the projection as .prj text
            Dim shp As New VectorSource
            ' The temporary shapefile path comes from a resource string passed through
            ' FileDialogs.AddStringToFileName.
            Dim pth As String = FileDialogs.AddStringToFileName(EmbeddedResources.GetString(3720), "")
            ' A point layer with no features is enough, because only the .prj that the shapefile
            ' driver writes beside the .shp is read afterwards. ExportToShapefile does not use the
            ' last argument.
            prjres = shp.ExportToShapefile(pth, _srs_prj, OSGeo.OGR.wkbGeometryType.wkbPoint, 0.0)

            ' The layer is synced and disposed before its data source, so the shapefile's files
            ' are closed before the .prj is opened.
            Dim crsync As Integer = shp.Layer.SyncToDisk
            shp.Layer.Dispose()
            shp.DataSource.Dispose()

            '   Read the projection information from the file
            Dim prjtxt As String = String.Empty
            ' The .prj path is the shapefile's folder, a backslash, its base name and ".prj", so
            ' "tmp\scratch.shp" gives "tmp\scratch.prj". When that file is missing, WorldFile is
            ' set to empty.
            Dim fileName As String = Path.GetDirectoryName(pth) & "\" & Path.GetFileNameWithoutExtension(pth) & ".prj"
            If File.Exists(fileName) Then
                Dim fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                Dim sr As New StreamReader(fs)
                _worldFile = sr.ReadToEnd
                sr.Close()
                fs.Close()
            Else
                _worldFile = String.Empty
            End If

            hdrcnt = shp.IsValid

        End If

        '   Get image information
        _Dataset.GetGeoTransform(_geot)
        ' GetGeoTransform fills the entries in GDAL's order. Index 0 is origin X, 1 is pixel
        ' width, 2 is row rotation, 3 is origin Y, 4 is column rotation and 5 is pixel height,
        ' which is negative for north-up images.
        _pixelWidth = _geot(1)
        _originX = _geot(0)
        _originY = _geot(3)
        ' MaxX uses the pixel width and MinY the pixel height (index 5); rotation is ignored.
        ' Origin (1000, 5000), 200 by 100 cells of 2.5 gives MaxX 1500 and MinY 4750.
        _maxX = _originX + _XSize * _pixelWidth
        ' Math.Abs puts MinY below OriginY whether the pixel height is stored as negative or
        ' positive.
        _minY = _originY - _YSize * Math.Abs(_geot(5))

        '   Get the bands
        _bands = New List(Of RasterBandInfo)
        ' GDAL numbers bands from 1, so list position idx holds band idx + 1.
        For idx = 0 To _Count - 1
            _bands.Add(New RasterBandInfo(_Dataset.GetRasterBand(idx + 1)))
        Next
        ' The raster's DataType is taken from the first band only. A raster with several bands of
        ' mixed types reports band 1's type, and a raster with no bands raises an out-of-range
        ' exception here.
        _dtType = _bands(0).DataType

    End Sub

    Public Property Dataset() As OSGeo.GDAL.Dataset
        Get
            Return _Dataset
        End Get
        Set(ByVal value As OSGeo.GDAL.Dataset)
            _Dataset = value
        End Set
    End Property

    Public Property DataType() As OSGeo.GDAL.DataType
        Get
            Return _dtType
        End Get
        Set(ByVal value As OSGeo.GDAL.DataType)
            _dtType = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _XSize
        End Get
        Set(ByVal value As Integer)
            _XSize = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _YSize
        End Get
        Set(ByVal value As Integer)
            _YSize = value
        End Set
    End Property

    Public Property BandCount() As Integer
        Get
            Return _Count
        End Get
        Set(ByVal value As Integer)
            _Count = value
        End Set
    End Property

    Public Property ProjectionRef() As String
        Get
            Return _Projection
        End Get
        Set(ByVal value As String)
            _Projection = value
        End Set
    End Property

    Public Property SpatialReference() As OSGeo.OSR.SpatialReference
        Get
            Return _srs_prj
        End Get
        Set(ByVal value As OSGeo.OSR.SpatialReference)
            _srs_prj = value
        End Set
    End Property

    Public Property PixelWidth() As Double
        Get
            Return _pixelWidth
        End Get
        Set(ByVal value As Double)
            _pixelWidth = value
        End Set
    End Property

    Public Property OriginX() As Double
        Get
            Return _originX
        End Get
        Set(ByVal value As Double)
            _originX = value
        End Set
    End Property

    Public Property MaxX() As Double
        Get
            Return _maxX
        End Get
        Set(ByVal value As Double)
            _maxX = value
        End Set
    End Property

    Public Property MinY() As Double
        Get
            Return _minY
        End Get
        Set(ByVal value As Double)
            _minY = value
        End Set
    End Property

    Public Property OriginY() As Double
        Get
            Return _originY
        End Get
        Set(ByVal value As Double)
            _originY = value
        End Set
    End Property

    Public Property Bands() As List(Of RasterBandInfo)
        Get
            Return _bands
        End Get
        Set(ByVal value As List(Of RasterBandInfo))
            _bands = value
        End Set
    End Property

    Public Property WorldFile() As String
        Get
            Return _worldFile
        End Get
        Set(ByVal value As String)
            _worldFile = value
        End Set
    End Property

End Class

Friend Class EdgeGroup
    '   Holds a value, its start and end, and a sorted set of points

    Protected _value As Double
    Protected _start As Double
    Protected _end As Double
    ''' <summary>
    ''' A group is open until IsClosed is set to True.
    ''' </summary>
    Protected _isClosed As Boolean = False
    Protected _events As SortedSet(Of Point3)

    ''' <summary>
    ''' Start and End begin as NaN, meaning not yet set. Points are kept in the order Point3Comparer
    ''' defines.
    ''' </summary>
    Friend Sub New(ByVal value As Double)
        _value = value
        _start = Double.NaN
        _end = Double.NaN
        _events = New SortedSet(Of Point3)(New Point3Comparer)
    End Sub

    Friend Property Value() As Double
        Get
            Return _value
        End Get
        Set(ByVal value As Double)
            _value = value
        End Set
    End Property

    Friend Property Start() As Double
        Get
            Return _start
        End Get
        Set(ByVal value As Double)
            _start = value
        End Set
    End Property

    Friend Property [End]() As Double
        Get
            Return _end
        End Get
        Set(ByVal value As Double)
            ' Setting End also writes the new value into the Z of every stored point whose Z is
            ' still NaN. Points that already have a Z keep it, so a later End does not overwrite
            ' earlier fills. With one point at Z = NaN and one at Z = 4, setting End to 7 gives Z
            ' values of 7 and 4.
            _end = value
            '   Fill points that have no Z yet
            If _events.Count > 0 Then
                ' Changing Z while iterating is allowed because the set itself is not modified.
                ' Point3Comparer reads only X and Y, so the stored order stays valid.
                For Each pt As Point3 In _events
                    If Double.IsNaN(pt.Z) Then
                        pt.Z = _end
                    End If
                Next
            End If
        End Set
    End Property

    Friend Property IsClosed() As Boolean
        Get
            Return _isClosed
        End Get
        Set(ByVal value As Boolean)
            _isClosed = value
        End Set
    End Property

    Friend Property Events() As SortedSet(Of Point3)
        Get
            Return _events
        End Get
        Set(ByVal value As SortedSet(Of Point3))
            _events = value
        End Set
    End Property

End Class

Friend Class ParameterSet
    '   Holds a set of numeric parameters

    Protected _scale As Double
    Protected _id As Integer
    Protected _alpha As Double
    Protected _beta As Double
    Protected _gamma As Double
    Protected _delta As Double
    Protected _epsilon As Double
    Protected _zeta As Double
    Protected _eta As Double
    Protected _theta As Double
    Protected _kappa As Double
    Protected _lambda As Double
    Protected _mu As Double
    Protected _level As Integer
    Protected _flags As Integer
    Protected _mode As Integer

    ''' <summary>
    ''' Scale defaults to 1.0 here, and every other field stays 0.
    ''' </summary>
    Public Sub New()
        _scale = 1.0
    End Sub

    Public Sub New(ByVal scale As Double)
        _scale = scale
    End Sub

    ''' <summary>
    ''' This constructor leaves Scale at 0 rather than 1.0, and also leaves Beta, Gamma, Epsilon,
    ''' Zeta, Level, Flags and Mode at 0.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal alpha As Double, ByVal delta As Double, ByVal eta As Double, ByVal theta As Double, ByVal kappa As Double, ByVal lambda As Double, ByVal mu As Double)
        _id = id
        _alpha = alpha
        _delta = delta
        _eta = eta
        _theta = theta
        _kappa = kappa
        _lambda = lambda
        _mu = mu
    End Sub

    Friend Property Scale() As Double
        Get
            Return _scale
        End Get
        Set(ByVal value As Double)
            _scale = value
        End Set
    End Property

    Friend Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    Friend Property Alpha() As Double
        Get
            Return _alpha
        End Get
        Set(ByVal value As Double)
            _alpha = value
        End Set
    End Property

    Friend Property Beta() As Double
        Get
            Return _beta
        End Get
        Set(ByVal value As Double)
            _beta = value
        End Set
    End Property

    Friend Property Gamma() As Double
        Get
            Return _gamma
        End Get
        Set(ByVal value As Double)
            _gamma = value
        End Set
    End Property

    Friend Property Delta() As Double
        Get
            Return _delta
        End Get
        Set(ByVal value As Double)
            _delta = value
        End Set
    End Property

    Friend Property Epsilon() As Double
        Get
            Return _epsilon
        End Get
        Set(ByVal value As Double)
            _epsilon = value
        End Set
    End Property

    Friend Property Zeta() As Double
        Get
            Return _zeta
        End Get
        Set(ByVal value As Double)
            _zeta = value
        End Set
    End Property

    Friend Property Eta() As Double
        Get
            Return _eta
        End Get
        Set(ByVal value As Double)
            _eta = value
        End Set
    End Property

    Friend Property Theta() As Double
        Get
            Return _theta
        End Get
        Set(ByVal value As Double)
            _theta = value
        End Set
    End Property

    Friend Property Kappa() As Double
        Get
            Return _kappa
        End Get
        Set(ByVal value As Double)
            _kappa = value
        End Set
    End Property

    Friend Property Lambda() As Double
        Get
            Return _lambda
        End Get
        Set(ByVal value As Double)
            _lambda = value
        End Set
    End Property

    Friend Property Mu() As Double
        Get
            Return _mu
        End Get
        Set(ByVal value As Double)
            _mu = value
        End Set
    End Property

    Friend Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    Friend Property Flags() As Integer
        Get
            Return _flags
        End Get
        Set(ByVal value As Integer)
            _flags = value
        End Set
    End Property

    Friend Property Mode() As Integer
        Get
            Return _mode
        End Get
        Set(ByVal value As Integer)
            _mode = value
        End Set
    End Property

End Class

Friend Class Vertex
    '   A point with a short code

    Protected _x As Double
    Protected _y As Double
    Protected _code As Short

    Friend Sub New(ByVal x As Double, ByVal y As Double, ByVal code As Short)
        _x = x
        _y = y
        _code = code
    End Sub

    Friend Property X() As Double
        Get
            Return _x
        End Get
        Set(ByVal value As Double)
            _x = value
        End Set
    End Property

    Friend Property Y() As Double
        Get
            Return _y
        End Get
        Set(ByVal value As Double)
            _y = value
        End Set
    End Property

    Friend Property Code() As Short
        Get
            Return _code
        End Get
        Set(ByVal value As Short)
            _code = value
        End Set
    End Property

End Class

Friend Class Point3
    '   A point with X, Y and Z

    Protected _x As Double
    Protected _y As Double
    Protected _z As Double

    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        _x = x
        _y = y
        _z = z
    End Sub

    Public Property X() As Double
        Get
            Return _x
        End Get
        Set(ByVal value As Double)
            _x = value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return _y
        End Get
        Set(ByVal value As Double)
            _y = value
        End Set
    End Property

    Public Property Z() As Double
        Get
            Return _z
        End Get
        Set(ByVal value As Double)
            _z = value
        End Set
    End Property

End Class

Friend Class Point3Comparer
    Implements IComparer(Of Point3)

    Public Function Compare(ByVal e1 As Point3, ByVal e2 As Point3) As Integer Implements IComparer(Of Point3).Compare
        Try
            ' Points whose X equals Y sort before all others. Two such points are ordered by X,
            ' and equal X gives 1, never 0. For example, (2,2) sorts before (1,5), and (1,1) sorts
            ' before (3,3).
            If e1.X = e1.Y Then
                If e2.X = e2.Y Then
                    If e1.X < e2.X Then Return -1
                    Return 1
                End If
                Return -1
            End If
            ' Once one side has X equal to Y, that side goes first. The remaining points sort by
            ' X, then by Y, both ascending.
            If e2.X = e2.Y Then Return 1
            If e1.X < e2.X Then Return -1
            If e1.X > e2.X Then Return 1
            If e1.Y < e2.Y Then Return -1
            If e1.Y > e2.Y Then Return 1
            ' Identical X and Y return -1 instead of 0. No pair ever compares as equal, so a
            ' SortedSet using this comparer adds every point, including repeats.
            Return -1
        Catch ex As Exception
            ' Any exception, such as one from a Nothing argument, is treated as "less than".
            Return -1
        End Try
    End Function

End Class

Friend Class Cell
    '   A row and column pair

    Protected _row As Integer
    Protected _column As Integer

    Friend Sub New(ByVal row As Integer, ByVal column As Integer)
        _row = row
        _column = column
    End Sub

    Friend Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property

    Friend Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            _column = value
        End Set
    End Property

End Class

Friend Class CellRecord

    Protected _index As Integer
    Protected _count As Integer
    Protected _scale As Single
    Protected _offset As Single
    Protected _flags As Integer

    ''' <summary>
    ''' Stores all five values as given, with no range checks on count, scale or offset.
    ''' </summary>
    Friend Sub New(ByVal index As Integer, ByVal count As Integer, ByVal scale As Single, ByVal offset As Single, ByVal flags As Integer)
        _index = index
        _count = count
        _scale = scale
        _offset = offset
        _flags = flags
    End Sub

    Friend Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Friend Property Count() As Integer
        Get
            Return _count
        End Get
        Set(ByVal value As Integer)
            _count = value
        End Set
    End Property

    Friend Property Scale() As Single
        Get
            Return _scale
        End Get
        Set(ByVal value As Single)
            _scale = value
        End Set
    End Property

    Friend Property Offset() As Single
        Get
            Return _offset
        End Get
        Set(ByVal value As Single)
            _offset = value
        End Set
    End Property

    Friend Property Flags() As Integer
        Get
            Return _flags
        End Get
        Set(ByVal value As Integer)
            _flags = value
        End Set
    End Property

End Class

Friend Class CellValue

    Protected _x As Integer
    Protected _y As Integer
    Protected _v As Single

    ''' <summary>
    ''' x becomes Row and Y becomes Column.
    ''' </summary>
    Friend Sub New(ByVal x As Integer, ByVal Y As Integer, ByVal value As Single)
        _x = x
        _y = Y
        _v = value
    End Sub

    Friend Property Row() As Integer
        Get
            Return _x
        End Get
        Set(ByVal value As Integer)
            _x = value
        End Set
    End Property

    Friend Property Column() As Integer
        Get
            Return _y
        End Get
        Set(ByVal value As Integer)
            _y = value
        End Set
    End Property

    Friend Property Value() As Single
        Get
            Return _v
        End Get
        Set(ByVal value As Single)
            _v = value
        End Set
    End Property

End Class

Friend Class CellSample

    Protected _row As Integer
    Protected _column As Integer
    Protected _weight As Single
    Protected _bias As Single

    ''' <summary>
    ''' Bias defaults to 0 when it is not given.
    ''' </summary>
    Friend Sub New(ByVal row As Integer, ByVal column As Integer, ByVal weight As Single)
        _row = row
        _column = column
        _weight = weight
        _bias = 0.0F
    End Sub

    Friend Sub New(ByVal row As Integer, ByVal column As Integer, ByVal weight As Single, ByVal bias As Single)
        _row = row
        _column = column
        _weight = weight
        _bias = bias
    End Sub

    Friend Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property

    Friend Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            _column = value
        End Set
    End Property

    Friend Property Weight() As Single
        Get
            Return _weight
        End Get
        Set(ByVal value As Single)
            _weight = value
        End Set
    End Property

    Friend Property Bias() As Single
        Get
            Return _bias
        End Get
        Set(ByVal value As Single)
            _bias = value
        End Set
    End Property

End Class

Friend Class Link
    '   A half edge and a distance

    Protected _edge As HalfEdge
    Protected _distance As Double

    ''' <summary>
    ''' Distance stays 0 until it is assigned.
    ''' </summary>
    Friend Sub New(ByVal edge As HalfEdge)
        _edge = edge
    End Sub

    Friend Property Link2() As HalfEdge
        Get
            Return _edge
        End Get
        Set(ByVal value As HalfEdge)
            _edge = value
        End Set
    End Property

    Friend Property Distance() As Double
        Get
            Return _distance
        End Get
        Set(ByVal value As Double)
            _distance = value
        End Set
    End Property

End Class

End Namespace
