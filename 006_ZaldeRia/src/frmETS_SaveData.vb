''' <summary>
''' Shows profile positions and heights in dgvSurface for the surface chosen in cmbSurface and can
''' save the grid as a comma-separated text file. Before selecting anything, the caller must set
''' pPolyline and add surface names to cmbSurface after the "All" entry the constructor inserts.
''' Each selection looks up profiles by name in the main form's cControl.ColProfiles and rebuilds
''' the rows. "All" merges every surface's stations into one sorted list, with one column per
''' surface. Export writes the grid as it stands and then closes the dialog with OK.
''' </summary>
Public Class frmETS_SaveData
    Private _mainForm As frmETS_Profile
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline

    ''' <summary>
    ''' The main form is kept so that later selections can reach its profile collection.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Me._mainForm = mainForm
            Me.cmbSurface.Items.Add("All")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            Dim saveResults As Boolean

            If Me.fileSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The Using block flushes and closes the file before the result message is shown.
                Using sw As System.IO.StreamWriter = New System.IO.StreamWriter(Me.fileSaveDialog.FileName)
                    saveResults = exportData(sw)
                End Using

                If saveResults = True Then
                    MsgBox("Data exported to " & Me.fileSaveDialog.FileName)
                Else
                    MsgBox("Error ocurred data export.Please see Log file for details.")
                End If

                ' The dialog closes with OK even when exportData returned False.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":btnExport_Click", False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
        End Try
    End Sub


    Private Sub cmbSurface_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSurface.TextChanged, cmbSurface.SelectedIndexChanged
        Try

            Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
            Dim currColumnText As String = Me.cmbSurface.Text
            pPoint = New ESRI.ArcGIS.Geometry.Point
            Dim stationList As New List(Of Double)

            ' Rows are cleared on every text or index change, so the grid always reflects only the
            ' current selection.
            dgvSurface.Rows.Clear()

            If Me.cmbSurface.Text = "All" Then

                ''***********Clear columns from previous selection*******
                While Me.dgvSurface.ColumnCount > 3
                    ' Keeps the first three columns and drops any surface columns left by an
                    ' earlier selection.
                    dgvSurface.Columns.RemoveAt(3)
                End While
                ''***********************************************

                ''***********Add Columns for each surface*************
                Dim pProfile As ZaldeRia.ZalsaZo.Profile
                For Each item As Object In Me.cmbSurface.Items
                    Dim text As String = item.ToString
                    If text <> "All" Then
                        Me.dgvSurface.Columns.Add(text, text)

                        ' Profiles are keyed by the same name that labels the combo item and its
                        ' grid column.
                        pProfile = Me._mainForm.cControl.ColProfiles.Item(text)

                        For Each pProfPoint As ZaldeRia.ZalsaZo.profPoint In pProfile.pointList
                            ' This merges stations by exact Double equality: surfaces with
                            ' stations 0, 10, 20 and 0, 15 give 0, 10, 15, 20.
                            If Not stationList.Contains(pProfPoint.Station) Then
                                stationList.Add(pProfPoint.Station)
                            End If
                        Next

                    End If
                Next

                stationList.Sort()
                ''************Fill the values for each surface****************
                Dim index As Integer
                For Each station As Double In stationList
                    ' With the ratio flag False, the station is a distance along the polyline, and
                    ' esriNoExtension keeps points beyond either end on the polyline's endpoints.
                    Me.pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, station, False, pPoint)

                    index = Me.dgvSurface.Rows.Add
                    With Me.dgvSurface.Rows.Item(index)
                        .Cells("colX").Value = pPoint.X
                        .Cells("colY").Value = pPoint.Y
                        .Cells("colStation").Value = station

                        For Each item As Object In Me.cmbSurface.Items
                            Dim text As String = item.ToString
                            If text <> "All" Then
                                ' Heights come from ETS_GetPointZValue at the point's position
                                ' rather than from each profile's own list, so every surface gets
                                ' a value on every merged station.
                                .Cells(text).Value = ETSProfiles.ETS_GetPointZValue(text, pPoint)
                            End If
                        Next

                    End With

                Next



                ' Returning here skips the single-surface path below.
                Exit Sub
            End If

            While Me.dgvSurface.ColumnCount > 3
                dgvSurface.Columns.RemoveAt(3)
            End While

            ' The column's name and header are both the surface text, which lets the cells be
            ' addressed by that text further down.
            Me.dgvSurface.Columns.Add(Me.cmbSurface.Text, Me.cmbSurface.Text)

            Dim currProfile As ZaldeRia.ZalsaZo.Profile = Me._mainForm.cControl.ColProfiles.Item(currColumnText)

            For Each pProfPoint As ZaldeRia.ZalsaZo.profPoint In currProfile.pointList
                Dim rowIndex As Integer
                ' A single point object is reused for every row, and its X and Y are copied into
                ' cells before the next query overwrites them.
                Me.pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pProfPoint.Station, False, pPoint)

                rowIndex = Me.dgvSurface.Rows.Add
                With Me.dgvSurface.Rows.Item(rowIndex)
                    .Cells("colX").Value = pPoint.X
                    .Cells("colY").Value = pPoint.Y
                    .Cells("colStation").Value = pProfPoint.Station
                    ' In this path, heights come straight from the profile's own points, so rows
                    ' match that profile's stations only.
                    .Cells(Me.cmbSurface.Text).Value = pProfPoint.Height

                End With

            Next

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":cmbSurface_TextChanged", False)
        End Try
    End Sub

    Private Function exportData(ByVal sw As System.IO.StreamWriter) As Boolean
        Dim delimiter As String = ","

        Try
            ' The header row uses the column header texts, separated by commas without a trailing
            ' delimiter.
            For colIndex As Integer = 0 To dgvSurface.Columns.Count - 1
                sw.Write(dgvSurface.Columns(colIndex).HeaderText)
                If colIndex < dgvSurface.Columns.Count - 1 Then sw.Write(delimiter)
            Next

            sw.WriteLine()

            For rowIndex As Integer = 0 To dgvSurface.Rows.Count - 1
                Dim row As DataGridViewRow = dgvSurface.Rows(rowIndex)
                For colIndex As Integer = 0 To row.Cells.Count - 1
                    ' Cell values are written with ToString and no quoting, in the same column
                    ' order as the header.
                    sw.Write(row.Cells(colIndex).Value.ToString)
                    If colIndex < row.Cells.Count - 1 Then sw.Write(delimiter)
                Next
                sw.WriteLine()
            Next

            exportData = True

        Catch ex As Exception
            ' Failure is logged and reported as False, and any lines already written stay in the
            ' file.
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":exportData", False)
            exportData = False
        End Try
    End Function
End Class
