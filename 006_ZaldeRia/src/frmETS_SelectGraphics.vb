''' <summary>
''' Form whose buttons pass the name, type and mode chosen in its combo boxes to the ET_ selection
''' routines, show the returned count of selected graphics, and reset that count to zero after
''' grouping or deleting them.
''' </summary>
Friend Class frmETS_SelectGraphics
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdGroupElements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGroupElements.Click
        ET_GroupSelectedGraphics()
        labSelected.Text = "0"
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ET_DeleteSelectedGraphics()
        labSelected.Text = "0"
    End Sub

    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Dim i As Long
        Dim s As String

        ' Only the first space-separated word of the mode entry is passed on, so an entry such as
        ' "Exact match" gives "Exact".
        s = Split(cmbHow.Text, " ")(0)
        i = ET_SelectGraphicsByName(cmbNames.Text, cmbTypes.Text, s)

        ' The Long count is turned into label text by implicit conversion.
        labSelected.Text = i
    End Sub
End Class
