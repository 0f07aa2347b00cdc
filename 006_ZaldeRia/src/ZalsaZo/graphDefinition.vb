' Describes how one data field is drawn in a graph, as a point symbol, a line or a bar, and keeps
' a 30 by 20 legend bitmap in step with that style. Each setter that changes appearance (type,
' symbol, line type, either colour, size) calls GetImage again. pImage therefore reflects the
' latest style change unless a bitmap was assigned to it directly since then; field and label
' changes do not redraw. profileHelper turns the stored style strings into drawing enums and
' supplies the random default colour. Clone copies every style field and the current bitmap into a
' separate instance.
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Drawing2D
Namespace ZalsaZo

  Public Class graphDefinition
    Implements ICloneable

    Protected _field As String
    Protected _type As String
    Protected _label As String
    Protected _symbol As String
    Protected _lineType As String
    Protected _color As Color
    Protected _color2 As Color
    Protected _size As Integer
    Protected _image As System.Drawing.Bitmap
    Protected _imageWidth As Integer
    Protected _imageHeight As Integer

    ''' <summary>
    ''' Defaults are a random opaque fill colour, a dark blue outline, the Circle symbol, a Solid
    ''' line and size 5. Any exception is swallowed, leaving fields assigned before it set and the
    ''' rest at their type defaults, so _image may be Nothing.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal graphType As String, ByVal sLabel As String)
      Try
        _field = fieldName
        _type = graphType
        _label = sLabel
        _symbol = "Circle"
        _lineType = "Solid"
        _color = profileHelper.GetRandomColor
        _color2 = Color.DarkBlue
        _size = 5
        _imageWidth = 30
        _imageHeight = 20
        _image = GetImage()
      Catch ex As Exception

      End Try
    End Sub

    ''' <summary>
    ''' Colours arrive as 32-bit ARGB integers for Color.FromArgb, so the top byte is alpha: a value
    ''' whose alpha bits are zero yields a fully transparent colour.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal graphType As String, ByVal sLabel As String, ByVal symbol As String, ByVal lineType As String, ByVal fillColor As Integer, ByVal lineColor As Integer, ByVal size As Integer)
      Try
        _field = fieldName
        _type = graphType
        _label = sLabel
        _symbol = symbol
        _lineType = lineType
        _color = Color.FromArgb(fillColor)
        _color2 = Color.FromArgb(lineColor)
        _size = size
        _imageWidth = 30
        _imageHeight = 20
        _image = GetImage()
      Catch ex As Exception

      End Try
    End Sub

    Public Property pField() As String
      Get
        Return _field
      End Get
      Set(ByVal Value As String)
        _field = Value
      End Set
    End Property

    Public Property pType() As String
      Get
        Return _type
      End Get
      Set(ByVal Value As String)
        _type = Value
        _image = GetImage()
      End Set
    End Property

    Public Property pLabel() As String
      Get
        Return _label
      End Get
      Set(ByVal Value As String)
        _label = Value
      End Set
    End Property

    Public Property pSymbol() As String
      Get
        Return _symbol
      End Get
      Set(ByVal Value As String)
        _symbol = Value
        _image = GetImage()
      End Set
    End Property

    Public Property lineType() As String
      Get
        Return _lineType
      End Get
      Set(ByVal Value As String)
        _lineType = Value
        _image = GetImage()
      End Set
    End Property

    Public Property pColor() As Color
      Get
        Return _color
      End Get
      Set(ByVal Value As Color)
        _color = Value
        _image = GetImage()
      End Set
    End Property

    Public Property pColor2() As Color
      Get
        Return _color2
      End Get
      Set(ByVal Value As Color)
        _color2 = Value
        _image = GetImage()
      End Set
    End Property

    Public Property pSize() As Integer
      Get
        Return _size
      End Get
      Set(ByVal Value As Integer)
        _size = Value
        _image = GetImage()
      End Set
    End Property

    ''' <summary>
    ''' A bitmap assigned here replaces the generated legend until the next appearance setter
    ''' redraws it.
    ''' </summary>
    Public Property pImage() As Bitmap
      Get
        Return _image
      End Get
      Set(ByVal Value As Bitmap)
        _image = Value
      End Set
    End Property

    ''' <summary>
    ''' Draws a fresh bitmap from the current fields; a type other than Point, Line or Bar gives a
    ''' blank 30 by 20 bitmap, and any exception returns Nothing. The Graphics is disposed when the
    ''' Using block ends, while the bitmap itself is handed back to the caller.
    ''' </summary>
    Public Function GetImage() As Bitmap
      Try
        Dim bitmap As New System.Drawing.Bitmap(_imageWidth, _imageHeight)
        Using graphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bitmap)
            If _type = "Point" Then
              Dim ptSymbol As New Symbol(profileHelper.getSymbolType(_symbol), _color)
              ptSymbol.Border.color = _color2
              ptSymbol.Fill.pColor = _color
              ptSymbol.Fill.pType = fillType.Solid
              ptSymbol.Size = _size
              ' Integer division centres the symbol: 30 \ 2 and 20 \ 2 give the point (15, 10).
              ptSymbol.Draw(graphics, New Drawing.Point(_imageWidth \ 2, _imageHeight \ 2))
            ElseIf _type = "Line" Then
              Dim pLineSymbol = New BaseLine(_color, _size, True)
              pLineSymbol.style = profileHelper.getDashStyle(_lineType)
              Dim ptStart As Drawing.PointF = New Drawing.PointF(0, _imageHeight \ 2)
              Dim ptEnd As Drawing.PointF = New Drawing.PointF(_imageWidth, _imageHeight \ 2)
              Dim pts(1) As Drawing.PointF
              pts(0) = ptStart
              pts(1) = ptEnd
              ' A size of zero or less skips drawing, leaving the swatch blank.
              If _size > 0 Then
                pLineSymbol.Draw(graphics, pts)
              End If
            ElseIf _type = "Bar" Then
              Dim barFill As New Fill(_color)
              barFill.pType = fillType.Solid
              Dim barOutline As New BaseLine(_color2, 1, True)
              barOutline.style = DashStyle.Solid
              ' The bar is centred vertically with height _size: for size 5, top = (20 - 5) \ 2 =
              ' 7, giving the rectangle (0, 7, 29, 5). The width of 29 puts the outline's right
              ' edge on the last pixel column rather than one past it.
              Dim rectBar As System.Drawing.RectangleF = New System.Drawing.RectangleF(0, (_imageHeight - _size) \ 2, _imageWidth - 1, _size)
              barFill.Draw(graphics, rectBar)
              barOutline.Draw(graphics, rectBar)
            End If
        End Using
        Return bitmap
      Catch ex As Exception
        Return Nothing
      End Try
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
      Try
        ' The three-argument constructor also picks a random colour and draws an image, but both
        ' are overwritten below. Fields are assigned directly so no setter redraws once per field.
        Dim gDef As New graphDefinition(_field, _type, _label)
        gDef._symbol = _symbol
        gDef._lineType = _lineType
        gDef._color = _color
        gDef._color2 = _color2
        gDef._size = _size
        gDef._imageWidth = _imageWidth
        gDef._imageHeight = _imageHeight
        ' Bitmap.Clone makes a separate bitmap, so disposing one instance's image leaves the
        ' other's intact; if _image is Nothing this throws and Clone returns Nothing.
        gDef._image = _image.Clone
        Return gDef
      Catch ex As Exception
        Return Nothing
      End Try
    End Function

  End Class

End Namespace
