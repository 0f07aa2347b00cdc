<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SampleDistance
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
        Me.btnOK = New System.Windows.Forms.Button
        Me.labProfile = New System.Windows.Forms.Label
        Me.labLength = New System.Windows.Forms.Label
        Me.labMessage = New System.Windows.Forms.Label
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(13, 96)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(153, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'labProfile
        '
        Me.labProfile.AutoSize = True
        Me.labProfile.Location = New System.Drawing.Point(10, 15)
        Me.labProfile.Name = "labProfile"
        Me.labProfile.Size = New System.Drawing.Size(71, 13)
        Me.labProfile.TabIndex = 9
        Me.labProfile.Text = "Profile length:"
        '
        'labLength
        '
        Me.labLength.AutoSize = True
        Me.labLength.Location = New System.Drawing.Point(87, 15)
        Me.labLength.Name = "labLength"
        Me.labLength.Size = New System.Drawing.Size(13, 13)
        Me.labLength.TabIndex = 10
        Me.labLength.Text = "0"
        '
        'labMessage
        '
        Me.labMessage.AutoSize = True
        Me.labMessage.Location = New System.Drawing.Point(10, 40)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(115, 13)
        Me.labMessage.TabIndex = 11
        Me.labMessage.Text = "Enter Sample Distance"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(13, 65)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(153, 20)
        Me.txtValue.TabIndex = 14
        '
        'frmETS_SampleDistance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(178, 131)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.labMessage)
        Me.Controls.Add(Me.labLength)
        Me.Controls.Add(Me.labProfile)
        Me.Controls.Add(Me.btnOK)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_SampleDistance"
        Me.Text = "Sample Distance"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents labProfile As System.Windows.Forms.Label
    Friend WithEvents labLength As System.Windows.Forms.Label
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
End Class
