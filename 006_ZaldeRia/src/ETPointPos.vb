''' <summary>
''' Carries an X, Y location together with two doubles, Pos1 and Pos2, stored as given with no
''' relation enforced among the four.
''' </summary>
Friend Class ETPointPos
    Protected _X As Double
    Protected _Y As Double
    Protected _Pos1 As Double
    Protected _Pos2 As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Arguments run x, y, Pos1, Pos2, so a point at (10, 20) with values 3.5 and 7.0 gets X=10,
    ''' Y=20, Pos1=3.5, Pos2=7.0; the parameterless constructor leaves all four at zero.
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal Pos1 As Double, ByVal Pos2 As Double)
        _X = x
        _Y = y
        _Pos1 = Pos1
        _Pos2 = Pos2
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

    Public Property Pos1() As Double
        Get
            Return _Pos1
        End Get
        Set(ByVal value As Double)
            _Pos1 = value
        End Set
    End Property

    Public Property Pos2() As Double
        Get
            Return _Pos2
        End Get
        Set(ByVal value As Double)
            _Pos2 = value
        End Set
    End Property

End Class
