<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_InterLineOptions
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
        Me.grpLine = New System.Windows.Forms.GroupBox()
        Me.labLineColorFrom = New System.Windows.Forms.Label()
        Me.optLayer = New System.Windows.Forms.RadioButton()
        Me.labLineWidth = New System.Windows.Forms.Label()
        Me.cmbLineThickness = New System.Windows.Forms.ComboBox()
        Me.optUser = New System.Windows.Forms.RadioButton()
        Me.labLineStyle = New System.Windows.Forms.Label()
        Me.cmbLineType = New System.Windows.Forms.ComboBox()
        Me.btnLineColor = New System.Windows.Forms.Button()
        Me.labLayer = New System.Windows.Forms.Label()
        Me.txtLayerName = New System.Windows.Forms.TextBox()
        Me.grpPointLabels = New System.Windows.Forms.GroupBox()
        Me.cmbLocationOnLine = New System.Windows.Forms.ComboBox()
        Me.labLocation = New System.Windows.Forms.Label()
        Me.chkLabels = New System.Windows.Forms.CheckBox()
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
        Me.btnLabelLine = New System.Windows.Forms.Button()
        Me.labLabelLine = New System.Windows.Forms.Label()
        Me.labLabelBack = New System.Windows.Forms.Label()
        Me.btnLabelBack = New System.Windows.Forms.Button()
        Me.btnLabelFont = New System.Windows.Forms.Button()
        Me.chkLabelBack = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.labSurface = New System.Windows.Forms.Label()
        Me.cmbSurface = New System.Windows.Forms.ComboBox()
        Me.grpLine.SuspendLayout()
        Me.grpPointLabels.SuspendLayout()
        Me.grpPosition.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpLine
        '
        Me.grpLine.Controls.Add(Me.labLineColorFrom)
        Me.grpLine.Controls.Add(Me.optLayer)
        Me.grpLine.Controls.Add(Me.labLineWidth)
        Me.grpLine.Controls.Add(Me.cmbLineThickness)
        Me.grpLine.Controls.Add(Me.optUser)
        Me.grpLine.Controls.Add(Me.labLineStyle)
        Me.grpLine.Controls.Add(Me.cmbLineType)
        Me.grpLine.Controls.Add(Me.btnLineColor)
        Me.grpLine.Location = New System.Drawing.Point(11, 62)
        Me.grpLine.Name = "grpLine"
        Me.grpLine.Size = New System.Drawing.Size(349, 79)
        Me.grpLine.TabIndex = 8
        Me.grpLine.TabStop = False
        Me.grpLine.Text = "Line Settings"
        '
        'labLineColorFrom
        '
        Me.labLineColorFrom.AutoSize = True
        Me.labLineColorFrom.Location = New System.Drawing.Point(6, 55)
        Me.labLineColorFrom.Name = "labLineColorFrom"
        Me.labLineColorFrom.Size = New System.Drawing.Size(83, 13)
        Me.labLineColorFrom.TabIndex = 19
        Me.labLineColorFrom.Text = "Line Color From:"
        '
        'optLayer
        '
        Me.optLayer.AutoSize = True
        Me.optLayer.Location = New System.Drawing.Point(105, 53)
        Me.optLayer.Name = "optLayer"
        Me.optLayer.Size = New System.Drawing.Size(73, 17)
        Me.optLayer.TabIndex = 18
        Me.optLayer.TabStop = True
        Me.optLayer.Text = "From layer"
        Me.optLayer.UseVisualStyleBackColor = True
        '
        'labLineWidth
        '
        Me.labLineWidth.AutoSize = True
        Me.labLineWidth.Location = New System.Drawing.Point(196, 25)
        Me.labLineWidth.Name = "labLineWidth"
        Me.labLineWidth.Size = New System.Drawing.Size(61, 13)
        Me.labLineWidth.TabIndex = 9
        Me.labLineWidth.Text = "Line Width:"
        '
        'cmbLineThickness
        '
        Me.cmbLineThickness.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineThickness.FormattingEnabled = True
        Me.cmbLineThickness.Location = New System.Drawing.Point(263, 21)
        Me.cmbLineThickness.Name = "cmbLineThickness"
        Me.cmbLineThickness.Size = New System.Drawing.Size(76, 21)
        Me.cmbLineThickness.TabIndex = 8
        '
        'optUser
        '
        Me.optUser.AutoSize = True
        Me.optUser.Location = New System.Drawing.Point(192, 53)
        Me.optUser.Name = "optUser"
        Me.optUser.Size = New System.Drawing.Size(85, 17)
        Me.optUser.TabIndex = 17
        Me.optUser.TabStop = True
        Me.optUser.Text = "User defined"
        Me.optUser.UseVisualStyleBackColor = True
        '
        'labLineStyle
        '
        Me.labLineStyle.AutoSize = True
        Me.labLineStyle.Location = New System.Drawing.Point(5, 25)
        Me.labLineStyle.Name = "labLineStyle"
        Me.labLineStyle.Size = New System.Drawing.Size(56, 13)
        Me.labLineStyle.TabIndex = 6
        Me.labLineStyle.Text = "Line Style:"
        '
        'cmbLineType
        '
        Me.cmbLineType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType.FormattingEnabled = True
        Me.cmbLineType.Location = New System.Drawing.Point(67, 21)
        Me.cmbLineType.Name = "cmbLineType"
        Me.cmbLineType.Size = New System.Drawing.Size(121, 21)
        Me.cmbLineType.TabIndex = 5
        '
        'btnLineColor
        '
        Me.btnLineColor.Location = New System.Drawing.Point(283, 50)
        Me.btnLineColor.Name = "btnLineColor"
        Me.btnLineColor.Size = New System.Drawing.Size(56, 22)
        Me.btnLineColor.TabIndex = 4
        Me.btnLineColor.UseVisualStyleBackColor = True
        Me.btnLineColor.Visible = False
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
        Me.txtLayerName.Location = New System.Drawing.Point(66, 12)
        Me.txtLayerName.Name = "txtLayerName"
        Me.txtLayerName.ReadOnly = True
        Me.txtLayerName.Size = New System.Drawing.Size(202, 20)
        Me.txtLayerName.TabIndex = 6
        Me.txtLayerName.Text = "Title"
        '
        'grpPointLabels
        '
        Me.grpPointLabels.Controls.Add(Me.cmbLocationOnLine)
        Me.grpPointLabels.Controls.Add(Me.labLocation)
        Me.grpPointLabels.Controls.Add(Me.chkLabels)
        Me.grpPointLabels.Controls.Add(Me.grpPosition)
        Me.grpPointLabels.Controls.Add(Me.btnLabelLine)
        Me.grpPointLabels.Controls.Add(Me.labLabelLine)
        Me.grpPointLabels.Controls.Add(Me.labLabelBack)
        Me.grpPointLabels.Controls.Add(Me.btnLabelBack)
        Me.grpPointLabels.Controls.Add(Me.btnLabelFont)
        Me.grpPointLabels.Controls.Add(Me.chkLabelBack)
        Me.grpPointLabels.Location = New System.Drawing.Point(11, 147)
        Me.grpPointLabels.Name = "grpPointLabels"
        Me.grpPointLabels.Size = New System.Drawing.Size(349, 152)
        Me.grpPointLabels.TabIndex = 1
        Me.grpPointLabels.TabStop = False
        Me.grpPointLabels.Text = "Labels"
        '
        'cmbLocationOnLine
        '
        Me.cmbLocationOnLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLocationOnLine.FormattingEnabled = True
        Me.cmbLocationOnLine.Location = New System.Drawing.Point(96, 72)
        Me.cmbLocationOnLine.Name = "cmbLocationOnLine"
        Me.cmbLocationOnLine.Size = New System.Drawing.Size(82, 21)
        Me.cmbLocationOnLine.TabIndex = 34
        '
        'labLocation
        '
        Me.labLocation.AutoSize = True
        Me.labLocation.Location = New System.Drawing.Point(5, 75)
        Me.labLocation.Name = "labLocation"
        Me.labLocation.Size = New System.Drawing.Size(85, 13)
        Me.labLocation.TabIndex = 33
        Me.labLocation.Text = "Location on line:"
        '
        'chkLabels
        '
        Me.chkLabels.AutoSize = True
        Me.chkLabels.Location = New System.Drawing.Point(8, 21)
        Me.chkLabels.Name = "chkLabels"
        Me.chkLabels.Size = New System.Drawing.Size(94, 17)
        Me.chkLabels.TabIndex = 32
        Me.chkLabels.Text = "Display Labels"
        Me.chkLabels.UseVisualStyleBackColor = True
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
        Me.grpPosition.Location = New System.Drawing.Point(244, 16)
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
        'btnLabelLine
        '
        Me.btnLabelLine.Location = New System.Drawing.Point(173, 122)
        Me.btnLabelLine.Name = "btnLabelLine"
        Me.btnLabelLine.Size = New System.Drawing.Size(30, 23)
        Me.btnLabelLine.TabIndex = 20
        Me.btnLabelLine.UseVisualStyleBackColor = True
        '
        'labLabelLine
        '
        Me.labLabelLine.AutoSize = True
        Me.labLabelLine.Location = New System.Drawing.Point(110, 127)
        Me.labLabelLine.Name = "labLabelLine"
        Me.labLabelLine.Size = New System.Drawing.Size(57, 13)
        Me.labLabelLine.TabIndex = 19
        Me.labLabelLine.Text = "Line Color:"
        '
        'labLabelBack
        '
        Me.labLabelBack.AutoSize = True
        Me.labLabelBack.Location = New System.Drawing.Point(6, 127)
        Me.labLabelBack.Name = "labLabelBack"
        Me.labLabelBack.Size = New System.Drawing.Size(62, 13)
        Me.labLabelBack.TabIndex = 18
        Me.labLabelBack.Text = "Back Color:"
        '
        'btnLabelBack
        '
        Me.btnLabelBack.Location = New System.Drawing.Point(74, 122)
        Me.btnLabelBack.Name = "btnLabelBack"
        Me.btnLabelBack.Size = New System.Drawing.Size(30, 23)
        Me.btnLabelBack.TabIndex = 17
        Me.btnLabelBack.UseVisualStyleBackColor = True
        '
        'btnLabelFont
        '
        Me.btnLabelFont.Location = New System.Drawing.Point(123, 21)
        Me.btnLabelFont.Name = "btnLabelFont"
        Me.btnLabelFont.Size = New System.Drawing.Size(80, 40)
        Me.btnLabelFont.TabIndex = 11
        Me.btnLabelFont.Text = "Font"
        Me.btnLabelFont.UseVisualStyleBackColor = True
        '
        'chkLabelBack
        '
        Me.chkLabelBack.AutoSize = True
        Me.chkLabelBack.Location = New System.Drawing.Point(8, 99)
        Me.chkLabelBack.Name = "chkLabelBack"
        Me.chkLabelBack.Size = New System.Drawing.Size(141, 17)
        Me.chkLabelBack.TabIndex = 16
        Me.chkLabelBack.Text = "Draw Label Background"
        Me.chkLabelBack.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(220, 305)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(67, 23)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(293, 305)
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
        Me.labSurface.TabIndex = 13
        Me.labSurface.Text = "Surface:"
        '
        'cmbSurface
        '
        Me.cmbSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSurface.FormattingEnabled = True
        Me.cmbSurface.Location = New System.Drawing.Point(66, 37)
        Me.cmbSurface.Name = "cmbSurface"
        Me.cmbSurface.Size = New System.Drawing.Size(202, 21)
        Me.cmbSurface.TabIndex = 12
        '
        'frmETS_InterLineOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(366, 335)
        Me.Controls.Add(Me.labSurface)
        Me.Controls.Add(Me.cmbSurface)
        Me.Controls.Add(Me.grpLine)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.labLayer)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.txtLayerName)
        Me.Controls.Add(Me.grpPointLabels)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_InterLineOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Layer Properties"
        Me.grpLine.ResumeLayout(False)
        Me.grpLine.PerformLayout()
        Me.grpPointLabels.ResumeLayout(False)
        Me.grpPointLabels.PerformLayout()
        Me.grpPosition.ResumeLayout(False)
        Me.grpPosition.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents grpPointLabels As System.Windows.Forms.GroupBox
    Friend WithEvents btnLabelFont As System.Windows.Forms.Button
    Friend WithEvents labLabelBack As System.Windows.Forms.Label
    Friend WithEvents btnLabelBack As System.Windows.Forms.Button
    Friend WithEvents chkLabelBack As System.Windows.Forms.CheckBox
    Friend WithEvents btnLabelLine As System.Windows.Forms.Button
    Friend WithEvents labLabelLine As System.Windows.Forms.Label
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents labLayer As System.Windows.Forms.Label
    Friend WithEvents txtLayerName As System.Windows.Forms.TextBox
    Friend WithEvents optLayer As System.Windows.Forms.RadioButton
    Friend WithEvents optUser As System.Windows.Forms.RadioButton
    Friend WithEvents grpLine As System.Windows.Forms.GroupBox
    Friend WithEvents labLineWidth As System.Windows.Forms.Label
    Friend WithEvents cmbLineThickness As System.Windows.Forms.ComboBox
    Friend WithEvents labLineStyle As System.Windows.Forms.Label
    Friend WithEvents cmbLineType As System.Windows.Forms.ComboBox
    Friend WithEvents btnLineColor As System.Windows.Forms.Button
    Friend WithEvents labLineColorFrom As System.Windows.Forms.Label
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
    Friend WithEvents chkLabels As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLocationOnLine As System.Windows.Forms.ComboBox
    Friend WithEvents labLocation As System.Windows.Forms.Label
    Friend WithEvents labSurface As System.Windows.Forms.Label
    Friend WithEvents cmbSurface As System.Windows.Forms.ComboBox
End Class
