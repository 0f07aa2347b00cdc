<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_InterPointOptions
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
        Me.labLayer = New System.Windows.Forms.Label()
        Me.txtLayerName = New System.Windows.Forms.TextBox()
        Me.grpPointLabels = New System.Windows.Forms.GroupBox()
        Me.grpPosition = New System.Windows.Forms.GroupBox()
        Me.opt9 = New System.Windows.Forms.RadioButton()
        Me.opt8 = New System.Windows.Forms.RadioButton()
        Me.opt7 = New System.Windows.Forms.RadioButton()
        Me.opt6 = New System.Windows.Forms.RadioButton()
        Me.opt5 = New System.Windows.Forms.RadioButton()
        Me.opt4 = New System.Windows.Forms.RadioButton()
        Me.opt3 = New System.Windows.Forms.RadioButton()
        Me.opt2 = New System.Windows.Forms.RadioButton()
        Me.opt1 = New System.Windows.Forms.RadioButton()
        Me.chkLabels = New System.Windows.Forms.CheckBox()
        Me.btnLabelLine = New System.Windows.Forms.Button()
        Me.labLabelLine = New System.Windows.Forms.Label()
        Me.labLabelBack = New System.Windows.Forms.Label()
        Me.btnLabelBack = New System.Windows.Forms.Button()
        Me.chkLabelBack = New System.Windows.Forms.CheckBox()
        Me.btnLabelFont = New System.Windows.Forms.Button()
        Me.grpDataPoints = New System.Windows.Forms.GroupBox()
        Me.optLayer = New System.Windows.Forms.RadioButton()
        Me.optUser = New System.Windows.Forms.RadioButton()
        Me.cmbPointType = New System.Windows.Forms.ComboBox()
        Me.labPointType = New System.Windows.Forms.Label()
        Me.lblPointLine = New System.Windows.Forms.Label()
        Me.lblPointFill = New System.Windows.Forms.Label()
        Me.btnPointLine = New System.Windows.Forms.Button()
        Me.btnPointFill = New System.Windows.Forms.Button()
        Me.lblPointSize = New System.Windows.Forms.Label()
        Me.cmbPointSize = New System.Windows.Forms.ComboBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.labSurface = New System.Windows.Forms.Label()
        Me.cmbSurface = New System.Windows.Forms.ComboBox()
        Me.grpPointLabels.SuspendLayout()
        Me.grpPosition.SuspendLayout()
        Me.grpDataPoints.SuspendLayout()
        Me.SuspendLayout()
        '
        'labLayer
        '
        Me.labLayer.AutoSize = True
        Me.labLayer.Location = New System.Drawing.Point(8, 15)
        Me.labLayer.Name = "labLayer"
        Me.labLayer.Size = New System.Drawing.Size(36, 13)
        Me.labLayer.TabIndex = 7
        Me.labLayer.Text = "Layer:"
        '
        'txtLayerName
        '
        Me.txtLayerName.Location = New System.Drawing.Point(61, 12)
        Me.txtLayerName.Name = "txtLayerName"
        Me.txtLayerName.ReadOnly = True
        Me.txtLayerName.Size = New System.Drawing.Size(202, 20)
        Me.txtLayerName.TabIndex = 6
        Me.txtLayerName.Text = "Title"
        '
        'grpPointLabels
        '
        Me.grpPointLabels.Controls.Add(Me.grpPosition)
        Me.grpPointLabels.Controls.Add(Me.chkLabels)
        Me.grpPointLabels.Controls.Add(Me.btnLabelLine)
        Me.grpPointLabels.Controls.Add(Me.labLabelLine)
        Me.grpPointLabels.Controls.Add(Me.labLabelBack)
        Me.grpPointLabels.Controls.Add(Me.btnLabelBack)
        Me.grpPointLabels.Controls.Add(Me.chkLabelBack)
        Me.grpPointLabels.Controls.Add(Me.btnLabelFont)
        Me.grpPointLabels.Location = New System.Drawing.Point(7, 158)
        Me.grpPointLabels.Name = "grpPointLabels"
        Me.grpPointLabels.Size = New System.Drawing.Size(350, 122)
        Me.grpPointLabels.TabIndex = 1
        Me.grpPointLabels.TabStop = False
        Me.grpPointLabels.Text = "Labels"
        '
        'grpPosition
        '
        Me.grpPosition.Controls.Add(Me.opt9)
        Me.grpPosition.Controls.Add(Me.opt8)
        Me.grpPosition.Controls.Add(Me.opt7)
        Me.grpPosition.Controls.Add(Me.opt6)
        Me.grpPosition.Controls.Add(Me.opt5)
        Me.grpPosition.Controls.Add(Me.opt4)
        Me.grpPosition.Controls.Add(Me.opt3)
        Me.grpPosition.Controls.Add(Me.opt2)
        Me.grpPosition.Controls.Add(Me.opt1)
        Me.grpPosition.Location = New System.Drawing.Point(246, 14)
        Me.grpPosition.Name = "grpPosition"
        Me.grpPosition.Size = New System.Drawing.Size(99, 100)
        Me.grpPosition.TabIndex = 31
        Me.grpPosition.TabStop = False
        Me.grpPosition.Text = "Position"
        '
        'opt9
        '
        Me.opt9.AutoSize = True
        Me.opt9.Location = New System.Drawing.Point(74, 79)
        Me.opt9.Name = "opt9"
        Me.opt9.Size = New System.Drawing.Size(14, 13)
        Me.opt9.TabIndex = 38
        Me.opt9.TabStop = True
        Me.opt9.UseVisualStyleBackColor = True
        '
        'opt8
        '
        Me.opt8.AutoSize = True
        Me.opt8.Location = New System.Drawing.Point(44, 79)
        Me.opt8.Name = "opt8"
        Me.opt8.Size = New System.Drawing.Size(14, 13)
        Me.opt8.TabIndex = 37
        Me.opt8.TabStop = True
        Me.opt8.UseVisualStyleBackColor = True
        '
        'opt7
        '
        Me.opt7.AutoSize = True
        Me.opt7.Location = New System.Drawing.Point(14, 79)
        Me.opt7.Name = "opt7"
        Me.opt7.Size = New System.Drawing.Size(14, 13)
        Me.opt7.TabIndex = 36
        Me.opt7.TabStop = True
        Me.opt7.UseVisualStyleBackColor = True
        '
        'opt6
        '
        Me.opt6.AutoSize = True
        Me.opt6.Location = New System.Drawing.Point(74, 49)
        Me.opt6.Name = "opt6"
        Me.opt6.Size = New System.Drawing.Size(14, 13)
        Me.opt6.TabIndex = 35
        Me.opt6.TabStop = True
        Me.opt6.UseVisualStyleBackColor = True
        '
        'opt5
        '
        Me.opt5.AutoSize = True
        Me.opt5.Location = New System.Drawing.Point(44, 49)
        Me.opt5.Name = "opt5"
        Me.opt5.Size = New System.Drawing.Size(14, 13)
        Me.opt5.TabIndex = 34
        Me.opt5.TabStop = True
        Me.opt5.UseVisualStyleBackColor = True
        '
        'opt4
        '
        Me.opt4.AutoSize = True
        Me.opt4.Location = New System.Drawing.Point(14, 49)
        Me.opt4.Name = "opt4"
        Me.opt4.Size = New System.Drawing.Size(14, 13)
        Me.opt4.TabIndex = 33
        Me.opt4.TabStop = True
        Me.opt4.UseVisualStyleBackColor = True
        '
        'opt3
        '
        Me.opt3.AutoSize = True
        Me.opt3.Location = New System.Drawing.Point(74, 19)
        Me.opt3.Name = "opt3"
        Me.opt3.Size = New System.Drawing.Size(14, 13)
        Me.opt3.TabIndex = 32
        Me.opt3.TabStop = True
        Me.opt3.UseVisualStyleBackColor = True
        '
        'opt2
        '
        Me.opt2.AutoSize = True
        Me.opt2.Location = New System.Drawing.Point(44, 19)
        Me.opt2.Name = "opt2"
        Me.opt2.Size = New System.Drawing.Size(14, 13)
        Me.opt2.TabIndex = 31
        Me.opt2.TabStop = True
        Me.opt2.UseVisualStyleBackColor = True
        '
        'opt1
        '
        Me.opt1.AutoSize = True
        Me.opt1.Location = New System.Drawing.Point(14, 19)
        Me.opt1.Name = "opt1"
        Me.opt1.Size = New System.Drawing.Size(14, 13)
        Me.opt1.TabIndex = 30
        Me.opt1.TabStop = True
        Me.opt1.UseVisualStyleBackColor = True
        '
        'chkLabels
        '
        Me.chkLabels.AutoSize = True
        Me.chkLabels.Location = New System.Drawing.Point(9, 19)
        Me.chkLabels.Name = "chkLabels"
        Me.chkLabels.Size = New System.Drawing.Size(94, 17)
        Me.chkLabels.TabIndex = 22
        Me.chkLabels.Text = "Display Labels"
        Me.chkLabels.UseVisualStyleBackColor = True
        '
        'btnLabelLine
        '
        Me.btnLabelLine.Location = New System.Drawing.Point(189, 91)
        Me.btnLabelLine.Name = "btnLabelLine"
        Me.btnLabelLine.Size = New System.Drawing.Size(30, 23)
        Me.btnLabelLine.TabIndex = 20
        Me.btnLabelLine.UseVisualStyleBackColor = True
        '
        'labLabelLine
        '
        Me.labLabelLine.AutoSize = True
        Me.labLabelLine.Location = New System.Drawing.Point(126, 96)
        Me.labLabelLine.Name = "labLabelLine"
        Me.labLabelLine.Size = New System.Drawing.Size(57, 13)
        Me.labLabelLine.TabIndex = 19
        Me.labLabelLine.Text = "Line Color:"
        '
        'labLabelBack
        '
        Me.labLabelBack.AutoSize = True
        Me.labLabelBack.Location = New System.Drawing.Point(6, 96)
        Me.labLabelBack.Name = "labLabelBack"
        Me.labLabelBack.Size = New System.Drawing.Size(62, 13)
        Me.labLabelBack.TabIndex = 18
        Me.labLabelBack.Text = "Back Color:"
        '
        'btnLabelBack
        '
        Me.btnLabelBack.Location = New System.Drawing.Point(74, 91)
        Me.btnLabelBack.Name = "btnLabelBack"
        Me.btnLabelBack.Size = New System.Drawing.Size(30, 23)
        Me.btnLabelBack.TabIndex = 17
        Me.btnLabelBack.UseVisualStyleBackColor = True
        '
        'chkLabelBack
        '
        Me.chkLabelBack.AutoSize = True
        Me.chkLabelBack.Location = New System.Drawing.Point(9, 68)
        Me.chkLabelBack.Name = "chkLabelBack"
        Me.chkLabelBack.Size = New System.Drawing.Size(141, 17)
        Me.chkLabelBack.TabIndex = 16
        Me.chkLabelBack.Text = "Draw Label Background"
        Me.chkLabelBack.UseVisualStyleBackColor = True
        '
        'btnLabelFont
        '
        Me.btnLabelFont.Location = New System.Drawing.Point(129, 19)
        Me.btnLabelFont.Name = "btnLabelFont"
        Me.btnLabelFont.Size = New System.Drawing.Size(80, 40)
        Me.btnLabelFont.TabIndex = 11
        Me.btnLabelFont.Text = "Font"
        Me.btnLabelFont.UseVisualStyleBackColor = True
        '
        'grpDataPoints
        '
        Me.grpDataPoints.Controls.Add(Me.optLayer)
        Me.grpDataPoints.Controls.Add(Me.optUser)
        Me.grpDataPoints.Controls.Add(Me.cmbPointType)
        Me.grpDataPoints.Controls.Add(Me.labPointType)
        Me.grpDataPoints.Controls.Add(Me.lblPointLine)
        Me.grpDataPoints.Controls.Add(Me.lblPointFill)
        Me.grpDataPoints.Controls.Add(Me.btnPointLine)
        Me.grpDataPoints.Controls.Add(Me.btnPointFill)
        Me.grpDataPoints.Controls.Add(Me.lblPointSize)
        Me.grpDataPoints.Controls.Add(Me.cmbPointSize)
        Me.grpDataPoints.Location = New System.Drawing.Point(7, 65)
        Me.grpDataPoints.Name = "grpDataPoints"
        Me.grpDataPoints.Size = New System.Drawing.Size(350, 87)
        Me.grpDataPoints.TabIndex = 0
        Me.grpDataPoints.TabStop = False
        Me.grpDataPoints.Text = "Point Settings"
        '
        'optLayer
        '
        Me.optLayer.AutoSize = True
        Me.optLayer.Location = New System.Drawing.Point(74, 56)
        Me.optLayer.Name = "optLayer"
        Me.optLayer.Size = New System.Drawing.Size(73, 17)
        Me.optLayer.TabIndex = 18
        Me.optLayer.TabStop = True
        Me.optLayer.Text = "From layer"
        Me.optLayer.UseVisualStyleBackColor = True
        '
        'optUser
        '
        Me.optUser.AutoSize = True
        Me.optUser.Location = New System.Drawing.Point(162, 56)
        Me.optUser.Name = "optUser"
        Me.optUser.Size = New System.Drawing.Size(85, 17)
        Me.optUser.TabIndex = 17
        Me.optUser.TabStop = True
        Me.optUser.Text = "User defined"
        Me.optUser.UseVisualStyleBackColor = True
        '
        'cmbPointType
        '
        Me.cmbPointType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointType.FormattingEnabled = True
        Me.cmbPointType.Location = New System.Drawing.Point(45, 20)
        Me.cmbPointType.Name = "cmbPointType"
        Me.cmbPointType.Size = New System.Drawing.Size(102, 21)
        Me.cmbPointType.TabIndex = 16
        '
        'labPointType
        '
        Me.labPointType.AutoSize = True
        Me.labPointType.Location = New System.Drawing.Point(5, 23)
        Me.labPointType.Name = "labPointType"
        Me.labPointType.Size = New System.Drawing.Size(34, 13)
        Me.labPointType.TabIndex = 15
        Me.labPointType.Text = "Type:"
        '
        'lblPointLine
        '
        Me.lblPointLine.AutoSize = True
        Me.lblPointLine.Location = New System.Drawing.Point(252, 23)
        Me.lblPointLine.Name = "lblPointLine"
        Me.lblPointLine.Size = New System.Drawing.Size(57, 13)
        Me.lblPointLine.TabIndex = 14
        Me.lblPointLine.Text = "Line Color:"
        '
        'lblPointFill
        '
        Me.lblPointFill.AutoSize = True
        Me.lblPointFill.Location = New System.Drawing.Point(5, 58)
        Me.lblPointFill.Name = "lblPointFill"
        Me.lblPointFill.Size = New System.Drawing.Size(49, 13)
        Me.lblPointFill.TabIndex = 13
        Me.lblPointFill.Text = "Fill Color:"
        '
        'btnPointLine
        '
        Me.btnPointLine.Location = New System.Drawing.Point(312, 18)
        Me.btnPointLine.Name = "btnPointLine"
        Me.btnPointLine.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnPointLine.Size = New System.Drawing.Size(30, 23)
        Me.btnPointLine.TabIndex = 12
        Me.btnPointLine.UseVisualStyleBackColor = True
        '
        'btnPointFill
        '
        Me.btnPointFill.Location = New System.Drawing.Point(282, 53)
        Me.btnPointFill.Name = "btnPointFill"
        Me.btnPointFill.Size = New System.Drawing.Size(30, 23)
        Me.btnPointFill.TabIndex = 11
        Me.btnPointFill.UseVisualStyleBackColor = True
        '
        'lblPointSize
        '
        Me.lblPointSize.AutoSize = True
        Me.lblPointSize.Location = New System.Drawing.Point(153, 23)
        Me.lblPointSize.Name = "lblPointSize"
        Me.lblPointSize.Size = New System.Drawing.Size(30, 13)
        Me.lblPointSize.TabIndex = 10
        Me.lblPointSize.Text = "Size:"
        '
        'cmbPointSize
        '
        Me.cmbPointSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointSize.FormattingEnabled = True
        Me.cmbPointSize.Location = New System.Drawing.Point(189, 20)
        Me.cmbPointSize.Name = "cmbPointSize"
        Me.cmbPointSize.Size = New System.Drawing.Size(48, 21)
        Me.cmbPointSize.TabIndex = 9
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(217, 286)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(67, 23)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(290, 286)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'FontDialog
        '
        Me.FontDialog.ShowColor = True
        '
        'labSurface
        '
        Me.labSurface.AutoSize = True
        Me.labSurface.Location = New System.Drawing.Point(8, 40)
        Me.labSurface.Name = "labSurface"
        Me.labSurface.Size = New System.Drawing.Size(47, 13)
        Me.labSurface.TabIndex = 15
        Me.labSurface.Text = "Surface:"
        '
        'cmbSurface
        '
        Me.cmbSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSurface.FormattingEnabled = True
        Me.cmbSurface.Location = New System.Drawing.Point(61, 37)
        Me.cmbSurface.Name = "cmbSurface"
        Me.cmbSurface.Size = New System.Drawing.Size(202, 21)
        Me.cmbSurface.TabIndex = 14
        '
        'frmETS_InterPointOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(363, 315)
        Me.Controls.Add(Me.labSurface)
        Me.Controls.Add(Me.cmbSurface)
        Me.Controls.Add(Me.labLayer)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.txtLayerName)
        Me.Controls.Add(Me.grpPointLabels)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.grpDataPoints)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_InterPointOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Layer Properties"
        Me.grpPointLabels.ResumeLayout(False)
        Me.grpPointLabels.PerformLayout()
        Me.grpPosition.ResumeLayout(False)
        Me.grpPosition.PerformLayout()
        Me.grpDataPoints.ResumeLayout(False)
        Me.grpDataPoints.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents grpDataPoints As System.Windows.Forms.GroupBox
    Friend WithEvents lblPointLine As System.Windows.Forms.Label
    Friend WithEvents lblPointFill As System.Windows.Forms.Label
    Friend WithEvents btnPointLine As System.Windows.Forms.Button
    Friend WithEvents btnPointFill As System.Windows.Forms.Button
    Friend WithEvents lblPointSize As System.Windows.Forms.Label
    Friend WithEvents cmbPointSize As System.Windows.Forms.ComboBox
    Friend WithEvents grpPointLabels As System.Windows.Forms.GroupBox
    Friend WithEvents btnLabelFont As System.Windows.Forms.Button
    Friend WithEvents labLabelBack As System.Windows.Forms.Label
    Friend WithEvents btnLabelBack As System.Windows.Forms.Button
    Friend WithEvents chkLabelBack As System.Windows.Forms.CheckBox
    Friend WithEvents btnLabelLine As System.Windows.Forms.Button
    Friend WithEvents labLabelLine As System.Windows.Forms.Label
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents cmbPointType As System.Windows.Forms.ComboBox
    Friend WithEvents labPointType As System.Windows.Forms.Label
    Friend WithEvents labLayer As System.Windows.Forms.Label
    Friend WithEvents txtLayerName As System.Windows.Forms.TextBox
    Friend WithEvents optLayer As System.Windows.Forms.RadioButton
    Friend WithEvents optUser As System.Windows.Forms.RadioButton
    Friend WithEvents chkLabels As System.Windows.Forms.CheckBox
    Friend WithEvents grpPosition As System.Windows.Forms.GroupBox
    Friend WithEvents opt9 As System.Windows.Forms.RadioButton
    Friend WithEvents opt8 As System.Windows.Forms.RadioButton
    Friend WithEvents opt7 As System.Windows.Forms.RadioButton
    Friend WithEvents opt6 As System.Windows.Forms.RadioButton
    Friend WithEvents opt5 As System.Windows.Forms.RadioButton
    Friend WithEvents opt4 As System.Windows.Forms.RadioButton
    Friend WithEvents opt3 As System.Windows.Forms.RadioButton
    Friend WithEvents opt2 As System.Windows.Forms.RadioButton
    Friend WithEvents opt1 As System.Windows.Forms.RadioButton
    Friend WithEvents labSurface As System.Windows.Forms.Label
    Friend WithEvents cmbSurface As System.Windows.Forms.ComboBox
End Class
