''' <summary>
''' Lets the user pick an output feature class and close with OK or Cancel as the DialogResult. Save
''' is enabled only when a target name is shown and at least one of the four checkboxes is ticked.
''' </summary>
Public Class frmETS_SaveGraphicsAsLayer

    ''' <summary>
    ''' Passed to ET_GetUserFCName on each browse, and its fullName is then shown in txtResult.
    ''' </summary>
    Private outFC As ETHelperFunctions.FCdetails

    Sub New()
        MyBase.New()

        'Initialisiere Formular
        InitializeComponent()
        Try
            ' Save starts disabled until validateInput sees a target and a checked option.
            btnSave.Enabled = False

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Try
            ' Setting DialogResult before Close makes ShowDialog return OK to the caller.
            DialogResult = DialogResult.OK    'Rückgabeparameter
            Me.Close()                        'Formular "verbergen"

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            DialogResult = DialogResult.Cancel 'Rückgabeparameter
            Me.Close()                           'Formular "verbergen"

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdResultShape_Click(sender As System.Object, e As System.EventArgs) Handles cmdResultShape.Click
        Try
            If ETHelperFunctions.ET_GetUserFCName("Output feature class", outFC, Me) = True Then
                txtResult.Text = outFC.fullName
            Else
                ' An empty box makes validateInput below turn Save off again.
                txtResult.Text = String.Empty
            End If
            validateInput()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub validateInput()
        Try
            '--- check if save button should be enabled at all
            btnSave.Enabled = False
            'check if output feature class has been selected
            If txtResult.Text <> String.Empty Then
                ' Any single ticked box is enough; with none ticked, Save stays disabled even with
                ' a target.
                If chkProfile.Checked Or chkBase.Checked Or chkVert.Checked Or chkData.Checked Then
                    btnSave.Enabled = True
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub


End Class
