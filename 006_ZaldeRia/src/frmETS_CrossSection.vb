''' <summary>
''' A modal dialog with OK and Cancel buttons and two text boxes, txtCross and txtLength, whose key
''' presses are filtered by ETCommon.ET_CheckNumber. Each button sets DialogResult before closing,
''' so the code that opened the form can read which button was pressed.
''' </summary>
Public Class frmETS_CrossSection

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtCross_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCross.KeyPress
        Try
            Dim txtbxMH As TextBox = sender
            Dim chr As Char = e.KeyChar
            ' A True result marks the key as handled, so the character never reaches the box.
            e.Handled = ETCommon.ET_CheckNumber(txtbxMH, chr, False)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtLength_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLength.KeyPress
        Try
            Dim txtbxMH As TextBox = sender
            Dim chr As Char = e.KeyChar
            ' Same filter as txtCross, so both boxes accept the same keys.
            e.Handled = ETCommon.ET_CheckNumber(txtbxMH, chr, False)

        Catch ex As Exception
        End Try
    End Sub
End Class
