<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_ProfileOnLayout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdPreview As System.Windows.Forms.Button
    Public WithEvents txtScale As System.Windows.Forms.TextBox
    Public WithEvents txtZFactor As System.Windows.Forms.TextBox
    Public WithEvents labScale As System.Windows.Forms.Label
    Public WithEvents labZfactor As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.txtScale = New System.Windows.Forms.TextBox
        Me.txtZFactor = New System.Windows.Forms.TextBox
        Me.labScale = New System.Windows.Forms.Label
        Me.labZfactor = New System.Windows.Forms.Label
        Me.labDataframe = New System.Windows.Forms.Label
        Me.txtDataframe = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(84, 95)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(50, 23)
        Me.cmdOK.TabIndex = 36
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(140, 95)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(50, 23)
        Me.cmdCancel.TabIndex = 35
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdPreview
        '
        Me.cmdPreview.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPreview.Location = New System.Drawing.Point(23, 95)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPreview.Size = New System.Drawing.Size(55, 23)
        Me.cmdPreview.TabIndex = 34
        Me.cmdPreview.Text = "Preview"
        Me.cmdPreview.UseVisualStyleBackColor = False
        '
        'txtScale
        '
        Me.txtScale.AcceptsReturn = True
        Me.txtScale.BackColor = System.Drawing.SystemColors.Window
        Me.txtScale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtScale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtScale.Location = New System.Drawing.Point(98, 37)
        Me.txtScale.MaxLength = 0
        Me.txtScale.Name = "txtScale"
        Me.txtScale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtScale.Size = New System.Drawing.Size(92, 20)
        Me.txtScale.TabIndex = 5
        '
        'txtZFactor
        '
        Me.txtZFactor.AcceptsReturn = True
        Me.txtZFactor.BackColor = System.Drawing.SystemColors.Window
        Me.txtZFactor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtZFactor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtZFactor.Location = New System.Drawing.Point(98, 62)
        Me.txtZFactor.MaxLength = 0
        Me.txtZFactor.Name = "txtZFactor"
        Me.txtZFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtZFactor.Size = New System.Drawing.Size(92, 20)
        Me.txtZFactor.TabIndex = 3
        '
        'labScale
        '
        Me.labScale.AutoSize = True
        Me.labScale.BackColor = System.Drawing.SystemColors.Control
        Me.labScale.Cursor = System.Windows.Forms.Cursors.Default
        Me.labScale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labScale.Location = New System.Drawing.Point(5, 40)
        Me.labScale.Name = "labScale"
        Me.labScale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labScale.Size = New System.Drawing.Size(69, 13)
        Me.labScale.TabIndex = 4
        Me.labScale.Text = "Profile Scale:"
        '
        'labZfactor
        '
        Me.labZfactor.AutoSize = True
        Me.labZfactor.BackColor = System.Drawing.SystemColors.Control
        Me.labZfactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.labZfactor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labZfactor.Location = New System.Drawing.Point(5, 65)
        Me.labZfactor.Name = "labZfactor"
        Me.labZfactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labZfactor.Size = New System.Drawing.Size(50, 13)
        Me.labZfactor.TabIndex = 2
        Me.labZfactor.Text = "Z Factor:"
        '
        'labDataframe
        '
        Me.labDataframe.AutoSize = True
        Me.labDataframe.BackColor = System.Drawing.SystemColors.Control
        Me.labDataframe.Cursor = System.Windows.Forms.Cursors.Default
        Me.labDataframe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labDataframe.Location = New System.Drawing.Point(5, 15)
        Me.labDataframe.Name = "labDataframe"
        Me.labDataframe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDataframe.Size = New System.Drawing.Size(89, 13)
        Me.labDataframe.TabIndex = 1
        Me.labDataframe.Text = "Dataframe Scale:"
        '
        'txtDataframe
        '
        Me.txtDataframe.AcceptsReturn = True
        Me.txtDataframe.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataframe.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDataframe.Enabled = False
        Me.txtDataframe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDataframe.Location = New System.Drawing.Point(98, 12)
        Me.txtDataframe.MaxLength = 0
        Me.txtDataframe.Name = "txtDataframe"
        Me.txtDataframe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDataframe.Size = New System.Drawing.Size(92, 20)
        Me.txtDataframe.TabIndex = 37
        '
        'frmETS_ProfileOnLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(197, 126)
        Me.Controls.Add(Me.txtDataframe)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.txtScale)
        Me.Controls.Add(Me.txtZFactor)
        Me.Controls.Add(Me.labScale)
        Me.Controls.Add(Me.labZfactor)
        Me.Controls.Add(Me.labDataframe)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_ProfileOnLayout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Draw Profile On Layout"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents labDataframe As System.Windows.Forms.Label
    Public WithEvents txtDataframe As System.Windows.Forms.TextBox
End Class
