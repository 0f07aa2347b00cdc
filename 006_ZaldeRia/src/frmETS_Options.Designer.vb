<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_Options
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_Options))
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.tabOptions = New System.Windows.Forms.TabControl()
        Me.General = New System.Windows.Forms.TabPage()
        Me.grpChart = New System.Windows.Forms.GroupBox()
        Me.labChartLineWidth = New System.Windows.Forms.Label()
        Me.cmbChartLineWidth = New System.Windows.Forms.ComboBox()
        Me.labChartLineColor = New System.Windows.Forms.Label()
        Me.labChartLineStyle = New System.Windows.Forms.Label()
        Me.cmbChartLineStyle = New System.Windows.Forms.ComboBox()
        Me.btnChartLineColor = New System.Windows.Forms.Button()
        Me.labChartGradient = New System.Windows.Forms.Label()
        Me.cmbChartGradient = New System.Windows.Forms.ComboBox()
        Me.labChartHatch = New System.Windows.Forms.Label()
        Me.labChartFillColor2 = New System.Windows.Forms.Label()
        Me.btnChartFillColor2 = New System.Windows.Forms.Button()
        Me.cmbChartHatch = New System.Windows.Forms.ComboBox()
        Me.labChartFillColor = New System.Windows.Forms.Label()
        Me.labChartFillType = New System.Windows.Forms.Label()
        Me.cmbChartFillType = New System.Windows.Forms.ComboBox()
        Me.btnChartFillColor = New System.Windows.Forms.Button()
        Me.grpBackground = New System.Windows.Forms.GroupBox()
        Me.labGradient = New System.Windows.Forms.Label()
        Me.cmbGradient = New System.Windows.Forms.ComboBox()
        Me.labHatch = New System.Windows.Forms.Label()
        Me.labFillColor2 = New System.Windows.Forms.Label()
        Me.btnFillColor2 = New System.Windows.Forms.Button()
        Me.cmbHatch = New System.Windows.Forms.ComboBox()
        Me.labFillColor = New System.Windows.Forms.Label()
        Me.labFillType = New System.Windows.Forms.Label()
        Me.cmbFillType = New System.Windows.Forms.ComboBox()
        Me.btnFillColor = New System.Windows.Forms.Button()
        Me.grpTitle = New System.Windows.Forms.GroupBox()
        Me.btnTitleLine = New System.Windows.Forms.Button()
        Me.labTitleLine = New System.Windows.Forms.Label()
        Me.labTitleBack = New System.Windows.Forms.Label()
        Me.btnTitleBack = New System.Windows.Forms.Button()
        Me.btnTitleFont = New System.Windows.Forms.Button()
        Me.chkTitleBack = New System.Windows.Forms.CheckBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.chkTitle = New System.Windows.Forms.CheckBox()
        Me.AxisSettings = New System.Windows.Forms.TabPage()
        Me.grpTickLines = New System.Windows.Forms.GroupBox()
        Me.cmbMinorYTickLength = New System.Windows.Forms.TextBox()
        Me.cmbMajorYTickLength = New System.Windows.Forms.TextBox()
        Me.cmbMinorXTickLength = New System.Windows.Forms.TextBox()
        Me.cmbMajorXTickLength = New System.Windows.Forms.TextBox()
        Me.chkMinorXTickVisible = New System.Windows.Forms.CheckBox()
        Me.chkMajorYTickVisible = New System.Windows.Forms.CheckBox()
        Me.chkMinorYTickVisible = New System.Windows.Forms.CheckBox()
        Me.cmbMinorXTickWidth = New System.Windows.Forms.ComboBox()
        Me.cmbMajorYTickWidth = New System.Windows.Forms.ComboBox()
        Me.cmbMinorYTickWidth = New System.Windows.Forms.ComboBox()
        Me.btnMinorYTickColor = New System.Windows.Forms.Button()
        Me.btnMajorYTickColor = New System.Windows.Forms.Button()
        Me.btnMinorXTickColor = New System.Windows.Forms.Button()
        Me.chkMajorXTickVisible = New System.Windows.Forms.CheckBox()
        Me.cmbMajorXTickWidth = New System.Windows.Forms.ComboBox()
        Me.btnMajorXTickColor = New System.Windows.Forms.Button()
        Me.labTickVisible = New System.Windows.Forms.Label()
        Me.labTickWidth = New System.Windows.Forms.Label()
        Me.labTickLength = New System.Windows.Forms.Label()
        Me.labTickColor = New System.Windows.Forms.Label()
        Me.labMinorYT = New System.Windows.Forms.Label()
        Me.labMajorYT = New System.Windows.Forms.Label()
        Me.labMinorXT = New System.Windows.Forms.Label()
        Me.labMajorXT = New System.Windows.Forms.Label()
        Me.grpGridLines = New System.Windows.Forms.GroupBox()
        Me.chkMinorXVisible = New System.Windows.Forms.CheckBox()
        Me.chkMajorYVisible = New System.Windows.Forms.CheckBox()
        Me.chkMinorYVisible = New System.Windows.Forms.CheckBox()
        Me.cmbMinorXWidth = New System.Windows.Forms.ComboBox()
        Me.cmbMajorYWidth = New System.Windows.Forms.ComboBox()
        Me.cmbMinorYWidth = New System.Windows.Forms.ComboBox()
        Me.cmbMinorYStyle = New System.Windows.Forms.ComboBox()
        Me.cmbMajorYStyle = New System.Windows.Forms.ComboBox()
        Me.cmbMinorXStyle = New System.Windows.Forms.ComboBox()
        Me.btnMinorYColor = New System.Windows.Forms.Button()
        Me.btnMajorYColor = New System.Windows.Forms.Button()
        Me.btnMinorXColor = New System.Windows.Forms.Button()
        Me.chkMajorXVisible = New System.Windows.Forms.CheckBox()
        Me.cmbMajorXWidth = New System.Windows.Forms.ComboBox()
        Me.cmbMajorXStyle = New System.Windows.Forms.ComboBox()
        Me.btnMajorXColor = New System.Windows.Forms.Button()
        Me.labGridVisible = New System.Windows.Forms.Label()
        Me.labGridWidth = New System.Windows.Forms.Label()
        Me.labGridLineStyle = New System.Windows.Forms.Label()
        Me.labGridColor = New System.Windows.Forms.Label()
        Me.labMinorYG = New System.Windows.Forms.Label()
        Me.labMajorYG = New System.Windows.Forms.Label()
        Me.labMinorXG = New System.Windows.Forms.Label()
        Me.labMajorXG = New System.Windows.Forms.Label()
        Me.btnYfont = New System.Windows.Forms.Button()
        Me.labYfont = New System.Windows.Forms.Label()
        Me.btnXFont = New System.Windows.Forms.Button()
        Me.labXfont = New System.Windows.Forms.Label()
        Me.DataDisplay = New System.Windows.Forms.TabPage()
        Me.grpSample = New System.Windows.Forms.GroupBox()
        Me.labNote = New System.Windows.Forms.Label()
        Me.chkSample = New System.Windows.Forms.CheckBox()
        Me.labSampleDist = New System.Windows.Forms.Label()
        Me.txtSampleDistance = New System.Windows.Forms.TextBox()
        Me.grpBase = New System.Windows.Forms.GroupBox()
        Me.rdBaseUser = New System.Windows.Forms.RadioButton()
        Me.rdBaseAuto = New System.Windows.Forms.RadioButton()
        Me.labMaxElevation = New System.Windows.Forms.Label()
        Me.labMinElevation = New System.Windows.Forms.Label()
        Me.txtChartBase = New System.Windows.Forms.TextBox()
        Me.grpZScale = New System.Windows.Forms.GroupBox()
        Me.txtZScale = New System.Windows.Forms.TextBox()
        Me.rdUser = New System.Windows.Forms.RadioButton()
        Me.rdAuto = New System.Windows.Forms.RadioButton()
        Me.optionFontDialog = New System.Windows.Forms.FontDialog()
        Me.optionColorDialog = New System.Windows.Forms.ColorDialog()
        Me.tabOptions.SuspendLayout
        Me.General.SuspendLayout
        Me.grpChart.SuspendLayout
        Me.grpBackground.SuspendLayout
        Me.grpTitle.SuspendLayout
        Me.AxisSettings.SuspendLayout
        Me.grpTickLines.SuspendLayout
        Me.grpGridLines.SuspendLayout
        Me.DataDisplay.SuspendLayout
        Me.grpSample.SuspendLayout
        Me.grpBase.SuspendLayout
        Me.grpZScale.SuspendLayout
        Me.SuspendLayout
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(216, 336)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(67, 23)
        Me.btnApply.TabIndex = 0
        Me.btnApply.Text = "Apply"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(289, 336)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'tabOptions
        '
        Me.tabOptions.Controls.Add(Me.General)
        Me.tabOptions.Controls.Add(Me.AxisSettings)
        Me.tabOptions.Controls.Add(Me.DataDisplay)
        Me.tabOptions.Location = New System.Drawing.Point(3, 3)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.SelectedIndex = 0
        Me.tabOptions.Size = New System.Drawing.Size(357, 331)
        Me.tabOptions.TabIndex = 1
        '
        'General
        '
        Me.General.Controls.Add(Me.grpChart)
        Me.General.Controls.Add(Me.grpBackground)
        Me.General.Controls.Add(Me.grpTitle)
        Me.General.Location = New System.Drawing.Point(4, 22)
        Me.General.Name = "General"
        Me.General.Padding = New System.Windows.Forms.Padding(3)
        Me.General.Size = New System.Drawing.Size(349, 305)
        Me.General.TabIndex = 0
        Me.General.Text = "General"
        Me.General.UseVisualStyleBackColor = true
        '
        'grpChart
        '
        Me.grpChart.Controls.Add(Me.labChartLineWidth)
        Me.grpChart.Controls.Add(Me.cmbChartLineWidth)
        Me.grpChart.Controls.Add(Me.labChartLineColor)
        Me.grpChart.Controls.Add(Me.labChartLineStyle)
        Me.grpChart.Controls.Add(Me.cmbChartLineStyle)
        Me.grpChart.Controls.Add(Me.btnChartLineColor)
        Me.grpChart.Controls.Add(Me.labChartGradient)
        Me.grpChart.Controls.Add(Me.cmbChartGradient)
        Me.grpChart.Controls.Add(Me.labChartHatch)
        Me.grpChart.Controls.Add(Me.labChartFillColor2)
        Me.grpChart.Controls.Add(Me.btnChartFillColor2)
        Me.grpChart.Controls.Add(Me.cmbChartHatch)
        Me.grpChart.Controls.Add(Me.labChartFillColor)
        Me.grpChart.Controls.Add(Me.labChartFillType)
        Me.grpChart.Controls.Add(Me.cmbChartFillType)
        Me.grpChart.Controls.Add(Me.btnChartFillColor)
        Me.grpChart.Location = New System.Drawing.Point(5, 190)
        Me.grpChart.Name = "grpChart"
        Me.grpChart.Size = New System.Drawing.Size(340, 109)
        Me.grpChart.TabIndex = 3
        Me.grpChart.TabStop = false
        Me.grpChart.Text = "Chart Area"
        '
        'labChartLineWidth
        '
        Me.labChartLineWidth.AutoSize = true
        Me.labChartLineWidth.Location = New System.Drawing.Point(231, 19)
        Me.labChartLineWidth.Name = "labChartLineWidth"
        Me.labChartLineWidth.Size = New System.Drawing.Size(61, 13)
        Me.labChartLineWidth.TabIndex = 33
        Me.labChartLineWidth.Text = "Line Width:"
        '
        'cmbChartLineWidth
        '
        Me.cmbChartLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartLineWidth.FormattingEnabled = true
        Me.cmbChartLineWidth.Location = New System.Drawing.Point(234, 36)
        Me.cmbChartLineWidth.Name = "cmbChartLineWidth"
        Me.cmbChartLineWidth.Size = New System.Drawing.Size(94, 21)
        Me.cmbChartLineWidth.TabIndex = 32
        '
        'labChartLineColor
        '
        Me.labChartLineColor.AutoSize = true
        Me.labChartLineColor.Location = New System.Drawing.Point(119, 19)
        Me.labChartLineColor.Name = "labChartLineColor"
        Me.labChartLineColor.Size = New System.Drawing.Size(34, 13)
        Me.labChartLineColor.TabIndex = 31
        Me.labChartLineColor.Text = "Color:"
        '
        'labChartLineStyle
        '
        Me.labChartLineStyle.AutoSize = true
        Me.labChartLineStyle.Location = New System.Drawing.Point(6, 19)
        Me.labChartLineStyle.Name = "labChartLineStyle"
        Me.labChartLineStyle.Size = New System.Drawing.Size(56, 13)
        Me.labChartLineStyle.TabIndex = 30
        Me.labChartLineStyle.Text = "Line Style:"
        '
        'cmbChartLineStyle
        '
        Me.cmbChartLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartLineStyle.FormattingEnabled = true
        Me.cmbChartLineStyle.Location = New System.Drawing.Point(9, 36)
        Me.cmbChartLineStyle.Name = "cmbChartLineStyle"
        Me.cmbChartLineStyle.Size = New System.Drawing.Size(99, 21)
        Me.cmbChartLineStyle.TabIndex = 29
        '
        'btnChartLineColor
        '
        Me.btnChartLineColor.Location = New System.Drawing.Point(122, 36)
        Me.btnChartLineColor.Name = "btnChartLineColor"
        Me.btnChartLineColor.Size = New System.Drawing.Size(50, 22)
        Me.btnChartLineColor.TabIndex = 28
        Me.btnChartLineColor.UseVisualStyleBackColor = true
        '
        'labChartGradient
        '
        Me.labChartGradient.AutoSize = true
        Me.labChartGradient.Location = New System.Drawing.Point(237, 60)
        Me.labChartGradient.Name = "labChartGradient"
        Me.labChartGradient.Size = New System.Drawing.Size(76, 13)
        Me.labChartGradient.TabIndex = 27
        Me.labChartGradient.Text = "Gradient Style:"
        '
        'cmbChartGradient
        '
        Me.cmbChartGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartGradient.FormattingEnabled = true
        Me.cmbChartGradient.Location = New System.Drawing.Point(234, 78)
        Me.cmbChartGradient.Name = "cmbChartGradient"
        Me.cmbChartGradient.Size = New System.Drawing.Size(94, 21)
        Me.cmbChartGradient.TabIndex = 26
        '
        'labChartHatch
        '
        Me.labChartHatch.AutoSize = true
        Me.labChartHatch.Location = New System.Drawing.Point(237, 60)
        Me.labChartHatch.Name = "labChartHatch"
        Me.labChartHatch.Size = New System.Drawing.Size(65, 13)
        Me.labChartHatch.TabIndex = 25
        Me.labChartHatch.Text = "Hatch Style:"
        '
        'labChartFillColor2
        '
        Me.labChartFillColor2.AutoSize = true
        Me.labChartFillColor2.Location = New System.Drawing.Point(175, 60)
        Me.labChartFillColor2.Name = "labChartFillColor2"
        Me.labChartFillColor2.Size = New System.Drawing.Size(56, 13)
        Me.labChartFillColor2.TabIndex = 24
        Me.labChartFillColor2.Text = "End Color:"
        '
        'btnChartFillColor2
        '
        Me.btnChartFillColor2.Location = New System.Drawing.Point(178, 78)
        Me.btnChartFillColor2.Name = "btnChartFillColor2"
        Me.btnChartFillColor2.Size = New System.Drawing.Size(50, 22)
        Me.btnChartFillColor2.TabIndex = 23
        Me.btnChartFillColor2.UseVisualStyleBackColor = true
        '
        'cmbChartHatch
        '
        Me.cmbChartHatch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartHatch.FormattingEnabled = true
        Me.cmbChartHatch.Location = New System.Drawing.Point(234, 78)
        Me.cmbChartHatch.Name = "cmbChartHatch"
        Me.cmbChartHatch.Size = New System.Drawing.Size(94, 21)
        Me.cmbChartHatch.TabIndex = 22
        '
        'labChartFillColor
        '
        Me.labChartFillColor.AutoSize = true
        Me.labChartFillColor.Location = New System.Drawing.Point(119, 60)
        Me.labChartFillColor.Name = "labChartFillColor"
        Me.labChartFillColor.Size = New System.Drawing.Size(34, 13)
        Me.labChartFillColor.TabIndex = 19
        Me.labChartFillColor.Text = "Color:"
        '
        'labChartFillType
        '
        Me.labChartFillType.AutoSize = true
        Me.labChartFillType.Location = New System.Drawing.Point(6, 60)
        Me.labChartFillType.Name = "labChartFillType"
        Me.labChartFillType.Size = New System.Drawing.Size(48, 13)
        Me.labChartFillType.TabIndex = 18
        Me.labChartFillType.Text = "Fill Style:"
        '
        'cmbChartFillType
        '
        Me.cmbChartFillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartFillType.FormattingEnabled = true
        Me.cmbChartFillType.Location = New System.Drawing.Point(9, 78)
        Me.cmbChartFillType.Name = "cmbChartFillType"
        Me.cmbChartFillType.Size = New System.Drawing.Size(99, 21)
        Me.cmbChartFillType.TabIndex = 17
        '
        'btnChartFillColor
        '
        Me.btnChartFillColor.Location = New System.Drawing.Point(122, 78)
        Me.btnChartFillColor.Name = "btnChartFillColor"
        Me.btnChartFillColor.Size = New System.Drawing.Size(50, 22)
        Me.btnChartFillColor.TabIndex = 16
        Me.btnChartFillColor.UseVisualStyleBackColor = true
        '
        'grpBackground
        '
        Me.grpBackground.Controls.Add(Me.labGradient)
        Me.grpBackground.Controls.Add(Me.cmbGradient)
        Me.grpBackground.Controls.Add(Me.labHatch)
        Me.grpBackground.Controls.Add(Me.labFillColor2)
        Me.grpBackground.Controls.Add(Me.btnFillColor2)
        Me.grpBackground.Controls.Add(Me.cmbHatch)
        Me.grpBackground.Controls.Add(Me.labFillColor)
        Me.grpBackground.Controls.Add(Me.labFillType)
        Me.grpBackground.Controls.Add(Me.cmbFillType)
        Me.grpBackground.Controls.Add(Me.btnFillColor)
        Me.grpBackground.Location = New System.Drawing.Point(5, 110)
        Me.grpBackground.Name = "grpBackground"
        Me.grpBackground.Size = New System.Drawing.Size(340, 76)
        Me.grpBackground.TabIndex = 1
        Me.grpBackground.TabStop = false
        Me.grpBackground.Text = "Background"
        '
        'labGradient
        '
        Me.labGradient.AutoSize = true
        Me.labGradient.Location = New System.Drawing.Point(237, 22)
        Me.labGradient.Name = "labGradient"
        Me.labGradient.Size = New System.Drawing.Size(76, 13)
        Me.labGradient.TabIndex = 27
        Me.labGradient.Text = "Gradient Style:"
        '
        'cmbGradient
        '
        Me.cmbGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGradient.FormattingEnabled = true
        Me.cmbGradient.Location = New System.Drawing.Point(234, 40)
        Me.cmbGradient.Name = "cmbGradient"
        Me.cmbGradient.Size = New System.Drawing.Size(94, 21)
        Me.cmbGradient.TabIndex = 26
        '
        'labHatch
        '
        Me.labHatch.AutoSize = true
        Me.labHatch.Location = New System.Drawing.Point(237, 22)
        Me.labHatch.Name = "labHatch"
        Me.labHatch.Size = New System.Drawing.Size(65, 13)
        Me.labHatch.TabIndex = 25
        Me.labHatch.Text = "Hatch Style:"
        '
        'labFillColor2
        '
        Me.labFillColor2.AutoSize = true
        Me.labFillColor2.Location = New System.Drawing.Point(175, 22)
        Me.labFillColor2.Name = "labFillColor2"
        Me.labFillColor2.Size = New System.Drawing.Size(56, 13)
        Me.labFillColor2.TabIndex = 24
        Me.labFillColor2.Text = "End Color:"
        '
        'btnFillColor2
        '
        Me.btnFillColor2.Location = New System.Drawing.Point(178, 40)
        Me.btnFillColor2.Name = "btnFillColor2"
        Me.btnFillColor2.Size = New System.Drawing.Size(50, 22)
        Me.btnFillColor2.TabIndex = 23
        Me.btnFillColor2.UseVisualStyleBackColor = true
        '
        'cmbHatch
        '
        Me.cmbHatch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHatch.FormattingEnabled = true
        Me.cmbHatch.Location = New System.Drawing.Point(234, 40)
        Me.cmbHatch.Name = "cmbHatch"
        Me.cmbHatch.Size = New System.Drawing.Size(94, 21)
        Me.cmbHatch.TabIndex = 22
        '
        'labFillColor
        '
        Me.labFillColor.AutoSize = true
        Me.labFillColor.Location = New System.Drawing.Point(119, 22)
        Me.labFillColor.Name = "labFillColor"
        Me.labFillColor.Size = New System.Drawing.Size(34, 13)
        Me.labFillColor.TabIndex = 19
        Me.labFillColor.Text = "Color:"
        '
        'labFillType
        '
        Me.labFillType.AutoSize = true
        Me.labFillType.Location = New System.Drawing.Point(6, 22)
        Me.labFillType.Name = "labFillType"
        Me.labFillType.Size = New System.Drawing.Size(48, 13)
        Me.labFillType.TabIndex = 18
        Me.labFillType.Text = "Fill Style:"
        '
        'cmbFillType
        '
        Me.cmbFillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFillType.FormattingEnabled = true
        Me.cmbFillType.Location = New System.Drawing.Point(9, 41)
        Me.cmbFillType.Name = "cmbFillType"
        Me.cmbFillType.Size = New System.Drawing.Size(99, 21)
        Me.cmbFillType.TabIndex = 17
        '
        'btnFillColor
        '
        Me.btnFillColor.Location = New System.Drawing.Point(122, 40)
        Me.btnFillColor.Name = "btnFillColor"
        Me.btnFillColor.Size = New System.Drawing.Size(50, 22)
        Me.btnFillColor.TabIndex = 16
        Me.btnFillColor.UseVisualStyleBackColor = true
        '
        'grpTitle
        '
        Me.grpTitle.Controls.Add(Me.btnTitleLine)
        Me.grpTitle.Controls.Add(Me.labTitleLine)
        Me.grpTitle.Controls.Add(Me.labTitleBack)
        Me.grpTitle.Controls.Add(Me.btnTitleBack)
        Me.grpTitle.Controls.Add(Me.btnTitleFont)
        Me.grpTitle.Controls.Add(Me.chkTitleBack)
        Me.grpTitle.Controls.Add(Me.txtTitle)
        Me.grpTitle.Controls.Add(Me.chkTitle)
        Me.grpTitle.Location = New System.Drawing.Point(5, 5)
        Me.grpTitle.Name = "grpTitle"
        Me.grpTitle.Size = New System.Drawing.Size(340, 100)
        Me.grpTitle.TabIndex = 0
        Me.grpTitle.TabStop = false
        Me.grpTitle.Text = "Title"
        '
        'btnTitleLine
        '
        Me.btnTitleLine.Location = New System.Drawing.Point(293, 69)
        Me.btnTitleLine.Name = "btnTitleLine"
        Me.btnTitleLine.Size = New System.Drawing.Size(37, 22)
        Me.btnTitleLine.TabIndex = 7
        Me.btnTitleLine.UseVisualStyleBackColor = true
        '
        'labTitleLine
        '
        Me.labTitleLine.AutoSize = true
        Me.labTitleLine.Location = New System.Drawing.Point(230, 74)
        Me.labTitleLine.Name = "labTitleLine"
        Me.labTitleLine.Size = New System.Drawing.Size(57, 13)
        Me.labTitleLine.TabIndex = 6
        Me.labTitleLine.Text = "Line Color:"
        '
        'labTitleBack
        '
        Me.labTitleBack.AutoSize = true
        Me.labTitleBack.Location = New System.Drawing.Point(119, 74)
        Me.labTitleBack.Name = "labTitleBack"
        Me.labTitleBack.Size = New System.Drawing.Size(62, 13)
        Me.labTitleBack.TabIndex = 5
        Me.labTitleBack.Text = "Back Color:"
        '
        'btnTitleBack
        '
        Me.btnTitleBack.Location = New System.Drawing.Point(187, 69)
        Me.btnTitleBack.Name = "btnTitleBack"
        Me.btnTitleBack.Size = New System.Drawing.Size(37, 22)
        Me.btnTitleBack.TabIndex = 4
        Me.btnTitleBack.UseVisualStyleBackColor = true
        '
        'btnTitleFont
        '
        Me.btnTitleFont.Location = New System.Drawing.Point(7, 43)
        Me.btnTitleFont.Name = "btnTitleFont"
        Me.btnTitleFont.Size = New System.Drawing.Size(85, 53)
        Me.btnTitleFont.TabIndex = 3
        Me.btnTitleFont.Text = "Font"
        Me.btnTitleFont.UseVisualStyleBackColor = true
        '
        'chkTitleBack
        '
        Me.chkTitleBack.AutoSize = true
        Me.chkTitleBack.Location = New System.Drawing.Point(122, 46)
        Me.chkTitleBack.Name = "chkTitleBack"
        Me.chkTitleBack.Size = New System.Drawing.Size(107, 17)
        Me.chkTitleBack.TabIndex = 2
        Me.chkTitleBack.Text = "Title Background"
        Me.chkTitleBack.UseVisualStyleBackColor = true
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(122, 20)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(212, 20)
        Me.txtTitle.TabIndex = 1
        Me.txtTitle.Text = "Title"
        '
        'chkTitle
        '
        Me.chkTitle.AutoSize = true
        Me.chkTitle.Location = New System.Drawing.Point(7, 20)
        Me.chkTitle.Name = "chkTitle"
        Me.chkTitle.Size = New System.Drawing.Size(76, 17)
        Me.chkTitle.TabIndex = 0
        Me.chkTitle.Text = "Show Title"
        Me.chkTitle.UseVisualStyleBackColor = true
        '
        'AxisSettings
        '
        Me.AxisSettings.Controls.Add(Me.grpTickLines)
        Me.AxisSettings.Controls.Add(Me.grpGridLines)
        Me.AxisSettings.Controls.Add(Me.btnYfont)
        Me.AxisSettings.Controls.Add(Me.labYfont)
        Me.AxisSettings.Controls.Add(Me.btnXFont)
        Me.AxisSettings.Controls.Add(Me.labXfont)
        Me.AxisSettings.Location = New System.Drawing.Point(4, 22)
        Me.AxisSettings.Name = "AxisSettings"
        Me.AxisSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.AxisSettings.Size = New System.Drawing.Size(349, 305)
        Me.AxisSettings.TabIndex = 1
        Me.AxisSettings.Text = "Axis settings"
        Me.AxisSettings.UseVisualStyleBackColor = true
        '
        'grpTickLines
        '
        Me.grpTickLines.Controls.Add(Me.cmbMinorYTickLength)
        Me.grpTickLines.Controls.Add(Me.cmbMajorYTickLength)
        Me.grpTickLines.Controls.Add(Me.cmbMinorXTickLength)
        Me.grpTickLines.Controls.Add(Me.cmbMajorXTickLength)
        Me.grpTickLines.Controls.Add(Me.chkMinorXTickVisible)
        Me.grpTickLines.Controls.Add(Me.chkMajorYTickVisible)
        Me.grpTickLines.Controls.Add(Me.chkMinorYTickVisible)
        Me.grpTickLines.Controls.Add(Me.cmbMinorXTickWidth)
        Me.grpTickLines.Controls.Add(Me.cmbMajorYTickWidth)
        Me.grpTickLines.Controls.Add(Me.cmbMinorYTickWidth)
        Me.grpTickLines.Controls.Add(Me.btnMinorYTickColor)
        Me.grpTickLines.Controls.Add(Me.btnMajorYTickColor)
        Me.grpTickLines.Controls.Add(Me.btnMinorXTickColor)
        Me.grpTickLines.Controls.Add(Me.chkMajorXTickVisible)
        Me.grpTickLines.Controls.Add(Me.cmbMajorXTickWidth)
        Me.grpTickLines.Controls.Add(Me.btnMajorXTickColor)
        Me.grpTickLines.Controls.Add(Me.labTickVisible)
        Me.grpTickLines.Controls.Add(Me.labTickWidth)
        Me.grpTickLines.Controls.Add(Me.labTickLength)
        Me.grpTickLines.Controls.Add(Me.labTickColor)
        Me.grpTickLines.Controls.Add(Me.labMinorYT)
        Me.grpTickLines.Controls.Add(Me.labMajorYT)
        Me.grpTickLines.Controls.Add(Me.labMinorXT)
        Me.grpTickLines.Controls.Add(Me.labMajorXT)
        Me.grpTickLines.Location = New System.Drawing.Point(5, 57)
        Me.grpTickLines.Name = "grpTickLines"
        Me.grpTickLines.Size = New System.Drawing.Size(340, 118)
        Me.grpTickLines.TabIndex = 45
        Me.grpTickLines.TabStop = false
        Me.grpTickLines.Text = "Tick Lines"
        '
        'cmbMinorYTickLength
        '
        Me.cmbMinorYTickLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorYTickLength.Location = New System.Drawing.Point(136, 92)
        Me.cmbMinorYTickLength.Name = "cmbMinorYTickLength"
        Me.cmbMinorYTickLength.Size = New System.Drawing.Size(75, 18)
        Me.cmbMinorYTickLength.TabIndex = 70
        '
        'cmbMajorYTickLength
        '
        Me.cmbMajorYTickLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorYTickLength.Location = New System.Drawing.Point(136, 72)
        Me.cmbMajorYTickLength.Name = "cmbMajorYTickLength"
        Me.cmbMajorYTickLength.Size = New System.Drawing.Size(75, 18)
        Me.cmbMajorYTickLength.TabIndex = 69
        '
        'cmbMinorXTickLength
        '
        Me.cmbMinorXTickLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorXTickLength.Location = New System.Drawing.Point(136, 52)
        Me.cmbMinorXTickLength.Name = "cmbMinorXTickLength"
        Me.cmbMinorXTickLength.Size = New System.Drawing.Size(75, 18)
        Me.cmbMinorXTickLength.TabIndex = 68
        '
        'cmbMajorXTickLength
        '
        Me.cmbMajorXTickLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorXTickLength.Location = New System.Drawing.Point(136, 32)
        Me.cmbMajorXTickLength.Name = "cmbMajorXTickLength"
        Me.cmbMajorXTickLength.Size = New System.Drawing.Size(75, 18)
        Me.cmbMajorXTickLength.TabIndex = 67
        '
        'chkMinorXTickVisible
        '
        Me.chkMinorXTickVisible.AutoSize = true
        Me.chkMinorXTickVisible.Location = New System.Drawing.Point(309, 55)
        Me.chkMinorXTickVisible.Name = "chkMinorXTickVisible"
        Me.chkMinorXTickVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMinorXTickVisible.TabIndex = 66
        Me.chkMinorXTickVisible.UseVisualStyleBackColor = true
        '
        'chkMajorYTickVisible
        '
        Me.chkMajorYTickVisible.AutoSize = true
        Me.chkMajorYTickVisible.Location = New System.Drawing.Point(309, 74)
        Me.chkMajorYTickVisible.Name = "chkMajorYTickVisible"
        Me.chkMajorYTickVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMajorYTickVisible.TabIndex = 65
        Me.chkMajorYTickVisible.UseVisualStyleBackColor = true
        '
        'chkMinorYTickVisible
        '
        Me.chkMinorYTickVisible.AutoSize = true
        Me.chkMinorYTickVisible.Location = New System.Drawing.Point(309, 94)
        Me.chkMinorYTickVisible.Name = "chkMinorYTickVisible"
        Me.chkMinorYTickVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMinorYTickVisible.TabIndex = 64
        Me.chkMinorYTickVisible.UseVisualStyleBackColor = true
        '
        'cmbMinorXTickWidth
        '
        Me.cmbMinorXTickWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorXTickWidth.FormattingEnabled = true
        Me.cmbMinorXTickWidth.Location = New System.Drawing.Point(217, 52)
        Me.cmbMinorXTickWidth.Name = "cmbMinorXTickWidth"
        Me.cmbMinorXTickWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMinorXTickWidth.TabIndex = 63
        '
        'cmbMajorYTickWidth
        '
        Me.cmbMajorYTickWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorYTickWidth.FormattingEnabled = true
        Me.cmbMajorYTickWidth.Location = New System.Drawing.Point(217, 72)
        Me.cmbMajorYTickWidth.Name = "cmbMajorYTickWidth"
        Me.cmbMajorYTickWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMajorYTickWidth.TabIndex = 62
        '
        'cmbMinorYTickWidth
        '
        Me.cmbMinorYTickWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorYTickWidth.FormattingEnabled = true
        Me.cmbMinorYTickWidth.Location = New System.Drawing.Point(217, 92)
        Me.cmbMinorYTickWidth.Name = "cmbMinorYTickWidth"
        Me.cmbMinorYTickWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMinorYTickWidth.TabIndex = 61
        '
        'btnMinorYTickColor
        '
        Me.btnMinorYTickColor.Location = New System.Drawing.Point(70, 92)
        Me.btnMinorYTickColor.Name = "btnMinorYTickColor"
        Me.btnMinorYTickColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMinorYTickColor.TabIndex = 57
        Me.btnMinorYTickColor.UseVisualStyleBackColor = true
        '
        'btnMajorYTickColor
        '
        Me.btnMajorYTickColor.Location = New System.Drawing.Point(70, 72)
        Me.btnMajorYTickColor.Name = "btnMajorYTickColor"
        Me.btnMajorYTickColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMajorYTickColor.TabIndex = 56
        Me.btnMajorYTickColor.UseVisualStyleBackColor = true
        '
        'btnMinorXTickColor
        '
        Me.btnMinorXTickColor.Location = New System.Drawing.Point(70, 52)
        Me.btnMinorXTickColor.Name = "btnMinorXTickColor"
        Me.btnMinorXTickColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMinorXTickColor.TabIndex = 55
        Me.btnMinorXTickColor.UseVisualStyleBackColor = true
        '
        'chkMajorXTickVisible
        '
        Me.chkMajorXTickVisible.AutoSize = true
        Me.chkMajorXTickVisible.Location = New System.Drawing.Point(309, 35)
        Me.chkMajorXTickVisible.Name = "chkMajorXTickVisible"
        Me.chkMajorXTickVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMajorXTickVisible.TabIndex = 54
        Me.chkMajorXTickVisible.UseVisualStyleBackColor = true
        '
        'cmbMajorXTickWidth
        '
        Me.cmbMajorXTickWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorXTickWidth.FormattingEnabled = true
        Me.cmbMajorXTickWidth.Location = New System.Drawing.Point(217, 32)
        Me.cmbMajorXTickWidth.Name = "cmbMajorXTickWidth"
        Me.cmbMajorXTickWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMajorXTickWidth.TabIndex = 53
        '
        'btnMajorXTickColor
        '
        Me.btnMajorXTickColor.Location = New System.Drawing.Point(70, 32)
        Me.btnMajorXTickColor.Name = "btnMajorXTickColor"
        Me.btnMajorXTickColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMajorXTickColor.TabIndex = 51
        Me.btnMajorXTickColor.UseVisualStyleBackColor = true
        '
        'labTickVisible
        '
        Me.labTickVisible.AutoSize = true
        Me.labTickVisible.Location = New System.Drawing.Point(297, 14)
        Me.labTickVisible.Name = "labTickVisible"
        Me.labTickVisible.Size = New System.Drawing.Size(37, 13)
        Me.labTickVisible.TabIndex = 50
        Me.labTickVisible.Text = "Visible"
        '
        'labTickWidth
        '
        Me.labTickWidth.AutoSize = true
        Me.labTickWidth.Location = New System.Drawing.Point(217, 14)
        Me.labTickWidth.Name = "labTickWidth"
        Me.labTickWidth.Size = New System.Drawing.Size(35, 13)
        Me.labTickWidth.TabIndex = 49
        Me.labTickWidth.Text = "Width"
        '
        'labTickLength
        '
        Me.labTickLength.AutoSize = true
        Me.labTickLength.Location = New System.Drawing.Point(142, 14)
        Me.labTickLength.Name = "labTickLength"
        Me.labTickLength.Size = New System.Drawing.Size(40, 13)
        Me.labTickLength.TabIndex = 48
        Me.labTickLength.Text = "Length"
        '
        'labTickColor
        '
        Me.labTickColor.AutoSize = true
        Me.labTickColor.Location = New System.Drawing.Point(67, 14)
        Me.labTickColor.Name = "labTickColor"
        Me.labTickColor.Size = New System.Drawing.Size(31, 13)
        Me.labTickColor.TabIndex = 47
        Me.labTickColor.Text = "Color"
        '
        'labMinorYT
        '
        Me.labMinorYT.AutoSize = true
        Me.labMinorYT.Location = New System.Drawing.Point(4, 95)
        Me.labMinorYT.Name = "labMinorYT"
        Me.labMinorYT.Size = New System.Drawing.Size(46, 13)
        Me.labMinorYT.TabIndex = 46
        Me.labMinorYT.Text = "Minor Y:"
        '
        'labMajorYT
        '
        Me.labMajorYT.AutoSize = true
        Me.labMajorYT.Location = New System.Drawing.Point(4, 75)
        Me.labMajorYT.Name = "labMajorYT"
        Me.labMajorYT.Size = New System.Drawing.Size(46, 13)
        Me.labMajorYT.TabIndex = 45
        Me.labMajorYT.Text = "Major Y:"
        '
        'labMinorXT
        '
        Me.labMinorXT.AutoSize = true
        Me.labMinorXT.Location = New System.Drawing.Point(4, 55)
        Me.labMinorXT.Name = "labMinorXT"
        Me.labMinorXT.Size = New System.Drawing.Size(46, 13)
        Me.labMinorXT.TabIndex = 44
        Me.labMinorXT.Text = "Minor X:"
        '
        'labMajorXT
        '
        Me.labMajorXT.AutoSize = true
        Me.labMajorXT.Location = New System.Drawing.Point(4, 35)
        Me.labMajorXT.Name = "labMajorXT"
        Me.labMajorXT.Size = New System.Drawing.Size(46, 13)
        Me.labMajorXT.TabIndex = 43
        Me.labMajorXT.Text = "Major X:"
        '
        'grpGridLines
        '
        Me.grpGridLines.Controls.Add(Me.chkMinorXVisible)
        Me.grpGridLines.Controls.Add(Me.chkMajorYVisible)
        Me.grpGridLines.Controls.Add(Me.chkMinorYVisible)
        Me.grpGridLines.Controls.Add(Me.cmbMinorXWidth)
        Me.grpGridLines.Controls.Add(Me.cmbMajorYWidth)
        Me.grpGridLines.Controls.Add(Me.cmbMinorYWidth)
        Me.grpGridLines.Controls.Add(Me.cmbMinorYStyle)
        Me.grpGridLines.Controls.Add(Me.cmbMajorYStyle)
        Me.grpGridLines.Controls.Add(Me.cmbMinorXStyle)
        Me.grpGridLines.Controls.Add(Me.btnMinorYColor)
        Me.grpGridLines.Controls.Add(Me.btnMajorYColor)
        Me.grpGridLines.Controls.Add(Me.btnMinorXColor)
        Me.grpGridLines.Controls.Add(Me.chkMajorXVisible)
        Me.grpGridLines.Controls.Add(Me.cmbMajorXWidth)
        Me.grpGridLines.Controls.Add(Me.cmbMajorXStyle)
        Me.grpGridLines.Controls.Add(Me.btnMajorXColor)
        Me.grpGridLines.Controls.Add(Me.labGridVisible)
        Me.grpGridLines.Controls.Add(Me.labGridWidth)
        Me.grpGridLines.Controls.Add(Me.labGridLineStyle)
        Me.grpGridLines.Controls.Add(Me.labGridColor)
        Me.grpGridLines.Controls.Add(Me.labMinorYG)
        Me.grpGridLines.Controls.Add(Me.labMajorYG)
        Me.grpGridLines.Controls.Add(Me.labMinorXG)
        Me.grpGridLines.Controls.Add(Me.labMajorXG)
        Me.grpGridLines.Location = New System.Drawing.Point(5, 181)
        Me.grpGridLines.Name = "grpGridLines"
        Me.grpGridLines.Size = New System.Drawing.Size(340, 118)
        Me.grpGridLines.TabIndex = 43
        Me.grpGridLines.TabStop = false
        Me.grpGridLines.Text = "Grid Lines"
        '
        'chkMinorXVisible
        '
        Me.chkMinorXVisible.AutoSize = true
        Me.chkMinorXVisible.Location = New System.Drawing.Point(309, 54)
        Me.chkMinorXVisible.Name = "chkMinorXVisible"
        Me.chkMinorXVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMinorXVisible.TabIndex = 66
        Me.chkMinorXVisible.UseVisualStyleBackColor = true
        '
        'chkMajorYVisible
        '
        Me.chkMajorYVisible.AutoSize = true
        Me.chkMajorYVisible.Location = New System.Drawing.Point(309, 74)
        Me.chkMajorYVisible.Name = "chkMajorYVisible"
        Me.chkMajorYVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMajorYVisible.TabIndex = 65
        Me.chkMajorYVisible.UseVisualStyleBackColor = true
        '
        'chkMinorYVisible
        '
        Me.chkMinorYVisible.AutoSize = true
        Me.chkMinorYVisible.Location = New System.Drawing.Point(309, 94)
        Me.chkMinorYVisible.Name = "chkMinorYVisible"
        Me.chkMinorYVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMinorYVisible.TabIndex = 64
        Me.chkMinorYVisible.UseVisualStyleBackColor = true
        '
        'cmbMinorXWidth
        '
        Me.cmbMinorXWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorXWidth.FormattingEnabled = true
        Me.cmbMinorXWidth.Location = New System.Drawing.Point(217, 52)
        Me.cmbMinorXWidth.Name = "cmbMinorXWidth"
        Me.cmbMinorXWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMinorXWidth.TabIndex = 63
        '
        'cmbMajorYWidth
        '
        Me.cmbMajorYWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorYWidth.FormattingEnabled = true
        Me.cmbMajorYWidth.Location = New System.Drawing.Point(217, 72)
        Me.cmbMajorYWidth.Name = "cmbMajorYWidth"
        Me.cmbMajorYWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMajorYWidth.TabIndex = 62
        '
        'cmbMinorYWidth
        '
        Me.cmbMinorYWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorYWidth.FormattingEnabled = true
        Me.cmbMinorYWidth.Location = New System.Drawing.Point(217, 92)
        Me.cmbMinorYWidth.Name = "cmbMinorYWidth"
        Me.cmbMinorYWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMinorYWidth.TabIndex = 61
        '
        'cmbMinorYStyle
        '
        Me.cmbMinorYStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorYStyle.FormattingEnabled = true
        Me.cmbMinorYStyle.Location = New System.Drawing.Point(136, 92)
        Me.cmbMinorYStyle.Name = "cmbMinorYStyle"
        Me.cmbMinorYStyle.Size = New System.Drawing.Size(75, 20)
        Me.cmbMinorYStyle.TabIndex = 60
        '
        'cmbMajorYStyle
        '
        Me.cmbMajorYStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorYStyle.FormattingEnabled = true
        Me.cmbMajorYStyle.Location = New System.Drawing.Point(136, 72)
        Me.cmbMajorYStyle.Name = "cmbMajorYStyle"
        Me.cmbMajorYStyle.Size = New System.Drawing.Size(75, 20)
        Me.cmbMajorYStyle.TabIndex = 59
        '
        'cmbMinorXStyle
        '
        Me.cmbMinorXStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMinorXStyle.FormattingEnabled = true
        Me.cmbMinorXStyle.Location = New System.Drawing.Point(136, 53)
        Me.cmbMinorXStyle.Name = "cmbMinorXStyle"
        Me.cmbMinorXStyle.Size = New System.Drawing.Size(75, 20)
        Me.cmbMinorXStyle.TabIndex = 58
        '
        'btnMinorYColor
        '
        Me.btnMinorYColor.Location = New System.Drawing.Point(70, 92)
        Me.btnMinorYColor.Name = "btnMinorYColor"
        Me.btnMinorYColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMinorYColor.TabIndex = 57
        Me.btnMinorYColor.UseVisualStyleBackColor = true
        '
        'btnMajorYColor
        '
        Me.btnMajorYColor.Location = New System.Drawing.Point(70, 72)
        Me.btnMajorYColor.Name = "btnMajorYColor"
        Me.btnMajorYColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMajorYColor.TabIndex = 56
        Me.btnMajorYColor.UseVisualStyleBackColor = true
        '
        'btnMinorXColor
        '
        Me.btnMinorXColor.Location = New System.Drawing.Point(70, 52)
        Me.btnMinorXColor.Name = "btnMinorXColor"
        Me.btnMinorXColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMinorXColor.TabIndex = 55
        Me.btnMinorXColor.UseVisualStyleBackColor = true
        '
        'chkMajorXVisible
        '
        Me.chkMajorXVisible.AutoSize = true
        Me.chkMajorXVisible.Location = New System.Drawing.Point(309, 35)
        Me.chkMajorXVisible.Name = "chkMajorXVisible"
        Me.chkMajorXVisible.Size = New System.Drawing.Size(15, 14)
        Me.chkMajorXVisible.TabIndex = 54
        Me.chkMajorXVisible.UseVisualStyleBackColor = true
        '
        'cmbMajorXWidth
        '
        Me.cmbMajorXWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorXWidth.FormattingEnabled = true
        Me.cmbMajorXWidth.Location = New System.Drawing.Point(217, 32)
        Me.cmbMajorXWidth.Name = "cmbMajorXWidth"
        Me.cmbMajorXWidth.Size = New System.Drawing.Size(75, 20)
        Me.cmbMajorXWidth.TabIndex = 53
        '
        'cmbMajorXStyle
        '
        Me.cmbMajorXStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmbMajorXStyle.FormattingEnabled = true
        Me.cmbMajorXStyle.Location = New System.Drawing.Point(136, 33)
        Me.cmbMajorXStyle.Name = "cmbMajorXStyle"
        Me.cmbMajorXStyle.Size = New System.Drawing.Size(75, 20)
        Me.cmbMajorXStyle.TabIndex = 52
        '
        'btnMajorXColor
        '
        Me.btnMajorXColor.Location = New System.Drawing.Point(70, 32)
        Me.btnMajorXColor.Name = "btnMajorXColor"
        Me.btnMajorXColor.Size = New System.Drawing.Size(60, 19)
        Me.btnMajorXColor.TabIndex = 51
        Me.btnMajorXColor.UseVisualStyleBackColor = true
        '
        'labGridVisible
        '
        Me.labGridVisible.AutoSize = true
        Me.labGridVisible.Location = New System.Drawing.Point(297, 14)
        Me.labGridVisible.Name = "labGridVisible"
        Me.labGridVisible.Size = New System.Drawing.Size(37, 13)
        Me.labGridVisible.TabIndex = 50
        Me.labGridVisible.Text = "Visible"
        '
        'labGridWidth
        '
        Me.labGridWidth.AutoSize = true
        Me.labGridWidth.Location = New System.Drawing.Point(217, 14)
        Me.labGridWidth.Name = "labGridWidth"
        Me.labGridWidth.Size = New System.Drawing.Size(35, 13)
        Me.labGridWidth.TabIndex = 49
        Me.labGridWidth.Text = "Width"
        '
        'labGridLineStyle
        '
        Me.labGridLineStyle.AutoSize = true
        Me.labGridLineStyle.Location = New System.Drawing.Point(142, 14)
        Me.labGridLineStyle.Name = "labGridLineStyle"
        Me.labGridLineStyle.Size = New System.Drawing.Size(53, 13)
        Me.labGridLineStyle.TabIndex = 48
        Me.labGridLineStyle.Text = "Line Style"
        '
        'labGridColor
        '
        Me.labGridColor.AutoSize = true
        Me.labGridColor.Location = New System.Drawing.Point(67, 14)
        Me.labGridColor.Name = "labGridColor"
        Me.labGridColor.Size = New System.Drawing.Size(31, 13)
        Me.labGridColor.TabIndex = 47
        Me.labGridColor.Text = "Color"
        '
        'labMinorYG
        '
        Me.labMinorYG.AutoSize = true
        Me.labMinorYG.Location = New System.Drawing.Point(4, 95)
        Me.labMinorYG.Name = "labMinorYG"
        Me.labMinorYG.Size = New System.Drawing.Size(46, 13)
        Me.labMinorYG.TabIndex = 46
        Me.labMinorYG.Text = "Minor Y:"
        '
        'labMajorYG
        '
        Me.labMajorYG.AutoSize = true
        Me.labMajorYG.Location = New System.Drawing.Point(4, 75)
        Me.labMajorYG.Name = "labMajorYG"
        Me.labMajorYG.Size = New System.Drawing.Size(46, 13)
        Me.labMajorYG.TabIndex = 45
        Me.labMajorYG.Text = "Major Y:"
        '
        'labMinorXG
        '
        Me.labMinorXG.AutoSize = true
        Me.labMinorXG.Location = New System.Drawing.Point(4, 55)
        Me.labMinorXG.Name = "labMinorXG"
        Me.labMinorXG.Size = New System.Drawing.Size(46, 13)
        Me.labMinorXG.TabIndex = 44
        Me.labMinorXG.Text = "Minor X:"
        '
        'labMajorXG
        '
        Me.labMajorXG.AutoSize = true
        Me.labMajorXG.Location = New System.Drawing.Point(4, 35)
        Me.labMajorXG.Name = "labMajorXG"
        Me.labMajorXG.Size = New System.Drawing.Size(46, 13)
        Me.labMajorXG.TabIndex = 43
        Me.labMajorXG.Text = "Major X:"
        '
        'btnYfont
        '
        Me.btnYfont.Location = New System.Drawing.Point(249, 16)
        Me.btnYfont.Name = "btnYfont"
        Me.btnYfont.Size = New System.Drawing.Size(80, 35)
        Me.btnYfont.TabIndex = 17
        Me.btnYfont.Text = "Font"
        Me.btnYfont.UseVisualStyleBackColor = true
        '
        'labYfont
        '
        Me.labYfont.AutoSize = true
        Me.labYfont.Location = New System.Drawing.Point(180, 27)
        Me.labYfont.Name = "labYfont"
        Me.labYfont.Size = New System.Drawing.Size(63, 13)
        Me.labYfont.TabIndex = 16
        Me.labYfont.Text = "Y Axis Font:"
        '
        'btnXFont
        '
        Me.btnXFont.Location = New System.Drawing.Point(85, 16)
        Me.btnXFont.Name = "btnXFont"
        Me.btnXFont.Size = New System.Drawing.Size(80, 35)
        Me.btnXFont.TabIndex = 15
        Me.btnXFont.Text = "Font"
        Me.btnXFont.UseVisualStyleBackColor = true
        '
        'labXfont
        '
        Me.labXfont.AutoSize = true
        Me.labXfont.Location = New System.Drawing.Point(16, 27)
        Me.labXfont.Name = "labXfont"
        Me.labXfont.Size = New System.Drawing.Size(63, 13)
        Me.labXfont.TabIndex = 14
        Me.labXfont.Text = "X Axis Font:"
        '
        'DataDisplay
        '
        Me.DataDisplay.Controls.Add(Me.grpSample)
        Me.DataDisplay.Controls.Add(Me.grpBase)
        Me.DataDisplay.Controls.Add(Me.grpZScale)
        Me.DataDisplay.Location = New System.Drawing.Point(4, 22)
        Me.DataDisplay.Name = "DataDisplay"
        Me.DataDisplay.Size = New System.Drawing.Size(349, 305)
        Me.DataDisplay.TabIndex = 2
        Me.DataDisplay.Text = "Data Display"
        Me.DataDisplay.UseVisualStyleBackColor = true
        '
        'grpSample
        '
        Me.grpSample.Controls.Add(Me.labNote)
        Me.grpSample.Controls.Add(Me.chkSample)
        Me.grpSample.Controls.Add(Me.labSampleDist)
        Me.grpSample.Controls.Add(Me.txtSampleDistance)
        Me.grpSample.Location = New System.Drawing.Point(6, 142)
        Me.grpSample.Name = "grpSample"
        Me.grpSample.Size = New System.Drawing.Size(339, 160)
        Me.grpSample.TabIndex = 2
        Me.grpSample.TabStop = false
        Me.grpSample.Text = "Sample Distance"
        '
        'labNote
        '
        Me.labNote.Location = New System.Drawing.Point(6, 72)
        Me.labNote.Name = "labNote"
        Me.labNote.Size = New System.Drawing.Size(327, 76)
        Me.labNote.TabIndex = 18
        Me.labNote.Text = resources.GetString("labNote.Text")
        '
        'chkSample
        '
        Me.chkSample.AutoSize = true
        Me.chkSample.Location = New System.Drawing.Point(24, 48)
        Me.chkSample.Name = "chkSample"
        Me.chkSample.Size = New System.Drawing.Size(169, 17)
        Me.chkSample.TabIndex = 17
        Me.chkSample.Text = "Use Sample Distance for TINs"
        Me.chkSample.UseVisualStyleBackColor = true
        '
        'labSampleDist
        '
        Me.labSampleDist.AutoSize = true
        Me.labSampleDist.Location = New System.Drawing.Point(21, 22)
        Me.labSampleDist.Name = "labSampleDist"
        Me.labSampleDist.Size = New System.Drawing.Size(90, 13)
        Me.labSampleDist.TabIndex = 16
        Me.labSampleDist.Text = "Sample Distance:"
        '
        'txtSampleDistance
        '
        Me.txtSampleDistance.Location = New System.Drawing.Point(233, 19)
        Me.txtSampleDistance.Name = "txtSampleDistance"
        Me.txtSampleDistance.Size = New System.Drawing.Size(100, 20)
        Me.txtSampleDistance.TabIndex = 15
        '
        'grpBase
        '
        Me.grpBase.Controls.Add(Me.rdBaseUser)
        Me.grpBase.Controls.Add(Me.rdBaseAuto)
        Me.grpBase.Controls.Add(Me.labMaxElevation)
        Me.grpBase.Controls.Add(Me.labMinElevation)
        Me.grpBase.Controls.Add(Me.txtChartBase)
        Me.grpBase.Location = New System.Drawing.Point(5, 63)
        Me.grpBase.Name = "grpBase"
        Me.grpBase.Size = New System.Drawing.Size(340, 72)
        Me.grpBase.TabIndex = 1
        Me.grpBase.TabStop = false
        Me.grpBase.Text = "Chart Base"
        '
        'rdBaseUser
        '
        Me.rdBaseUser.AutoSize = true
        Me.rdBaseUser.Location = New System.Drawing.Point(117, 44)
        Me.rdBaseUser.Name = "rdBaseUser"
        Me.rdBaseUser.Size = New System.Drawing.Size(93, 17)
        Me.rdBaseUser.TabIndex = 7
        Me.rdBaseUser.TabStop = true
        Me.rdBaseUser.Text = "User Assigned"
        Me.rdBaseUser.UseVisualStyleBackColor = true
        '
        'rdBaseAuto
        '
        Me.rdBaseAuto.AutoSize = true
        Me.rdBaseAuto.Location = New System.Drawing.Point(25, 44)
        Me.rdBaseAuto.Name = "rdBaseAuto"
        Me.rdBaseAuto.Size = New System.Drawing.Size(72, 17)
        Me.rdBaseAuto.TabIndex = 6
        Me.rdBaseAuto.TabStop = true
        Me.rdBaseAuto.Text = "Automatic"
        Me.rdBaseAuto.UseVisualStyleBackColor = true
        '
        'labMaxElevation
        '
        Me.labMaxElevation.AutoSize = true
        Me.labMaxElevation.Location = New System.Drawing.Point(196, 23)
        Me.labMaxElevation.Name = "labMaxElevation"
        Me.labMaxElevation.Size = New System.Drawing.Size(77, 13)
        Me.labMaxElevation.TabIndex = 4
        Me.labMaxElevation.Text = "Max Elevation:"
        '
        'labMinElevation
        '
        Me.labMinElevation.AutoSize = true
        Me.labMinElevation.Location = New System.Drawing.Point(22, 23)
        Me.labMinElevation.Name = "labMinElevation"
        Me.labMinElevation.Size = New System.Drawing.Size(74, 13)
        Me.labMinElevation.TabIndex = 3
        Me.labMinElevation.Text = "Min Elevation:"
        '
        'txtChartBase
        '
        Me.txtChartBase.Location = New System.Drawing.Point(234, 44)
        Me.txtChartBase.Name = "txtChartBase"
        Me.txtChartBase.Size = New System.Drawing.Size(100, 20)
        Me.txtChartBase.TabIndex = 2
        '
        'grpZScale
        '
        Me.grpZScale.Controls.Add(Me.txtZScale)
        Me.grpZScale.Controls.Add(Me.rdUser)
        Me.grpZScale.Controls.Add(Me.rdAuto)
        Me.grpZScale.Location = New System.Drawing.Point(5, 5)
        Me.grpZScale.Name = "grpZScale"
        Me.grpZScale.Size = New System.Drawing.Size(340, 54)
        Me.grpZScale.TabIndex = 0
        Me.grpZScale.TabStop = false
        Me.grpZScale.Text = "Z Scale"
        '
        'txtZScale
        '
        Me.txtZScale.Location = New System.Drawing.Point(234, 19)
        Me.txtZScale.Name = "txtZScale"
        Me.txtZScale.Size = New System.Drawing.Size(100, 20)
        Me.txtZScale.TabIndex = 2
        '
        'rdUser
        '
        Me.rdUser.AutoSize = true
        Me.rdUser.Location = New System.Drawing.Point(117, 20)
        Me.rdUser.Name = "rdUser"
        Me.rdUser.Size = New System.Drawing.Size(93, 17)
        Me.rdUser.TabIndex = 1
        Me.rdUser.TabStop = true
        Me.rdUser.Text = "User Assigned"
        Me.rdUser.UseVisualStyleBackColor = true
        '
        'rdAuto
        '
        Me.rdAuto.AutoSize = true
        Me.rdAuto.Location = New System.Drawing.Point(25, 20)
        Me.rdAuto.Name = "rdAuto"
        Me.rdAuto.Size = New System.Drawing.Size(72, 17)
        Me.rdAuto.TabIndex = 0
        Me.rdAuto.TabStop = true
        Me.rdAuto.Text = "Automatic"
        Me.rdAuto.UseVisualStyleBackColor = true
        '
        'optionFontDialog
        '
        Me.optionFontDialog.ShowApply = true
        Me.optionFontDialog.ShowColor = true
        '
        'frmETS_Options
        '
        Me.AcceptButton = Me.btnApply
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(360, 363)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.tabOptions)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmETS_Options"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Profile Settings"
        Me.tabOptions.ResumeLayout(false)
        Me.General.ResumeLayout(false)
        Me.grpChart.ResumeLayout(false)
        Me.grpChart.PerformLayout
        Me.grpBackground.ResumeLayout(false)
        Me.grpBackground.PerformLayout
        Me.grpTitle.ResumeLayout(false)
        Me.grpTitle.PerformLayout
        Me.AxisSettings.ResumeLayout(false)
        Me.AxisSettings.PerformLayout
        Me.grpTickLines.ResumeLayout(false)
        Me.grpTickLines.PerformLayout
        Me.grpGridLines.ResumeLayout(false)
        Me.grpGridLines.PerformLayout
        Me.DataDisplay.ResumeLayout(false)
        Me.grpSample.ResumeLayout(false)
        Me.grpSample.PerformLayout
        Me.grpBase.ResumeLayout(false)
        Me.grpBase.PerformLayout
        Me.grpZScale.ResumeLayout(false)
        Me.grpZScale.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tabOptions As System.Windows.Forms.TabControl
    Friend WithEvents General As System.Windows.Forms.TabPage
    Friend WithEvents AxisSettings As System.Windows.Forms.TabPage
    Friend WithEvents grpTitle As System.Windows.Forms.GroupBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents chkTitle As System.Windows.Forms.CheckBox
    Friend WithEvents chkTitleBack As System.Windows.Forms.CheckBox
    Friend WithEvents btnTitleFont As System.Windows.Forms.Button
    Friend WithEvents optionFontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents btnTitleBack As System.Windows.Forms.Button
    Friend WithEvents DataDisplay As System.Windows.Forms.TabPage
    Friend WithEvents labTitleLine As System.Windows.Forms.Label
    Friend WithEvents labTitleBack As System.Windows.Forms.Label
    Friend WithEvents grpBackground As System.Windows.Forms.GroupBox
    Friend WithEvents btnTitleLine As System.Windows.Forms.Button
    Friend WithEvents labGradient As System.Windows.Forms.Label
    Friend WithEvents cmbGradient As System.Windows.Forms.ComboBox
    Friend WithEvents labHatch As System.Windows.Forms.Label
    Friend WithEvents labFillColor2 As System.Windows.Forms.Label
    Friend WithEvents btnFillColor2 As System.Windows.Forms.Button
    Friend WithEvents cmbHatch As System.Windows.Forms.ComboBox
    Friend WithEvents labFillColor As System.Windows.Forms.Label
    Friend WithEvents labFillType As System.Windows.Forms.Label
    Friend WithEvents cmbFillType As System.Windows.Forms.ComboBox
    Friend WithEvents btnFillColor As System.Windows.Forms.Button
    Friend WithEvents optionColorDialog As System.Windows.Forms.ColorDialog

    Friend WithEvents labXfont As System.Windows.Forms.Label
    Friend WithEvents btnXFont As System.Windows.Forms.Button
    Friend WithEvents labYfont As System.Windows.Forms.Label
    Friend WithEvents btnYfont As System.Windows.Forms.Button
    Friend WithEvents grpGridLines As System.Windows.Forms.GroupBox
    Friend WithEvents chkMinorXVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkMajorYVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkMinorYVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmbMinorXWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMajorYWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMinorYWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMinorYStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMajorYStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMinorXStyle As System.Windows.Forms.ComboBox
    Friend WithEvents btnMinorYColor As System.Windows.Forms.Button
    Friend WithEvents btnMajorYColor As System.Windows.Forms.Button
    Friend WithEvents btnMinorXColor As System.Windows.Forms.Button
    Friend WithEvents chkMajorXVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmbMajorXWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMajorXStyle As System.Windows.Forms.ComboBox
    Friend WithEvents btnMajorXColor As System.Windows.Forms.Button
    Friend WithEvents labGridVisible As System.Windows.Forms.Label
    Friend WithEvents labGridWidth As System.Windows.Forms.Label
    Friend WithEvents labGridLineStyle As System.Windows.Forms.Label
    Friend WithEvents labGridColor As System.Windows.Forms.Label
    Friend WithEvents labMinorYG As System.Windows.Forms.Label
    Friend WithEvents labMajorYG As System.Windows.Forms.Label
    Friend WithEvents labMinorXG As System.Windows.Forms.Label
    Friend WithEvents labMajorXG As System.Windows.Forms.Label
    Friend WithEvents grpTickLines As System.Windows.Forms.GroupBox
    Friend WithEvents cmbMinorYTickLength As System.Windows.Forms.TextBox
    Friend WithEvents cmbMajorYTickLength As System.Windows.Forms.TextBox
    Friend WithEvents cmbMinorXTickLength As System.Windows.Forms.TextBox
    Friend WithEvents cmbMajorXTickLength As System.Windows.Forms.TextBox
    Friend WithEvents chkMinorXTickVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkMajorYTickVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkMinorYTickVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmbMinorXTickWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMajorYTickWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMinorYTickWidth As System.Windows.Forms.ComboBox
    Friend WithEvents btnMinorYTickColor As System.Windows.Forms.Button
    Friend WithEvents btnMajorYTickColor As System.Windows.Forms.Button
    Friend WithEvents btnMinorXTickColor As System.Windows.Forms.Button
    Friend WithEvents chkMajorXTickVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmbMajorXTickWidth As System.Windows.Forms.ComboBox
    Friend WithEvents btnMajorXTickColor As System.Windows.Forms.Button
    Friend WithEvents labTickVisible As System.Windows.Forms.Label
    Friend WithEvents labTickWidth As System.Windows.Forms.Label
    Friend WithEvents labTickLength As System.Windows.Forms.Label
    Friend WithEvents labTickColor As System.Windows.Forms.Label
    Friend WithEvents labMinorYT As System.Windows.Forms.Label
    Friend WithEvents labMajorYT As System.Windows.Forms.Label
    Friend WithEvents labMinorXT As System.Windows.Forms.Label
    Friend WithEvents labMajorXT As System.Windows.Forms.Label
    Friend WithEvents grpChart As System.Windows.Forms.GroupBox
    Friend WithEvents labChartLineWidth As System.Windows.Forms.Label
    Friend WithEvents cmbChartLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents labChartLineColor As System.Windows.Forms.Label
    Friend WithEvents labChartLineStyle As System.Windows.Forms.Label
    Friend WithEvents cmbChartLineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents btnChartLineColor As System.Windows.Forms.Button
    Friend WithEvents labChartGradient As System.Windows.Forms.Label
    Friend WithEvents cmbChartGradient As System.Windows.Forms.ComboBox
    Friend WithEvents labChartHatch As System.Windows.Forms.Label
    Friend WithEvents labChartFillColor2 As System.Windows.Forms.Label
    Friend WithEvents btnChartFillColor2 As System.Windows.Forms.Button
    Friend WithEvents cmbChartHatch As System.Windows.Forms.ComboBox
    Friend WithEvents labChartFillColor As System.Windows.Forms.Label
    Friend WithEvents labChartFillType As System.Windows.Forms.Label
    Friend WithEvents cmbChartFillType As System.Windows.Forms.ComboBox
    Friend WithEvents btnChartFillColor As System.Windows.Forms.Button
    Friend WithEvents grpBase As System.Windows.Forms.GroupBox
    Friend WithEvents txtChartBase As System.Windows.Forms.TextBox
    Friend WithEvents grpZScale As System.Windows.Forms.GroupBox
    Friend WithEvents txtZScale As System.Windows.Forms.TextBox
    Friend WithEvents rdUser As System.Windows.Forms.RadioButton
    Friend WithEvents rdAuto As System.Windows.Forms.RadioButton
    Friend WithEvents labMaxElevation As System.Windows.Forms.Label
    Friend WithEvents labMinElevation As System.Windows.Forms.Label
    Friend WithEvents rdBaseUser As System.Windows.Forms.RadioButton
    Friend WithEvents rdBaseAuto As System.Windows.Forms.RadioButton
    Friend WithEvents grpSample As System.Windows.Forms.GroupBox
    Friend WithEvents labNote As System.Windows.Forms.Label
    Friend WithEvents chkSample As System.Windows.Forms.CheckBox
    Friend WithEvents labSampleDist As System.Windows.Forms.Label
    Friend WithEvents txtSampleDistance As System.Windows.Forms.TextBox
End Class
