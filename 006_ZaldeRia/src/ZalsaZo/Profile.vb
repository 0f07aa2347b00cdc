' Stores one profile as a named record: a type and source string, a list of profPoint values, and
' height and stationing extents. Every member is a plain stored value. Nothing here derives the
' extents from the list, so they match the points only if whoever sets them makes them match.
Namespace ZalsaZo
Public Class Profile
  Protected _name As String
  Protected _type As String
  Protected _source As String
  Protected _pointList As List(Of profPoint)
  Protected _minHeight As Double
  Protected _maxHeight As Double
  Protected _minStationing As Double
  Protected _maxStationing As Double

  ''' <summary>
  ''' Only the name is set; pointList stays Nothing and the extents stay 0 until assigned, so
  ''' readers must check the list for Nothing before iterating.
  ''' </summary>
  Public Sub New(ByVal name As String)
    _name = name
  End Sub

  Public Property Name() As String
    Get
      Return _name
    End Get
    Set(ByVal Value As String)
      _name = Value
    End Set
  End Property

  Public Property Type() As String
    Get
      Return _type
    End Get
    Set(ByVal Value As String)
      _type = Value
    End Set
  End Property

  Public Property Source() As String
    Get
      Return _source
    End Get
    Set(ByVal Value As String)
      _source = Value
    End Set
  End Property

  ''' <summary>
  ''' The list reference is passed through in both directions, so items added to the returned list
  ''' are seen by this profile.
  ''' </summary>
  Public Property pointList() As List(Of profPoint)
    Get
      Return _pointList
    End Get
    Set(ByVal Value As List(Of profPoint))
      _pointList = Value
    End Set
  End Property

  Public Property MinHeight() As Double
    Get
      Return _minHeight
    End Get
    Set(ByVal Value As Double)
      _minHeight = Value
    End Set
  End Property

  Public Property MaxHeight() As Double
    Get
      Return _maxHeight
    End Get
    Set(ByVal Value As Double)
      _maxHeight = Value
    End Set
  End Property

  Public Property MinStationing() As Double
    Get
      Return _minStationing
    End Get
    Set(ByVal Value As Double)
      _minStationing = Value
    End Set
  End Property

  Public Property MaxStationing() As Double
    Get
      Return _maxStationing
    End Get
    Set(ByVal Value As Double)
      _maxStationing = Value
    End Set
  End Property
End Class
End Namespace
