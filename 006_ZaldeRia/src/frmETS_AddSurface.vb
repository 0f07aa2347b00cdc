''' <summary>
''' Dialog that lets the user pick one name from a list the caller provides and reports the choice
''' through DialogResult. The caller must set profNames before the form loads, because Load copies
''' it into the combo box. Choosing an entry enables Add, and Add and Cancel set the result only
''' while the profile form is not disposed.
''' </summary>
Public Class frmETS_AddSurface

    Private _mainForm As frmETS_Profile

    Public profNames As List(Of String)

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _mainForm = mainForm
    End Sub

    Private Sub frmETS_AddSurface_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            ' If profNames was never set, Count throws and the empty catch leaves the combo with
            ' its designer items.
            If profNames.Count > 0 Then
                cmbSurface.Items.Clear()
                For Each namelist As String In profNames
                    cmbSurface.Items.Add(namelist)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnAdd.Click
        Try
            ' If the profile form is already disposed, DialogResult stays unset, so Close ends a
            ' ShowDialog call with Cancel.
            If Not _mainForm.IsDisposed Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbSurface_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSurface.SelectedIndexChanged
        Try
            ' Add is enabled only while the combo shows non-empty text.
            If Not cmbSurface.Text = String.Empty Then
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            If Not _mainForm.IsDisposed Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
