' Example: a three-page wizard (004_NorlaTro). Next and Back move through the pages; Finish or Cancel closes.
Module Program
    Sub Main()
        Dim form As New Form With {.Text = "Wizard example", .ClientSize = New Drawing.Size(460, 290)}
        Dim wizard As New NorlaTro.Wizard With {.HelpTitle = "Example"}
        For i As Integer = 1 To 3
            Dim page As New NorlaTro.WizardPage With {.Text = "Page " & i}
            page.Controls.Add(New Label With {.Text = "This is page " & i, .Location = New Drawing.Point(10, 20), .AutoSize = True})
            wizard.Pages.Add(page)
            page.HelpText = "Help for page " & i
            ' Page 1 gets Back off and Next on, page 3 gets Back on and Next off, and page 2 gets
            ' both on.
            page.BackEnabled = i > 1
            page.NextEnabled = i < 3
            ' The second = is a comparison, so FinishEnabled is True only for page 3.
            page.FinishEnabled = i = 3
        Next
        wizard.StartItemIndex = 0
        AddHandler wizard.OnMoveNext, Sub(p) Console.WriteLine("Moved to " & p.Text)
        ' Closing the form ends Application.Run below, so Finish and Cancel both end the program.
        AddHandler wizard.FinishClick, Sub() form.Close()
        AddHandler wizard.CancelClick, Sub() form.Close()
        form.Controls.Add(wizard)
        Application.Run(form)
    End Sub
End Module
