' Holds a name, type and status string for one entry, each readable and replaceable through its
' property with no checks or derived values.
Option Explicit On
Namespace ZalsaZo
  Public Class importDef
    Protected _name As String
    Protected _type As String
    Protected _status As String

    ''' <summary>
    ''' All three values are stored exactly as given, including Nothing or empty strings.
    ''' </summary>
    Public Sub New(ByVal layerName As String, ByVal layerType As String, ByVal layerStatus As String)
      _name = layerName
      _type = layerType
      _status = layerStatus
    End Sub

    Public Property pName() As String
      Get
        Return _name
      End Get
      Set(ByVal Value As String)
        _name = Value
      End Set
    End Property

    Public Property pType() As String
      Get
        Return _type
      End Get
      Set(ByVal Value As String)
        _type = Value
      End Set
    End Property

    Public Property pStatus() As String
      Get
        Return _status
      End Get
      Set(ByVal Value As String)
        _status = Value
      End Set
    End Property

  End Class
End Namespace
