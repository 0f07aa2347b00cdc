''' <summary>
''' Stores one vertex with X, Y, Z coordinates, a double Pos, an integer Typ and a separate XY
''' string. All six values are kept independently: XY is not rebuilt from X and Y, so setting X or Y
''' leaves XY as it was.
''' </summary>
Friend Class etVertex
    Protected _X As Double
    Protected _Y As Double
    Protected _Z As Double
    Protected _Pos As Double
    Protected _Typ As Integer
    Protected _XY As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Takes arguments in the order x, y, Z, Pos, Typ, XY but assigns Typ before Pos; the order has
    ''' no effect since each field is set once.
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal Z As Double, ByVal Pos As Double, ByVal Typ As Integer, ByVal XY As String)
        _X = x
        _Y = y
        _Z = Z
        _Typ = Typ
        _Pos = Pos
        _XY = XY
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

    Public Property Z() As Double
        Get
            Return _Z
        End Get
        Set(ByVal value As Double)
            _Z = value
        End Set
    End Property

    Public Property Pos() As Double
        Get
            Return _Pos
        End Get
        Set(ByVal value As Double)
            _Pos = value
        End Set
    End Property

    Public Property Typ() As Integer
        Get
            Return _Typ
        End Get
        Set(ByVal value As Integer)
            _Typ = value
        End Set
    End Property

    Public Property XY() As String
        Get
            Return _XY
        End Get
        Set(ByVal value As String)
            _XY = value
        End Set
    End Property
End Class
