' Stand-in for the ArcMap host program's window, written from this project's calls; not the real program.
' One toolbar (a button per registered button and tool, the combo box, the Editor menu with its target layer, and the
' data/layout view switch) over the map panel; nothing else.
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.Display

Module Program
    <STAThread>
    Sub Main(args As String())
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: ArcMap.exe <Config.esriaddinx> [layer files...]")
            Environment.Exit(2)
        End If
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.Run(ArcMapHost.Start(args(0), args.Skip(1).ToArray()).CreateWindow())
    End Sub
End Module

''' <summary>The map panel: double-buffered, takes the focus on a press so that it gets the keys.</summary>
Public Class MapPanel : Inherits Panel
    Public Sub New()
        SetStyle(ControlStyles.Selectable Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        BackColor = Drawing.Color.White
    End Sub
    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Return True
    End Function
End Class

Partial Public Class ArcMapHost
    ''' <summary>The host's window over this host: toolbar, map panel, and a timer that calls OnUpdate and redraws.</summary>
    Public Function CreateWindow() As Form
        Dim want = PanelSize
        Dim form As New Form With {.Text = "ArcMap (stand-in host) - " & AddIn.GetName().Name, .ClientSize = want}
        Dim bar As New ToolStrip With {.LayoutStyle = ToolStripLayoutStyle.Flow, .Dock = DockStyle.Top}
        Dim panel As New MapPanel With {.Dock = DockStyle.Fill}
        Dim sync As New List(Of Action)
        Dim syncing As Boolean
        For Each c In Commands
            Dim comp = c
            If TypeOf c.Instance Is ComboBox Then
                Dim combo = DirectCast(c.Instance, ComboBox)
                Dim box As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .AutoSize = False, .Width = 220, .ToolTipText = c.Caption}
                AddHandler box.SelectedIndexChanged,
                    Sub()
                        If Not syncing AndAlso box.SelectedItem IsNot Nothing Then combo.HostSelect(DirectCast(box.SelectedItem, ComboBox.Item).Cookie)
                    End Sub
                sync.Add(Sub()
                             box.Enabled = combo.Enabled
                             If box.Items.Cast(Of ComboBox.Item)().SequenceEqual(combo.items) Then Return
                             syncing = True
                             box.Items.Clear()
                             box.Items.AddRange(combo.items.ToArray())
                             box.SelectedItem = combo.items.FirstOrDefault(Function(i) i.Cookie = combo.Selected)
                             syncing = False
                         End Sub)
                bar.Items.Add(New ToolStripLabel(c.Caption))
                bar.Items.Add(box)
            Else
                Dim b As New ToolStripButton(c.Caption)
                AddHandler b.Click, Sub()
                                        Press(comp.Id)
                                        panel.Invalidate()
                                    End Sub
                sync.Add(Sub()
                             b.Enabled = IsEnabled(comp)
                             b.Checked = Application.CurrentTool Is comp.Instance
                         End Sub)
                bar.Items.Add(b)
            End If
        Next
        Dim editing As New ToolStripDropDownButton("Editor")
        AddHandler editing.DropDownOpening,
            Sub()
                editing.DropDownItems.Clear()
                Dim start As New ToolStripMenuItem("Start Editing") With {.Enabled = Editor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateNotEditing}
                For Each l In Map.LayerList.OfType(Of ESRI.ArcGIS.Carto.IFeatureLayer)()
                    Dim name = l.Name
                    start.DropDownItems.Add(name, Nothing, Sub() StartEditing(name))
                Next
                editing.DropDownItems.Add(start)
                ' The save prompt offers only Yes and No, so stopping cannot be cancelled here,
                ' whereas ArcMap's prompt also has Cancel and leaves the edit session open when it
                ' is chosen.
                editing.DropDownItems.Add("Stop Editing", Nothing, Sub() Editor.StopEditing(MessageBox.Show("Do you want to save your edits?", "Stop Editing", MessageBoxButtons.YesNo) = DialogResult.Yes)).Enabled = Not start.Enabled
            End Sub
        Dim target As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .ToolTipText = "Target"}
        AddHandler target.SelectedIndexChanged,
            Sub()
                If Not syncing AndAlso target.SelectedItem IsNot Nothing Then SetTarget(CStr(target.SelectedItem))
            End Sub
        sync.Add(Sub()
                     Dim names = Targets().Select(Function(l) l.Name).ToArray()
                     syncing = True
                     If Not target.Items.Cast(Of String)().SequenceEqual(names) Then
                         target.Items.Clear()
                         target.Items.AddRange(names)
                     End If
                     target.SelectedItem = If(names.Length = 0, Nothing, Editor.CurrentLayer.Name)
                     syncing = False
                 End Sub)
        Dim layoutView As New ToolStripButton("Layout View")
        AddHandler layoutView.Click, Sub() Document.ActiveView = If(Document.ActiveView Is Map, CType(Document.PageLayout, ESRI.ArcGIS.Carto.IActiveView), Map)
        sync.Add(Sub() layoutView.Checked = Document.ActiveView IsNot Map)
        bar.Items.AddRange(New ToolStripItem() {editing, New ToolStripLabel("Target:"), target, layoutView})
        AddHandler panel.MouseDown, Sub(s, e)
                                        panel.Focus()
                                        MouseDown(e.X, e.Y)
                                        panel.Invalidate()
                                    End Sub
        AddHandler panel.MouseMove, Sub(s, e)
                                        MouseMove(e.X, e.Y)
                                        panel.Invalidate()
                                    End Sub
        AddHandler panel.MouseUp, Sub(s, e)
                                      MouseUp(e.X, e.Y)
                                      panel.Invalidate()
                                  End Sub
        AddHandler panel.DoubleClick, Sub()
                                          DoubleClick()
                                          panel.Invalidate()
                                      End Sub
        AddHandler panel.KeyDown, Sub(s, e) KeyDown(e.KeyCode)
        AddHandler panel.Paint, Sub(s, e) Draw(e.Graphics)
        AddHandler Map.Display.Invalidated, Sub() panel.Invalidate()
        Tracking.Interactive = True
        AddHandler panel.Resize, Sub()
                                     If panel.ClientSize.Width = 0 OrElse panel.ClientSize.Height = 0 Then Return
                                     PanelSize = panel.ClientSize
                                     FitDisplay()
                                     panel.Invalidate()
                                 End Sub
        Dim timer As New Timer With {.Interval = 250}
        AddHandler timer.Tick, Sub()
                                   UpdateAll()
                                   For Each a In sync
                                       a()
                                   Next
                                   panel.Invalidate()
                               End Sub
        AddHandler form.FormClosed, Sub()
                                        timer.Stop()
                                        Shutdown()
                                    End Sub
        form.Controls.Add(panel)
        form.Controls.Add(bar)
        form.ClientSize = New Drawing.Size(want.Width, want.Height + bar.GetPreferredSize(New Drawing.Size(want.Width, 0)).Height)
        timer.Start()
        Return form
    End Function
End Class
