' Stores the settings and data for one named set of points shown on a profile: type, source,
' surface and name-field strings, a Single buffer value, an elevation type, a stacked flag, the
' graphDefinition styles, the sPoint list, and height and stationing extents. Each member is a
' plain stored value. Nothing here computes, validates or keeps the extents consistent with the
' list, so code that fills pointList must also set the extents.
Option Explicit On
Namespace ZalsaZo
  Public Class pPoint
    Protected _name As String
    Protected _type As String
    Protected _source As String
    Protected _surface As String
    Protected _nameField As String
    Protected _buffer As Single
    Protected _elevationType As String
    Protected _bStacked As Boolean
    Protected _definitionList As List(Of graphDefinition)
    Protected _pointList As List(Of sPoint)
    Protected _minHeight As Double
    Protected _maxHeight As Double
    Protected _minStationing As Double
    Protected _maxStationing As Double


    ''' <summary>
    ''' Only the name is set; both lists stay Nothing, the numbers stay 0 and bStacked stays False
    ''' until assigned, so readers must check the lists for Nothing before iterating.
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

    Public Property Surface() As String
      Get
        Return _surface
      End Get
      Set(ByVal Value As String)
        _surface = Value
      End Set
    End Property

    Public Property Buffer() As Single
      Get
        Return _buffer
      End Get
      Set(ByVal Value As Single)
        _buffer = Value
      End Set
    End Property

    ''' <summary>
    ''' The list reference is stored as is, so graphDefinition items added to it later are seen
    ''' here; each item carries its own legend bitmap.
    ''' </summary>
    Public Property definitionList() As List(Of graphDefinition)
      Get
        Return _definitionList
      End Get
      Set(ByVal Value As List(Of graphDefinition))
        _definitionList = Value
      End Set
    End Property

    Public Property elevationType() As String
      Get
        Return _elevationType
      End Get
      Set(ByVal Value As String)
        _elevationType = Value
      End Set
    End Property

    Public Property bStacked() As Boolean
      Get
        Return _bStacked
      End Get
      Set(ByVal Value As Boolean)
        _bStacked = Value
      End Set
    End Property

    Public Property NameField() As String
      Get
        Return _nameField
      End Get
      Set(ByVal Value As String)
        _nameField = Value
      End Set
    End Property

    ''' <summary>
    ''' Both directions share the same List instance, so edits through either reference are visible
    ''' to the other.
    ''' </summary>
    Public Property pointList() As List(Of sPoint)
      Get
        Return _pointList
      End Get
      Set(ByVal Value As List(Of sPoint))
        _pointList = Value
      End Set
    End Property

    ''' <summary>
    ''' The four extents are independent; nothing here checks that a minimum is not greater than its
    ''' maximum.
    ''' </summary>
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
