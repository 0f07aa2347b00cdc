Imports System.IO

Imports ArcGIS.Desktop.Framework.Contracts

Friend Class ETS_Results
  Inherits Button

  Protected Overrides Sub OnClick()
    Try

      'Check if there is a results history xml file.
      Dim sHistoryFile As String = Environment.GetEnvironmentVariable("temp", EnvironmentVariableTarget.User)
      ' The history file is read from a fixed subfolder of the user's temp folder.
      sHistoryFile &= "\ET_Temp\ETS_History.xml"
      If File.Exists(sHistoryFile) = False Then
        MsgBox("No history file found")
        Exit Sub
      Else
        'Check if there is an active map to store result layers
        If ESFunc.GetCurrentMap() Is Nothing Then
          MsgBox("Make a Map Active and try again")
          Exit Sub
        End If
      End If

      Using frmETSHist As New GarteMex.EtHistoryViewForm(sHistoryFile) With {.Text = "ET Surface Results"}

        ' A layer is added only when the form closes with OK.
        If frmETSHist.ShowDialog = System.Windows.Forms.DialogResult.OK Then
          Call ESFunc.ET_AddLayerToCurrentMap(frmETSHist.ReturnPath)

        End If
      End Using

    Catch ex As Exception
      MsgBox(Err.Description)
    End Try
  End Sub

End Class
