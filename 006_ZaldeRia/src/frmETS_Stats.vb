Imports System.Math
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Public Class frmETS_Stats
    Private _mainForm As frmETS_Profile

    'Where the selected profile is stored
    Public pPolyline As IPolyline

    Public Sub New(ByRef mainForm As frmETS_Profile)
        InitializeComponent()

        Try
            'Store the main form
            _mainForm = mainForm

            'Color in column
            Dim hdr As DataGridViewColumn = dgvSurface.Columns("colHeader")
            hdr.DefaultCellStyle.BackColor = SystemColors.Control

            Dim col As DataGridViewColumn = dgvSurface.Columns("colValue")
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Catch ex As Exception
            ' Setup errors are logged and not rethrown, so the form still opens with the default
            ' styling.
            Dim msg As String = ex.Message & ET_GetVerString()
            Dim logKey As String = Me.Name & ":New"
            ET_WriteLogEntry(msg, logKey, False)
        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim res As Boolean
        Try
            Dim saveFile = fileSaveDialog.ShowDialog ' Opens a dialog to get the filename and location

            If saveFile = DialogResult.OK Then
                'User clicked on OK
                Using fileWriter = New IO.StreamWriter(fileSaveDialog.FileName)
                    res = Me.exportData(fileWriter)
                End Using
                If res = True Then
                    MsgBox("Data exported to " & fileSaveDialog.FileName)
                Else
                    MsgBox("Error ocurred in data export. Please see Log file for details.")
                End If

                ' The dialog closes after an export attempt whether it succeeded or not.
                Me.DialogResult = DialogResult.OK ' Close the dialog with the Ok result
                Me.Close()
            End If
        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            Dim logKey As String = Me.Name & ":btnExport_Click"
            ET_WriteLogEntry(msg, logKey, False)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = DialogResult.Cancel ' Close the dialog with the Cancel result
            Me.Close()
        Catch ex As Exception
            'Program Error
        End Try
    End Sub

    Private Sub cmbSurface_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSurface.TextChanged, cmbSurface.SelectedIndexChanged
        Try
            Dim selSurfaceName As String = cmbSurface.Text
            ' The old rows are cleared first, so choosing another surface replaces the figures
            ' instead of appending to them.
            dgvSurface.Rows.Clear()

            Dim pntCnt As Integer = 0
            Dim crntPnt, prevPnt As ZalsaZo.profPoint
            Dim dist2D, dist3D, slpAng, dgrs, dHeigt, length2D, length3D As Double
            Dim length2DFlt, length2DNoData As Double
            Dim lengthAngUP, lengthAngDn As Double
            Dim aveSlpAngUP, aveSlpAngDn As Double
            Dim maxSlpAnDn, maxSlpAnUp As Double
            Dim zMax, zMin As Double
            Dim rowIndex As Integer
            Dim row As DataGridViewRow
            Dim prof As ZalsaZo.Profile
            Dim dHorzUp, dVertUp, dHorzDn, dVertDn As Double

            'Traverse profile line setting values
            pntCnt = 0
            ' The maxima start at 0, so a profile with no uphill or downhill segment reports 0 for
            ' that direction.
            maxSlpAnUp = 0
            maxSlpAnDn = 0
            length2DNoData = 0

            prof = _mainForm.cControl.ColProfiles(selSurfaceName)

            ' The first point only seeds prevPnt and the range. Totals start from the second
            ' point.
            For Each crntPnt In prof.pointList
                If pntCnt = 0 Then
                    'First Point on the surface
                    prevPnt = crntPnt   'Keep context for next point

                    ' A height of -1000000000.0 marks a point with no height data, so it cannot
                    ' seed the elevation range.
                    If prevPnt.Height <> dNoData Then
                        zMax = prevPnt.Height
                        zMin = prevPnt.Height
                    Else
                        ' With a no-data first point these opposite extremes let the first valid
                        ' height replace both. If no point has a height they stay and are shown
                        ' as -999999.00 and 999999.00.
                        zMax = -999999
                        zMin = 999999
                    End If

                Else 'Add to totals for all other points
                    crntPnt = crntPnt

                    ' Taking the station difference keeps length2D measured along the profile from
                    ' its first point.
                    dist2D = crntPnt.Station - prevPnt.Station     '2D distance, done this way so initial station is the start of profile
                    length2D += dist2D

                    ' A segment with a no-data end adds only to the 2D length and the no-data
                    ' length. It never adds to the 3D, uphill, downhill or flat totals.
                    If Not (prevPnt.Height = dNoData) And Not (crntPnt.Height = dNoData) Then
                        'calculate dist3D from dist2D and height delta
                        dHeigt = crntPnt.Height - prevPnt.Height    'Elevation change
                        dgrs = Math.Atan2(dHeigt, dist2D)           'Get Radians
                        slpAng = dgrs * (180 / Math.PI)             'Slope angle in degrees
                        ' For example, a run of 3 and a rise of 4 give a 3D length of 5.
                        dist3D = Math.Sqrt((dist2D * dist2D) + (dHeigt * dHeigt))
                        length3D += dist3D                          'Add to total 3D length

                        If slpAng > 0 Then  'Uphill
                            lengthAngUP += dist3D

                            dHorzUp += dist2D
                            dVertUp += dHeigt

                            'Replace Max uphill slope angle if new angle is larger
                            If slpAng > maxSlpAnUp Then
                                maxSlpAnUp = slpAng
                            End If

                        ElseIf slpAng < 0 Then  'Downhill
                            lengthAngDn += dist3D

                            dHorzDn += dist2D
                            dVertDn += dHeigt

                            'Replace Max downhill slope angle if new angle is larger
                            If Math.Abs(slpAng) > maxSlpAnDn Then
                                maxSlpAnDn = Math.Abs(slpAng)
                            End If
                        Else
                            'Flat
                            length2DFlt += dist2D   'Add to the flat distance
                        End If

                    Else
                        'One of the nodes has no height data
                        length2DNoData += dist2D
                    End If

                    'Capture elevation change for Max, Min check, also for a point that follows a no-data point
                    If crntPnt.Height <> dNoData Then
                        If crntPnt.Height > zMax Then
                            zMax = crntPnt.Height
                        End If
                        If crntPnt.Height < zMin Then
                            zMin = crntPnt.Height
                        End If
                    End If

                    prevPnt = crntPnt   'keep context for the next point
                End If
                pntCnt += 1
            Next

            'Compute Values
            If lengthAngUP > 0 Then
                ' The average slope is the total rise over the total run, not the mean of the
                ' segment angles. For example, runs of 10 and 10 with rises of 1 and 3 give
                ' Atan(4/20) = 11.31 degrees.
                dgrs = Math.Atan2(dVertUp, dHorzUp)
                aveSlpAngUP = Math.Abs(dgrs * (180 / Math.PI))
            Else
                aveSlpAngUP = 0
            End If

            If lengthAngDn > 0 Then
                ' dVertDn is negative, so the angle comes out negative and Abs reports it as a
                ' positive size. For example, Atan2(-5, 50) = -5.71, shown as 5.71.
                dgrs = Math.Atan2(dVertDn, dHorzDn)
                aveSlpAngDn = Math.Abs(dgrs * (180 / Math.PI))
            Else
                aveSlpAngDn = 0
            End If

            'Add the data to the grid
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Surface"
            row.Cells("colValue").Value = selSurfaceName
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "2D Length"
            row.Cells("colValue").Value = length2D.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "3D Length"
            row.Cells("colValue").Value = length3D.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Z Max"
            row.Cells("colValue").Value = zMax.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Z Min"
            row.Cells("colValue").Value = zMin.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Length Uphill"
            row.Cells("colValue").Value = lengthAngUP.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Length Downhill"
            row.Cells("colValue").Value = lengthAngDn.ToString("F2")
            ' The flat and no-data rows are added only when non-zero, so the number of grid rows
            ' and exported lines varies.
            If length2DFlt > 0 Then
                rowIndex = dgvSurface.Rows.Add()
                row = dgvSurface.Rows.Item(rowIndex)
                row.Cells("colHeader").Value = "Length of Flat Surface"
                row.Cells("colValue").Value = length2DFlt.ToString("F2")
            End If
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Average Slope Uphill"
            row.Cells("colValue").Value = aveSlpAngUP.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Average Slope Downhill"
            row.Cells("colValue").Value = aveSlpAngDn.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Maximum Slope Uphill"
            row.Cells("colValue").Value = maxSlpAnUp.ToString("F2")
            rowIndex = dgvSurface.Rows.Add()
            row = dgvSurface.Rows.Item(rowIndex)
            row.Cells("colHeader").Value = "Maximum Slope Downhill"
            row.Cells("colValue").Value = maxSlpAnDn.ToString("F2")

            If length2DNoData > 0 Then
                rowIndex = dgvSurface.Rows.Add()
                row = dgvSurface.Rows.Item(rowIndex)
                row.Cells("colHeader").Value = "Length With No Data"
                row.Cells("colValue").Value = length2DNoData.ToString("F2")
            End If

        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            Dim logKey As String = Me.Name & ":cmbSurface_TextChanged"
            ET_WriteLogEntry(msg, logKey, False)
        End Try
    End Sub

    Private Function exportData(ByVal sw As StreamWriter) As Boolean
        'Exports displayed data to the text file in a comma delimited format in the format of Heading, Value
        Dim delim As String = ","   'Delimitor is a comma
        Try
            Dim row As DataGridViewRow
            Dim iRow, iColIndex As Integer
            ' Rows are written in grid order as Header,Value. An empty grid gives an empty file
            ' and still returns True.
            For iRow = 0 To dgvSurface.Rows.Count - 1
                row = dgvSurface.Rows(iRow)
                For iColIndex = 0 To row.Cells.Count - 1
                    sw.Write(row.Cells(iColIndex).Value.ToString)
                    If iColIndex < row.Cells.Count - 1 Then
                        sw.Write(delim)
                    End If
                Next iColIndex
                sw.WriteLine()
            Next iRow
            Return True

        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            Dim logKey As String = Me.Name & ":exportData"
            ET_WriteLogEntry(msg, logKey, False)
            Return False
        End Try
    End Function

End Class
