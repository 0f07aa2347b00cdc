<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SaveNewLayer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_SaveNewLayer))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.labSurface = New System.Windows.Forms.Label()
        Me.cmbSurface = New System.Windows.Forms.ComboBox()
        Me.dgvSurface = New System.Windows.Forms.DataGridView()
        Me.colX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.optPolylineZ = New System.Windows.Forms.RadioButton()
        Me.optPointZ = New System.Windows.Forms.RadioButton()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        CType(Me.dgvSurface, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOptions.SuspendLayout()
        Me.grpOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(198, 383)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(60, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(264, 383)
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
        Me.cmbSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSurface.FormattingEnabled = True
        Me.cmbSurface.Location = New System.Drawing.Point(105, 12)
        Me.cmbSurface.Name = "cmbSurface"
        Me.cmbSurface.Size = New System.Drawing.Size(146, 21)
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
        Me.dgvSurface.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colX, Me.colY, Me.colStation, Me.colHeight})
        Me.dgvSurface.Location = New System.Drawing.Point(15, 42)
        Me.dgvSurface.Name = "dgvSurface"
        Me.dgvSurface.RowHeadersVisible = False
        Me.dgvSurface.Size = New System.Drawing.Size(309, 251)
        Me.dgvSurface.TabIndex = 13
        '
        'colX
        '
        Me.colX.HeaderText = "X"
        Me.colX.Name = "colX"
        Me.colX.Width = 80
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
        'colHeight
        '
        Me.colHeight.HeaderText = "Height"
        Me.colHeight.Name = "colHeight"
        Me.colHeight.Width = 60
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.optPolylineZ)
        Me.grpOptions.Controls.Add(Me.optPointZ)
        Me.grpOptions.Location = New System.Drawing.Point(15, 300)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(309, 50)
        Me.grpOptions.TabIndex = 14
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Save as:"
        '
        'optPolylineZ
        '
        Me.optPolylineZ.AutoSize = True
        Me.optPolylineZ.Location = New System.Drawing.Point(169, 22)
        Me.optPolylineZ.Name = "optPolylineZ"
        Me.optPolylineZ.Size = New System.Drawing.Size(68, 17)
        Me.optPolylineZ.TabIndex = 1
        Me.optPolylineZ.TabStop = True
        Me.optPolylineZ.Text = "PolylineZ"
        Me.optPolylineZ.UseVisualStyleBackColor = True
        '
        'optPointZ
        '
        Me.optPointZ.AutoSize = True
        Me.optPointZ.Location = New System.Drawing.Point(34, 22)
        Me.optPointZ.Name = "optPointZ"
        Me.optPointZ.Size = New System.Drawing.Size(56, 17)
        Me.optPointZ.TabIndex = 0
        Me.optPointZ.TabStop = True
        Me.optPointZ.Text = "PointZ"
        Me.optPointZ.UseVisualStyleBackColor = True
        '
        'grpOutput
        '
        Me.grpOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOutput.Controls.Add(Me.txtResult)
        Me.grpOutput.Controls.Add(Me.cmdResultShape)
        Me.grpOutput.Location = New System.Drawing.Point(15, 356)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(177, 50)
        Me.grpOutput.TabIndex = 15
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "Output:"
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(6, 19)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(134, 20)
        Me.txtResult.TabIndex = 21
        '
        'cmdResultShape
        '
        Me.cmdResultShape.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(146, 19)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 20
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'frmETS_SaveNewLayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(336, 418)
        Me.Controls.Add(Me.grpOutput)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.dgvSurface)
        Me.Controls.Add(Me.cmbSurface)
        Me.Controls.Add(Me.labSurface)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmETS_SaveNewLayer"
        Me.Text = "Add Surface"
        CType(Me.dgvSurface, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOptions.ResumeLayout(False)
        Me.grpOptions.PerformLayout()
        Me.grpOutput.ResumeLayout(False)
        Me.grpOutput.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents labSurface As System.Windows.Forms.Label
    Friend WithEvents cmbSurface As System.Windows.Forms.ComboBox
    Friend WithEvents dgvSurface As System.Windows.Forms.DataGridView
    Friend WithEvents colX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHeight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents optPolylineZ As System.Windows.Forms.RadioButton
    Friend WithEvents optPointZ As System.Windows.Forms.RadioButton
    Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
End Class
