' Holds a named point with a double position value beside it; the parameterless constructor leaves
' name and point Nothing and pos at zero.
Imports ESRI.ArcGIS.Geometry


Friend Class ButPoint
    Protected _name As String
    Protected _point As IPoint
    Protected _pos As Double

    Public Sub New()
    End Sub


    Public Sub New(ByVal name As String, ByVal point As IPoint, ByVal pos As Double)
        _name = name
        ' Keeps the caller's IPoint reference, so later edits to that point show through this
        ' object.
        _point = point
        _pos = pos
    End Sub

    Public Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property point() As IPoint
        Get
            Return _point
        End Get
        Set(ByVal value As IPoint)
            _point = value
        End Set
    End Property

    Public Property pos() As Double
        Get
            Return _pos
        End Get
        Set(ByVal value As Double)
            _pos = value
        End Set
    End Property
End Class
