' Stores a mesh point with double-precision X and Y, single-precision Z and Measure values, an
' integer index, and one incident HalfEdge through which the mesh around the point is reached. The
' constructor sets the coordinates and a zero index and leaves Edge as Nothing until the mesh
' links it.
Namespace AppCore

Friend Class Vertex2

    Friend Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Single, ByVal m As Single)

        Me.XCoord = x
        Me.YCoord = y
        Me.ZCoord = z
        Me.MCoord = m
        Me.VertexIndex = 0
    End Sub

    ''' <summary>
    ''' Without an incident edge only the index is printed; otherwise the Twin's Id and the edge's
    ''' own Id, each minus one, are added, so a linked edge is expected to have its Twin already
    ''' set.
    ''' </summary>
    Public Overrides Function ToString() As String

        If Me.IncidentEdge Is Nothing Then
            Return String.Format(EmbeddedResources.hr(11333), Me.VertexIndex)
        Else
            Return _
            String.Format(EmbeddedResources.hr(11364), Me.VertexIndex, Me.IncidentEdge.Twin.Id - 1,
                          Me.IncidentEdge.Id - 1)
        End If

    End Function

    Protected XCoord As Double

    Protected YCoord As Double

    Friend Property X As Double
        Get
            Return Me.XCoord
        End Get
        Set(value As Double)
            Me.XCoord = value
        End Set
    End Property

    Friend Property Y As Double
        Get
            Return Me.YCoord
        End Get
        Set(value As Double)
            Me.YCoord = value
        End Set
    End Property

    Friend Property Z As Single
        Get
            Return Me.ZCoord
        End Get
        Set(value As Single)
            Me.ZCoord = value
        End Set
    End Property

    Friend Property Measure As Single
        Get
            Return Me.MCoord
        End Get
        Set(value As Single)
            Me.MCoord = value
        End Set
    End Property

    Protected ZCoord As Single

    Protected MCoord As Single

    Friend Property Edge As HalfEdge
        Get
            Return Me.IncidentEdge
        End Get
        Set(value As HalfEdge)
            Me.IncidentEdge = value
        End Set
    End Property

    Protected IncidentEdge As HalfEdge

    Friend Property Index As Integer
        Get
            Return Me.VertexIndex
        End Get
        Set(value As Integer)
            Me.VertexIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at zero from the constructor and changes only through Index.
    ''' </summary>
    Protected VertexIndex As Integer


End Class

End Namespace
