<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SaveGraphicsAsLayer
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_SaveGraphicsAsLayer))
    Me.btnSave = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.grpOptions = New System.Windows.Forms.GroupBox()
    Me.chkData = New System.Windows.Forms.CheckBox()
    Me.chkVert = New System.Windows.Forms.CheckBox()
    Me.chkBase = New System.Windows.Forms.CheckBox()
    Me.chkProfile = New System.Windows.Forms.CheckBox()
    Me.grpOutput = New System.Windows.Forms.GroupBox()
    Me.txtResult = New System.Windows.Forms.TextBox()
    Me.cmdResultShape = New System.Windows.Forms.Button()
    Me.labSurface = New System.Windows.Forms.Label()
    Me.txtProfile = New System.Windows.Forms.TextBox()
    Me.grpOptions.SuspendLayout
    Me.grpOutput.SuspendLayout
    Me.SuspendLayout
    '
    'btnSave
    '
    Me.btnSave.Location = New System.Drawing.Point(114, 226)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(60, 23)
    Me.btnSave.TabIndex = 2
    Me.btnSave.Text = "Save"
    '
    'btnCancel
    '
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(180, 226)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(60, 23)
    Me.btnCancel.TabIndex = 3
    Me.btnCancel.Text = "Cancel"
    '
    'grpOptions
    '
    Me.grpOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.grpOptions.Controls.Add(Me.chkData)
    Me.grpOptions.Controls.Add(Me.chkVert)
    Me.grpOptions.Controls.Add(Me.chkBase)
    Me.grpOptions.Controls.Add(Me.chkProfile)
    Me.grpOptions.Location = New System.Drawing.Point(15, 43)
    Me.grpOptions.Name = "grpOptions"
    Me.grpOptions.Size = New System.Drawing.Size(225, 121)
    Me.grpOptions.TabIndex = 14
    Me.grpOptions.TabStop = false
    Me.grpOptions.Text = "Save elements:"
    '
    'chkData
    '
    Me.chkData.AutoSize = true
    Me.chkData.Location = New System.Drawing.Point(20, 89)
    Me.chkData.Name = "chkData"
    Me.chkData.Size = New System.Drawing.Size(136, 17)
    Me.chkData.TabIndex = 3
    Me.chkData.Text = "Verticals at Data Points"
    Me.chkData.UseVisualStyleBackColor = true
    '
    'chkVert
    '
    Me.chkVert.AutoSize = true
    Me.chkVert.Location = New System.Drawing.Point(20, 66)
    Me.chkVert.Name = "chkVert"
    Me.chkVert.Size = New System.Drawing.Size(119, 17)
    Me.chkVert.TabIndex = 2
    Me.chkVert.Text = "Verticals at Vertices"
    Me.chkVert.UseVisualStyleBackColor = true
    '
    'chkBase
    '
    Me.chkBase.AutoSize = true
    Me.chkBase.Location = New System.Drawing.Point(20, 43)
    Me.chkBase.Name = "chkBase"
    Me.chkBase.Size = New System.Drawing.Size(114, 17)
    Me.chkBase.TabIndex = 1
    Me.chkBase.Text = "Cross Section Line"
    Me.chkBase.UseVisualStyleBackColor = true
    '
    'chkProfile
    '
    Me.chkProfile.AutoSize = true
    Me.chkProfile.Location = New System.Drawing.Point(20, 20)
    Me.chkProfile.Name = "chkProfile"
    Me.chkProfile.Size = New System.Drawing.Size(78, 17)
    Me.chkProfile.TabIndex = 0
    Me.chkProfile.Text = "Profile Line"
    Me.chkProfile.UseVisualStyleBackColor = true
    '
    'grpOutput
    '
    Me.grpOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.grpOutput.Controls.Add(Me.txtResult)
    Me.grpOutput.Controls.Add(Me.cmdResultShape)
    Me.grpOutput.Location = New System.Drawing.Point(15, 170)
    Me.grpOutput.Name = "grpOutput"
    Me.grpOutput.Size = New System.Drawing.Size(225, 50)
    Me.grpOutput.TabIndex = 15
    Me.grpOutput.TabStop = false
    Me.grpOutput.Text = "Output:"
    '
    'txtResult
    '
    Me.txtResult.AcceptsReturn = true
    Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.txtResult.BackColor = System.Drawing.SystemColors.Window
    Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtResult.Enabled = false
    Me.txtResult.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtResult.Location = New System.Drawing.Point(6, 19)
    Me.txtResult.MaxLength = 0
    Me.txtResult.Name = "txtResult"
    Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtResult.Size = New System.Drawing.Size(182, 20)
    Me.txtResult.TabIndex = 21
    '
    'cmdResultShape
    '
    Me.cmdResultShape.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
    Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"),System.Drawing.Image)
    Me.cmdResultShape.Location = New System.Drawing.Point(194, 19)
    Me.cmdResultShape.Name = "cmdResultShape"
    Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
    Me.cmdResultShape.TabIndex = 20
    Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdResultShape.UseVisualStyleBackColor = false
    '
    'labSurface
    '
    Me.labSurface.AutoSize = true
    Me.labSurface.BackColor = System.Drawing.SystemColors.Control
    Me.labSurface.Cursor = System.Windows.Forms.Cursors.Default
    Me.labSurface.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labSurface.Location = New System.Drawing.Point(12, 18)
    Me.labSurface.Name = "labSurface"
    Me.labSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labSurface.Size = New System.Drawing.Size(77, 13)
    Me.labSurface.TabIndex = 16
    Me.labSurface.Text = "Profile surface:"
    '
    'txtProfile
    '
    Me.txtProfile.Enabled = false
    Me.txtProfile.Location = New System.Drawing.Point(95, 15)
    Me.txtProfile.Name = "txtProfile"
    Me.txtProfile.Size = New System.Drawing.Size(145, 20)
    Me.txtProfile.TabIndex = 17
    '
    'frmETS_SaveGraphicsAsLayer
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(252, 256)
    Me.Controls.Add(Me.txtProfile)
    Me.Controls.Add(Me.labSurface)
    Me.Controls.Add(Me.grpOutput)
    Me.Controls.Add(Me.grpOptions)
    Me.Controls.Add(Me.btnSave)
    Me.Controls.Add(Me.btnCancel)
    Me.MaximumSize = New System.Drawing.Size(260, 290)
    Me.MinimumSize = New System.Drawing.Size(260, 290)
    Me.Name = "frmETS_SaveGraphicsAsLayer"
    Me.Text = "Save as Feature Class"
    Me.grpOptions.ResumeLayout(false)
    Me.grpOptions.PerformLayout
    Me.grpOutput.ResumeLayout(false)
    Me.grpOutput.PerformLayout
    Me.ResumeLayout(false)
    Me.PerformLayout

End Sub

  Friend WithEvents btnSave As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
  Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
  Public WithEvents txtResult As System.Windows.Forms.TextBox
  Public WithEvents cmdResultShape As System.Windows.Forms.Button
  Friend WithEvents chkProfile As System.Windows.Forms.CheckBox
  Friend WithEvents chkData As System.Windows.Forms.CheckBox
  Friend WithEvents chkVert As System.Windows.Forms.CheckBox
  Friend WithEvents chkBase As System.Windows.Forms.CheckBox
  Public WithEvents labSurface As System.Windows.Forms.Label
  Friend WithEvents txtProfile As System.Windows.Forms.TextBox
End Class
