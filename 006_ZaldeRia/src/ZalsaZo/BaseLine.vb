Imports ZaldeRia.ZalsaZo
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ZalsaZo
    ''' <summary>
    ''' Class to hold Pen drawing properties
    ''' </summary>
    Public Class BaseLine
        ''' <summary>
        ''' Pen settings only; each Draw builds its own pen from them and disposes it afterwards.
        ''' </summary>
        Protected _width As Single
        Protected _color As Color
        Protected _style As DashStyle
        Protected _antialias As Boolean
        Protected _visible As Boolean


#Region "Properties"
        ''' <summary>
        ''' Get or set the Color structure of this line
        ''' </summary>
        Public Property color() As System.Drawing.Color
            Get
                Return _color
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _color = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or set the width of this line in points
        ''' </summary>
        Public Property width() As Single
            Get
                Return _width
            End Get
            Set(ByVal Value As Single)
                _width = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or set the visible state of this line
        ''' </summary>
        Public Property visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        ''' <summary>
        ''' Get or set the dash style of this line
        ''' </summary>
        Public Property style() As DashStyle

            Get
                Return _style

            End Get

            Set(ByVal Value As DashStyle)
                _style = Value
            End Set

        End Property

        ''' <summary>
        ''' Get or set the anti-alias flag of this line
        ''' </summary>
        Public Property antialias() As Boolean
            Get
                Return _antialias
            End Get
            Set(ByVal value As Boolean)
                _antialias = value
            End Set
        End Property


#End Region

#Region "Constructor and Methods"

        ''' <summary>
        ''' A default constructor that sets the default property values
        ''' </summary>
        Public Sub New()
            ' Defaults come from the shared sDefault fields, so changing those fields changes
            ' every line constructed afterwards.
            _color = sDefault.dColor
            _width = sDefault.dWidth
            _visible = sDefault.dVisible
            _style = sDefault.dStyle
            _antialias = sDefault.dAntiAlias
        End Sub

        ''' <summary>
        ''' A constructor that allows the color to be specified
        ''' </summary>
        ''' <param name="color">A System.Drawing.Color value that specifies the color of this line</param>
        Public Sub New(ByVal color As Color)
            _width = sDefault.dWidth
            _visible = sDefault.dVisible
            ' Only Color.Empty falls back to the default color; Color.Transparent is kept as
            ' given.
            If color.IsEmpty Then
                _color = sDefault.dColor
            Else
                _color = color
            End If
            _style = sDefault.dStyle
            _antialias = sDefault.dAntiAlias
        End Sub

        ''' <summary>
        ''' A constructor that allows the color, width, and visibility to be specified
        ''' </summary>
        ''' <param name="color">A System.Drawing.Color value that specifies the color of this line</param>
        ''' <param name="width">A Single value that specifies the width of this line</param>
        ''' <param name="visible">A boolean value that specifies the visibility of this line.</param>
        Public Sub New(ByVal color As Color, ByVal width As Single, ByVal visible As Boolean)
            _width = width
            _visible = visible
            If color.IsEmpty Then
                _color = sDefault.dColor
            Else
                _color = color
            End If
        End Sub

        ''' <summary>
        ''' Create a Pen based on the value of the Color and Width properties
        ''' </summary>
        Public Function GetPen() As System.Drawing.Pen
            ' Each call returns a new Pen that the caller owns and must dispose; any exception
            ' while building it returns Nothing instead.
            Try
                Dim p As New Drawing.Pen(_color, _width)
                p.DashStyle = _style
                Return p
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Draws Rectangle in the Graphic
        ''' </summary>
        ''' <param name="g">GDI+ Graphic</param>
        ''' <param name="rect">Rectangle to be drawn</param>
        Public Sub Draw(ByVal g As Graphics, ByVal rect As RectangleF)
            Try
                ' Invisible lines create no pen and draw nothing.
                If _visible Then
                    Using p As Pen = Me.GetPen
                        ' Any drawing exception is swallowed by the Catch, so a failed outline
                        ' simply does not appear.
                        g.DrawRectangle(p, rect.X, rect.Y, rect.Width, rect.Height)
                    End Using
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Draws series of lines in the Graphic
        ''' </summary>
        ''' <param name="g">GDI+ Graphic</param>
        ''' <param name="pntArray">Array of points that will connected by lines</param>
        Public Sub Draw(ByVal g As Graphics, ByVal pntArray() As PointF)
            Try
                If _visible Then
                    Using p As Pen = Me.GetPen
                        ' DrawLines needs at least two points; a shorter array or Nothing throws,
                        ' and the Catch leaves the lines undrawn.
                        g.DrawLines(p, pntArray)
                    End Using
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Draws GraphicPath in the Graphic
        ''' </summary>
        ''' <param name="g">GDI+ Graphics</param>
        ''' <param name="fillPath">Path to be outlined</param>
        Public Sub Draw(ByVal g As Graphics, ByVal fillPath As GraphicsPath)
            Try
                If _visible Then
                    Using p As Pen = Me.GetPen()
                        g.DrawPath(p, fillPath)
                    End Using
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' draws black base border outline
        ''' </summary>
        ''' <param name="g">GDI+ Graphics</param>
        ''' <param name="basePath">Path to be outlined</param>
        Public Sub DrawBase(ByVal g As Graphics, ByVal basePath As GraphicsPath)
            ' Only the visible flag is used here; color, width and style are replaced by a 1 pixel
            ' solid black pen.
            Try
                If _visible Then
                    Dim p As Pen

                    p = New Drawing.Pen(Color.Black, 1)
                    p.DashStyle = Drawing2D.DashStyle.Solid
                    ' Using on an already declared variable still disposes the pen at End Using.
                    Using p
                        g.DrawPath(p, basePath)
                    End Using
                End If
            Catch ex As Exception

            End Try
        End Sub

#End Region

#Region "Default Class"
        ''' <summary>
        ''' Default class property values
        ''' </summary>
        Public Structure sDefault
            ''' <summary>
            ''' Shared fields hold one value for all lines and are read only when a line is
            ''' constructed, not when it draws.
            ''' </summary>
            Public Shared dColor As Color = Color.Black
            Public Shared dWidth As Single = 1
            Public Shared dVisible As Boolean = True
            Public Shared dStyle As DashStyle = Drawing2D.DashStyle.Solid
            Public Shared dAntiAlias As Boolean = True
            Public dInit As Boolean
        End Structure
#End Region

    End Class
End Namespace
