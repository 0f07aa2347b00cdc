' Stand-in for the outside program FenlaNiaWin.exe that the add-in's FenlaNiaMainDialog starts; written from that call, not the real program.
' It takes one argument, the layer entries joined by "*", each "name|index|type|shape|path", and lists them.
Module Program
    Sub Main(args As String())
        Dim list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        For Each title In {"Name", "Index", "Type", "Shape", "Path"}
            list.Columns.Add(title, 120)
        Next
        If args.Length > 0 AndAlso args(0) <> "" Then
            For Each entry In args(0).Split("*"c)
                list.Items.Add(New ListViewItem(entry.Split("|"c)))
            Next
        End If
        Dim form As New Form With {.Text = "FenlaNia - layers", .ClientSize = New Drawing.Size(620, 300)}
        form.Controls.Add(list)
        Application.Run(form)
    End Sub
End Module
