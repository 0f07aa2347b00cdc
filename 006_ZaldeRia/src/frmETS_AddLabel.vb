''' <summary>
''' A dialog that takes a numeric station value. Keystrokes in the value box are filtered through
''' ETCommon.ET_CheckNumber. OK accepts the value only when it is numeric and not greater than the
''' length shown in labLength, and only then returns DialogResult.OK. Escape closes the dialog
''' without returning OK.
''' </summary>
Public Class frmETS_AddLabel


        Public Sub New()

            ' Cet appel est exigé par le concepteur.
            InitializeComponent()

        End Sub

        'Check Values
        Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Try
                If IsNumeric(txtValue.Text) Then
                    Dim _stationValue As Double
                    _stationValue = CType(txtValue.Text, Double)
                    ' A value equal to the length is accepted, so a length of 120 accepts 120 but
                    ' rejects 120.5.
                    If _stationValue <= CType(labLength.Text, Double) Then
                        ' Setting DialogResult before closing lets a caller using ShowDialog see
                        ' OK and read the value.
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    Else
                        MsgBox("The station value must be lower than the length of the profile! ", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                    End If
                Else
                    MsgBox("Numeric value for station is required!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                End If
            Catch ex As Exception

            End Try
        End Sub

    Private Sub txtLength_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        Try
            Dim keyChar As Char
            Dim textboxsender As TextBox = CType(sender, TextBox)
            keyChar = e.KeyChar
            ' When ET_CheckNumber returns True, setting Handled suppresses the typed character.
            e.Handled = ETCommon.ET_CheckNumber(textboxsender, keyChar, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmETS_AddLabel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                ' Closing here leaves DialogResult other than OK, so the caller treats the dialog
                ' as cancelled.
                Me.Close()
        End Select
    End Sub
End Class
