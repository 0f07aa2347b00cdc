''' <summary>
''' Records, for one node, a polyline identifier string, a short node type code and an angle, all
''' stored as given through the constructor or properties.
''' </summary>
Friend Class ETPlAtNode
    Protected _plID As String
    Protected _nodeType As Short
    Protected _ang As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parameter order is identifier, type code, angle; the parameterless constructor leaves the
    ''' identifier Nothing and both numbers at zero.
    ''' </summary>
    Public Sub New(ByVal plID As String, ByVal nodeType As Short, ByVal ang As Double)
        _plID = plID
        _nodeType = nodeType
        _ang = ang
    End Sub

    Public Property plID() As String
        Get
            Return _plID
        End Get
        Set(ByVal value As String)
            _plID = value
        End Set
    End Property

    Public Property nodeType() As Short
        Get
            Return _nodeType
        End Get
        Set(ByVal value As Short)
            _nodeType = value
        End Set
    End Property

    Public Property ang() As Double
        Get
            Return _ang
        End Get
        Set(ByVal value As Double)
            _ang = value
        End Set
    End Property
End Class
