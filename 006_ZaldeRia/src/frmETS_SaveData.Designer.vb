<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SaveData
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
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.labSurface = New System.Windows.Forms.Label
        Me.cmbSurface = New System.Windows.Forms.ComboBox
        Me.dgvSurface = New System.Windows.Forms.DataGridView
        Me.colX = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colY = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colStation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.fileSaveDialog = New System.Windows.Forms.SaveFileDialog
        CType(Me.dgvSurface, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(199, 304)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(60, 23)
        Me.btnExport.TabIndex = 2
        Me.btnExport.Text = "Export"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(265, 304)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'labSurface
        '
        Me.labSurface.AutoSize = True
        Me.labSurface.Location = New System.Drawing.Point(12, 15)
        Me.labSurface.Name = "labSurface"
        Me.labSurface.Size = New System.Drawing.Size(87, 13)
        Me.labSurface.TabIndex = 9
        Me.labSurface.Text = "Select a surface:"
        '
        'cmbSurface
        '
        Me.cmbSurface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSurface.FormattingEnabled = True
        Me.cmbSurface.Location = New System.Drawing.Point(105, 12)
        Me.cmbSurface.Name = "cmbSurface"
        Me.cmbSurface.Size = New System.Drawing.Size(219, 21)
        Me.cmbSurface.TabIndex = 12
        '
        'dgvSurface
        '
        Me.dgvSurface.AllowUserToAddRows = False
        Me.dgvSurface.AllowUserToDeleteRows = False
        Me.dgvSurface.AllowUserToResizeRows = False
        Me.dgvSurface.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSurface.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSurface.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colX, Me.colY, Me.colStation})
        Me.dgvSurface.Location = New System.Drawing.Point(15, 42)
        Me.dgvSurface.Name = "dgvSurface"
        Me.dgvSurface.RowHeadersVisible = False
        Me.dgvSurface.Size = New System.Drawing.Size(310, 250)
        Me.dgvSurface.TabIndex = 13
        '
        'colX
        '
        Me.colX.HeaderText = "X"
        Me.colX.Name = "colX"
        Me.colX.Width = 87
        '
        'colY
        '
        Me.colY.HeaderText = "Y"
        Me.colY.Name = "colY"
        Me.colY.Width = 80
        '
        'colStation
        '
        Me.colStation.HeaderText = "Station"
        Me.colStation.Name = "colStation"
        Me.colStation.Width = 60
        '
        'fileSaveDialog
        '
        Me.fileSaveDialog.Filter = "txt files (*.txt)|*.txt"
        '
        'frmETS_SaveData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(336, 338)
        Me.Controls.Add(Me.dgvSurface)
        Me.Controls.Add(Me.cmbSurface)
        Me.Controls.Add(Me.labSurface)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmETS_SaveData"
        Me.Text = "Profile Data"
        CType(Me.dgvSurface, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents labSurface As System.Windows.Forms.Label
    Friend WithEvents cmbSurface As System.Windows.Forms.ComboBox
    Friend WithEvents dgvSurface As System.Windows.Forms.DataGridView
    Friend WithEvents colX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fileSaveDialog As System.Windows.Forms.SaveFileDialog
End Class
