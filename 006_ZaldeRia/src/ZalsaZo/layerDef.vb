' Pairs a name and type string with a legend bitmap for one entry; the caller supplies the bitmap,
' which is stored as given rather than drawn here.
Option Explicit On
Imports System.Drawing
Namespace ZalsaZo

  Public Class layerDef
    Protected _name As String
    Protected _type As String
    Protected _image As System.Drawing.Bitmap
    Protected _imageWidth As Integer = 80
    Protected _imageHeight As Integer = 20

    ''' <summary>
    ''' Only the bitmap reference is kept, so disposing that bitmap elsewhere also affects what
    ''' pImage returns.
    ''' </summary>
    Public Sub New(ByVal layerName As String, ByVal layerType As String, ByVal legendImage As System.Drawing.Bitmap)
      _name = layerName
      _type = layerType
      _image = legendImage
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

    Public Property pImage() As System.Drawing.Bitmap
      Get
        Return _image
      End Get
      Set(ByVal Value As System.Drawing.Bitmap)
        _image = Value
      End Set
    End Property

  End Class
End Namespace
