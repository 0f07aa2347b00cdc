''' <summary>
''' Line-of-sight settings: edits the My.Settings.Vis* values. OK saves them and recalculates the
''' visibility of the open chart; Cancel leaves them unchanged.
''' </summary>
Public Class frmETS_LosOptions
    ''' <summary>
    ''' This is the profile form whose chart is recalculated on OK. It may be Nothing, and then OK
    ''' only stores the settings.
    ''' </summary>
    Private _mainForm As frmETS_Profile

    Public Sub New(ByRef mainForm As frmETS_Profile)

        ' This call is required by the designer.
        InitializeComponent()

        _mainForm = mainForm

    End Sub

    ''' <summary>
    ''' Fills the lists and loads every control from My.Settings. Errors are only logged.
    ''' </summary>
    Public Sub initProperties()
        Try
            ' The lists are appended to and never cleared, so a second call to initProperties
            ' would list every width and style twice.
            For i As Integer = 1 To 10
                cmbLineWidth.Items.Add(i.ToString)
            Next
            cmbLineStyle.Items.AddRange(New Object() {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"})
            txtObserverOffset.Text = My.Settings.VisObserverOffset.ToString
            txtTargetOffset.Text = My.Settings.VisTargetOffset.ToString
            btnColorVisible.BackColor = My.Settings.VisColorVisible
            btnColorInvisible.BackColor = My.Settings.VisColorInvisible
            btnColorNoData.BackColor = My.Settings.VisColorNoData
            ' Setting Text rather than picking an index lets a stored width or style show even
            ' when it is not one of the listed entries.
            cmbLineWidth.Text = My.Settings.VisLineWidth.ToString
            cmbLineStyle.Text = My.Settings.VisLineStyle
            chkEarthCurv.Checked = My.Settings.VisEarthCurv
            chkRefraction.Checked = My.Settings.VisRefraction
            txtRefraction.Text = My.Settings.VisRefractionValue.ToString
            chkRadio.Checked = My.Settings.VisRadio
            txtRadio.Text = My.Settings.VisRadioValue.ToString
            chkBreaklines.Checked = My.Settings.VisDrawBreaklines
            txtRotationAngle.Text = My.Settings.VisRotationAngle.ToString
            chkDeletePrev.Checked = My.Settings.VisDeletePrev
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":initProperties", False)
        End Try
    End Sub

    Private Sub txtNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtObserverOffset.KeyPress,
        txtTargetOffset.KeyPress, txtRefraction.KeyPress, txtRadio.KeyPress, txtRotationAngle.KeyPress
        ' With bNegative False a minus sign is refused, so these boxes only take typed
        ' non-negative numbers. Pasted text does not pass through KeyPress, which is why OK checks
        ' every box again with IsNumeric.
        e.Handled = ET_CheckNumber(DirectCast(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub btnColor_Click(sender As Object, e As EventArgs) Handles btnColorVisible.Click, btnColorInvisible.Click, btnColorNoData.Click
        Dim btn As Button = DirectCast(sender, Button)
        colorDialog.Color = btn.BackColor
        ' Any result except Cancel takes the chosen colour. It stays on the button only until OK
        ' copies it into My.Settings.
        If colorDialog.ShowDialog() <> DialogResult.Cancel Then btn.BackColor = colorDialog.Color
    End Sub

    Private Sub btnDefaults_Click(sender As Object, e As EventArgs) Handles btnDefaults.Click
        ' Only the refraction and radio values go back to their defaults. Their check boxes and
        ' all other fields stay as they are, and nothing is stored until OK.
        txtRefraction.Text = My.Settings.defaultRefractionValue.ToString
        txtRadio.Text = My.Settings.defaultRadioValue.ToString
    End Sub

    ''' <summary>
    ''' A value that is not a number, or a rotation angle of 0, keeps the dialog open.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' The boxes are checked in this order, and the first one that fails takes the focus.
            ' The line-width list is not part of this check.
            For Each t As TextBox In {txtObserverOffset, txtTargetOffset, txtRefraction, txtRadio, txtRotationAngle}
                If Not IsNumeric(t.Text) Then
                    MsgBox("A numeric value is required!", MsgBoxStyle.Critical)
                    t.Focus()
                    Exit Sub
                End If
            Next
            ' The rotation steps divide 360 by the angle.
            If CDbl(txtRotationAngle.Text) = 0 Then
                MsgBox("The rotation angle must not be 0!", MsgBoxStyle.Critical)
                Exit Sub
            End If
            My.Settings.VisObserverOffset = CDbl(txtObserverOffset.Text)
            My.Settings.VisTargetOffset = CDbl(txtTargetOffset.Text)
            My.Settings.VisColorVisible = btnColorVisible.BackColor
            My.Settings.VisColorInvisible = btnColorInvisible.BackColor
            My.Settings.VisColorNoData = btnColorNoData.BackColor
            ' If the width text does not convert, the Catch below logs the error and the dialog
            ' stays open. The offsets and colours assigned above it are already in My.Settings at
            ' that point.
            My.Settings.VisLineWidth = CInt(cmbLineWidth.Text)
            My.Settings.VisLineStyle = cmbLineStyle.Text
            My.Settings.VisEarthCurv = chkEarthCurv.Checked
            My.Settings.VisRefraction = chkRefraction.Checked
            My.Settings.VisRefractionValue = CDbl(txtRefraction.Text)
            My.Settings.VisRadio = chkRadio.Checked
            My.Settings.VisRadioValue = CDbl(txtRadio.Text)
            My.Settings.VisDrawBreaklines = chkBreaklines.Checked
            My.Settings.VisRotationAngle = CDbl(txtRotationAngle.Text)
            My.Settings.VisDeletePrev = chkDeletePrev.Checked
            ' Only a chart that shows a line of sight is recalculated.
            If Not _mainForm Is Nothing AndAlso Not _mainForm.cControl.visCollection Is Nothing Then _mainForm.updateVisibility()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' A failure here is only written to the log. The user sees no message, and the dialog
            ' stays open.
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":btnOK_Click", False)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Nothing is written to My.Settings here, because values only reach it in btnOK_Click.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
