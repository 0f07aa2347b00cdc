' A user control that draws a caption sized to fit its text, with an optional background fill and
' border, and lets the user drag it across its parent. Each paint measures the text with the
' current font, resizes the control to match, and then draws the background layers and the text.
' The mouse handlers share the drag state: mouse-down stores a screen point and sets the "Move"
' action, mouse-move shifts the control and saves its position to the application settings, and
' mouse-up clears the action. Any move triggers a repaint.
Namespace ZalsaZo
Public Class Title
    Private _titleText As String
    Private _titleFont As Font
    Private _titleColor As Color


    Private _displayBack As Boolean

    Private _border As BaseLine
    Private _fill As Fill

    ''' <summary>
    ''' Holds the cursor that was active before the pointer entered, so leaving the control can
    ''' restore it.
    ''' </summary>
    Private _oldCursor As Cursor
    Private _startPoint As Point
    ''' <summary>
    ''' The drag is active only while this equals "Move"; it is set on mouse-down and cleared on
    ''' mouse-up.
    ''' </summary>
    Private _action As String = String.Empty


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SetStyle(CType(0, ControlStyles), True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        DoubleBuffered = True
    End Sub
  

    Public Property titleText() As String
        Get
            Return _titleText
        End Get
        Set(ByVal Value As String)
            _titleText = Value
        End Set
    End Property

    
    Public Property titleFont() As Font
        Get
            Return _titleFont
        End Get
        Set(ByVal Value As Font)
            _titleFont = Value
        End Set
    End Property

    Public Property titleColor() As Color
        Get
            Return _titleColor
        End Get
        Set(ByVal Value As Color)
            _titleColor = Value
        End Set
    End Property

    Public Property displayBack() As Boolean
        Get
            Return _displayBack
        End Get
        Set(ByVal Value As Boolean)
            _displayBack = Value
        End Set
    End Property

    Public Property Border() As BaseLine
        Get
            Return _border
        End Get
        Set(ByVal Value As BaseLine)
            _border = Value
        End Set
    End Property

    Public Property Fill() As Fill
        Get
            Return _fill
        End Get
        Set(ByVal Value As Fill)
            _fill = Value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Try

            Dim myTextSize As SizeF
            myTextSize = e.Graphics.MeasureString(_titleText, _titleFont)
            ' The size follows the measured text on every paint, so changing the text or font
            ' resizes the control at the next paint. CInt rounds to the nearest integer, and the
            ' +1 adds a pixel: a measured width of 57.4 gives 58 pixels.
            Size = New Size(CInt(myTextSize.Width) + 1, CInt(myTextSize.Height) + 1)

            BackColor = Color.Transparent

            If _displayBack Then
                ' The rectangle uses the unrounded measured size, so the fill and border stay
                ' within the control's bounds.
                Dim _rect As New RectangleF(0, 0, myTextSize.Width, _
                myTextSize.Height)
                _fill.Draw(e.Graphics, _rect)
                _border.Draw(e.Graphics, _rect)
            End If

            Using titleBrush As Brush = New SolidBrush(_titleColor)
                e.Graphics.DrawString(_titleText, _titleFont, titleBrush, 0, 0)
            End Using

        Catch ex As Exception
        End Try
    End Sub


    'Mouse move methods
    Private Sub Title_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' The current cursor is saved before it is replaced by the hand.
        _oldCursor = Cursor
        Cursor = Cursors.Hand
    End Sub

    Private Sub Title_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        Cursor = _oldCursor
    End Sub

    Private Sub Title_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' The point is stored in screen coordinates because the control moves under the pointer,
        ' which would distort client-relative deltas.
        _startPoint = PointToScreen(New Point(e.X, e.Y))
        _action = "Move"
    End Sub

    Private Sub Title_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If (_action = "Move") Then

            Dim _currentPoint As Point = PointToScreen(New Point(e.X, e.Y))
            Dim _deltaX As Integer = _currentPoint.X - _startPoint.X
            Dim _deltaY As Integer = _currentPoint.Y - _startPoint.Y

            ' The start point is updated only when the pointer has moved. For example, a start of
            ' (100,50) and a current point of (104,47) shift the control by +4 in Left and -3 in
            ' Top.
            If _deltaX <> 0 Or _deltaY <> 0 Then
                _startPoint = _currentPoint
                Left += _deltaX
                Top += _deltaY

                ' The new position is written to the settings on every step of the drag.
                My.Settings.TitleLeft = Left
                My.Settings.TitleTop = Top
            End If
        End If

    End Sub

    Private Sub Title_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        _action = String.Empty
    End Sub


    Private Sub Title_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Repainting here keeps the drawing in step while the control is being dragged.
        Invalidate()
        'Redraw graphic to remove freeze when moving control
    End Sub

End Class
End Namespace
