' Opens the online user guide through the shell when the button is clicked, and shows an error
' message if the launch fails.
Imports System.Windows.Input

Imports ArcGIS.Desktop.Framework.Contracts

Friend Class ETS_UG
  Inherits Button

  Protected Overrides Sub OnClick()


    Try
      If Not ETStartBrowser("www.surface-tools.example/ET_Surface/ETS70UG_WEB/ets/FenlaNia.htm") Then
        MsgBox("Error opening ET Surface User Guide!")
      End If

    Catch ex As Exception
      MsgBox("Error opening ET Surface User Guide!")
      Exit Sub
    End Try


  End Sub

  Private Function ETStartBrowser(ByVal sURL As String) As Boolean

    Try
      Mouse.OverrideCursor = Cursors.AppStarting

      ' UseShellExecute hands the address to the system's default handler instead of running it as
      ' a program.
      Process.Start(New ProcessStartInfo() With {
        .FileName = sURL,
        .UseShellExecute = True
      })

      Return True

    Catch ex As Exception
      Return False
    Finally
      ' Clearing the override in Finally resets the cursor whether or not the launch throws.
      Mouse.OverrideCursor = Nothing
    End Try

  End Function

End Class
