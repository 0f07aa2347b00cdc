' How the chart tests drive the chart window (frmETS_Profile) and answer its modal dialogs, as a user does.
Imports System.Reflection
Imports ArcMap
Imports ZaldeRia

Public Module ChartDriving
    ''' <summary>Drags the cross-section tool from map point (x1, y1) to (x2, y2) and returns the chart window it opens.</summary>
    Public Function DrawProfile(host As ArcMapHost, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As frmETS_Profile
        host.Press("ETS_DrawCrossSecLine")
        Dim a = host.ToPixel(x1, y1), b = host.ToPixel(x2, y2)
        host.Drag(CInt(a.X), CInt(a.Y), CInt(b.X), CInt(b.Y))
        Return Application.OpenForms.OfType(Of frmETS_Profile)().LastOrDefault()
    End Function

    ''' <summary>A control, menu item or component of a form by its (Friend) name.</summary>
    Public Function Part(owner As Object, name As String) As Object
        Const all = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim p = owner.GetType().GetProperty(name, all)
        Return If(p IsNot Nothing, p.GetValue(owner), owner.GetType().GetField(name, all).GetValue(owner))
    End Function

    ''' <summary>Clicks a menu item, tool button or button of the form by its name.</summary>
    Public Sub Press(owner As Object, name As String)
        Dim p = Part(owner, name)
        If Not CBool(CallByName(p, "Enabled", CallType.Get)) Then Throw New InvalidOperationException(name & " is disabled")
        If TypeOf p Is ToolStripItem Then DirectCast(p, ToolStripItem).PerformClick() Else DirectCast(p, Button).PerformClick()
    End Sub

    ''' <summary>Picks the item of a combo box as a user does.</summary>
    Public Sub Pick(owner As Object, name As String, item As String)
        DirectCast(Part(owner, name), ComboBox).SelectedItem = item
    End Sub

    ''' <summary>Answers a dialog with a surface combo: picks the surface, then presses the buttons in turn.</summary>
    Public Function Choose(surface As String, ParamArray buttons As String()) As Action(Of Form)
        Return Sub(f)
                   Pick(f, "cmbSurface", surface)
                   Array.ForEach(buttons, Sub(b) Press(f, b))
               End Sub
    End Function

    ''' <summary>Runs the action while a timer answers each modal form it opens, in turn, with the next answer; a message box
    ''' left over is closed with its default. Returns the texts of the message boxes shown.</summary>
    Public Function Answering(action As Action, ParamArray answers As Action(Of Form)()) As List(Of String)
        Dim shown As New List(Of String), seen As New HashSet(Of Form), queue As New Queue(Of Action(Of Form))(answers), failed As Exception = Nothing
        Using t As New Timer With {.Interval = 40}
            AddHandler t.Tick, Sub()
                                   Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                   If f Is Nothing OrElse Not seen.Add(f) Then Return
                                   Dim text = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                   If text IsNot Nothing Then shown.Add(CStr(text.GetValue(f)))
                                   Dim answer = If(queue.Count > 0, queue.Dequeue(), If(text IsNot Nothing, Sub(x As Form) x.Close(), Nothing))
                                   ' Run outside the tick: Mono does not tick a timer again while its Tick runs (a nested dialog would wait).
                                   If answer IsNot Nothing Then f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                     Try
                                                                                                         answer(f)
                                                                                                     Catch ex As Exception
                                                                                                         failed = If(failed, ex)
                                                                                                         f.Close()
                                                                                                     End Try
                                                                                                 End Sub))
                               End Sub
            t.Start()
            action()
        End Using
        If failed IsNot Nothing Then Throw New Exception("Answering a dialog failed", failed)
        Return shown
    End Function

    ''' <summary>Answers a message box with the button of the result (Yes, No, OK...).</summary>
    Public Function Reply(result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function

    ''' <summary>Answers a file dialog: types the path into its file name box and presses Save/Open.</summary>
    Public Function FileName(path As String) As Action(Of Form)
        Return Sub(f)
                   Dim all = AllControls(f).ToList()
                   Dim box = all.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                   box.Text = path
                   all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save" OrElse b.Text.Replace("&", "") = "Open").PerformClick()
               End Sub
    End Function

    Public Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Presses the chart tool and drags it with the X pointer from the chart's pixel (x, y) by (dx, dy); by (0, 0) it clicks.</summary>
    Public Sub DragChart(chart As frmETS_Profile, tool As String, x As Integer, y As Integer, dx As Integer, dy As Integer)
        Press(chart, tool)
        Dim p = chart.cControl.PointToScreen(New Drawing.Point(x, y))
        Pointer(chart.cControl, String.Format("mousemove {0} {1} mousedown 1 mousemove {2} {3} mouseup 1", p.X, p.Y, p.X + dx, p.Y + dy))
    End Sub

    ''' <summary>Turns the mouse wheel one step forward with the X pointer at the chart's pixel (x, y).</summary>
    Public Sub WheelChart(chart As frmETS_Profile, x As Integer, y As Integer)
        Dim p = chart.cControl.PointToScreen(New Drawing.Point(x, y))
        Pointer(chart.cControl, String.Format("mousemove {0} {1} click 4", p.X, p.Y))
    End Sub

    ' Gives the pointer input with xdotool on the test's display, then lets the control handle it until its button-up or wheel
    ' event is seen (at most 5 s).
    Private Sub Pointer(c As Control, commands As String)
        Dim seen = False
        Dim handler As MouseEventHandler = Sub(s, e) seen = True
        AddHandler c.MouseUp, handler
        AddHandler c.MouseWheel, handler
        Process.Start("xdotool", commands).WaitForExit()
        Dim t = Stopwatch.StartNew()
        While Not seen AndAlso t.ElapsedMilliseconds < 5000
            Application.DoEvents()
        End While
        RemoveHandler c.MouseUp, handler
        RemoveHandler c.MouseWheel, handler
        Assert.True(seen, "the chart got no pointer input: " & commands)
    End Sub

    ''' <summary>Closes the chart window, answering No to its question whether to save the project.</summary>
    Public Sub CloseChart(chart As Form)
        If chart IsNot Nothing AndAlso Not chart.IsDisposed Then Answering(AddressOf chart.Close, Reply(DialogResult.No))
    End Sub
End Module

''' <summary>A chart test starts the add-in on the made slope (height 100.5 + column, 10 m cells from x = 500000) and drags
''' the cross-section tool west to east across it: samples at stations 0, 100 (the default sample distance) and 190.</summary>
Public MustInherit Class ChartTest
    Implements IDisposable
    Protected ReadOnly dir As String = NewFolder()
    Protected host As ArcMapHost
    Protected chart As frmETS_Profile

    Protected Sub New()
        Answering(Sub()
                      host = StartHost(WriteSlope(dir))
                      chart = DrawProfile(host, 500005, 5000050, 500195, 5000050)
                  End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseChart(chart)
    End Sub

    Protected Function Heights() As Double()
        Dim p As ZalsaZo.Profile = chart.cControl.ColProfiles(1)
        Return p.pointList.Select(Function(x) CDbl(x.Height)).ToArray()
    End Function
End Class
