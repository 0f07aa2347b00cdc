''' <summary>
''' Stores the parameters of a circular arc: start and end angles, start, end and centre coordinates
''' as separate X and Y doubles, and a radius. Each value is written by the nine-argument
''' constructor or a property setter and read back unchanged, and nothing here derives one value
''' from another or checks that they agree. A caller that changes arcRadius, for instance, must
''' update the start and end coordinates itself if the arc is to stay consistent.
''' </summary>
Friend Class ETFillet
    Protected _arcStartAngle As Double
    Protected _arcEndAngle As Double
    Protected _arcStartX As Double
    Protected _arcStartY As Double
    Protected _arcEndX As Double
    Protected _arcEndY As Double
    Protected _arcCenterX As Double
    Protected _arcCenterY As Double
    Protected _arcRadius As Double


    ''' <summary>
    ''' All nine fields stay at zero until set.
    ''' </summary>
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Arguments map one to one onto fields in the order angles, start point, end point, centre,
    ''' radius, and swapped X and Y arguments go unnoticed; for an arc of radius 5 centred at (0, 0)
    ''' starting at (5, 0), a caller passes 5, 0 for the start, 0, 0 for the centre and 5 for the
    ''' radius.
    ''' </summary>
    Public Sub New(ByVal arcStartAngle As Double, ByVal arcEndAngle As Double, ByVal arcStartX As Double, ByVal arcStartY As Double, ByVal arcEndX As Double, ByVal arcEndY As Double, ByVal arcCenterX As Double, ByVal arcCenterY As Double, ByVal arcRadius As Double)
        _arcStartAngle = arcStartAngle
        _arcEndAngle = arcEndAngle
        _arcStartX = arcStartX
        _arcStartY = arcStartY
        _arcEndX = arcEndX
        _arcEndY = arcEndY
        _arcCenterX = arcCenterX
        _arcCenterY = arcCenterY
        _arcRadius = arcRadius
    End Sub


    Public Property arcStartAngle() As Double
        Get
            Return _arcStartAngle
        End Get
        Set(ByVal value As Double)
            _arcStartAngle = value
        End Set
    End Property


    Public Property arcEndAngle() As Double
        Get
            Return _arcEndAngle
        End Get
        Set(ByVal value As Double)
            _arcEndAngle = value
        End Set
    End Property


    Public Property arcStartX() As Double
        Get
            Return _arcStartX
        End Get
        Set(ByVal value As Double)
            _arcStartX = value
        End Set
    End Property


    Public Property arcStartY() As Double
        Get
            Return _arcStartY
        End Get
        Set(ByVal value As Double)
            _arcStartY = value
        End Set
    End Property


    Public Property arcEndX() As Double
        Get
            Return _arcEndX
        End Get
        Set(ByVal value As Double)
            _arcEndX = value
        End Set
    End Property


    Public Property arcEndY() As Double
        Get
            Return _arcEndY
        End Get
        Set(ByVal value As Double)
            _arcEndY = value
        End Set
    End Property


    Public Property arcCenterX() As Double
        Get
            Return _arcCenterX
        End Get
        Set(ByVal value As Double)
            _arcCenterX = value
        End Set
    End Property


    Public Property arcCenterY() As Double
        Get
            Return _arcCenterY
        End Get
        Set(ByVal value As Double)
            _arcCenterY = value
        End Set
    End Property


    Public Property arcRadius() As Double
        Get
            Return _arcRadius
        End Get
        Set(ByVal value As Double)
            _arcRadius = value
        End Set
    End Property

End Class
