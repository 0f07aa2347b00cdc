Imports ZaldeRia.ZalsaZo
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ZalsaZo
    ''' <summary>
    ''' Class to construct and draw a base pane
    ''' </summary>
    Public Class BasePane
        Protected _rect As RectangleF
        Protected _border As BaseLine
        Protected _fill As Fill
        Protected _margin As Margin

        ''' <summary>
        ''' Gets or sets the border properties 
        ''' </summary>
        Public Property Border() As BaseLine
            Get
                Return _border
            End Get
            Set(ByVal Value As BaseLine)
                _border = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the fill properties
        ''' </summary>
        Public Property Fill() As Fill
            Get
                Return _fill
            End Get
            Set(ByVal Value As Fill)
                _fill = Value
            End Set
        End Property

        ''' <summary>
        ''' rectangle of the pane
        ''' </summary>
        ''' <value>The rectangle that represents the bounds of this pane</value>
        Public Property Rect() As RectangleF
            Get
                Return _rect
            End Get
            Set(ByVal Value As RectangleF)
                _rect = Value
            End Set
        End Property

        ''' <summary>Gets or sets Margin</summary>
        Public Property Margin() As Margin
            Get
                Return _margin
            End Get
            Set(ByVal Value As Margin)
                _margin = Value
            End Set
        End Property

        ''' <summary>
        ''' constructor that sets some default class values
        ''' </summary>
        ''' <param name="title">title of the graph</param>
        ''' <param name="paneRect"> rectangle of the pane frame</param>
        Public Sub New(ByVal title As String, ByVal paneRect As RectangleF)
            _rect = paneRect

            ' New panes get a light blue fill and a visible 1 pixel black border from sDefault.
            _fill = New Fill(sDefault.FillColor)
            _border = New BaseLine(sDefault.BorderColor, sDefault.BorderPenWidth, sDefault.IsBorderVisible)
            _margin = New Margin
        End Sub

        ''' <summary>
        ''' Draws this Pane to the specified graphics device
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)

            Try
                ' Panes 1 pixel or smaller in either dimension are not drawn at all.
                If (_rect.Width > 1 AndAlso _rect.Height > 1) Then

                    ' Fill first so the border is drawn on top of it.
                    _fill.Draw(g, _rect)

                    ' DrawRectangle covers width + 1 by height + 1 pixels, so shrinking by 1 keeps
                    ' the right and bottom border inside _rect; a 100 by 50 pane is outlined over
                    ' 100 by 50 pixels.
                    Dim r As New RectangleF(_rect.X, _rect.Y, _rect.Width - 1, _rect.Height - 1)
                    _border.Draw(g, r)

                End If

            Catch ex As Exception
                ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, "BasePane:Draw", False)
            End Try
        End Sub

        ''' <summary>
        ''' Default class property values
        ''' </summary>
        Public Structure sDefault
            ''' <summary>
            ''' These shared defaults are read only when a pane is constructed; changing them later
            ''' does not alter existing panes.
            ''' </summary>
            Public Shared IsBorderVisible As Boolean = True
            Public Shared BorderColor As Color = Color.Black
            Public Shared FillColor As Color = Color.LightBlue
            Public Shared BorderPenWidth As Single = 1

            Public dInit As Boolean
        End Structure

    End Class

End Namespace
