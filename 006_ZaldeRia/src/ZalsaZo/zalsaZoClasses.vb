' Axis settings for the profile chart, and an X axis that draws itself. AxisX.Draw works out the
' data range visible in the pane from its offset and scale, calls CalculateScale to pick a major
' step, label count and decimal places, and then walks that range drawing ticks, grid lines and
' labels. Option Strict Off lets the integer and floating values below convert implicitly.
Option Strict Off
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ZalsaZo
''' <summary>
''' Ticks and grids are BaseLine styles drawn only when visible. majorScale is the labelled step in
''' data units, minorScale the number of parts each major step is split into, and baseValue the
''' first major position Draw starts from.
''' </summary>
Public Class Axis
    Property minValue As Single
    Property maxValue As Single
    Property baseValue As Single
    Property axizFont As Font
    Property tColor As Color
    Property decimals As Integer
    Property numLabels As Integer
    Property majorScale As Single
    Property minorScale As Integer
    Property majorTick As BaseLine
    Property majorTickLength As Integer
    Property minorTick As BaseLine
    Property minorTickLength As Integer
    Property majorGrid As BaseLine
    Property minorGrid As BaseLine
End Class
Public Class AxisX
    Inherits Axis
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Chooses a major step of 1, 2, 5 or 10 times a power of ten near the range divided by the
    ''' label count. The maxValue argument only sizes the widest label, measured with the decimals
    ''' from the previous call; the range itself comes from the properties. Example: a range of 3.7
    ''' and 10 labels gives 0.37, power 0.1 and factor 3.7, raised to 5, so the step is 0.5 and
    ''' decimals becomes 1.
    ''' </summary>
    Public Sub CalculateScale(ByVal g As Graphics, ByVal maxValue As Single, ByVal paneWidth As Single)
        Try

            Dim lenS As Double
            Dim lenM As Double
            Dim buf As Double
            Dim dScale As Double
            Dim baseIndex As Integer

            Dim strFormat = "F" + decimals.ToString()
            'Max possible length of the charts XAxis legends
            Dim strW = maxValue.ToString(strFormat)
            Dim sz As SizeF = g.MeasureString(strW, axizFont)

            ' Specify how many numbers will be plotted on Xaxis
            numLabels = (paneWidth \ sz.Width)
            numLabels = numLabels \ 2
            If numLabels < 1 Then
                numLabels = 1
            End If

            lenM = (Me.maxValue - minValue) / (numLabels)
            lenS = Math.Floor(Math.Log10(Math.Abs(lenM)))

            buf = Math.Pow(10, lenS)
            dScale = lenM / buf

            If dScale > 5 Then
                dScale = 10
            ElseIf dScale > 2 Then
                dScale = 5
            ElseIf dScale > 1 Then
                dScale = 2
            End If

            majorScale = dScale * buf
            lenS = Math.Floor(Math.Log10(majorScale))

            If (lenS < 0) Then
                decimals = Math.Abs(CInt(lenS))
            Else
                decimals = 0
            End If

            ' Subtracting one puts the start at or below minValue: with minValue 0.74 and step
            ' 0.5, CInt(1.48) is 1, so the start is 0.
            baseIndex = CInt(minValue / majorScale) - 1
            baseValue = majorScale * baseIndex
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByRef pane As chartDetails)
        Try
            ' The visible range follows from the pane transform sPos = pxLeft + offsetX + value *
            ' scaleX, solved for the pane's left and right edges.
            minValue = -pane.offsetX / pane.scaleX
            maxValue = (pane.paneWidth - pane.offsetX) / pane.scaleX

            CalculateScale(g, pane.xMax, pane.paneWidth)

            Dim strFormat = "F" + decimals.ToString()
            Dim pos As Single = baseValue
            Dim len As Single = 0

            Dim i As Integer = 0 ' i is the counter used to select and label the minor or major ticks on Xaxis
            ' Each step is majorScale / minorScale; because baseValue is a major multiple and i
            ' starts at 0, every minorScale-th position is a labelled major tick and the rest are
            ' minor ticks.
            While (pos <= maxValue)
                If (pos >= minValue And pos <= maxValue) Then
                    Dim sPos As Single = pane.pxLeft + pane.offsetX + pos * pane.scaleX
                    If (i = 0) Then
                        Dim label As String = pos.ToString(strFormat)
                        Using brush As New SolidBrush(tColor)
                            Dim strS As SizeF = g.MeasureString(label, axizFont)

                            If (majorTick.visible) Then
                                g.DrawLine(majorTick.GetPen(), sPos, pane.pxBottom, sPos, pane.pxBottom + majorTickLength)
                            End If

                            ' Grid lines skip positions exactly at the range ends, so none is
                            ' drawn on the pane's left or right edge.
                            If (majorGrid.visible AndAlso (pos > minValue And pos < maxValue)) Then
                                g.DrawLine(majorGrid.GetPen(), sPos, pane.pxBottom, sPos, pane.pxBottom - pane.paneHeight)
                            End If
                            g.DrawString(label, axizFont, brush, sPos - strS.Width / 2, pane.pxBottom + majorTickLength)
                        End Using
                    Else
                        If (minorTick.visible) Then
                            g.DrawLine(minorTick.GetPen(), sPos, pane.pxBottom, sPos, pane.pxBottom + minorTickLength)
                        End If

                        If (minorGrid.visible AndAlso (pos > minValue And pos < maxValue)) Then
                            g.DrawLine(minorGrid.GetPen(), sPos, pane.pxBottom, sPos, pane.pxBottom - pane.paneHeight)
                        End If
                    End If
                End If
                i = i + 1
                If (i = minorScale) Then
                    i = 0
                End If
                len = majorScale / minorScale
                pos = pos + len
            End While
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
