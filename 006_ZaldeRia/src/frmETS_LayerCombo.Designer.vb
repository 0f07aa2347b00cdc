<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_LayerCombo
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbLayer = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'cmbLayer
        '
        Me.cmbLayer.Location = New System.Drawing.Point(12, 12)
        Me.cmbLayer.Name = "cmbLayer"
        Me.cmbLayer.Size = New System.Drawing.Size(200, 21)
        Me.cmbLayer.TabIndex = 0
        '
        'frmETS_LayerCombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 45)
        Me.Controls.Add(Me.cmbLayer)
        Me.Name = "frmETS_LayerCombo"
        Me.Text = "Surface Layer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbLayer As System.Windows.Forms.ComboBox
End Class
