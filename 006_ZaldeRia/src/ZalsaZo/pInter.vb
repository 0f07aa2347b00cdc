Option Explicit On
Namespace ZalsaZo
''' <summary>
''' Settings for one intersection series, like pPoint but without buffer, definitions or value
''' ranges.
''' </summary>
Public Class pInter
    ''' <summary>
    ''' The fields are Protected, so derived classes can read and write them directly without going
    ''' through the properties. The constructor fills only _name.
    ''' </summary>
    Protected _name As String
    Protected _type As String
    Protected _source As String
    Protected _surface As String
    Protected _nameField As String
    ''' <summary>
    ''' Holds the series' sInter entries. The setter stores the list reference it is given, so the
    ''' caller and this object share one list.
    ''' </summary>
    Protected _pointList As List(Of sInter)


    ''' <summary>
    ''' Only the name is set. pointList stays Nothing until assigned.
    ''' </summary>
    Public Sub New(ByVal name As String)
      _name = name
    End Sub

    ''' <summary>
    ''' Like every property here, Name reads and writes its field directly, with no check for
    ''' Nothing or empty values.
    ''' </summary>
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

    Public Property NameField() As String
      Get
        Return _nameField
      End Get
      Set(ByVal Value As String)
        _nameField = Value
      End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so adding or removing items through it changes
    ''' this object's series.
    ''' </summary>
    Public Property pointList() As List(Of sInter)
      Get
        Return _pointList
      End Get
      Set(ByVal Value As List(Of sInter))
        _pointList = Value
      End Set
    End Property

  End Class
End Namespace
