' Pairs an IPolyline with two string labels for its from and to nodes, kept side by side without
' checking that the labels match the line's end points.
Imports ESRI.ArcGIS.Geometry


Friend Class ETGrPl
    Protected _pl As IPolyline
    Protected _fromNode As String
    Protected _toNode As String

    Public Sub New()
    End Sub


    Public Sub New(ByVal pl As IPolyline, ByVal fromNode As String, ByVal toNode As String)
        ' Stores the polyline reference itself, not a copy.
        _pl = pl
        _fromNode = fromNode
        _toNode = toNode
    End Sub

    Public Property pl() As IPolyline
        Get
            Return _pl
        End Get
        Set(ByVal value As IPolyline)
            _pl = value
        End Set
    End Property

    Public Property fromNode() As String
        Get
            Return _fromNode
        End Get
        Set(ByVal value As String)
            _fromNode = value
        End Set
    End Property

    Public Property toNode() As String
        Get
            Return _toNode
        End Get
        Set(ByVal value As String)
            _toNode = value
        End Set
    End Property
End Class
