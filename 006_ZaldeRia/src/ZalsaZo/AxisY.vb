' Computes a tick spacing from the pane's visible vertical value range and draws major and minor
' tick marks, grid lines and numeric labels along the pane's left edge. Draw first sets minValue
' and maxValue from the pane's offset and scale, then calls CalculateScale, which sets majorScale,
' decimals and baseValue. Draw then steps through those values. Both methods swallow any
' exception, so a failure leaves the axis partly drawn or not drawn.
Imports ZaldeRia.ZalsaZo
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ZalsaZo
    ''' <summary>
    ''' Class to construct and draw a y-axis
    ''' </summary>
    Public Class AxisY
        Inherits Axis

        ''' <summary>
        ''' draw the y-axis 
        ''' </summary>
        ''' <param name="g">GDI+ graphic</param>
        ''' <param name="pane">a preference for pane position and size</param>
        Public Sub Draw(ByVal g As Graphics, ByRef pane As chartDetails)
            Try
                ' Converts the pixel window to a value range; with offsetY 100, paneHeight 400 and
                ' scaleY 2, the range is 50 to 250.
                minValue = pane.offsetY / pane.scaleY
                maxValue = (pane.offsetY + pane.paneHeight) / pane.scaleY

                Me.CalculateScale(g, pane.yMax)

                Dim decStr As String = "F" + Me.decimals.ToString
                Dim incVal As Single
                Dim val As Single = Me.baseValue
                Dim yVal As Single
                Dim cnt As Integer = 0
                ' draw tick marks
                While val <= Me.maxValue
                    If val >= Me.minValue And val <= Me.maxValue Then
                        ' Screen Y grows downward, so larger values are placed higher above
                        ' pxBottom.
                        yVal = pane.pxBottom + pane.offsetY - val * pane.scaleY
                        ' cnt is 0 on every minorScale-th step. Because baseValue is a multiple of
                        ' majorScale, those steps fall on major values.
                        If cnt = 0 Then
                            ' draw a major tick mark
                            Dim brush As New SolidBrush(Me.tColor)
                            Dim szlbl As SizeF = g.MeasureString(val.ToString(decStr), Me.axizFont)
                            If majorTick.visible Then
                                g.DrawLine(majorTick.GetPen, pane.pxLeft, yVal, pane.pxLeft - Me.majorTickLength, yVal)
                            End If
                            ' Grid lines are skipped at the exact range ends so they do not
                            ' overdraw the pane edges.
                            If majorGrid.visible AndAlso (val > Me.minValue And val < Me.maxValue) Then
                                g.DrawLine(majorGrid.GetPen, pane.pxLeft, yVal, pane.pxLeft + pane.paneWidth, yVal)
                            End If
                            ' Right-aligns the label against the tick end and centres it
                            ' vertically on the tick.
                            g.DrawString(val.ToString(decStr), Me.axizFont, brush, pane.pxLeft - Me.majorTickLength - szlbl.Width, yVal - (szlbl.Height / 2))
                            brush.Dispose()
                        Else
                            ' draw a minor tick mark
                            If minorTick.visible Then
                                g.DrawLine(minorTick.GetPen, pane.pxLeft, yVal, pane.pxLeft - Me.minorTickLength, yVal)
                            End If
                            If minorGrid.visible AndAlso (val > Me.minValue And val < Me.maxValue) Then
                                g.DrawLine(minorGrid.GetPen, pane.pxLeft, yVal, pane.pxLeft + pane.paneWidth, yVal)
                            End If
                        End If

                    End If
                    cnt += 1
                    If cnt = Me.minorScale Then
                        cnt = 0
                    End If
                    ' With majorScale 5 and minorScale 5, each step adds 1.
                    incVal = Me.majorScale / Me.minorScale
                    val += incVal
                End While
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' calculate major and minor scale of the y-axis
        ''' </summary>
        ''' <param name="g">GDI+ graphic</param>
        ''' <param name="maxValue">maximum value of the scale</param>
        Public Sub CalculateScale(ByVal g As Graphics, ByVal maxValue As Single)
            Try
                ' Rounds the raw spacing up to 1, 2, 5 or 10 times a power of ten; a raw spacing
                ' of 3.7 gives exp 0, val 3.7, so majorScale is 5.
                Dim scale As Double = (Me.maxValue - Me.minValue) / Me.numLabels
                Dim exp As Double = Math.Floor(Math.Log10(Math.Abs(scale)))
                Dim base As Double = 10
                Dim pw As Double = Math.Pow(base, exp)
                Dim val As Double = scale / pw
                Dim factor As Integer

                If val > 5.0 Then
                    val = 10.0
                ElseIf val > 2.0 Then
                    val = 5.0
                ElseIf val > 1.0 Then
                    val = 2.0
                End If
                Me.majorScale = val * pw

                ' A majorScale of 0.05 gives floor(-1.3) = -2, so labels get 2 decimals.
                exp = Math.Floor(Math.Log10(majorScale))
                If exp < 0 Then
                    decimals = Math.Abs(CInt(exp))
                Else
                    decimals = 0
                End If

                ' calculate the base value
                factor = CInt(Me.minValue / Me.majorScale) - 1
                Me.baseValue = Me.majorScale * factor
            Catch ex As Exception

            End Try
        End Sub

    End Class
End Namespace
