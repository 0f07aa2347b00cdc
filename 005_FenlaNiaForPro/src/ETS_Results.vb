''' <summary>
''' Handles a button click by reading the user-level "temp" environment variable and building the
''' path to ET_Temp\ETS_History.xml beneath it. It stops with a message if that file is missing or
''' if ESFunc.GetCurrentMap returns Nothing. Otherwise it opens GarteMex.EtHistoryViewForm on the
''' file as a modal dialog. Only on OK is the form's ReturnPath passed to
''' ESFunc.ET_AddLayerToCurrentMap. Any exception appears in a message box.
''' </summary>
Friend Class ETS_Results
    Inherits ArcGIS.Desktop.Framework.Contracts.Button

    Protected Overrides Sub OnClick()
        Dim sXMLHistFile As String
        Try

            sXMLHistFile = System.Environment.GetEnvironmentVariable("temp", EnvironmentVariableTarget.User)
            sXMLHistFile = sXMLHistFile + "\ET_Temp\ETS_History.xml"

            If System.IO.File.Exists(sXMLHistFile) = False Then
                MsgBox("No history file found")

                Exit Sub
            End If

            If (ESFunc.GetCurrentMap) Is Nothing Then
                MsgBox("Make a Map Active and try again")
                Exit Sub
            End If

            Using ETHistView As New GarteMex.EtHistoryViewForm(sXMLHistFile)
                ETHistView.Text = "ET GeoWizards Results"

                If ETHistView.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ESFunc.ET_AddLayerToCurrentMap(ETHistView.ReturnPath)

                End If
            End Using

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

End Class
