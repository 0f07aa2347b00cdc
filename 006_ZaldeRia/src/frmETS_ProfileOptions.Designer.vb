<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_ProfileOptions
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
        Me.prOptionsTab = New System.Windows.Forms.TabControl()
        Me.General = New System.Windows.Forms.TabPage()
        Me.grpFill = New System.Windows.Forms.GroupBox()
        Me.labHatch = New System.Windows.Forms.Label()
        Me.labFillColor2 = New System.Windows.Forms.Label()
        Me.btnFillColor2 = New System.Windows.Forms.Button()
        Me.cmbHatch = New System.Windows.Forms.ComboBox()
        Me.labTransparency = New System.Windows.Forms.Label()
        Me.cmbTransparency = New System.Windows.Forms.ComboBox()
        Me.labFillColor = New System.Windows.Forms.Label()
        Me.labFillType = New System.Windows.Forms.Label()
        Me.cmbFillType = New System.Windows.Forms.ComboBox()
        Me.btnFillColor = New System.Windows.Forms.Button()
        Me.cmbGradient = New System.Windows.Forms.ComboBox()
        Me.labGradient = New System.Windows.Forms.Label()
        Me.labLayer = New System.Windows.Forms.Label()
        Me.grpLine = New System.Windows.Forms.GroupBox()
        Me.labLineWidth = New System.Windows.Forms.Label()
        Me.cmbLineThickness = New System.Windows.Forms.ComboBox()
        Me.labLineColor = New System.Windows.Forms.Label()
        Me.labLineStyle = New System.Windows.Forms.Label()
        Me.cmbLineType = New System.Windows.Forms.ComboBox()
        Me.btnLineColor = New System.Windows.Forms.Button()
        Me.txtLayerName = New System.Windows.Forms.TextBox()
        Me.DataPoints = New System.Windows.Forms.TabPage()
        Me.chkDataVisible = New System.Windows.Forms.CheckBox()
        Me.grpVerticals = New System.Windows.Forms.GroupBox()
        Me.cmbVertWidth = New System.Windows.Forms.ComboBox()
        Me.labVertColor = New System.Windows.Forms.Label()
        Me.labVertWidth = New System.Windows.Forms.Label()
        Me.btnVertColor = New System.Windows.Forms.Button()
        Me.labVertStyle = New System.Windows.Forms.Label()
        Me.cmbVertStyle = New System.Windows.Forms.ComboBox()
        Me.chkVertVertex = New System.Windows.Forms.CheckBox()
        Me.chkVertMin = New System.Windows.Forms.CheckBox()
        Me.chkVertMax = New System.Windows.Forms.CheckBox()
        Me.grpDataPoints = New System.Windows.Forms.GroupBox()
        Me.cmbPointType = New System.Windows.Forms.ComboBox()
        Me.labPointType = New System.Windows.Forms.Label()
        Me.lblPointLine = New System.Windows.Forms.Label()
        Me.lblPointFill = New System.Windows.Forms.Label()
        Me.btnPointLine = New System.Windows.Forms.Button()
        Me.btnPointFill = New System.Windows.Forms.Button()
        Me.lblPointSize = New System.Windows.Forms.Label()
        Me.cmbPointSize = New System.Windows.Forms.ComboBox()
        Me.chkVertices = New System.Windows.Forms.CheckBox()
        Me.chkAtMin = New System.Windows.Forms.CheckBox()
        Me.chkAtMax = New System.Windows.Forms.CheckBox()
        Me.Labels = New System.Windows.Forms.TabPage()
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
        Me.btnLabelLine = New System.Windows.Forms.Button()
        Me.labLabelLine = New System.Windows.Forms.Label()
        Me.labLabelBack = New System.Windows.Forms.Label()
        Me.btnLabelBack = New System.Windows.Forms.Button()
        Me.chkLabelBack = New System.Windows.Forms.CheckBox()
        Me.cmbPrec = New System.Windows.Forms.ComboBox()
        Me.labPrec = New System.Windows.Forms.Label()
        Me.btnLabelFont = New System.Windows.Forms.Button()
        Me.chkLabelVertex = New System.Windows.Forms.CheckBox()
        Me.chkLabelMin = New System.Windows.Forms.CheckBox()
        Me.chkLabelMax = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.prOptionsTab.SuspendLayout()
        Me.General.SuspendLayout()
        Me.grpFill.SuspendLayout()
        Me.grpLine.SuspendLayout()
        Me.DataPoints.SuspendLayout()
        Me.grpVerticals.SuspendLayout()
        Me.grpDataPoints.SuspendLayout()
        Me.Labels.SuspendLayout()
        Me.grpPointLabels.SuspendLayout()
        Me.grpPosition.SuspendLayout()
        Me.SuspendLayout()
        '
        'prOptionsTab
        '
        Me.prOptionsTab.Controls.Add(Me.General)
        Me.prOptionsTab.Controls.Add(Me.DataPoints)
        Me.prOptionsTab.Controls.Add(Me.Labels)
        Me.prOptionsTab.Location = New System.Drawing.Point(3, 3)
        Me.prOptionsTab.Name = "prOptionsTab"
        Me.prOptionsTab.SelectedIndex = 0
        Me.prOptionsTab.Size = New System.Drawing.Size(311, 281)
        Me.prOptionsTab.TabIndex = 2
        '
        'General
        '
        Me.General.Controls.Add(Me.grpFill)
        Me.General.Controls.Add(Me.labLayer)
        Me.General.Controls.Add(Me.grpLine)
        Me.General.Controls.Add(Me.txtLayerName)
        Me.General.Location = New System.Drawing.Point(4, 22)
        Me.General.Name = "General"
        Me.General.Padding = New System.Windows.Forms.Padding(3)
        Me.General.Size = New System.Drawing.Size(303, 255)
        Me.General.TabIndex = 0
        Me.General.Text = "Line and Fill"
        Me.General.UseVisualStyleBackColor = True
        '
        'grpFill
        '
        Me.grpFill.Controls.Add(Me.labHatch)
        Me.grpFill.Controls.Add(Me.labFillColor2)
        Me.grpFill.Controls.Add(Me.btnFillColor2)
        Me.grpFill.Controls.Add(Me.cmbHatch)
        Me.grpFill.Controls.Add(Me.labTransparency)
        Me.grpFill.Controls.Add(Me.cmbTransparency)
        Me.grpFill.Controls.Add(Me.labFillColor)
        Me.grpFill.Controls.Add(Me.labFillType)
        Me.grpFill.Controls.Add(Me.cmbFillType)
        Me.grpFill.Controls.Add(Me.btnFillColor)
        Me.grpFill.Controls.Add(Me.cmbGradient)
        Me.grpFill.Controls.Add(Me.labGradient)
        Me.grpFill.Location = New System.Drawing.Point(7, 126)
        Me.grpFill.Name = "grpFill"
        Me.grpFill.Size = New System.Drawing.Size(289, 121)
        Me.grpFill.TabIndex = 6
        Me.grpFill.TabStop = False
        Me.grpFill.Text = "Fill Settings"
        '
        'labHatch
        '
        Me.labHatch.AutoSize = True
        Me.labHatch.Location = New System.Drawing.Point(134, 75)
        Me.labHatch.Name = "labHatch"
        Me.labHatch.Size = New System.Drawing.Size(65, 13)
        Me.labHatch.TabIndex = 13
        Me.labHatch.Text = "Hatch Style:"
        '
        'labFillColor2
        '
        Me.labFillColor2.AutoSize = True
        Me.labFillColor2.Location = New System.Drawing.Point(210, 25)
        Me.labFillColor2.Name = "labFillColor2"
        Me.labFillColor2.Size = New System.Drawing.Size(56, 13)
        Me.labFillColor2.TabIndex = 12
        Me.labFillColor2.Text = "End Color:"
        '
        'btnFillColor2
        '
        Me.btnFillColor2.Location = New System.Drawing.Point(213, 45)
        Me.btnFillColor2.Name = "btnFillColor2"
        Me.btnFillColor2.Size = New System.Drawing.Size(70, 22)
        Me.btnFillColor2.TabIndex = 11
        Me.btnFillColor2.UseVisualStyleBackColor = True
        '
        'cmbHatch
        '
        Me.cmbHatch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHatch.FormattingEnabled = True
        Me.cmbHatch.Location = New System.Drawing.Point(137, 95)
        Me.cmbHatch.Name = "cmbHatch"
        Me.cmbHatch.Size = New System.Drawing.Size(144, 21)
        Me.cmbHatch.TabIndex = 10
        '
        'labTransparency
        '
        Me.labTransparency.AutoSize = True
        Me.labTransparency.Location = New System.Drawing.Point(11, 75)
        Me.labTransparency.Name = "labTransparency"
        Me.labTransparency.Size = New System.Drawing.Size(75, 13)
        Me.labTransparency.TabIndex = 9
        Me.labTransparency.Text = "Transparency:"
        '
        'cmbTransparency
        '
        Me.cmbTransparency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransparency.FormattingEnabled = True
        Me.cmbTransparency.Location = New System.Drawing.Point(14, 95)
        Me.cmbTransparency.Name = "cmbTransparency"
        Me.cmbTransparency.Size = New System.Drawing.Size(72, 21)
        Me.cmbTransparency.TabIndex = 8
        '
        'labFillColor
        '
        Me.labFillColor.AutoSize = True
        Me.labFillColor.Location = New System.Drawing.Point(134, 25)
        Me.labFillColor.Name = "labFillColor"
        Me.labFillColor.Size = New System.Drawing.Size(34, 13)
        Me.labFillColor.TabIndex = 7
        Me.labFillColor.Text = "Color:"
        '
        'labFillType
        '
        Me.labFillType.AutoSize = True
        Me.labFillType.Location = New System.Drawing.Point(11, 25)
        Me.labFillType.Name = "labFillType"
        Me.labFillType.Size = New System.Drawing.Size(49, 13)
        Me.labFillType.TabIndex = 6
        Me.labFillType.Text = "Fill Type:"
        '
        'cmbFillType
        '
        Me.cmbFillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFillType.FormattingEnabled = True
        Me.cmbFillType.Location = New System.Drawing.Point(14, 45)
        Me.cmbFillType.Name = "cmbFillType"
        Me.cmbFillType.Size = New System.Drawing.Size(117, 21)
        Me.cmbFillType.TabIndex = 5
        '
        'btnFillColor
        '
        Me.btnFillColor.Location = New System.Drawing.Point(137, 45)
        Me.btnFillColor.Name = "btnFillColor"
        Me.btnFillColor.Size = New System.Drawing.Size(70, 22)
        Me.btnFillColor.TabIndex = 4
        Me.btnFillColor.UseVisualStyleBackColor = True
        '
        'cmbGradient
        '
        Me.cmbGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGradient.FormattingEnabled = True
        Me.cmbGradient.Location = New System.Drawing.Point(137, 95)
        Me.cmbGradient.Name = "cmbGradient"
        Me.cmbGradient.Size = New System.Drawing.Size(144, 21)
        Me.cmbGradient.TabIndex = 14
        '
        'labGradient
        '
        Me.labGradient.AutoSize = True
        Me.labGradient.Location = New System.Drawing.Point(134, 75)
        Me.labGradient.Name = "labGradient"
        Me.labGradient.Size = New System.Drawing.Size(76, 13)
        Me.labGradient.TabIndex = 15
        Me.labGradient.Text = "Gradient Style:"
        '
        'labLayer
        '
        Me.labLayer.AutoSize = True
        Me.labLayer.Location = New System.Drawing.Point(18, 16)
        Me.labLayer.Name = "labLayer"
        Me.labLayer.Size = New System.Drawing.Size(36, 13)
        Me.labLayer.TabIndex = 5
        Me.labLayer.Text = "Layer:"
        '
        'grpLine
        '
        Me.grpLine.Controls.Add(Me.labLineWidth)
        Me.grpLine.Controls.Add(Me.cmbLineThickness)
        Me.grpLine.Controls.Add(Me.labLineColor)
        Me.grpLine.Controls.Add(Me.labLineStyle)
        Me.grpLine.Controls.Add(Me.cmbLineType)
        Me.grpLine.Controls.Add(Me.btnLineColor)
        Me.grpLine.Location = New System.Drawing.Point(7, 39)
        Me.grpLine.Name = "grpLine"
        Me.grpLine.Size = New System.Drawing.Size(289, 81)
        Me.grpLine.TabIndex = 0
        Me.grpLine.TabStop = False
        Me.grpLine.Text = "Line Settings"
        '
        'labLineWidth
        '
        Me.labLineWidth.AutoSize = True
        Me.labLineWidth.Location = New System.Drawing.Point(210, 25)
        Me.labLineWidth.Name = "labLineWidth"
        Me.labLineWidth.Size = New System.Drawing.Size(61, 13)
        Me.labLineWidth.TabIndex = 9
        Me.labLineWidth.Text = "Line Width:"
        '
        'cmbLineThickness
        '
        Me.cmbLineThickness.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineThickness.FormattingEnabled = True
        Me.cmbLineThickness.Location = New System.Drawing.Point(213, 45)
        Me.cmbLineThickness.Name = "cmbLineThickness"
        Me.cmbLineThickness.Size = New System.Drawing.Size(70, 21)
        Me.cmbLineThickness.TabIndex = 8
        '
        'labLineColor
        '
        Me.labLineColor.AutoSize = True
        Me.labLineColor.Location = New System.Drawing.Point(134, 25)
        Me.labLineColor.Name = "labLineColor"
        Me.labLineColor.Size = New System.Drawing.Size(34, 13)
        Me.labLineColor.TabIndex = 7
        Me.labLineColor.Text = "Color:"
        '
        'labLineStyle
        '
        Me.labLineStyle.AutoSize = True
        Me.labLineStyle.Location = New System.Drawing.Point(11, 25)
        Me.labLineStyle.Name = "labLineStyle"
        Me.labLineStyle.Size = New System.Drawing.Size(56, 13)
        Me.labLineStyle.TabIndex = 6
        Me.labLineStyle.Text = "Line Style:"
        '
        'cmbLineType
        '
        Me.cmbLineType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineType.FormattingEnabled = True
        Me.cmbLineType.Location = New System.Drawing.Point(14, 45)
        Me.cmbLineType.Name = "cmbLineType"
        Me.cmbLineType.Size = New System.Drawing.Size(117, 21)
        Me.cmbLineType.TabIndex = 5
        '
        'btnLineColor
        '
        Me.btnLineColor.Location = New System.Drawing.Point(137, 45)
        Me.btnLineColor.Name = "btnLineColor"
        Me.btnLineColor.Size = New System.Drawing.Size(70, 22)
        Me.btnLineColor.TabIndex = 4
        Me.btnLineColor.UseVisualStyleBackColor = True
        '
        'txtLayerName
        '
        Me.txtLayerName.Location = New System.Drawing.Point(71, 13)
        Me.txtLayerName.Name = "txtLayerName"
        Me.txtLayerName.ReadOnly = True
        Me.txtLayerName.Size = New System.Drawing.Size(225, 20)
        Me.txtLayerName.TabIndex = 1
        Me.txtLayerName.Text = "Title"
        '
        'DataPoints
        '
        Me.DataPoints.Controls.Add(Me.chkDataVisible)
        Me.DataPoints.Controls.Add(Me.grpVerticals)
        Me.DataPoints.Controls.Add(Me.grpDataPoints)
        Me.DataPoints.Location = New System.Drawing.Point(4, 22)
        Me.DataPoints.Name = "DataPoints"
        Me.DataPoints.Padding = New System.Windows.Forms.Padding(3)
        Me.DataPoints.Size = New System.Drawing.Size(303, 255)
        Me.DataPoints.TabIndex = 1
        Me.DataPoints.Text = "Data points"
        Me.DataPoints.UseVisualStyleBackColor = True
        '
        'chkDataVisible
        '
        Me.chkDataVisible.AutoSize = True
        Me.chkDataVisible.Location = New System.Drawing.Point(12, 15)
        Me.chkDataVisible.Name = "chkDataVisible"
        Me.chkDataVisible.Size = New System.Drawing.Size(118, 17)
        Me.chkDataVisible.TabIndex = 3
        Me.chkDataVisible.Text = "Display Data Points"
        Me.chkDataVisible.UseVisualStyleBackColor = True
        '
        'grpVerticals
        '
        Me.grpVerticals.Controls.Add(Me.cmbVertWidth)
        Me.grpVerticals.Controls.Add(Me.labVertColor)
        Me.grpVerticals.Controls.Add(Me.labVertWidth)
        Me.grpVerticals.Controls.Add(Me.btnVertColor)
        Me.grpVerticals.Controls.Add(Me.labVertStyle)
        Me.grpVerticals.Controls.Add(Me.cmbVertStyle)
        Me.grpVerticals.Controls.Add(Me.chkVertVertex)
        Me.grpVerticals.Controls.Add(Me.chkVertMin)
        Me.grpVerticals.Controls.Add(Me.chkVertMax)
        Me.grpVerticals.Location = New System.Drawing.Point(5, 149)
        Me.grpVerticals.Name = "grpVerticals"
        Me.grpVerticals.Size = New System.Drawing.Size(291, 100)
        Me.grpVerticals.TabIndex = 2
        Me.grpVerticals.TabStop = False
        Me.grpVerticals.Text = "Draw Verticals at Data Points"
        '
        'cmbVertWidth
        '
        Me.cmbVertWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVertWidth.FormattingEnabled = True
        Me.cmbVertWidth.Location = New System.Drawing.Point(129, 70)
        Me.cmbVertWidth.Name = "cmbVertWidth"
        Me.cmbVertWidth.Size = New System.Drawing.Size(56, 21)
        Me.cmbVertWidth.TabIndex = 15
        '
        'labVertColor
        '
        Me.labVertColor.AutoSize = True
        Me.labVertColor.Location = New System.Drawing.Point(210, 50)
        Me.labVertColor.Name = "labVertColor"
        Me.labVertColor.Size = New System.Drawing.Size(34, 13)
        Me.labVertColor.TabIndex = 14
        Me.labVertColor.Text = "Color:"
        '
        'labVertWidth
        '
        Me.labVertWidth.AutoSize = True
        Me.labVertWidth.Location = New System.Drawing.Point(126, 50)
        Me.labVertWidth.Name = "labVertWidth"
        Me.labVertWidth.Size = New System.Drawing.Size(38, 13)
        Me.labVertWidth.TabIndex = 13
        Me.labVertWidth.Text = "Width:"
        '
        'btnVertColor
        '
        Me.btnVertColor.Location = New System.Drawing.Point(213, 68)
        Me.btnVertColor.Name = "btnVertColor"
        Me.btnVertColor.Size = New System.Drawing.Size(52, 23)
        Me.btnVertColor.TabIndex = 12
        Me.btnVertColor.UseVisualStyleBackColor = True
        '
        'labVertStyle
        '
        Me.labVertStyle.AutoSize = True
        Me.labVertStyle.Location = New System.Drawing.Point(2, 50)
        Me.labVertStyle.Name = "labVertStyle"
        Me.labVertStyle.Size = New System.Drawing.Size(56, 13)
        Me.labVertStyle.TabIndex = 10
        Me.labVertStyle.Text = "Line Style:"
        '
        'cmbVertStyle
        '
        Me.cmbVertStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVertStyle.FormattingEnabled = True
        Me.cmbVertStyle.Location = New System.Drawing.Point(5, 70)
        Me.cmbVertStyle.Name = "cmbVertStyle"
        Me.cmbVertStyle.Size = New System.Drawing.Size(89, 21)
        Me.cmbVertStyle.TabIndex = 9
        '
        'chkVertVertex
        '
        Me.chkVertVertex.AutoSize = True
        Me.chkVertVertex.Location = New System.Drawing.Point(191, 25)
        Me.chkVertVertex.Name = "chkVertVertex"
        Me.chkVertVertex.Size = New System.Drawing.Size(77, 17)
        Me.chkVertVertex.TabIndex = 2
        Me.chkVertVertex.Text = "At Vertices"
        Me.chkVertVertex.UseVisualStyleBackColor = True
        '
        'chkVertMin
        '
        Me.chkVertMin.AutoSize = True
        Me.chkVertMin.Location = New System.Drawing.Point(99, 25)
        Me.chkVertMin.Name = "chkVertMin"
        Me.chkVertMin.Size = New System.Drawing.Size(86, 17)
        Me.chkVertMin.TabIndex = 1
        Me.chkVertMin.Text = "At Min Value"
        Me.chkVertMin.UseVisualStyleBackColor = True
        '
        'chkVertMax
        '
        Me.chkVertMax.AutoSize = True
        Me.chkVertMax.Location = New System.Drawing.Point(4, 25)
        Me.chkVertMax.Name = "chkVertMax"
        Me.chkVertMax.Size = New System.Drawing.Size(89, 17)
        Me.chkVertMax.TabIndex = 0
        Me.chkVertMax.Text = "At Max Value"
        Me.chkVertMax.UseVisualStyleBackColor = True
        '
        'grpDataPoints
        '
        Me.grpDataPoints.Controls.Add(Me.cmbPointType)
        Me.grpDataPoints.Controls.Add(Me.labPointType)
        Me.grpDataPoints.Controls.Add(Me.lblPointLine)
        Me.grpDataPoints.Controls.Add(Me.lblPointFill)
        Me.grpDataPoints.Controls.Add(Me.btnPointLine)
        Me.grpDataPoints.Controls.Add(Me.btnPointFill)
        Me.grpDataPoints.Controls.Add(Me.lblPointSize)
        Me.grpDataPoints.Controls.Add(Me.cmbPointSize)
        Me.grpDataPoints.Controls.Add(Me.chkVertices)
        Me.grpDataPoints.Controls.Add(Me.chkAtMin)
        Me.grpDataPoints.Controls.Add(Me.chkAtMax)
        Me.grpDataPoints.Location = New System.Drawing.Point(5, 41)
        Me.grpDataPoints.Name = "grpDataPoints"
        Me.grpDataPoints.Size = New System.Drawing.Size(292, 102)
        Me.grpDataPoints.TabIndex = 0
        Me.grpDataPoints.TabStop = False
        Me.grpDataPoints.Text = "Draw Data Points"
        '
        'cmbPointType
        '
        Me.cmbPointType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointType.FormattingEnabled = True
        Me.cmbPointType.Location = New System.Drawing.Point(3, 74)
        Me.cmbPointType.Name = "cmbPointType"
        Me.cmbPointType.Size = New System.Drawing.Size(102, 21)
        Me.cmbPointType.TabIndex = 16
        '
        'labPointType
        '
        Me.labPointType.AutoSize = True
        Me.labPointType.Location = New System.Drawing.Point(0, 55)
        Me.labPointType.Name = "labPointType"
        Me.labPointType.Size = New System.Drawing.Size(34, 13)
        Me.labPointType.TabIndex = 15
        Me.labPointType.Text = "Type:"
        '
        'lblPointLine
        '
        Me.lblPointLine.AutoSize = True
        Me.lblPointLine.Location = New System.Drawing.Point(167, 55)
        Me.lblPointLine.Name = "lblPointLine"
        Me.lblPointLine.Size = New System.Drawing.Size(57, 13)
        Me.lblPointLine.TabIndex = 14
        Me.lblPointLine.Text = "Line Color:"
        '
        'lblPointFill
        '
        Me.lblPointFill.AutoSize = True
        Me.lblPointFill.Location = New System.Drawing.Point(228, 55)
        Me.lblPointFill.Name = "lblPointFill"
        Me.lblPointFill.Size = New System.Drawing.Size(49, 13)
        Me.lblPointFill.TabIndex = 13
        Me.lblPointFill.Text = "Fill Color:"
        '
        'btnPointLine
        '
        Me.btnPointLine.Location = New System.Drawing.Point(170, 72)
        Me.btnPointLine.Name = "btnPointLine"
        Me.btnPointLine.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnPointLine.Size = New System.Drawing.Size(52, 23)
        Me.btnPointLine.TabIndex = 12
        Me.btnPointLine.UseVisualStyleBackColor = True
        '
        'btnPointFill
        '
        Me.btnPointFill.Location = New System.Drawing.Point(228, 72)
        Me.btnPointFill.Name = "btnPointFill"
        Me.btnPointFill.Size = New System.Drawing.Size(52, 23)
        Me.btnPointFill.TabIndex = 11
        Me.btnPointFill.UseVisualStyleBackColor = True
        '
        'lblPointSize
        '
        Me.lblPointSize.AutoSize = True
        Me.lblPointSize.Location = New System.Drawing.Point(113, 55)
        Me.lblPointSize.Name = "lblPointSize"
        Me.lblPointSize.Size = New System.Drawing.Size(30, 13)
        Me.lblPointSize.TabIndex = 10
        Me.lblPointSize.Text = "Size:"
        '
        'cmbPointSize
        '
        Me.cmbPointSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointSize.FormattingEnabled = True
        Me.cmbPointSize.Location = New System.Drawing.Point(116, 74)
        Me.cmbPointSize.Name = "cmbPointSize"
        Me.cmbPointSize.Size = New System.Drawing.Size(48, 21)
        Me.cmbPointSize.TabIndex = 9
        '
        'chkVertices
        '
        Me.chkVertices.AutoSize = True
        Me.chkVertices.Location = New System.Drawing.Point(193, 25)
        Me.chkVertices.Name = "chkVertices"
        Me.chkVertices.Size = New System.Drawing.Size(77, 17)
        Me.chkVertices.TabIndex = 2
        Me.chkVertices.Text = "At Vertices"
        Me.chkVertices.UseVisualStyleBackColor = True
        '
        'chkAtMin
        '
        Me.chkAtMin.AutoSize = True
        Me.chkAtMin.Location = New System.Drawing.Point(101, 25)
        Me.chkAtMin.Name = "chkAtMin"
        Me.chkAtMin.Size = New System.Drawing.Size(86, 17)
        Me.chkAtMin.TabIndex = 1
        Me.chkAtMin.Text = "At Min Value"
        Me.chkAtMin.UseVisualStyleBackColor = True
        '
        'chkAtMax
        '
        Me.chkAtMax.AutoSize = True
        Me.chkAtMax.Location = New System.Drawing.Point(6, 25)
        Me.chkAtMax.Name = "chkAtMax"
        Me.chkAtMax.Size = New System.Drawing.Size(89, 17)
        Me.chkAtMax.TabIndex = 0
        Me.chkAtMax.Text = "At Max Value"
        Me.chkAtMax.UseVisualStyleBackColor = True
        '
        'Labels
        '
        Me.Labels.Controls.Add(Me.grpPointLabels)
        Me.Labels.Location = New System.Drawing.Point(4, 22)
        Me.Labels.Name = "Labels"
        Me.Labels.Size = New System.Drawing.Size(303, 255)
        Me.Labels.TabIndex = 2
        Me.Labels.Text = "Labels"
        Me.Labels.UseVisualStyleBackColor = True
        '
        'grpPointLabels
        '
        Me.grpPointLabels.Controls.Add(Me.grpPosition)
        Me.grpPointLabels.Controls.Add(Me.btnLabelLine)
        Me.grpPointLabels.Controls.Add(Me.labLabelLine)
        Me.grpPointLabels.Controls.Add(Me.labLabelBack)
        Me.grpPointLabels.Controls.Add(Me.btnLabelBack)
        Me.grpPointLabels.Controls.Add(Me.chkLabelBack)
        Me.grpPointLabels.Controls.Add(Me.cmbPrec)
        Me.grpPointLabels.Controls.Add(Me.labPrec)
        Me.grpPointLabels.Controls.Add(Me.btnLabelFont)
        Me.grpPointLabels.Controls.Add(Me.chkLabelVertex)
        Me.grpPointLabels.Controls.Add(Me.chkLabelMin)
        Me.grpPointLabels.Controls.Add(Me.chkLabelMax)
        Me.grpPointLabels.Location = New System.Drawing.Point(6, 3)
        Me.grpPointLabels.Name = "grpPointLabels"
        Me.grpPointLabels.Size = New System.Drawing.Size(294, 249)
        Me.grpPointLabels.TabIndex = 2
        Me.grpPointLabels.TabStop = False
        Me.grpPointLabels.Text = "Label Data Points"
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
        Me.grpPosition.Location = New System.Drawing.Point(174, 104)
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
        Me.btnLabelLine.Location = New System.Drawing.Point(74, 168)
        Me.btnLabelLine.Name = "btnLabelLine"
        Me.btnLabelLine.Size = New System.Drawing.Size(30, 23)
        Me.btnLabelLine.TabIndex = 20
        Me.btnLabelLine.UseVisualStyleBackColor = True
        '
        'labLabelLine
        '
        Me.labLabelLine.AutoSize = True
        Me.labLabelLine.Location = New System.Drawing.Point(6, 173)
        Me.labLabelLine.Name = "labLabelLine"
        Me.labLabelLine.Size = New System.Drawing.Size(57, 13)
        Me.labLabelLine.TabIndex = 19
        Me.labLabelLine.Text = "Line Color:"
        '
        'labLabelBack
        '
        Me.labLabelBack.AutoSize = True
        Me.labLabelBack.Location = New System.Drawing.Point(6, 145)
        Me.labLabelBack.Name = "labLabelBack"
        Me.labLabelBack.Size = New System.Drawing.Size(62, 13)
        Me.labLabelBack.TabIndex = 18
        Me.labLabelBack.Text = "Back Color:"
        '
        'btnLabelBack
        '
        Me.btnLabelBack.Location = New System.Drawing.Point(74, 140)
        Me.btnLabelBack.Name = "btnLabelBack"
        Me.btnLabelBack.Size = New System.Drawing.Size(30, 23)
        Me.btnLabelBack.TabIndex = 17
        Me.btnLabelBack.UseVisualStyleBackColor = True
        '
        'chkLabelBack
        '
        Me.chkLabelBack.AutoSize = True
        Me.chkLabelBack.Location = New System.Drawing.Point(9, 117)
        Me.chkLabelBack.Name = "chkLabelBack"
        Me.chkLabelBack.Size = New System.Drawing.Size(141, 17)
        Me.chkLabelBack.TabIndex = 16
        Me.chkLabelBack.Text = "Draw Label Background"
        Me.chkLabelBack.UseVisualStyleBackColor = True
        '
        'cmbPrec
        '
        Me.cmbPrec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrec.FormattingEnabled = True
        Me.cmbPrec.Location = New System.Drawing.Point(210, 66)
        Me.cmbPrec.Name = "cmbPrec"
        Me.cmbPrec.Size = New System.Drawing.Size(63, 21)
        Me.cmbPrec.TabIndex = 15
        '
        'labPrec
        '
        Me.labPrec.AutoSize = True
        Me.labPrec.Location = New System.Drawing.Point(111, 69)
        Me.labPrec.Name = "labPrec"
        Me.labPrec.Size = New System.Drawing.Size(93, 13)
        Me.labPrec.TabIndex = 14
        Me.labPrec.Text = "Number Precision:"
        '
        'btnLabelFont
        '
        Me.btnLabelFont.Location = New System.Drawing.Point(9, 55)
        Me.btnLabelFont.Name = "btnLabelFont"
        Me.btnLabelFont.Size = New System.Drawing.Size(80, 40)
        Me.btnLabelFont.TabIndex = 11
        Me.btnLabelFont.Text = "Font"
        Me.btnLabelFont.UseVisualStyleBackColor = True
        '
        'chkLabelVertex
        '
        Me.chkLabelVertex.AutoSize = True
        Me.chkLabelVertex.Location = New System.Drawing.Point(196, 29)
        Me.chkLabelVertex.Name = "chkLabelVertex"
        Me.chkLabelVertex.Size = New System.Drawing.Size(77, 17)
        Me.chkLabelVertex.TabIndex = 2
        Me.chkLabelVertex.Text = "At Vertices"
        Me.chkLabelVertex.UseVisualStyleBackColor = True
        '
        'chkLabelMin
        '
        Me.chkLabelMin.AutoSize = True
        Me.chkLabelMin.Location = New System.Drawing.Point(104, 29)
        Me.chkLabelMin.Name = "chkLabelMin"
        Me.chkLabelMin.Size = New System.Drawing.Size(86, 17)
        Me.chkLabelMin.TabIndex = 1
        Me.chkLabelMin.Text = "At Min Value"
        Me.chkLabelMin.UseVisualStyleBackColor = True
        '
        'chkLabelMax
        '
        Me.chkLabelMax.AutoSize = True
        Me.chkLabelMax.Location = New System.Drawing.Point(9, 29)
        Me.chkLabelMax.Name = "chkLabelMax"
        Me.chkLabelMax.Size = New System.Drawing.Size(89, 17)
        Me.chkLabelMax.TabIndex = 0
        Me.chkLabelMax.Text = "At Max Value"
        Me.chkLabelMax.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(174, 286)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(67, 23)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(247, 286)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'FontDialog
        '
        Me.FontDialog.ShowColor = True
        '
        'frmETS_ProfileOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(315, 312)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.prOptionsTab)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_ProfileOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Profile Properties"
        Me.prOptionsTab.ResumeLayout(False)
        Me.General.ResumeLayout(False)
        Me.General.PerformLayout()
        Me.grpFill.ResumeLayout(False)
        Me.grpFill.PerformLayout()
        Me.grpLine.ResumeLayout(False)
        Me.grpLine.PerformLayout()
        Me.DataPoints.ResumeLayout(False)
        Me.DataPoints.PerformLayout()
        Me.grpVerticals.ResumeLayout(False)
        Me.grpVerticals.PerformLayout()
        Me.grpDataPoints.ResumeLayout(False)
        Me.grpDataPoints.PerformLayout()
        Me.Labels.ResumeLayout(False)
        Me.grpPointLabels.ResumeLayout(False)
        Me.grpPointLabels.PerformLayout()
        Me.grpPosition.ResumeLayout(False)
        Me.grpPosition.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents prOptionsTab As System.Windows.Forms.TabControl
    Friend WithEvents General As System.Windows.Forms.TabPage
    Friend WithEvents grpLine As System.Windows.Forms.GroupBox
    Friend WithEvents btnLineColor As System.Windows.Forms.Button
    Friend WithEvents txtLayerName As System.Windows.Forms.TextBox
    Friend WithEvents DataPoints As System.Windows.Forms.TabPage
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents labLayer As System.Windows.Forms.Label
    Friend WithEvents labLineStyle As System.Windows.Forms.Label
    Friend WithEvents cmbLineType As System.Windows.Forms.ComboBox
    Friend WithEvents labLineColor As System.Windows.Forms.Label
    Friend WithEvents grpFill As System.Windows.Forms.GroupBox
    Friend WithEvents labTransparency As System.Windows.Forms.Label
    Friend WithEvents cmbTransparency As System.Windows.Forms.ComboBox
    Friend WithEvents labFillColor As System.Windows.Forms.Label
    Friend WithEvents labFillType As System.Windows.Forms.Label
    Friend WithEvents cmbFillType As System.Windows.Forms.ComboBox
    Friend WithEvents btnFillColor As System.Windows.Forms.Button
    Friend WithEvents labLineWidth As System.Windows.Forms.Label
    Friend WithEvents cmbLineThickness As System.Windows.Forms.ComboBox
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents cmbHatch As System.Windows.Forms.ComboBox
    Friend WithEvents btnFillColor2 As System.Windows.Forms.Button
    Friend WithEvents labFillColor2 As System.Windows.Forms.Label
    Friend WithEvents labGradient As System.Windows.Forms.Label
    Friend WithEvents cmbGradient As System.Windows.Forms.ComboBox
    Friend WithEvents labHatch As System.Windows.Forms.Label
    Friend WithEvents grpDataPoints As System.Windows.Forms.GroupBox
    Friend WithEvents chkVertices As System.Windows.Forms.CheckBox
    Friend WithEvents chkAtMin As System.Windows.Forms.CheckBox
    Friend WithEvents chkAtMax As System.Windows.Forms.CheckBox
    Friend WithEvents lblPointLine As System.Windows.Forms.Label
    Friend WithEvents lblPointFill As System.Windows.Forms.Label
    Friend WithEvents btnPointLine As System.Windows.Forms.Button
    Friend WithEvents btnPointFill As System.Windows.Forms.Button
    Friend WithEvents lblPointSize As System.Windows.Forms.Label
    Friend WithEvents cmbPointSize As System.Windows.Forms.ComboBox
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents grpVerticals As System.Windows.Forms.GroupBox
    Friend WithEvents labVertColor As System.Windows.Forms.Label
    Friend WithEvents labVertWidth As System.Windows.Forms.Label
    Friend WithEvents btnVertColor As System.Windows.Forms.Button
    Friend WithEvents labVertStyle As System.Windows.Forms.Label
    Friend WithEvents cmbVertStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkVertVertex As System.Windows.Forms.CheckBox
    Friend WithEvents chkVertMin As System.Windows.Forms.CheckBox
    Friend WithEvents chkVertMax As System.Windows.Forms.CheckBox
    Friend WithEvents cmbVertWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPointType As System.Windows.Forms.ComboBox
    Friend WithEvents labPointType As System.Windows.Forms.Label
    Friend WithEvents Labels As System.Windows.Forms.TabPage
    Friend WithEvents grpPointLabels As System.Windows.Forms.GroupBox
    Friend WithEvents btnLabelLine As System.Windows.Forms.Button
    Friend WithEvents labLabelLine As System.Windows.Forms.Label
    Friend WithEvents labLabelBack As System.Windows.Forms.Label
    Friend WithEvents btnLabelBack As System.Windows.Forms.Button
    Friend WithEvents chkLabelBack As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPrec As System.Windows.Forms.ComboBox
    Friend WithEvents labPrec As System.Windows.Forms.Label
    Friend WithEvents btnLabelFont As System.Windows.Forms.Button
    Friend WithEvents chkLabelVertex As System.Windows.Forms.CheckBox
    Friend WithEvents chkLabelMin As System.Windows.Forms.CheckBox
    Friend WithEvents chkLabelMax As System.Windows.Forms.CheckBox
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
    Friend WithEvents chkDataVisible As System.Windows.Forms.CheckBox
End Class
