<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_PointPointOptions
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
        Me.components = New System.ComponentModel.Container()
        Me.chkStacked = New System.Windows.Forms.CheckBox()
        Me.labBuffer = New System.Windows.Forms.Label()
        Me.txtBuffer = New System.Windows.Forms.TextBox()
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
        Me.optCategory = New System.Windows.Forms.RadioButton()
        Me.btnLabelLine = New System.Windows.Forms.Button()
        Me.labLabelLine = New System.Windows.Forms.Label()
        Me.optName = New System.Windows.Forms.RadioButton()
        Me.labLabelBack = New System.Windows.Forms.Label()
        Me.btnLabelBack = New System.Windows.Forms.Button()
        Me.chkLabels = New System.Windows.Forms.CheckBox()
        Me.chkLabelBack = New System.Windows.Forms.CheckBox()
        Me.btnLabelFont = New System.Windows.Forms.Button()
        Me.grpDataPoints = New System.Windows.Forms.GroupBox()
        Me.defListView = New BrightIdeasSoftware.ObjectListView()
        Me.cField = New BrightIdeasSoftware.OLVColumn()
        Me.cImage = New BrightIdeasSoftware.OLVColumn()
        Me.cSymbol = New BrightIdeasSoftware.OLVColumn()
        Me.cSize = New BrightIdeasSoftware.OLVColumn()
        Me.cFillColor = New BrightIdeasSoftware.OLVColumn()
        Me.cLineColor = New BrightIdeasSoftware.OLVColumn()
        Me.cLabel = New BrightIdeasSoftware.OLVColumn()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.clrDialog = New System.Windows.Forms.ColorDialog()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.defImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.lstSelect = New System.Windows.Forms.ListBox()
        Me.cmbSurface = New System.Windows.Forms.ComboBox()
        Me.labSurface = New System.Windows.Forms.Label()
        Me.labGraphType = New System.Windows.Forms.Label()
        Me.cmbGraphType = New System.Windows.Forms.ComboBox()
        Me.cLineType = New BrightIdeasSoftware.OLVColumn()
        Me.grpPointLabels.SuspendLayout()
        Me.grpPosition.SuspendLayout()
        Me.grpDataPoints.SuspendLayout()
        CType(Me.defListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkStacked
        '
        Me.chkStacked.AutoSize = True
        Me.chkStacked.Location = New System.Drawing.Point(150, 40)
        Me.chkStacked.Name = "chkStacked"
        Me.chkStacked.Size = New System.Drawing.Size(66, 17)
        Me.chkStacked.TabIndex = 10
        Me.chkStacked.Text = "Stacked"
        Me.chkStacked.UseVisualStyleBackColor = True
        '
        'labBuffer
        '
        Me.labBuffer.AutoSize = True
        Me.labBuffer.Location = New System.Drawing.Point(12, 41)
        Me.labBuffer.Name = "labBuffer"
        Me.labBuffer.Size = New System.Drawing.Size(38, 13)
        Me.labBuffer.TabIndex = 9
        Me.labBuffer.Text = "Buffer:"
        '
        'txtBuffer
        '
        Me.txtBuffer.Location = New System.Drawing.Point(56, 38)
        Me.txtBuffer.Name = "txtBuffer"
        Me.txtBuffer.Size = New System.Drawing.Size(68, 20)
        Me.txtBuffer.TabIndex = 8
        '
        'labLayer
        '
        Me.labLayer.AutoSize = True
        Me.labLayer.Location = New System.Drawing.Point(12, 15)
        Me.labLayer.Name = "labLayer"
        Me.labLayer.Size = New System.Drawing.Size(36, 13)
        Me.labLayer.TabIndex = 7
        Me.labLayer.Text = "Layer:"
        '
        'txtLayerName
        '
        Me.txtLayerName.Location = New System.Drawing.Point(56, 12)
        Me.txtLayerName.Name = "txtLayerName"
        Me.txtLayerName.ReadOnly = True
        Me.txtLayerName.Size = New System.Drawing.Size(160, 20)
        Me.txtLayerName.TabIndex = 6
        Me.txtLayerName.Text = "Title"
        '
        'grpPointLabels
        '
        Me.grpPointLabels.Controls.Add(Me.grpPosition)
        Me.grpPointLabels.Controls.Add(Me.optCategory)
        Me.grpPointLabels.Controls.Add(Me.btnLabelLine)
        Me.grpPointLabels.Controls.Add(Me.labLabelLine)
        Me.grpPointLabels.Controls.Add(Me.optName)
        Me.grpPointLabels.Controls.Add(Me.labLabelBack)
        Me.grpPointLabels.Controls.Add(Me.btnLabelBack)
        Me.grpPointLabels.Controls.Add(Me.chkLabels)
        Me.grpPointLabels.Controls.Add(Me.chkLabelBack)
        Me.grpPointLabels.Controls.Add(Me.btnLabelFont)
        Me.grpPointLabels.Location = New System.Drawing.Point(7, 189)
        Me.grpPointLabels.Name = "grpPointLabels"
        Me.grpPointLabels.Size = New System.Drawing.Size(389, 117)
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
        Me.grpPosition.Location = New System.Drawing.Point(284, 11)
        Me.grpPosition.Name = "grpPosition"
        Me.grpPosition.Size = New System.Drawing.Size(99, 100)
        Me.grpPosition.TabIndex = 30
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
        'optCategory
        '
        Me.optCategory.AutoSize = True
        Me.optCategory.Location = New System.Drawing.Point(193, 19)
        Me.optCategory.Name = "optCategory"
        Me.optCategory.Size = New System.Drawing.Size(93, 17)
        Me.optCategory.TabIndex = 23
        Me.optCategory.TabStop = True
        Me.optCategory.Text = "From Category"
        Me.optCategory.UseVisualStyleBackColor = True
        '
        'btnLabelLine
        '
        Me.btnLabelLine.Location = New System.Drawing.Point(155, 90)
        Me.btnLabelLine.Name = "btnLabelLine"
        Me.btnLabelLine.Size = New System.Drawing.Size(54, 23)
        Me.btnLabelLine.TabIndex = 20
        Me.btnLabelLine.UseVisualStyleBackColor = True
        '
        'labLabelLine
        '
        Me.labLabelLine.AutoSize = True
        Me.labLabelLine.Location = New System.Drawing.Point(152, 72)
        Me.labLabelLine.Name = "labLabelLine"
        Me.labLabelLine.Size = New System.Drawing.Size(57, 13)
        Me.labLabelLine.TabIndex = 19
        Me.labLabelLine.Text = "Line Color:"
        '
        'optName
        '
        Me.optName.AutoSize = True
        Me.optName.Location = New System.Drawing.Point(108, 19)
        Me.optName.Name = "optName"
        Me.optName.Size = New System.Drawing.Size(79, 17)
        Me.optName.TabIndex = 22
        Me.optName.TabStop = True
        Me.optName.Text = "From Name"
        Me.optName.UseVisualStyleBackColor = True
        '
        'labLabelBack
        '
        Me.labLabelBack.AutoSize = True
        Me.labLabelBack.Location = New System.Drawing.Point(216, 72)
        Me.labLabelBack.Name = "labLabelBack"
        Me.labLabelBack.Size = New System.Drawing.Size(62, 13)
        Me.labLabelBack.TabIndex = 18
        Me.labLabelBack.Text = "Back Color:"
        '
        'btnLabelBack
        '
        Me.btnLabelBack.Location = New System.Drawing.Point(219, 90)
        Me.btnLabelBack.Name = "btnLabelBack"
        Me.btnLabelBack.Size = New System.Drawing.Size(59, 23)
        Me.btnLabelBack.TabIndex = 17
        Me.btnLabelBack.UseVisualStyleBackColor = True
        '
        'chkLabels
        '
        Me.chkLabels.AutoSize = True
        Me.chkLabels.Location = New System.Drawing.Point(8, 19)
        Me.chkLabels.Name = "chkLabels"
        Me.chkLabels.Size = New System.Drawing.Size(94, 17)
        Me.chkLabels.TabIndex = 21
        Me.chkLabels.Text = "Display Labels"
        Me.chkLabels.UseVisualStyleBackColor = True
        '
        'chkLabelBack
        '
        Me.chkLabelBack.AutoSize = True
        Me.chkLabelBack.Location = New System.Drawing.Point(8, 94)
        Me.chkLabelBack.Name = "chkLabelBack"
        Me.chkLabelBack.Size = New System.Drawing.Size(141, 17)
        Me.chkLabelBack.TabIndex = 16
        Me.chkLabelBack.Text = "Draw Label Background"
        Me.chkLabelBack.UseVisualStyleBackColor = True
        '
        'btnLabelFont
        '
        Me.btnLabelFont.Location = New System.Drawing.Point(8, 42)
        Me.btnLabelFont.Name = "btnLabelFont"
        Me.btnLabelFont.Size = New System.Drawing.Size(69, 40)
        Me.btnLabelFont.TabIndex = 11
        Me.btnLabelFont.Text = "Font"
        Me.btnLabelFont.UseVisualStyleBackColor = True
        '
        'grpDataPoints
        '
        Me.grpDataPoints.Controls.Add(Me.defListView)
        Me.grpDataPoints.Location = New System.Drawing.Point(7, 60)
        Me.grpDataPoints.Name = "grpDataPoints"
        Me.grpDataPoints.Size = New System.Drawing.Size(389, 123)
        Me.grpDataPoints.TabIndex = 0
        Me.grpDataPoints.TabStop = False
        Me.grpDataPoints.Text = "Point Settings"
        '
        'defListView
        '
        Me.defListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.defListView.AllColumns.Add(Me.cField)
        Me.defListView.AllColumns.Add(Me.cImage)
        Me.defListView.AllColumns.Add(Me.cSymbol)
        Me.defListView.AllColumns.Add(Me.cLineType)
        Me.defListView.AllColumns.Add(Me.cSize)
        Me.defListView.AllColumns.Add(Me.cFillColor)
        Me.defListView.AllColumns.Add(Me.cLineColor)
        Me.defListView.AllColumns.Add(Me.cLabel)
        Me.defListView.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.SingleClick
        Me.defListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cField, Me.cImage, Me.cSymbol, Me.cLineType, Me.cSize, Me.cFillColor, Me.cLineColor, Me.cLabel})
        Me.defListView.GridLines = True
        Me.defListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.defListView.HotTracking = True
        Me.defListView.HoverSelection = True
        Me.defListView.IsSimpleDragSource = True
        Me.defListView.IsSimpleDropSink = True
        Me.defListView.Location = New System.Drawing.Point(6, 19)
        Me.defListView.MultiSelect = False
        Me.defListView.Name = "defListView"
        Me.defListView.OwnerDraw = True
        Me.defListView.RowHeight = 18
        Me.defListView.ShowGroups = False
        Me.defListView.Size = New System.Drawing.Size(375, 98)
        Me.defListView.TabIndex = 0
        Me.defListView.UseCellFormatEvents = True
        Me.defListView.UseCompatibleStateImageBehavior = False
        Me.defListView.UseFiltering = True
        Me.defListView.View = System.Windows.Forms.View.Details
        '
        'cField
        '
        Me.cField.AspectName = "pField"
        Me.cField.IsEditable = False
        Me.cField.MinimumWidth = 40
        Me.cField.Text = "Field"
        Me.cField.Width = 80
        '
        'cImage
        '
        Me.cImage.ImageAspectName = "pImage"
        Me.cImage.IsEditable = False
        Me.cImage.MaximumWidth = 50
        Me.cImage.MinimumWidth = 30
        Me.cImage.Text = "Symbol"
        Me.cImage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.cImage.Width = 50
        '
        'cSymbol
        '
        Me.cSymbol.AspectName = "pSymbol"
        Me.cSymbol.MaximumWidth = 60
        Me.cSymbol.MinimumWidth = 40
        Me.cSymbol.Text = "Shape"
        Me.cSymbol.Width = 50
        '
        'cSize
        '
        Me.cSize.AspectName = "pSize"
        Me.cSize.MaximumWidth = 35
        Me.cSize.MinimumWidth = 35
        Me.cSize.Text = "Size"
        Me.cSize.Width = 35
        '
        'cFillColor
        '
        Me.cFillColor.AspectName = ""
        Me.cFillColor.MaximumWidth = 45
        Me.cFillColor.MinimumWidth = 45
        Me.cFillColor.Text = "Color"
        Me.cFillColor.Width = 45
        '
        'cLineColor
        '
        Me.cLineColor.AspectName = ""
        Me.cLineColor.MaximumWidth = 40
        Me.cLineColor.MinimumWidth = 40
        Me.cLineColor.Text = "Line"
        Me.cLineColor.Width = 40
        '
        'cLabel
        '
        Me.cLabel.AspectName = "pLabel"
        Me.cLabel.FillsFreeSpace = True
        Me.cLabel.MinimumWidth = 40
        Me.cLabel.Text = "Label"
        Me.cLabel.Width = 40
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(256, 312)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(67, 23)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(329, 312)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'FontDialog
        '
        Me.FontDialog.ShowColor = True
        '
        'defImageList
        '
        Me.defImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.defImageList.ImageSize = New System.Drawing.Size(30, 20)
        Me.defImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'lstSelect
        '
        Me.lstSelect.FormattingEnabled = True
        Me.lstSelect.Location = New System.Drawing.Point(15, 318)
        Me.lstSelect.Name = "lstSelect"
        Me.lstSelect.Size = New System.Drawing.Size(75, 17)
        Me.lstSelect.TabIndex = 6
        Me.lstSelect.Visible = False
        '
        'cmbSurface
        '
        Me.cmbSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSurface.FormattingEnabled = True
        Me.cmbSurface.Location = New System.Drawing.Point(275, 12)
        Me.cmbSurface.Name = "cmbSurface"
        Me.cmbSurface.Size = New System.Drawing.Size(121, 21)
        Me.cmbSurface.TabIndex = 9
        '
        'labSurface
        '
        Me.labSurface.AutoSize = True
        Me.labSurface.Location = New System.Drawing.Point(222, 15)
        Me.labSurface.Name = "labSurface"
        Me.labSurface.Size = New System.Drawing.Size(47, 13)
        Me.labSurface.TabIndex = 11
        Me.labSurface.Text = "Surface:"
        '
        'labGraphType
        '
        Me.labGraphType.AutoSize = True
        Me.labGraphType.Location = New System.Drawing.Point(222, 41)
        Me.labGraphType.Name = "labGraphType"
        Me.labGraphType.Size = New System.Drawing.Size(62, 13)
        Me.labGraphType.TabIndex = 30
        Me.labGraphType.Text = "Graph type:"
        '
        'cmbGraphType
        '
        Me.cmbGraphType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGraphType.FormattingEnabled = True
        Me.cmbGraphType.Location = New System.Drawing.Point(290, 38)
        Me.cmbGraphType.Name = "cmbGraphType"
        Me.cmbGraphType.Size = New System.Drawing.Size(106, 21)
        Me.cmbGraphType.TabIndex = 31
        '
        'cLineType
        '
        Me.cLineType.AspectName = "lineType"
        Me.cLineType.MaximumWidth = 60
        Me.cLineType.MinimumWidth = 40
        Me.cLineType.Text = "Type"
        Me.cLineType.Width = 50
        '
        'frmETS_PointPointOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(403, 342)
        Me.Controls.Add(Me.cmbGraphType)
        Me.Controls.Add(Me.labGraphType)
        Me.Controls.Add(Me.labSurface)
        Me.Controls.Add(Me.chkStacked)
        Me.Controls.Add(Me.cmbSurface)
        Me.Controls.Add(Me.labBuffer)
        Me.Controls.Add(Me.lstSelect)
        Me.Controls.Add(Me.txtBuffer)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.labLayer)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.txtLayerName)
        Me.Controls.Add(Me.grpPointLabels)
        Me.Controls.Add(Me.grpDataPoints)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_PointPointOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Layer properties"
        Me.grpPointLabels.ResumeLayout(False)
        Me.grpPointLabels.PerformLayout()
        Me.grpPosition.ResumeLayout(False)
        Me.grpPosition.PerformLayout()
        Me.grpDataPoints.ResumeLayout(False)
        CType(Me.defListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents clrDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents grpDataPoints As System.Windows.Forms.GroupBox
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
    Friend WithEvents defListView As BrightIdeasSoftware.ObjectListView
    Friend WithEvents cField As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cImage As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cLabel As BrightIdeasSoftware.OLVColumn
    Friend WithEvents defImageList As System.Windows.Forms.ImageList
    Friend WithEvents cFillColor As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cSymbol As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cLineColor As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cSize As BrightIdeasSoftware.OLVColumn
    Friend WithEvents lstSelect As System.Windows.Forms.ListBox
    Friend WithEvents optCategory As System.Windows.Forms.RadioButton
    Friend WithEvents optName As System.Windows.Forms.RadioButton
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
    Friend WithEvents txtBuffer As System.Windows.Forms.TextBox
    Friend WithEvents labBuffer As System.Windows.Forms.Label
    Friend WithEvents chkStacked As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSurface As System.Windows.Forms.ComboBox
    Friend WithEvents labSurface As System.Windows.Forms.Label
    Friend WithEvents labGraphType As System.Windows.Forms.Label
    Friend WithEvents cmbGraphType As System.Windows.Forms.ComboBox
    Friend WithEvents cLineType As BrightIdeasSoftware.OLVColumn

End Class
