' Represents one edge record of a triangle mesh, holding an integer Id, a Next link to the
' following edge of its face, a Twin link to another HalfEdge, the owning Triangle, and Status and
' Mark integers. Triangle and Vertex2 each keep a single HalfEdge, and the rest of a face or
' neighbourhood is reached by walking Next and Twin from it.
Namespace AppCore

Friend Class HalfEdge

    ''' <summary>
    ''' Only edgeIndex is kept, as the Id; links start as Nothing, so Next, Twin and Face must be
    ''' wired after construction.
    ''' </summary>
    Friend Sub New(ByVal ownerId As Integer, ByVal edgeIndex As Integer)

        Me.Index = edgeIndex
        Me.NextEdge = Nothing
        Me.TwinEdge = Nothing
        Me.OwnerFace = Nothing
        Me.MarkValue = 0
    End Sub

    ''' <summary>
    ''' With a Twin, prints the Twin's Id and this Id; without one, prints the Id of the edge two
    ''' Next steps ahead when Next and its Next both exist, otherwise just this Id. Every Id is
    ''' shown minus one, so an Id of 5 prints as 4.
    ''' </summary>
    Public Overrides Function ToString() As String

        If Me.TwinEdge Is Nothing Then

            If Me.NextEdge Is Nothing Then
                Return String.Format(EmbeddedResources.hr(6924), Me.Index - 1)
            Else

                If Me.NextEdge.[Next] Is Nothing Then
                    Return String.Format(EmbeddedResources.hr(6924), Me.Index - 1)
                Else
                    Return String.Format(EmbeddedResources.hr(6947), Me.NextEdge.NextEdge.Id - 1, Me.Index - 1)

                End If
            End If
        Else
            Return String.Format(EmbeddedResources.hr(6947), Me.TwinEdge.Id - 1, Me.Index - 1)
        End If
    End Function

    Friend Property Id As Integer
        Get
            Return Me.Index
        End Get
        Set(value As Integer)
            Me.Index = value
        End Set
    End Property

    Friend Property [Next] As HalfEdge
        Get
            Return Me.NextEdge
        End Get
        Set(value As HalfEdge)
            Me.NextEdge = value
        End Set
    End Property

    Friend Property Twin As HalfEdge
        Get
            Return Me.TwinEdge
        End Get
        Set(value As HalfEdge)
            Me.TwinEdge = value
        End Set
    End Property

    Friend Property Face As Triangle
        Get
            Return Me.OwnerFace
        End Get
        Set(value As Triangle)
            Me.OwnerFace = value
        End Set
    End Property

    Friend Property Status As Integer
        Get
            Return Me.StatusCode
        End Get
        Set(value As Integer)
            Me.StatusCode = value
        End Set
    End Property

    Friend Property Mark As Integer
        Get
            Return Me.MarkValue
        End Get
        Set(value As Integer)
            Me.MarkValue = value
        End Set
    End Property

    Protected Index As Integer

    Protected NextEdge As HalfEdge
    Protected TwinEdge As HalfEdge
    Protected OwnerFace As Triangle
    ''' <summary>
    ''' Not set by the constructor, so it holds the Integer default of zero until Status is
    ''' assigned.
    ''' </summary>
    Protected StatusCode As Integer

    Protected MarkValue As Integer
End Class

End Namespace
