''' <summary>
''' A mutable two-dimensional point with X and Y doubles; the parameterless constructor gives (0,
''' 0).
''' </summary>
Friend Class ETPoint
    Protected _X As Double
    Protected _Y As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' As a class, one instance shared by several holders reflects a change to X or Y in all of
    ''' them.
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double)
        _X = x
        _Y = y
    End Sub

    Public Property X() As Double
        Get
            Return _X
        End Get
        Set(ByVal value As Double)
            _X = value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return _Y
        End Get
        Set(ByVal value As Double)
            _Y = value
        End Set
    End Property

End Class
