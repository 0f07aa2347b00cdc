<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_ProfileOnView
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdPreview As System.Windows.Forms.Button
	Public WithEvents cmdDataColor As System.Windows.Forms.Button
	Public WithEvents cmbDataStyle As System.Windows.Forms.ComboBox
	Public WithEvents cmbDataWidth As System.Windows.Forms.ComboBox
	Public WithEvents labDataColor As System.Windows.Forms.Label
	Public WithEvents labDataWidth As System.Windows.Forms.Label
	Public WithEvents labDataStyle As System.Windows.Forms.Label
	Public WithEvents grpDataPoints As System.Windows.Forms.GroupBox
	Public WithEvents cmbVertWidth As System.Windows.Forms.ComboBox
	Public WithEvents cmbVertStyle As System.Windows.Forms.ComboBox
	Public WithEvents cmdVertColor As System.Windows.Forms.Button
	Public WithEvents labVertStyle As System.Windows.Forms.Label
	Public WithEvents labVertWidth As System.Windows.Forms.Label
	Public WithEvents labVertColor As System.Windows.Forms.Label
	Public WithEvents grpVertices As System.Windows.Forms.GroupBox
	Public WithEvents cmdCrossColor As System.Windows.Forms.Button
	Public WithEvents cmbCrossStyle As System.Windows.Forms.ComboBox
	Public WithEvents cmbCrossWidth As System.Windows.Forms.ComboBox
	Public WithEvents labCrossColor As System.Windows.Forms.Label
	Public WithEvents labCrossWidth As System.Windows.Forms.Label
	Public WithEvents labCrossStyle As System.Windows.Forms.Label
	Public WithEvents grpBaseLine As System.Windows.Forms.GroupBox
	Public WithEvents cmbLineWidth As System.Windows.Forms.ComboBox
	Public WithEvents cmbLineStyle As System.Windows.Forms.ComboBox
	Public WithEvents cmdLineColor As System.Windows.Forms.Button
	Public WithEvents labLineStyle As System.Windows.Forms.Label
	Public WithEvents labLineWidth As System.Windows.Forms.Label
	Public WithEvents labLineColor As System.Windows.Forms.Label
	Public WithEvents grpLine As System.Windows.Forms.GroupBox
	Public WithEvents txtBase As System.Windows.Forms.TextBox
	Public WithEvents txtZScale As System.Windows.Forms.TextBox
	Public optionColorDialog As System.Windows.Forms.ColorDialog
	Public WithEvents labBase As System.Windows.Forms.Label
	Public WithEvents labZscale As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdPreview = New System.Windows.Forms.Button
		Me.grpDataPoints = New System.Windows.Forms.GroupBox
		Me.cmdDataColor = New System.Windows.Forms.Button
		Me.cmbDataStyle = New System.Windows.Forms.ComboBox
		Me.cmbDataWidth = New System.Windows.Forms.ComboBox
		Me.labDataColor = New System.Windows.Forms.Label
		Me.labDataWidth = New System.Windows.Forms.Label
		Me.labDataStyle = New System.Windows.Forms.Label
		Me.grpVertices = New System.Windows.Forms.GroupBox
		Me.cmbVertWidth = New System.Windows.Forms.ComboBox
		Me.cmbVertStyle = New System.Windows.Forms.ComboBox
		Me.cmdVertColor = New System.Windows.Forms.Button
		Me.labVertStyle = New System.Windows.Forms.Label
		Me.labVertWidth = New System.Windows.Forms.Label
		Me.labVertColor = New System.Windows.Forms.Label
		Me.grpBaseLine = New System.Windows.Forms.GroupBox
		Me.cmdCrossColor = New System.Windows.Forms.Button
		Me.cmbCrossStyle = New System.Windows.Forms.ComboBox
		Me.cmbCrossWidth = New System.Windows.Forms.ComboBox
		Me.labCrossColor = New System.Windows.Forms.Label
		Me.labCrossWidth = New System.Windows.Forms.Label
		Me.labCrossStyle = New System.Windows.Forms.Label
		Me.grpLine = New System.Windows.Forms.GroupBox
		Me.cmbLineWidth = New System.Windows.Forms.ComboBox
		Me.cmbLineStyle = New System.Windows.Forms.ComboBox
		Me.cmdLineColor = New System.Windows.Forms.Button
		Me.labLineStyle = New System.Windows.Forms.Label
		Me.labLineWidth = New System.Windows.Forms.Label
		Me.labLineColor = New System.Windows.Forms.Label
		Me.txtBase = New System.Windows.Forms.TextBox
		Me.txtZScale = New System.Windows.Forms.TextBox
		Me.optionColorDialog = New System.Windows.Forms.ColorDialog
		Me.labBase = New System.Windows.Forms.Label
		Me.labZscale = New System.Windows.Forms.Label
		Me.labSurface = New System.Windows.Forms.Label
		Me.cmdSave = New System.Windows.Forms.Button
		Me.opLeft = New System.Windows.Forms.RadioButton
		Me.opRight = New System.Windows.Forms.RadioButton
		Me.grpSide = New System.Windows.Forms.GroupBox
		Me.cmbSurface = New System.Windows.Forms.ComboBox
		Me.grpDataPoints.SuspendLayout()
		Me.grpVertices.SuspendLayout()
		Me.grpBaseLine.SuspendLayout()
		Me.grpLine.SuspendLayout()
		Me.grpSide.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(202, 343)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(50, 23)
		Me.cmdOK.TabIndex = 36
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(258, 343)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(50, 23)
		Me.cmdCancel.TabIndex = 35
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdPreview
		'
		Me.cmdPreview.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPreview.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPreview.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPreview.Location = New System.Drawing.Point(141, 343)
		Me.cmdPreview.Name = "cmdPreview"
		Me.cmdPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPreview.Size = New System.Drawing.Size(55, 23)
		Me.cmdPreview.TabIndex = 34
		Me.cmdPreview.Text = "Preview"
		Me.cmdPreview.UseVisualStyleBackColor = False
		'
		'grpDataPoints
		'
		Me.grpDataPoints.BackColor = System.Drawing.SystemColors.Control
		Me.grpDataPoints.Controls.Add(Me.cmdDataColor)
		Me.grpDataPoints.Controls.Add(Me.cmbDataStyle)
		Me.grpDataPoints.Controls.Add(Me.cmbDataWidth)
		Me.grpDataPoints.Controls.Add(Me.labDataColor)
		Me.grpDataPoints.Controls.Add(Me.labDataWidth)
		Me.grpDataPoints.Controls.Add(Me.labDataStyle)
		Me.grpDataPoints.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpDataPoints.Location = New System.Drawing.Point(8, 284)
		Me.grpDataPoints.Name = "grpDataPoints"
		Me.grpDataPoints.Padding = New System.Windows.Forms.Padding(0)
		Me.grpDataPoints.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpDataPoints.Size = New System.Drawing.Size(300, 49)
		Me.grpDataPoints.TabIndex = 27
		Me.grpDataPoints.TabStop = False
		Me.grpDataPoints.Text = "Verticals At Data Points"
		'
		'cmdDataColor
		'
		Me.cmdDataColor.BackColor = System.Drawing.Color.Transparent
		Me.cmdDataColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDataColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDataColor.Location = New System.Drawing.Point(261, 16)
		Me.cmdDataColor.Name = "cmdDataColor"
		Me.cmdDataColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDataColor.Size = New System.Drawing.Size(36, 22)
		Me.cmdDataColor.TabIndex = 30
		Me.cmdDataColor.UseVisualStyleBackColor = False
		'
		'cmbDataStyle
		'
		Me.cmbDataStyle.BackColor = System.Drawing.SystemColors.Window
		Me.cmbDataStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbDataStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDataStyle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbDataStyle.Location = New System.Drawing.Point(44, 16)
		Me.cmbDataStyle.Name = "cmbDataStyle"
		Me.cmbDataStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbDataStyle.Size = New System.Drawing.Size(70, 21)
		Me.cmbDataStyle.TabIndex = 29
		'
		'cmbDataWidth
		'
		Me.cmbDataWidth.BackColor = System.Drawing.SystemColors.Window
		Me.cmbDataWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbDataWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDataWidth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbDataWidth.Location = New System.Drawing.Point(164, 16)
		Me.cmbDataWidth.Name = "cmbDataWidth"
		Me.cmbDataWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbDataWidth.Size = New System.Drawing.Size(51, 21)
		Me.cmbDataWidth.TabIndex = 28
		'
		'labDataColor
		'
		Me.labDataColor.AutoSize = True
		Me.labDataColor.BackColor = System.Drawing.SystemColors.Control
		Me.labDataColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.labDataColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labDataColor.Location = New System.Drawing.Point(221, 20)
		Me.labDataColor.Name = "labDataColor"
		Me.labDataColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labDataColor.Size = New System.Drawing.Size(34, 13)
		Me.labDataColor.TabIndex = 33
		Me.labDataColor.Text = "Color:"
		'
		'labDataWidth
		'
		Me.labDataWidth.AutoSize = True
		Me.labDataWidth.BackColor = System.Drawing.SystemColors.Control
		Me.labDataWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.labDataWidth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labDataWidth.Location = New System.Drawing.Point(120, 20)
		Me.labDataWidth.Name = "labDataWidth"
		Me.labDataWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labDataWidth.Size = New System.Drawing.Size(38, 13)
		Me.labDataWidth.TabIndex = 32
		Me.labDataWidth.Text = "Width:"
		'
		'labDataStyle
		'
		Me.labDataStyle.AutoSize = True
		Me.labDataStyle.BackColor = System.Drawing.SystemColors.Control
		Me.labDataStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.labDataStyle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labDataStyle.Location = New System.Drawing.Point(5, 20)
		Me.labDataStyle.Name = "labDataStyle"
		Me.labDataStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labDataStyle.Size = New System.Drawing.Size(33, 13)
		Me.labDataStyle.TabIndex = 31
		Me.labDataStyle.Text = "Style:"
		'
		'grpVertices
		'
		Me.grpVertices.BackColor = System.Drawing.SystemColors.Control
		Me.grpVertices.Controls.Add(Me.cmbVertWidth)
		Me.grpVertices.Controls.Add(Me.cmbVertStyle)
		Me.grpVertices.Controls.Add(Me.cmdVertColor)
		Me.grpVertices.Controls.Add(Me.labVertStyle)
		Me.grpVertices.Controls.Add(Me.labVertWidth)
		Me.grpVertices.Controls.Add(Me.labVertColor)
		Me.grpVertices.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpVertices.Location = New System.Drawing.Point(8, 229)
		Me.grpVertices.Name = "grpVertices"
		Me.grpVertices.Padding = New System.Windows.Forms.Padding(0)
		Me.grpVertices.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpVertices.Size = New System.Drawing.Size(300, 49)
		Me.grpVertices.TabIndex = 20
		Me.grpVertices.TabStop = False
		Me.grpVertices.Text = "Verticals At Vertices"
		'
		'cmbVertWidth
		'
		Me.cmbVertWidth.BackColor = System.Drawing.SystemColors.Window
		Me.cmbVertWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbVertWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbVertWidth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbVertWidth.Location = New System.Drawing.Point(164, 16)
		Me.cmbVertWidth.Name = "cmbVertWidth"
		Me.cmbVertWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbVertWidth.Size = New System.Drawing.Size(51, 21)
		Me.cmbVertWidth.TabIndex = 23
		'
		'cmbVertStyle
		'
		Me.cmbVertStyle.BackColor = System.Drawing.SystemColors.Window
		Me.cmbVertStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbVertStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbVertStyle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbVertStyle.Location = New System.Drawing.Point(44, 16)
		Me.cmbVertStyle.Name = "cmbVertStyle"
		Me.cmbVertStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbVertStyle.Size = New System.Drawing.Size(70, 21)
		Me.cmbVertStyle.TabIndex = 22
		'
		'cmdVertColor
		'
		Me.cmdVertColor.BackColor = System.Drawing.Color.Transparent
		Me.cmdVertColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdVertColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdVertColor.Location = New System.Drawing.Point(261, 16)
		Me.cmdVertColor.Name = "cmdVertColor"
		Me.cmdVertColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdVertColor.Size = New System.Drawing.Size(36, 22)
		Me.cmdVertColor.TabIndex = 21
		Me.cmdVertColor.UseVisualStyleBackColor = True
		'
		'labVertStyle
		'
		Me.labVertStyle.AutoSize = True
		Me.labVertStyle.BackColor = System.Drawing.SystemColors.Control
		Me.labVertStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.labVertStyle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labVertStyle.Location = New System.Drawing.Point(5, 20)
		Me.labVertStyle.Name = "labVertStyle"
		Me.labVertStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labVertStyle.Size = New System.Drawing.Size(33, 13)
		Me.labVertStyle.TabIndex = 26
		Me.labVertStyle.Text = "Style:"
		'
		'labVertWidth
		'
		Me.labVertWidth.AutoSize = True
		Me.labVertWidth.BackColor = System.Drawing.SystemColors.Control
		Me.labVertWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.labVertWidth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labVertWidth.Location = New System.Drawing.Point(120, 20)
		Me.labVertWidth.Name = "labVertWidth"
		Me.labVertWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labVertWidth.Size = New System.Drawing.Size(38, 13)
		Me.labVertWidth.TabIndex = 25
		Me.labVertWidth.Text = "Width:"
		'
		'labVertColor
		'
		Me.labVertColor.AutoSize = True
		Me.labVertColor.BackColor = System.Drawing.SystemColors.Control
		Me.labVertColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.labVertColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labVertColor.Location = New System.Drawing.Point(221, 20)
		Me.labVertColor.Name = "labVertColor"
		Me.labVertColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labVertColor.Size = New System.Drawing.Size(34, 13)
		Me.labVertColor.TabIndex = 24
		Me.labVertColor.Text = "Color:"
		'
		'grpBaseLine
		'
		Me.grpBaseLine.BackColor = System.Drawing.SystemColors.Control
		Me.grpBaseLine.Controls.Add(Me.cmdCrossColor)
		Me.grpBaseLine.Controls.Add(Me.cmbCrossStyle)
		Me.grpBaseLine.Controls.Add(Me.cmbCrossWidth)
		Me.grpBaseLine.Controls.Add(Me.labCrossColor)
		Me.grpBaseLine.Controls.Add(Me.labCrossWidth)
		Me.grpBaseLine.Controls.Add(Me.labCrossStyle)
		Me.grpBaseLine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpBaseLine.Location = New System.Drawing.Point(8, 174)
		Me.grpBaseLine.Name = "grpBaseLine"
		Me.grpBaseLine.Padding = New System.Windows.Forms.Padding(0)
		Me.grpBaseLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpBaseLine.Size = New System.Drawing.Size(300, 49)
		Me.grpBaseLine.TabIndex = 13
		Me.grpBaseLine.TabStop = False
		Me.grpBaseLine.Text = "Cross Section Line"
		'
		'cmdCrossColor
		'
		Me.cmdCrossColor.BackColor = System.Drawing.Color.Transparent
		Me.cmdCrossColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCrossColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCrossColor.Location = New System.Drawing.Point(261, 16)
		Me.cmdCrossColor.Name = "cmdCrossColor"
		Me.cmdCrossColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCrossColor.Size = New System.Drawing.Size(36, 22)
		Me.cmdCrossColor.TabIndex = 16
		Me.cmdCrossColor.UseVisualStyleBackColor = False
		'
		'cmbCrossStyle
		'
		Me.cmbCrossStyle.BackColor = System.Drawing.SystemColors.Window
		Me.cmbCrossStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbCrossStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbCrossStyle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbCrossStyle.Location = New System.Drawing.Point(44, 17)
		Me.cmbCrossStyle.Name = "cmbCrossStyle"
		Me.cmbCrossStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbCrossStyle.Size = New System.Drawing.Size(70, 21)
		Me.cmbCrossStyle.TabIndex = 15
		'
		'cmbCrossWidth
		'
		Me.cmbCrossWidth.BackColor = System.Drawing.SystemColors.Window
		Me.cmbCrossWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbCrossWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbCrossWidth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbCrossWidth.Location = New System.Drawing.Point(164, 16)
		Me.cmbCrossWidth.Name = "cmbCrossWidth"
		Me.cmbCrossWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbCrossWidth.Size = New System.Drawing.Size(51, 21)
		Me.cmbCrossWidth.TabIndex = 14
		'
		'labCrossColor
		'
		Me.labCrossColor.AutoSize = True
		Me.labCrossColor.BackColor = System.Drawing.SystemColors.Control
		Me.labCrossColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.labCrossColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labCrossColor.Location = New System.Drawing.Point(221, 20)
		Me.labCrossColor.Name = "labCrossColor"
		Me.labCrossColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labCrossColor.Size = New System.Drawing.Size(34, 13)
		Me.labCrossColor.TabIndex = 19
		Me.labCrossColor.Text = "Color:"
		'
		'labCrossWidth
		'
		Me.labCrossWidth.AutoSize = True
		Me.labCrossWidth.BackColor = System.Drawing.SystemColors.Control
		Me.labCrossWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.labCrossWidth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labCrossWidth.Location = New System.Drawing.Point(120, 20)
		Me.labCrossWidth.Name = "labCrossWidth"
		Me.labCrossWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labCrossWidth.Size = New System.Drawing.Size(38, 13)
		Me.labCrossWidth.TabIndex = 18
		Me.labCrossWidth.Text = "Width:"
		'
		'labCrossStyle
		'
		Me.labCrossStyle.AutoSize = True
		Me.labCrossStyle.BackColor = System.Drawing.SystemColors.Control
		Me.labCrossStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.labCrossStyle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labCrossStyle.Location = New System.Drawing.Point(5, 20)
		Me.labCrossStyle.Name = "labCrossStyle"
		Me.labCrossStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labCrossStyle.Size = New System.Drawing.Size(33, 13)
		Me.labCrossStyle.TabIndex = 17
		Me.labCrossStyle.Text = "Style:"
		'
		'grpLine
		'
		Me.grpLine.BackColor = System.Drawing.SystemColors.Control
		Me.grpLine.Controls.Add(Me.cmbLineWidth)
		Me.grpLine.Controls.Add(Me.cmbLineStyle)
		Me.grpLine.Controls.Add(Me.cmdLineColor)
		Me.grpLine.Controls.Add(Me.labLineStyle)
		Me.grpLine.Controls.Add(Me.labLineWidth)
		Me.grpLine.Controls.Add(Me.labLineColor)
		Me.grpLine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpLine.Location = New System.Drawing.Point(8, 119)
		Me.grpLine.Name = "grpLine"
		Me.grpLine.Padding = New System.Windows.Forms.Padding(0)
		Me.grpLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpLine.Size = New System.Drawing.Size(300, 49)
		Me.grpLine.TabIndex = 6
		Me.grpLine.TabStop = False
		Me.grpLine.Text = "Profile Line"
		'
		'cmbLineWidth
		'
		Me.cmbLineWidth.BackColor = System.Drawing.SystemColors.Window
		Me.cmbLineWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbLineWidth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbLineWidth.Location = New System.Drawing.Point(164, 16)
		Me.cmbLineWidth.Name = "cmbLineWidth"
		Me.cmbLineWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbLineWidth.Size = New System.Drawing.Size(51, 21)
		Me.cmbLineWidth.TabIndex = 9
		'
		'cmbLineStyle
		'
		Me.cmbLineStyle.BackColor = System.Drawing.SystemColors.Window
		Me.cmbLineStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbLineStyle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbLineStyle.Location = New System.Drawing.Point(44, 16)
		Me.cmbLineStyle.Name = "cmbLineStyle"
		Me.cmbLineStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbLineStyle.Size = New System.Drawing.Size(70, 21)
		Me.cmbLineStyle.TabIndex = 8
		'
		'cmdLineColor
		'
		Me.cmdLineColor.BackColor = System.Drawing.Color.Transparent
		Me.cmdLineColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLineColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLineColor.Location = New System.Drawing.Point(261, 16)
		Me.cmdLineColor.Name = "cmdLineColor"
		Me.cmdLineColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLineColor.Size = New System.Drawing.Size(36, 22)
		Me.cmdLineColor.TabIndex = 7
		Me.cmdLineColor.UseVisualStyleBackColor = False
		'
		'labLineStyle
		'
		Me.labLineStyle.AutoSize = True
		Me.labLineStyle.BackColor = System.Drawing.SystemColors.Control
		Me.labLineStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.labLineStyle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labLineStyle.Location = New System.Drawing.Point(5, 20)
		Me.labLineStyle.Name = "labLineStyle"
		Me.labLineStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labLineStyle.Size = New System.Drawing.Size(33, 13)
		Me.labLineStyle.TabIndex = 12
		Me.labLineStyle.Text = "Style:"
		'
		'labLineWidth
		'
		Me.labLineWidth.AutoSize = True
		Me.labLineWidth.BackColor = System.Drawing.SystemColors.Control
		Me.labLineWidth.Cursor = System.Windows.Forms.Cursors.Default
		Me.labLineWidth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labLineWidth.Location = New System.Drawing.Point(120, 20)
		Me.labLineWidth.Name = "labLineWidth"
		Me.labLineWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labLineWidth.Size = New System.Drawing.Size(38, 13)
		Me.labLineWidth.TabIndex = 11
		Me.labLineWidth.Text = "Width:"
		'
		'labLineColor
		'
		Me.labLineColor.AutoSize = True
		Me.labLineColor.BackColor = System.Drawing.SystemColors.Control
		Me.labLineColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.labLineColor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labLineColor.Location = New System.Drawing.Point(221, 20)
		Me.labLineColor.Name = "labLineColor"
		Me.labLineColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labLineColor.Size = New System.Drawing.Size(34, 13)
		Me.labLineColor.TabIndex = 10
		Me.labLineColor.Text = "Color:"
		'
		'txtBase
		'
		Me.txtBase.AcceptsReturn = True
		Me.txtBase.BackColor = System.Drawing.SystemColors.Window
		Me.txtBase.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBase.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBase.Location = New System.Drawing.Point(98, 37)
		Me.txtBase.MaxLength = 0
		Me.txtBase.Name = "txtBase"
		Me.txtBase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBase.Size = New System.Drawing.Size(65, 20)
		Me.txtBase.TabIndex = 5
		'
		'txtZScale
		'
		Me.txtZScale.AcceptsReturn = True
		Me.txtZScale.BackColor = System.Drawing.SystemColors.Window
		Me.txtZScale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtZScale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtZScale.Location = New System.Drawing.Point(222, 37)
		Me.txtZScale.MaxLength = 0
		Me.txtZScale.Name = "txtZScale"
		Me.txtZScale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtZScale.Size = New System.Drawing.Size(86, 20)
		Me.txtZScale.TabIndex = 3
		'
		'labBase
		'
		Me.labBase.AutoSize = True
		Me.labBase.BackColor = System.Drawing.SystemColors.Control
		Me.labBase.Cursor = System.Windows.Forms.Cursors.Default
		Me.labBase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labBase.Location = New System.Drawing.Point(5, 40)
		Me.labBase.Name = "labBase"
		Me.labBase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labBase.Size = New System.Drawing.Size(66, 13)
		Me.labBase.TabIndex = 4
		Me.labBase.Text = "Profile Base:"
		'
		'labZscale
		'
		Me.labZscale.AutoSize = True
		Me.labZscale.BackColor = System.Drawing.SystemColors.Control
		Me.labZscale.Cursor = System.Windows.Forms.Cursors.Default
		Me.labZscale.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labZscale.Location = New System.Drawing.Point(169, 40)
		Me.labZscale.Name = "labZscale"
		Me.labZscale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labZscale.Size = New System.Drawing.Size(47, 13)
		Me.labZscale.TabIndex = 2
		Me.labZscale.Text = "Z Scale:"
		'
		'labSurface
		'
		Me.labSurface.AutoSize = True
		Me.labSurface.BackColor = System.Drawing.SystemColors.Control
		Me.labSurface.Cursor = System.Windows.Forms.Cursors.Default
		Me.labSurface.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labSurface.Location = New System.Drawing.Point(5, 10)
		Me.labSurface.Name = "labSurface"
		Me.labSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labSurface.Size = New System.Drawing.Size(87, 13)
		Me.labSurface.TabIndex = 1
		Me.labSurface.Text = "Select a surface:"
		'
		'cmdSave
		'
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Location = New System.Drawing.Point(8, 343)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSave.Size = New System.Drawing.Size(125, 23)
		Me.cmdSave.TabIndex = 38
		Me.cmdSave.Text = "Save as Feature Class"
		Me.cmdSave.UseVisualStyleBackColor = False
		'
		'opLeft
		'
		Me.opLeft.BackColor = System.Drawing.SystemColors.Control
		Me.opLeft.Checked = True
		Me.opLeft.Cursor = System.Windows.Forms.Cursors.Default
		Me.opLeft.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opLeft.Location = New System.Drawing.Point(47, 24)
		Me.opLeft.Name = "opLeft"
		Me.opLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opLeft.Size = New System.Drawing.Size(57, 17)
		Me.opLeft.TabIndex = 38
		Me.opLeft.TabStop = True
		Me.opLeft.Text = "Left"
		Me.opLeft.UseVisualStyleBackColor = False
		'
		'opRight
		'
		Me.opRight.BackColor = System.Drawing.SystemColors.Control
		Me.opRight.Cursor = System.Windows.Forms.Cursors.Default
		Me.opRight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.opRight.Location = New System.Drawing.Point(158, 24)
		Me.opRight.Name = "opRight"
		Me.opRight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.opRight.Size = New System.Drawing.Size(57, 17)
		Me.opRight.TabIndex = 39
		Me.opRight.TabStop = True
		Me.opRight.Text = "Right"
		Me.opRight.UseVisualStyleBackColor = False
		'
		'grpSide
		'
		Me.grpSide.BackColor = System.Drawing.SystemColors.Control
		Me.grpSide.Controls.Add(Me.opRight)
		Me.grpSide.Controls.Add(Me.opLeft)
		Me.grpSide.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpSide.Location = New System.Drawing.Point(8, 64)
		Me.grpSide.Name = "grpSide"
		Me.grpSide.Padding = New System.Windows.Forms.Padding(0)
		Me.grpSide.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpSide.Size = New System.Drawing.Size(300, 49)
		Me.grpSide.TabIndex = 37
		Me.grpSide.TabStop = False
		Me.grpSide.Text = "Side of the profile along the cross-section line"
		'
		'cmbSurface
		'
		Me.cmbSurface.BackColor = System.Drawing.SystemColors.Window
		Me.cmbSurface.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbSurface.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbSurface.Location = New System.Drawing.Point(98, 7)
		Me.cmbSurface.Name = "cmbSurface"
		Me.cmbSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbSurface.Size = New System.Drawing.Size(210, 21)
		Me.cmbSurface.TabIndex = 0
		'
		'frmETS_ProfileOnView
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(317, 374)
		Me.Controls.Add(Me.cmdSave)
		Me.Controls.Add(Me.grpSide)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdPreview)
		Me.Controls.Add(Me.grpDataPoints)
		Me.Controls.Add(Me.grpVertices)
		Me.Controls.Add(Me.grpBaseLine)
		Me.Controls.Add(Me.grpLine)
		Me.Controls.Add(Me.txtBase)
		Me.Controls.Add(Me.txtZScale)
		Me.Controls.Add(Me.cmbSurface)
		Me.Controls.Add(Me.labBase)
		Me.Controls.Add(Me.labZscale)
		Me.Controls.Add(Me.labSurface)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmETS_ProfileOnView"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "Draw Profile On View"
		Me.grpDataPoints.ResumeLayout(False)
		Me.grpDataPoints.PerformLayout()
		Me.grpVertices.ResumeLayout(False)
		Me.grpVertices.PerformLayout()
		Me.grpBaseLine.ResumeLayout(False)
		Me.grpBaseLine.PerformLayout()
		Me.grpLine.ResumeLayout(False)
		Me.grpLine.PerformLayout()
		Me.grpSide.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents labSurface As System.Windows.Forms.Label
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents opLeft As System.Windows.Forms.RadioButton
	Public WithEvents opRight As System.Windows.Forms.RadioButton
	Public WithEvents grpSide As System.Windows.Forms.GroupBox
	Public WithEvents cmbSurface As System.Windows.Forms.ComboBox
#End Region 
End Class
