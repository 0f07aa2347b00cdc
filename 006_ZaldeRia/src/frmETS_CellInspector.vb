' Shows a 3 x 3 window of raster values around a chosen cell in a small inspector form, together
' with two detail values derived from that window. The constructor fixes the raster's size, cell
' size and NoData value. updateCells then stores each new window of nine values and the centre
' coordinates, paints the grid and calls refreshOption. refreshOption runs the slope/aspect, flow
' direction or curvature calculation that matches the selected toolbar mode, and each calculation
' returns its results through _calcValue1 and _calcValue2, which refreshOption formats straight
' away. Precision and colour-coding changes repaint the stored window through displayCells without
' new input.
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.System
Imports ZaldeRia.ETSDeclarations

''' <summary>
''' Most methods wrap their work in a Try block with an empty Catch, so a failure leaves the display
''' partly updated with no message. Only the constructor logs its error.
''' </summary>
Public Class frmETS_CellInspector
    Inherits Form

    ''' <summary>
    ''' Used only to fill the end row and end column labels in the constructor.
    ''' </summary>
    Private _rowCount As Integer
    Private _colCount As Integer
    ''' <summary>
    ''' Ground size of one cell. Every slope, curvature and flow divisor is built from it, so a
    ''' value of zero turns those results into Infinity or NaN instead of raising an error.
    ''' </summary>
    Private _cellSize As Double
    Private _pixelType As String
    ''' <summary>
    ''' Compared by exact equality throughout. A matching cell is shown as NoData, is left out of
    ''' the colour range and is either replaced or skipped by the calculations.
    ''' </summary>
    Private _NoData As Double

    ''' <summary>
    ''' Nine values in row-major order (index = row * 3 + column), so index 4 is the focal cell. The
    ''' calculations treat row 0 as north and column 0 as west. The array is kept between calls so
    ''' displayCells and refreshOption can redraw without new input.
    ''' </summary>
    Private _cellValues() As Double

    Private _cCol As Integer
    Private _cRow As Integer

    ''' <summary>
    ''' Centre coordinates of the focal cell, shown only in XY mode. They are 0 until the first
    ''' updateCells call.
    ''' </summary>
    Private _cellX As Double
    Private _cellY As Double

    ''' <summary>
    ''' Results of the last CalculateSlopeAspect, CalculateFlowDirection or CalculateCurvature call.
    ''' refreshOption reads them right after calling the routine for the current mode, so they carry
    ''' no meaning from one mode to another.
    ''' </summary>
    Private _calcValue1 As Double
    Private _calcValue2 As Double

    ''' <summary>
    ''' Number of decimals used for cell values and for the XY, slope and curvature details. The
    ''' arrow buttons keep it between 0 and 18, and _precisionString holds the matching .NET numeric
    ''' format string, such as N2.
    ''' </summary>
    Private _precision As Integer = 2
    Private _precisionString As String = "N2"

    ''' <summary>
    ''' Detail mode code: XY, SA, FL or CV. Any other value blanks the detail area in refreshOption.
    ''' </summary>
    Private _option As String = "XY"

    Private _colourOn As Boolean = False

    ''' <summary>
    ''' Eight cell widths, the divisor of the weighted differences in CalculateSlopeAspect. It is
    ''' set once, in the constructor.
    ''' </summary>
    Private _size8 As Double

    ''' <summary>
    ''' Fills the fixed labels from the raster description. Min and max are only displayed, not
    ''' stored. Any failure is logged with the version string, and the form is still created.
    ''' </summary>
    Public Sub New(ByVal rasterName As String, ByVal rowCount As Integer, ByVal colCount As Integer, ByVal cellSize As Double, ByVal pixelType As String, ByVal rNoData As Double, ByVal minValue As Double, ByVal maxValue As Double)
        MyBase.New()
        InitializeComponent()
        Try
            labRaster.Text = rasterName
            _rowCount = rowCount
            _colCount = colCount
            _cellSize = cellSize
            _pixelType = pixelType
            _NoData = rNoData
            _size8 = _cellSize * 8
            labCellSize.Text = "Cell size: " & _cellSize.ToString
            labEndRow.Text = _rowCount.ToString
            labEndCol.Text = _colCount.ToString
            labType.Text = "Type: " & _pixelType
            ' The end labels show the last zero-based index, overwriting the counts written a few
            ' lines above.
            labEndCol.Text = (_colCount - 1).ToString
            labEndRow.Text = (_rowCount - 1).ToString
            labMinValue.Text = "Min: " & minValue.ToString
            labMaxValue.Text = "Max: " & maxValue.ToString
            labNodata.Text = "NoData: " & rNoData.ToString

            ' Three grid rows hold the 3 x 3 window. The column count is not set here.
            With dgvCells
                .RowCount = 3
            End With
            ' Bold marks the focal cell, index 4 of the window.
            dgvCells.Rows(1).Cells(1).Style.Font = New Font(DefaultFont, FontStyle.Bold)

            tbPrec.Text = _precision.ToString
        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(msg, Me.Name & ":New", False)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the formCellInspector reference and hands focus back to the application's main
    ''' window, using the window handle taken from m_App. Any failure is ignored.
    ''' </summary>
    Private Sub Me_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            formCellInspector = Nothing
            Dim pApp As IApplication = CType(m_App, IApplication)
            SetForegroundWindow(pApp.hWnd)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Entry point for new data. Null input leaves the form unchanged. The array and coordinates
    ''' are stored before the length check, so an array that is not nine long replaces the stored
    ''' window while the grid keeps its old text. cCol and cRow only feed the labels.
    ''' </summary>
    Friend Function updateCells(ByVal cellValues() As Double, ByVal cCol As Integer, ByVal cRow As Integer, ByVal cellX As Double, ByVal cellY As Double) As Boolean

        Try
            ' Starting min at MaxValue and max at MinValue lets the first valid cell set both. If
            ' all nine cells are NoData, they stay at these extremes, but no valid cell is ever
            ' compared with them.
            Dim minValue As Double = Double.MaxValue
            Dim maxValue As Double = Double.MinValue

            If Not cellValues Is Nothing Then
                _cellValues = cellValues

                _cellX = cellX
                _cellY = cellY

                'Guard
                If _cellValues.Length <> 9 Then
                    Exit Function
                End If

                For i As Integer = 0 To 8
                    If _cellValues(i) <> _NoData Then
                        minValue = Math.Min(minValue, _cellValues(i))
                        maxValue = Math.Max(maxValue, _cellValues(i))
                    End If
                Next


                labCol.Text = cCol.ToString
                labRow.Text = cRow.ToString

                dgvCells.ClearSelection()

                ' Cell i goes to grid row i \ 3 and column i Mod 3. For example, i = 5 lands in
                ' row 1, column 2, east of the centre.
                For i As Integer = 0 To 8
                    If _cellValues(i) <> _NoData Then
                        dgvCells.Rows(i \ 3).Cells(i Mod 3).Value = _cellValues(i).ToString(_precisionString)
                        If _colourOn Then
                            ' With colour on, every cell equal to the lowest valid value turns
                            ' aquamarine and every cell equal to the highest turns salmon, so tied
                            ' cells all get the colour. For example, values 3, 5, 5 and 9 give one
                            ' aquamarine, two plain and one salmon cell. A window with only one
                            ' distinct value stays plain.
                            If minValue <> maxValue Then
                                If _cellValues(i) = minValue Then
                                    dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.Aquamarine
                                ElseIf _cellValues(i) = maxValue Then
                                    dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.LightSalmon
                                Else
                                    dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.FloralWhite
                                End If
                            Else
                                dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.FloralWhite
                            End If
                        Else
                            dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.FloralWhite
                        End If

                    Else
                        dgvCells.Rows(i \ 3).Cells(i Mod 3).Value = "NoData"
                        If _colourOn Then
                            dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.LightGray
                        End If

                    End If

                Next

                ' Details are recomputed after the grid is painted, so they use the new window and
                ' the current mode.
                refreshOption()
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Blanks the labels, grid text and detail boxes but keeps _cellValues. A later precision or
    ''' colour change, which goes through displayCells, therefore redraws the last window.
    ''' </summary>
    Friend Function clearForm() As Boolean

        Try

            labCol.Text = String.Empty
            labRow.Text = String.Empty

            For i As Integer = 0 To 8

                dgvCells.Rows((i \ 3)).Cells(i Mod 3).Value = "NoData"
                If _colourOn Then
                    dgvCells.Rows((i \ 3)).Cells(i Mod 3).Style.BackColor = Color.LightGray
                End If

            Next

            txtDetail1.Text = String.Empty
            txtDetail2.Text = String.Empty

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Repaints the stored window after a precision or colour change, using the same rules as
    ''' updateCells, except that a NoData cell gets its plain background back when colouring is off.
    ''' </summary>
    Private Sub displayCells()
        Dim minValue As Double = Double.MaxValue
        Dim maxValue As Double = Double.MinValue

        Try

            ' Both checks let precision and colour clicks arrive before any data without painting
            ' anything.
            If _cellValues Is Nothing Then
                Exit Sub
            End If

            If _cellValues.Length <> 9 Then
                Exit Sub
            End If

            For i As Integer = 0 To 8
                If _cellValues(i) <> _NoData Then
                    minValue = Math.Min(minValue, _cellValues(i))
                    maxValue = Math.Max(maxValue, _cellValues(i))
                End If
            Next

            dgvCells.ClearSelection()

            For i As Integer = 0 To 8
                If _cellValues(i) <> _NoData Then
                    dgvCells.Rows(i \ 3).Cells(i Mod 3).Value = _cellValues(i).ToString(_precisionString)
                    If _colourOn Then
                        If minValue <> maxValue Then
                            If _cellValues(i) = minValue Then
                                dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.Aquamarine
                            ElseIf _cellValues(i) = maxValue Then
                                dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.LightSalmon
                            Else
                                dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.FloralWhite
                            End If
                        Else
                            dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.FloralWhite
                        End If
                    Else
                        dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.FloralWhite
                    End If
                Else
                    dgvCells.Rows(i \ 3).Cells(i Mod 3).Value = "NoData"
                    If _colourOn Then
                        dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.LightGray
                    Else
                        dgvCells.Rows(i \ 3).Cells(i Mod 3).Style.BackColor = Color.FloralWhite
                    End If
                End If
            Next

            refreshOption()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the detail captions and values for the current mode from the stored window. If no
    ''' window has been stored yet, reading _cellValues(4) throws and the exception is swallowed, so
    ''' the captions change but the boxes keep their previous text.
    ''' </summary>
    Private Sub refreshOption()

        Try

            If _option = "XY" Then
                labDetail1.Text = "Cell center X"
                labDetail2.Text = "Cell center Y"

                ' XY mode needs no calculation. It only formats the stored centre coordinates with
                ' the current precision.
                txtDetail1.Text = _cellX.ToString(_precisionString)
                txtDetail2.Text = _cellY.ToString(_precisionString)

            ElseIf _option = "SA" Then
                labDetail1.Text = "Slope (degrees)"
                labDetail2.Text = "Aspect (degrees)"

                ' Calculations run only when the focal cell has data. Otherwise both boxes are
                ' blanked.
                If _cellValues(4) <> _NoData Then

                    CalculateSlopeAspect()

                    ' Maps the aspect to eight 45-degree sectors centred on the compass points,
                    ' with North split across 337.5 to 360 and 0 to 22.5. For example, a result of
                    ' 200 reads as South. The flat value -1 and exactly 0 fall in no sector and
                    ' get no suffix.
                    Dim aspCompass As String = String.Empty
                    If _calcValue2 > 0 And _calcValue2 <= 22.5 Then aspCompass = " (North)"
                    If _calcValue2 > 22.5 And _calcValue2 <= 67.5 Then aspCompass = " (Northeast)"
                    If _calcValue2 > 67.5 And _calcValue2 <= 112.5 Then aspCompass = " (East)"
                    If _calcValue2 > 112.5 And _calcValue2 <= 157.5 Then aspCompass = " (Southeast)"
                    If _calcValue2 > 157.5 And _calcValue2 <= 202.5 Then aspCompass = " (South)"
                    If _calcValue2 > 202.5 And _calcValue2 <= 247.5 Then aspCompass = " (Southwest)"
                    If _calcValue2 > 247.5 And _calcValue2 <= 292.5 Then aspCompass = " (West)"
                    If _calcValue2 > 292.5 And _calcValue2 <= 337.5 Then aspCompass = " (Northwest)"
                    If _calcValue2 > 337.5 And _calcValue2 <= 360.0 Then aspCompass = " (North)"

                    txtDetail1.Text = _calcValue1.ToString(_precisionString)
                    txtDetail2.Text = _calcValue2.ToString(_precisionString) & aspCompass
                Else

                    txtDetail1.Text = String.Empty
                    txtDetail2.Text = String.Empty
                End If

            ElseIf _option = "FL" Then
                labDetail1.Text = "Flow direction (D8)"
                labDetail2.Text = "Flow direction (DInf)"

                If _cellValues(4) <> _NoData Then

                    CalculateFlowDirection()

                    ' The D8 codes are the powers of two set by CalculateFlowDirection, from 1 for
                    ' East up to 128 for Northeast. A code of 0, meaning no lower neighbour,
                    ' matches none of them and gets no suffix.
                    Dim d8Dir As String = String.Empty
                    If _calcValue1 = 1 Then d8Dir = " (East)"
                    If _calcValue1 = 2 Then d8Dir = " (Southeast)"
                    If _calcValue1 = 4 Then d8Dir = " (South)"
                    If _calcValue1 = 8 Then d8Dir = " (Southwest)"
                    If _calcValue1 = 16 Then d8Dir = " (West)"
                    If _calcValue1 = 32 Then d8Dir = " (Northwest)"
                    If _calcValue1 = 64 Then d8Dir = " (North)"
                    If _calcValue1 = 128 Then d8Dir = " (Northeast)"

                    ' The D-infinity result is in degrees clockwise from North, so the aspect
                    ' sectors apply to it as well. A value of 0 means no downslope facet and gets
                    ' no suffix.
                    Dim aspCompass As String = String.Empty
                    If _calcValue2 > 0 And _calcValue2 <= 22.5 Then aspCompass = " (North)"
                    If _calcValue2 > 22.5 And _calcValue2 <= 67.5 Then aspCompass = " (Northeast)"
                    If _calcValue2 > 67.5 And _calcValue2 <= 112.5 Then aspCompass = " (East)"
                    If _calcValue2 > 112.5 And _calcValue2 <= 157.5 Then aspCompass = " (Southeast)"
                    If _calcValue2 > 157.5 And _calcValue2 <= 202.5 Then aspCompass = " (South)"
                    If _calcValue2 > 202.5 And _calcValue2 <= 247.5 Then aspCompass = " (Southwest)"
                    If _calcValue2 > 247.5 And _calcValue2 <= 292.5 Then aspCompass = " (West)"
                    If _calcValue2 > 292.5 And _calcValue2 <= 337.5 Then aspCompass = " (Northwest)"
                    If _calcValue2 > 337.5 And _calcValue2 <= 360.0 Then aspCompass = " (North)"

                    ' The D8 code is an integer, so it ignores the precision setting.
                    txtDetail1.Text = _calcValue1.ToString("N0") & d8Dir
                    txtDetail2.Text = _calcValue2.ToString(_precisionString) & aspCompass
                Else

                    txtDetail1.Text = String.Empty
                    txtDetail2.Text = String.Empty
                End If

            ElseIf _option = "CV" Then
                labDetail1.Text = "Plan curvature"
                labDetail2.Text = "Profile curvature"

                If _cellValues(4) <> _NoData Then

                    CalculateCurvature()

                    txtDetail1.Text = _calcValue1.ToString(_precisionString)
                    txtDetail2.Text = _calcValue2.ToString(_precisionString)

                Else
                    txtDetail1.Text = String.Empty
                    txtDetail2.Text = String.Empty
                End If

            Else
                labDetail1.Text = String.Empty
                labDetail2.Text = String.Empty
                txtDetail1.Text = String.Empty
                txtDetail2.Text = String.Empty
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lowers the precision by one, down to 0, and repaints the stored window. For example, at 3
    ''' the format N3 shows 1234.5 as 1,234.500 in an English culture, and one click changes it to
    ''' N2.
    ''' </summary>
    Private Sub tsbLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbLeft.Click

        Try
            If _precision > 0 Then
                _precision -= 1

                tbPrec.Text = _precision.ToString
                _precisionString = "N" & _precision.ToString
                displayCells()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Raises the precision by one, up to 18, and repaints the stored window and details with the
    ''' new format.
    ''' </summary>
    Private Sub tsbRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbRight.Click

        Try
            If _precision < 18 Then
                _precision += 1

                tbPrec.Text = _precision.ToString
                _precisionString = "N" & _precision.ToString
                displayCells()
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The mode buttons act as a radio group: every ToolStripButton in ToolStripCell is unchecked,
    ''' the chosen one is checked, and the detail area is redrawn from the stored window.
    ''' </summary>
    Private Sub butCoordinates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCoordinates.Click

        Try
            Dim tsItem As Object
            Dim tsButton As ToolStripButton

            For Each tsItem In ToolStripCell.Items
                If TypeOf tsItem Is ToolStripButton Then
                    tsButton = DirectCast(tsItem, ToolStripButton)
                    tsButton.CheckState = CheckState.Unchecked
                End If
            Next

            butCoordinates.CheckState = CheckState.Checked
            _option = "XY"
            refreshOption()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub butSlopeAspect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butSlopeAspect.Click

        Try

            Dim tsItem As Object
            Dim tsButton As ToolStripButton

            For Each tsItem In ToolStripCell.Items
                If TypeOf tsItem Is ToolStripButton Then
                    tsButton = DirectCast(tsItem, ToolStripButton)
                    tsButton.CheckState = CheckState.Unchecked
                End If
            Next

            butSlopeAspect.CheckState = CheckState.Checked
            _option = "SA"
            refreshOption()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub butCurvature_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCurvature.Click

        Try
            Dim tsItem As Object
            Dim tsButton As ToolStripButton

            For Each tsItem In ToolStripCell.Items
                If TypeOf tsItem Is ToolStripButton Then
                    tsButton = DirectCast(tsItem, ToolStripButton)
                    tsButton.CheckState = CheckState.Unchecked
                End If
            Next

            butCurvature.CheckState = CheckState.Checked
            _option = "CV"
            refreshOption()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub butFlow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butFlow.Click

        Try
            Dim tsItem As Object
            Dim tsButton As ToolStripButton

            For Each tsItem In ToolStripCell.Items
                If TypeOf tsItem Is ToolStripButton Then
                    tsButton = DirectCast(tsItem, ToolStripButton)
                    tsButton.CheckState = CheckState.Unchecked
                End If
            Next

            butFlow.CheckState = CheckState.Checked
            _option = "FL"
            refreshOption()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Estimates the surface gradient from the whole window, weighting the differences that pass
    ''' through the focal row and column twice as much as the corner differences, then converts it
    ''' to slope and aspect in degrees. NoData neighbours take the focal value, and a NoData focal
    ''' cell returns NoData for both results.
    ''' </summary>
    Private Sub CalculateSlopeAspect()
        Dim z(8) As Double
        Dim dCentreZ As Double
        Dim Rad2Deg As Double = 180.0 / Math.PI

        Try
            'Fill array z and calculate slope
            If _cellValues Is Nothing Then
                Exit Sub
            End If

            dCentreZ = _cellValues(4)

            'Guard for nodata
            If dCentreZ = _NoData Then
                _calcValue1 = _NoData
                _calcValue2 = _NoData
                Exit Sub
            End If

            ' Substituting the focal value stops a missing neighbour from acting as a cliff. If
            ' every neighbour is missing, the slope is 0 and the aspect is -1.
            For i As Integer = 0 To 8
                If _cellValues(i) = _NoData Then
                    z(i) = dCentreZ
                Else
                    z(i) = _cellValues(i)
                End If
            Next

            'dz/dy (i.e. North-South slope)
            Dim dzdy As Double = ((z(0) - z(6)) + 2 * (z(1) - z(7)) + (z(2) - z(8))) / _size8
            'dz/dx (i.e. East-West slope)
            Dim dzdx As Double = ((z(8) - z(6)) + 2 * (z(5) - z(3)) + (z(2) - z(0))) / _size8

            'Slope combines NS and EW slopes
            Dim slopeRadians As Double = Math.Sqrt(dzdx * dzdx + dzdy * dzdy)
            'Get slope value in degrees
            _calcValue1 = Math.Atan(slopeRadians) * Rad2Deg

            'Aspect
            If dzdx <> 0 Then
                ' Aspect is in degrees clockwise from North, facing downhill. With dzdx = 1 and
                ' dzdy = 0 (east side higher), it is 180 - 0 + 90 = 270, West. With dzdx = -1, it
                ' is 90, East. For any non-zero dzdx, the result lies strictly between 0 and 360.
                _calcValue2 = 180.0 - ((Math.Atan(dzdy / dzdx)) * Rad2Deg) + 90.0 * (dzdx / Math.Abs(dzdx))
            ElseIf dzdy > 0 Then
                ' With no east-west change, a higher north side gives South (180), a lower north
                ' side gives North (360), and a flat window gets -1.
                _calcValue2 = 180.0
            ElseIf dzdy < 0 Then
                _calcValue2 = 360.0
            Else
                _calcValue2 = -1
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Computes plan and profile curvature at the focal cell. It uses the four orthogonal
    ''' neighbours for the first and second differences and the four corners for the cross term.
    ''' NoData neighbours take the focal value, as in CalculateSlopeAspect, and both results are
    ''' scaled by 200, with plan curvature negated.
    ''' </summary>
    Private Sub CalculateCurvature()
        Dim z(8) As Double
        Dim dCentreZ As Double
        ' length is the span between opposite orthogonal neighbours. length2 is one cell width
        ' squared, and length4s is four times that, for the cross term.
        Dim length As Double = _cellSize * 2
        Dim length4 As Double = _cellSize * 4
        Dim length8 As Double = _cellSize * 8
        Dim length2 As Double = _cellSize * _cellSize
        Dim length4s As Double = length2 * 4

        Try

            'Fill array z and calculate curvature
            If _cellValues Is Nothing Then
                Exit Sub
            End If

            dCentreZ = _cellValues(4)

            'Guard for nodata
            If dCentreZ = _NoData Then
                _calcValue1 = _NoData
                _calcValue2 = _NoData
                Exit Sub
            End If

            For i As Integer = 0 To 8
                If _cellValues(i) = _NoData Then
                    z(i) = dCentreZ
                Else
                    z(i) = _cellValues(i)
                End If
            Next

            'Finite difference in the x direction using two pixels
            Dim dZdX As Double = (z(5) - z(3)) / length
            'Finite difference in the y direction using two pixels
            Dim dZdY As Double = (z(1) - z(7)) / length

            'Guard against division by zero
            If dZdX = 0 AndAlso dZdY = 0 Then
                ' With no first-order slope there is no direction to measure along, so both
                ' curvatures are reported as 0 instead of dividing by zero.
                _calcValue1 = 0
                _calcValue2 = 0
                Exit Sub
            End If

            ' Worked example: with cell size 1 and every value 2 except west 1 and east 5, dZdX =
            ' 2, dZdY = 0 and d2ZdX2 = 1, with the other terms 0. Plan curvature is then 0, and
            ' profile curvature is 200 * (1 * 4) / 4 = 200.
            Dim d2ZdX2 As Double = (((z(3) + z(5)) / 2) - dCentreZ) / length2
            Dim d2ZdY2 As Double = (((z(1) + z(7)) / 2) - dCentreZ) / length2
            Dim d2ZdXY As Double = ((-z(0)) + z(2) + z(6) - z(8)) / (length4s)
            Dim dZdXSq As Double = (dZdX * dZdX)
            Dim dZdYSq As Double = (dZdY * dZdY)

            ' Calculate curvature based on finite elements
            ' equations from
            '
            ' Zevenbergen, L.W. and C.R. Thorne, 1987,
            'The 3D analysis of landform systems: Earth Surface Processes and Landforms, v. 12, p. 47-56.

            'Plan curvature
            _calcValue1 = -200 * ((d2ZdX2 * dZdYSq) + (d2ZdY2 * dZdXSq) - (d2ZdXY * dZdX * dZdY)) / (dZdXSq + dZdYSq)

            'Profile curvature
            _calcValue2 = 200 * ((d2ZdX2 * (dZdX ^ 2)) + (d2ZdY2 * (dZdY ^ 2)) + (d2ZdXY * dZdX * dZdY)) / ((dZdX ^ 2) + (dZdY ^ 2))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Computes two flow directions for the focal cell: a D8 code in _calcValue1 and a D-infinity
    ''' angle, in degrees clockwise from North, in _calcValue2. NoData neighbours are skipped rather
    ''' than replaced. A NoData focal cell returns NoData for both results, and 0 in either result
    ''' means no lower neighbour was found.
    ''' </summary>
    Private Sub CalculateFlowDirection()

        Dim z(7) As Double
        Dim dCentreZ As Double
        Dim s As Double
        Dim flowDirection As Integer
        Dim maxFlow As Double = Double.MinValue
        Dim dx As Double = Math.Sqrt(2)
        Dim facetAc As Double
        Dim facetAf As Double
        Dim col1, row1, col2, row2 As Integer
        Dim elev1 As Double
        Dim elev2 As Double
        Dim facetAngle As Double
        Dim dSlope As Double
        Dim downSlopeC1 As Double
        Dim downSlopeC2 As Double
        ' dd pairs with z: even indices (E, S, W, N) are orthogonal neighbours and get the square
        ' root of 2, while odd indices are diagonal neighbours and get 1.
        Dim dd() As Double = {dx, 1, dx, 1, dx, 1, dx, 1}

        Try

            If _cellValues Is Nothing Then
                Exit Sub
            End If

            dCentreZ = _cellValues(4)

            'Guard for nodata
            If dCentreZ = _NoData Then
                _calcValue1 = _NoData
                _calcValue2 = _NoData
                Exit Sub
            End If

            'Neighbours clockwise from East: E, SE, S, SW, W, NW, N, NE
            z(0) = _cellValues(5)
            z(1) = _cellValues(8)
            z(2) = _cellValues(7)
            z(3) = _cellValues(6)
            z(4) = _cellValues(3)
            z(5) = _cellValues(0)
            z(6) = _cellValues(1)
            z(7) = _cellValues(2)

            'D8 flow direction: the steepest drop to one of the eight neighbours.
            'Orthogonal drops are weighted by the square root of 2 and diagonal drops by 1,
            'which ranks them in the same order as drop / distance.
            For i As Integer = 0 To 7
                'NoData neighbours are not considered
                If z(i) = _NoData Then
                    'Do nothing
                Else

                    ' Calc direction of steepest descent
                    s = CSng(((dCentreZ - z(i)) / _cellSize) * dd(i))

                    ' Strict > keeps the first of equal scores in clockwise order from East. s is
                    ' rounded to Single first, so drops that are equal at that precision tie. For
                    ' example, with cell size 10 and centre 100, East at 90 scores 1.414 and
                    ' Southeast at 80 scores 2, so Southeast wins with code 1 << 1 = 2.
                    If s > maxFlow Then
                        maxFlow = s
                        flowDirection = 1 << i

                    End If

                End If
            Next

            ' A best score of 0 or less means every valid neighbour is level or higher, which is
            ' reported as 0. If all eight neighbours are NoData, maxFlow stays at its starting
            ' minimum and the result is also 0.
            If maxFlow > 0 Then
                _calcValue1 = flowDirection
            Else
                _calcValue1 = 0
            End If

            'D-infinity flow direction: steepest descent over the eight triangular facets
            'formed by the focal cell and pairs of adjacent neighbours.

            'Column and row of the focal cell in the 3 x 3 window
            Dim ii As Integer = 1
            Dim jj As Integer = 1
            Dim indX1 As Integer = 3
            Dim indY1 As Integer = 3
            'Facet multipliers
            Dim iC1() As Integer = {0, 1, 1, 2, 2, 3, 3, 4}
            ' Facet i runs counter-clockwise from East: 0 is E-NE, 1 is N-NE, 2 is N-NW, 3 is
            ' W-NW, 4 is W-SW, 5 is S-SW, 6 is S-SE and 7 is E-SE. iC1 counts the quarter turns to
            ' the facet's orthogonal edge, and jC1 says whether the angle inside the facet is
            ' added or subtracted, so facet 1 gives 90 degrees minus its angle.
            Dim jC1() As Integer = {1, -1, 1, -1, 1, -1, 1, -1}
            'Column / row offsets of the first (orthogonal) neighbour of each facet
            Dim jC2() As Integer = {1, 0, 0, -1, -1, 0, 0, 1}
            Dim ii2() As Integer = {0, -1, -1, 0, 0, 1, 1, 0}
            'Column / row offsets of the second (diagonal) neighbour of each facet
            Dim ij3() As Integer = {1, 1, -1, -1, -1, -1, 1, 1}
            Dim ji3() As Integer = {-1, -1, -1, -1, 1, 1, 1, 1}

            'Largest angle within a facet (45 degrees)
            Dim angle45 As Double = Math.Atan(1)
            'Diagonal distance between cell centres
            Dim dDiagonalDist As Double = _cellSize * 1.4142135623730951

            ' Starts below any real slope so the first downslope facet is always taken. The
            ' initial 360 survives only when no facet qualifies, and it is then replaced by 0
            ' below.
            maxFlow = Single.MinValue
            Dim dinfDirection As Double = 360

            ' Because of >= below, a tie on dSlope goes to the later facet, whereas the D8 loop
            ' keeps the first steepest neighbour.
            For i As Integer = 0 To 7

                facetAc = iC1(i)
                facetAf = jC1(i)

                col1 = ii + jC2(i)
                row1 = jj + ii2(i)
                col2 = ii + ij3(i)
                row2 = jj + ji3(i)

                ' Both neighbour positions must fall inside the 3 x 3 window. Because every offset
                ' around the centre is -1, 0 or 1, each facet passes this test.
                If (col1 >= 0 And col1 <= indX1 - 1 And col2 >= 0 And col2 <= indX1 - 1) AndAlso _
                   (row1 >= 0 And row1 <= indY1 - 1 And row2 >= 0 And row2 <= indY1 - 1) Then

                    ' The window index is column + row * 3. For facet 0, that gives 2 + 1 * 3 = 5
                    ' (East) and 2 + 0 * 3 = 2 (Northeast).
                    elev1 = _cellValues(ii + jC2(i) + (jj + ii2(i)) * indX1)
                    elev2 = _cellValues(ii + ij3(i) + (jj + ji3(i)) * indX1)

                    'Guard against nodata values
                    If elev1 <> _NoData AndAlso elev2 <> _NoData Then

                        ' When both neighbours are lower, the steepest line inside the triangle
                        ' comes from the drop towards the orthogonal neighbour and the drop from
                        ' there to the diagonal neighbour.
                        If dCentreZ > elev1 AndAlso dCentreZ > elev2 Then

                            'Slope towards the first neighbour
                            downSlopeC1 = (dCentreZ - elev1) / _cellSize
                            If downSlopeC1 = 0 Then downSlopeC1 = 1.0E-05
                            'Slope from the first to the second neighbour
                            downSlopeC2 = (elev1 - elev2) / _cellSize

                            ' Worked example with cell size 10, centre 100, first neighbour (E) 90
                            ' and second neighbour (NE) 85: downSlopeC1 = 1, downSlopeC2 = 0.5,
                            ' the facet angle is atan(0.5) = 26.57 degrees and dSlope = 1.118.
                            facetAngle = Math.Atan(downSlopeC2 / downSlopeC1)

                            dSlope = Math.Pow(Math.Pow(downSlopeC1, 2.0) + Math.Pow(downSlopeC2, 2.0), 0.5)
                            If downSlopeC1 < 0 AndAlso downSlopeC2 < 0 Then dSlope = -1 * dSlope
                            If downSlopeC1 < 0 AndAlso downSlopeC2 = 0 Then dSlope = -1 * dSlope
                            If downSlopeC1 = 0 AndAlso downSlopeC2 < 0 Then dSlope = -1 * dSlope
                            If downSlopeC1 = 0.001 AndAlso downSlopeC2 < 0 Then dSlope = -1 * dSlope

                            'Keep the direction within the facet
                            If facetAngle < 0 OrElse facetAngle > angle45 Then

                                ' An angle below 0 means the diagonal neighbour is higher than the
                                ' orthogonal one, so flow follows the orthogonal edge with slope
                                ' downSlopeC1. An angle above 45 degrees would leave the facet, so
                                ' the diagonal edge is used instead, with the drop over the
                                ' diagonal distance.
                                If facetAngle < 0 Then
                                    facetAngle = 0
                                    dSlope = downSlopeC1
                                Else
                                    facetAngle = angle45
                                    dSlope = (dCentreZ - elev2) / dDiagonalDist
                                End If

                            End If

                            ' Save flow direction if the slope is the steepest so far
                            If dSlope >= maxFlow AndAlso dSlope <> 1.0E-05 Then
                                maxFlow = dSlope
                                dinfDirection = facetAf * facetAngle + facetAc * (Math.PI / 2.0)
                            End If

                        ElseIf dCentreZ > elev1 OrElse dCentreZ > elev2 Then

                            ' When only one neighbour is lower, flow takes that facet edge,
                            ' orthogonal at angle 0 or diagonal at 45 degrees, with the drop over
                            ' its distance. Facets where neither neighbour is lower are skipped.
                            If dCentreZ > elev1 Then
                                facetAngle = 0
                                dSlope = (dCentreZ - elev1) / _cellSize
                            Else
                                facetAngle = angle45
                                dSlope = (dCentreZ - elev2) / dDiagonalDist
                            End If

                            If dSlope >= maxFlow AndAlso dSlope <> 1.0E-05 Then
                                maxFlow = dSlope
                                dinfDirection = facetAf * facetAngle + facetAc * (Math.PI / 2.0)
                            End If

                        End If
                    End If
                End If
            Next

            If maxFlow <= 0 Then
                dinfDirection = 0
            Else
                'Convert from radians counter clockwise from East to degrees clockwise from North
                dinfDirection = Math.Round(dinfDirection * (180 / Math.PI), 1)
                ' Continuing the worked example: facet 0 at 26.57 degrees rounds to 26.6, then 450
                ' - 26.6 = 423.4, and subtracting 360 gives 63.4, Northeast. Due East (0) becomes
                ' 90, and due North (90) becomes 360.
                dinfDirection = 360 - dinfDirection + 90

                If dinfDirection > 360 Then
                    dinfDirection -= 360
                End If
            End If

            _calcValue2 = dinfDirection

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the chosen state on the drop-down button by copying the menu item's image, then
    ''' repaints the stored window through displayCells.
    ''' </summary>
    Private Sub ColorOnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorOnToolStripMenuItem.Click
        _colourOn = True
        tssbColorCoding.Image = ColorOnToolStripMenuItem.Image
        displayCells()

    End Sub

    ''' <summary>
    ''' With colour off, displayCells returns every cell to FloralWhite, NoData cells included.
    ''' </summary>
    Private Sub ColorOffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorOffToolStripMenuItem.Click
        _colourOn = False
        tssbColorCoding.Image = ColorOffToolStripMenuItem.Image
        displayCells()

    End Sub

End Class
