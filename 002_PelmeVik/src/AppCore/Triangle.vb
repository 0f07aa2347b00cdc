' Represents one mesh face by a single entry HalfEdge plus a serial number; the face's other edges
' are reached by following Next from that entry.
Namespace AppCore

Friend Class Triangle

    Friend Sub New()

        Me.FirstEdge = Nothing
        Me.Serial = 0
    End Sub

    ''' <summary>
    ''' Once an entry edge is set, prints its Id and the Ids of the next two edges, each minus one,
    ''' so the Next chain must hold at least three linked edges.
    ''' </summary>
    Public Overrides Function ToString() As String

        If Me.FirstEdge Is Nothing Then
            Return String.Format(EmbeddedResources.hr(11285))
        Else
            Return _
            String.Format(EmbeddedResources.hr(11302), Me.FirstEdge.Id - 1,
                          Me.FirstEdge.[Next].Id - 1, Me.FirstEdge.[Next].[Next].Id - 1)
        End If

    End Function

    Friend Property Number As Integer
        Get
            Return Me.Serial
        End Get
        Set(value As Integer)
            Me.Serial = value
        End Set
    End Property

    Friend Property Edge As HalfEdge
        Get
            Return Me.FirstEdge
        End Get
        Set(value As HalfEdge)
            Me.FirstEdge = value
        End Set
    End Property

    Protected FirstEdge As HalfEdge

    Protected Serial As Integer


End Class

End Namespace
