' Holds the shared state of a triangulation: vertex, triangle and index lists, coordinate bounds,
' grid and scale settings, counters, and projection and text metadata. Nearly every member is a
' plain property over a protected field, so callers and subclasses read and write the same
' storage. The one setter with logic is DistanceTolerance, which ties the tolerance to the current
' bounds, so the bounds should be filled before it is set. The constructor supplies empty lists,
' default codes and the FloatMax limit.
Imports System.Collections.Generic

Namespace AppCore

Friend Class TriangulationModel

    Protected MaxDepth As Integer = 11
    Protected Tolerance As Double = 0.00001
    ''' <summary>
    ''' Field initializers run in declaration order, so this starts as 1E-10 from the Tolerance
    ''' above; DistanceTolerance recomputes it on every set.
    ''' </summary>
    Protected SquaredTolerance As Double = Tolerance * Tolerance
    Protected Pi As Double = 4 * Math.Atan(1)          '* Definition of PI
    Protected NoDataValue As Integer = -2000000000
    Protected IsStrict As Boolean = True
    ''' <summary>
    ''' Exposed read-only through IdLimit, and nothing here changes it after initialization.
    ''' </summary>
    Protected IdCapacity As Long = 1000000L

    Private Const DigitCount As Integer = 13

    ''' <summary>
    ''' Lists start empty rather than Nothing so items can be added at once, while Description,
    ''' WellKnownText and Projection are left as Nothing.
    ''' </summary>
    Friend Sub New()
        VertexList = New List(Of Vertex2)
        TriangleList = New List(Of Triangle)
        IndexList = New List(Of Integer)
        TargetCode = 9994
        DefaultCode = 70001
        NoteText = String.Empty

        ' BitConverter reads bytes in the machine's byte order, so reversing the array decides
        ' which byte becomes most significant in FloatMax.
        Dim bytes As Byte() = New Byte(3) {}
        bytes(0) = 127
        bytes(1) = 127
        bytes(2) = 255
        bytes(3) = 255
        System.Array.Reverse(bytes)
        FloatMax = BitConverter.ToSingle(bytes, 0)
    End Sub

    Public ReadOnly Property IdLimit As Long
        Get
            Return Me.IdCapacity
        End Get
    End Property

    Friend Property Rows As Integer
        Get
            Return RowCount
        End Get
        Set(value As Integer)
            RowCount = value
        End Set
    End Property

    Friend Property Columns As Integer
        Get
            Return ColumnCount
        End Get
        Set(value As Integer)
            ColumnCount = value
        End Set
    End Property

    ''' <summary>
    ''' Only RowCount, ColumnCount, GridSpan and TileCount have property wrappers; CellSize,
    ''' IterationLimit and RetryCount are reachable only from this class or subclasses.
    ''' </summary>
    Protected RowCount As Integer
    Protected ColumnCount As Integer
    Protected CellSize As Integer
    Protected GridSpan As Integer
    Protected TileCount As Integer
    Protected IterationLimit As Integer
    Protected RetryCount As Integer

    Friend Property Spacing As Integer
        Get
            Return GridSpan
        End Get
        Set(value As Integer)
            GridSpan = value
        End Set
    End Property

    Friend Property Tiles As Integer
        Get
            Return TileCount
        End Get
        Set(value As Integer)
            TileCount = value
        End Set
    End Property

    Protected ScaleX As Single
    Protected ScaleY As Single
    ''' <summary>
    ''' The setter stores the given list reference rather than a copy, so caller and model then
    ''' share one list.
    ''' </summary>
    Friend Property Indices As List(Of Integer)
        Get
            Return Me.IndexList
        End Get
        Set(value As List(Of Integer))
            Me.IndexList = value
        End Set
    End Property

    ''' <summary>
    ''' DistanceTolerance reads all four bounds when it is set, so they must hold the data extent
    ''' first for its lower limit to match the data.
    ''' </summary>
    Protected MinX As Double
    Protected MaxX As Double
    Protected MinY As Double
    Protected MaxY As Double
    Protected FloatMax As Single
    Protected DefaultCode As Integer
    Protected VertexList As List(Of Vertex2)
    Protected TriangleList As List(Of Triangle)
    Protected IndexList As List(Of Integer)

    Friend Property HorizontalScale As Single
        Get
            Return ScaleX
        End Get
        Set(value As Single)
            ScaleX = value
        End Set
    End Property

    Protected OriginVertex As Vertex2
    Protected OriginTriangle As Triangle

    Friend Property VerticalScale As Single
        Get
            Return ScaleY
        End Get
        Set(value As Single)
            ScaleY = value
        End Set
    End Property

    Friend Property XMinimum As Double
        Get
            Return MinX
        End Get
        Set(value As Double)
            MinX = value
        End Set
    End Property

    Friend Property XMaximum As Double
        Get
            Return MaxX
        End Get
        Set(value As Double)
            MaxX = value
        End Set
    End Property

    Friend Property YMinimum As Double
        Get
            Return MinY
        End Get
        Set(value As Double)
            MinY = value
        End Set
    End Property

    Friend Property YMaximum As Double
        Get
            Return MaxY
        End Get
        Set(value As Double)
            MaxY = value
        End Set
    End Property

    ''' <summary>
    ''' No initializers here, so every counter starts at zero.
    ''' </summary>
    Protected TargetCode As Integer
    Protected ProcessedCount As Integer
    Protected SkippedCount As Integer
    Protected InsertedCount As Integer
    Protected RemovedCount As Integer
    Protected FlipCount As Integer
    Protected SplitCount As Integer
    Protected CollapseCount As Integer
    Protected StepIndex As Integer
    Protected PassCount As Integer
    Protected NodeCount As Integer
    Protected FaceCount As Integer
    Protected EdgeCount As Integer
    Protected VertexCount As Integer
    Protected HullCount As Integer

    ''' <summary>
    ''' Read-only; the value is fixed once by the constructor.
    ''' </summary>
    Friend ReadOnly Property FloatMaximum As Single
        Get
            Return FloatMax
        End Get
    End Property

    Friend Property Code As Integer
        Get
            Return Me.DefaultCode
        End Get
        Set(value As Integer)
            DefaultCode = value
        End Set
    End Property

    ''' <summary>
    ''' As with Indices, setting this swaps in the caller's list object itself.
    ''' </summary>
    Friend Property Vertices As List(Of Vertex2)
        Get
            Return VertexList
        End Get
        Set(value As List(Of Vertex2))
            VertexList = value
        End Set
    End Property

    Friend Property Triangles As List(Of Triangle)
        Get
            Return TriangleList
        End Get
        Set(value As List(Of Triangle))
            TriangleList = value
        End Set
    End Property

    Protected AuxiliaryValue As Double
    ''' <summary>
    ''' Setting clamps the value to at least 1E-13 times the largest absolute bound coordinate and
    ''' recomputes SquaredTolerance. Example: if MaxY = 4000000 is the largest magnitude, the floor
    ''' is 4E-7, so a request of 1E-9 becomes 4E-7 with SquaredTolerance 1.6E-13. With all bounds
    ''' zero the floor is zero, so any positive value is kept, while zero or a negative value leaves
    ''' a tolerance of zero.
    ''' </summary>
    Friend Property DistanceTolerance As Double
        Get
            Return Tolerance
        End Get
        Set(value As Double)
            Dim xExtent As Double = System.Math.Max(System.Math.Abs(MaxX), System.Math.Abs(MinX))
            Dim yExtent As Double = System.Math.Max(System.Math.Abs(MaxY), System.Math.Abs(MinY))

            Dim extent As Double = System.Math.Max(xExtent, yExtent)
            Dim minTolerance As Double = extent * 0.0000000000001
            If value > minTolerance Then
                Tolerance = value
                SquaredTolerance = Tolerance * Tolerance
            Else
                Tolerance = minTolerance
                SquaredTolerance = Tolerance * Tolerance
            End If
        End Set
    End Property

    Friend Property Description As String
        Get
            Return DescriptionText
        End Get
        Set(value As String)
            DescriptionText = value
        End Set
    End Property

    Protected DescriptionText As String
    ''' <summary>
    ''' Kept separately from WellKnownText; setting one does not update the other.
    ''' </summary>
    Public Property Projection As OSGeo.OSR.SpatialReference
        Get
            Return ProjectionRef
        End Get
        Set(value As OSGeo.OSR.SpatialReference)
            ProjectionRef = value
        End Set
    End Property

    Protected ProjectionRef As OSGeo.OSR.SpatialReference
    Friend Property WellKnownText As String
        Get
            Return WktText
        End Get
        Set(value As String)
            WktText = value
        End Set
    End Property

    Friend Property Notes As String
        Get
            Return NoteText
        End Get
        Set(value As String)
            NoteText = value
        End Set
    End Property

    Protected WktText As String
    ''' <summary>
    ''' Starts as String.Empty from the constructor, unlike DescriptionText and WktText.
    ''' </summary>
    Protected NoteText As String

End Class

End Namespace
