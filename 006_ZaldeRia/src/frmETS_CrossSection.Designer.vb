<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_CrossSection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.labCurrent = New System.Windows.Forms.Label()
        Me.labLength = New System.Windows.Forms.Label()
        Me.labCross = New System.Windows.Forms.Label()
        Me.labStep = New System.Windows.Forms.Label()
        Me.txtCross = New System.Windows.Forms.TextBox()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(82, 107)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(155, 107)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'labCurrent
        '
        Me.labCurrent.AutoSize = True
        Me.labCurrent.Location = New System.Drawing.Point(10, 15)
        Me.labCurrent.Name = "labCurrent"
        Me.labCurrent.Size = New System.Drawing.Size(103, 13)
        Me.labCurrent.TabIndex = 9
        Me.labCurrent.Text = "Current route length:"
        '
        'labLength
        '
        Me.labLength.AutoSize = True
        Me.labLength.Location = New System.Drawing.Point(137, 15)
        Me.labLength.Name = "labLength"
        Me.labLength.Size = New System.Drawing.Size(13, 13)
        Me.labLength.TabIndex = 10
        Me.labLength.Text = "0"
        '
        'labCross
        '
        Me.labCross.AutoSize = True
        Me.labCross.Location = New System.Drawing.Point(10, 44)
        Me.labCross.Name = "labCross"
        Me.labCross.Size = New System.Drawing.Size(107, 13)
        Me.labCross.TabIndex = 11
        Me.labCross.Text = "Cross-Section length:"
        '
        'labStep
        '
        Me.labStep.AutoSize = True
        Me.labStep.Location = New System.Drawing.Point(10, 72)
        Me.labStep.Name = "labStep"
        Me.labStep.Size = New System.Drawing.Size(106, 13)
        Me.labStep.TabIndex = 12
        Me.labStep.Text = "Step along the route:"
        '
        'txtCross
        '
        Me.txtCross.Location = New System.Drawing.Point(140, 41)
        Me.txtCross.Name = "txtCross"
        Me.txtCross.Size = New System.Drawing.Size(82, 20)
        Me.txtCross.TabIndex = 13
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(140, 69)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(82, 20)
        Me.txtLength.TabIndex = 14
        '
        'frmETS_CrossSection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(234, 141)
        Me.Controls.Add(Me.txtLength)
        Me.Controls.Add(Me.txtCross)
        Me.Controls.Add(Me.labStep)
        Me.Controls.Add(Me.labCross)
        Me.Controls.Add(Me.labLength)
        Me.Controls.Add(Me.labCurrent)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_CrossSection"
        Me.Text = "Cross Section"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents labCurrent As System.Windows.Forms.Label
    Friend WithEvents labLength As System.Windows.Forms.Label
    Friend WithEvents labCross As System.Windows.Forms.Label
    Friend WithEvents labStep As System.Windows.Forms.Label
    Friend WithEvents txtCross As System.Windows.Forms.TextBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
End Class
