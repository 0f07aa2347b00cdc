''' <summary>
''' Shows a dialog where the user enters a sample distance, and closes it with OK only when the
''' value is numeric and, if labLength shows a positive profile length, the value is not greater
''' than that length. Each key typed into txtValue is filtered through ETCommon.ET_CheckNumber.
''' Pressing Escape closes the form. Any exception, such as labLength holding text that cannot be
''' converted, is caught silently and leaves the dialog open.
''' </summary>
Public Class frmETS_SampleDistance
    ''*************Initial Declaration of variables**************
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''*************************************************************
    ''*************button click Event to confirm the Dialog (Form)*************
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If IsNumeric(Me.txtValue.Text) Then
                Dim SampleD As Double = CDbl(Me.txtValue.Text)
                ' A length of zero or less applies no upper limit, so with length 0 any numeric
                ' distance is accepted.
                If CDbl(Me.labLength.Text) > 0 Then
                    ' The bound includes equality: with length 100, a distance of 100 is accepted
                    ' and 100.5 is rejected with the message below.
                    If SampleD <= CDbl(Me.labLength.Text) Then
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    Else
                        MsgBox("The sample distance must be lower than the length of the profile! ", MsgBoxStyle.Critical)
                    End If
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()

                End If

            Else
                MsgBox("Numeric value for sample distance is required!", MsgBoxStyle.Critical)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''*************************************************************

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''*************Key Pressed Event in Length Text Box to Validate Input Values************
    Private Sub txtLength_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        Try
            Dim txtSender As System.Windows.Forms.TextBox
            txtSender = CType(sender, System.Windows.Forms.TextBox)
            ' A True result marks the key as handled, so the character never reaches the text box.
            e.Handled = ETCommon.ET_CheckNumber(txtSender, e.KeyChar, False)
        Catch ex As Exception

        End Try
    End Sub
    ''*************************************************************

    Private Sub frmETS_SampleDistance_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Closing a modally shown form this way leaves its DialogResult as Cancel, so Escape never
        ' confirms a value.
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

End Class
