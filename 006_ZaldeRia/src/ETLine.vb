''' <summary>
''' Defines a segment by two ETPoint ends, P1 and P2, with no ordering or distinctness enforced.
''' </summary>
Friend Class ETLine
    Protected _P1 As ETPoint
    Protected _P2 As ETPoint

    Public Sub New()
    End Sub

    Public Sub New(ByVal p1 As ETPoint, ByVal p2 As ETPoint)
        ' Both ends are held by reference, so moving a shared ETPoint moves this line too.
        _P1 = p1
        _P2 = p2
    End Sub

    Public Property P1() As ETPoint
        Get
            Return _P1
        End Get
        Set(ByVal value As ETPoint)
            _P1 = value
        End Set
    End Property

    Public Property P2() As ETPoint
        Get
            Return _P2
        End Get
        Set(ByVal value As ETPoint)
            _P2 = value
        End Set
    End Property
End Class
