<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_CellInspector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public optionColorDialog As System.Windows.Forms.ColorDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim dataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_CellInspector))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optionColorDialog = New System.Windows.Forms.ColorDialog
        Me.labDetail1 = New System.Windows.Forms.Label
        Me.labEndCol = New System.Windows.Forms.Label
        Me.labStartCol = New System.Windows.Forms.Label
        Me.labRaster = New System.Windows.Forms.Label
        Me.dgvCells = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.txtDetail1 = New System.Windows.Forms.TextBox
        Me.labStartRow = New System.Windows.Forms.Label
        Me.labEndRow = New System.Windows.Forms.Label
        Me.txtDetail2 = New System.Windows.Forms.TextBox
        Me.labDetail2 = New System.Windows.Forms.Label
        Me.ToolStripCell = New System.Windows.Forms.ToolStrip
        Me.butCoordinates = New System.Windows.Forms.ToolStripButton
        Me.butSlopeAspect = New System.Windows.Forms.ToolStripButton
        Me.butCurvature = New System.Windows.Forms.ToolStripButton
        Me.butFlow = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.tsbLeft = New System.Windows.Forms.ToolStripButton
        Me.tbPrec = New System.Windows.Forms.ToolStripTextBox
        Me.tsbRight = New System.Windows.Forms.ToolStripButton
        Me.tssbColorCoding = New System.Windows.Forms.ToolStripSplitButton
        Me.ColorOffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ColorOnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.labCol = New System.Windows.Forms.Label
        Me.labRow = New System.Windows.Forms.Label
        Me.pnlRaster = New System.Windows.Forms.Panel
        Me.labType = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.labCellSize = New System.Windows.Forms.Label
        Me.labNodata = New System.Windows.Forms.Label
        Me.labMinValue = New System.Windows.Forms.Label
        Me.labMaxValue = New System.Windows.Forms.Label
        CType(Me.dgvCells, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripCell.SuspendLayout()
        Me.pnlRaster.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'labDetail1
        '
        Me.labDetail1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.labDetail1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labDetail1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDetail1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labDetail1.Location = New System.Drawing.Point(8, 143)
        Me.labDetail1.Name = "labDetail1"
        Me.labDetail1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDetail1.Size = New System.Drawing.Size(200, 15)
        Me.labDetail1.TabIndex = 1
        Me.labDetail1.Text = "Detail1"
        Me.labDetail1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labEndCol
        '
        Me.labEndCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labEndCol.AutoSize = True
        Me.labEndCol.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.labEndCol.Cursor = System.Windows.Forms.Cursors.Default
        Me.labEndCol.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labEndCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labEndCol.Location = New System.Drawing.Point(317, 47)
        Me.labEndCol.Name = "labEndCol"
        Me.labEndCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labEndCol.Size = New System.Drawing.Size(31, 14)
        Me.labEndCol.TabIndex = 39
        Me.labEndCol.Text = "2658"
        Me.labEndCol.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labStartCol
        '
        Me.labStartCol.AutoSize = True
        Me.labStartCol.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.labStartCol.Cursor = System.Windows.Forms.Cursors.Default
        Me.labStartCol.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labStartCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labStartCol.Location = New System.Drawing.Point(60, 47)
        Me.labStartCol.Name = "labStartCol"
        Me.labStartCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labStartCol.Size = New System.Drawing.Size(13, 14)
        Me.labStartCol.TabIndex = 42
        Me.labStartCol.Text = "0"
        Me.labStartCol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labRaster
        '
        Me.labRaster.BackColor = System.Drawing.Color.FloralWhite
        Me.labRaster.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRaster.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRaster.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labRaster.Location = New System.Drawing.Point(2, -2)
        Me.labRaster.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labRaster.Name = "labRaster"
        Me.labRaster.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labRaster.Size = New System.Drawing.Size(115, 19)
        Me.labRaster.TabIndex = 45
        Me.labRaster.Text = "Raster"
        Me.labRaster.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvCells
        '
        Me.dgvCells.AllowUserToAddRows = False
        Me.dgvCells.AllowUserToDeleteRows = False
        Me.dgvCells.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCells.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCells.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvCells.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCells.ColumnHeadersVisible = False
        Me.dgvCells.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.dgvCells.Location = New System.Drawing.Point(65, 67)
        Me.dgvCells.Margin = New System.Windows.Forms.Padding(2)
        Me.dgvCells.Name = "dgvCells"
        Me.dgvCells.RowHeadersVisible = False
        Me.dgvCells.RowHeadersWidth = 10
        dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        dataGridViewCellStyle1.BackColor = System.Drawing.Color.FloralWhite
        dataGridViewCellStyle1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle1.Format = "N2"
        dataGridViewCellStyle1.NullValue = "NoData"
        Me.dgvCells.RowsDefaultCellStyle = dataGridViewCellStyle1
        Me.dgvCells.RowTemplate.ReadOnly = True
        Me.dgvCells.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCells.Size = New System.Drawing.Size(283, 63)
        Me.dgvCells.TabIndex = 46
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Column3"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'txtDetail1
        '
        Me.txtDetail1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtDetail1.BackColor = System.Drawing.Color.FloralWhite
        Me.txtDetail1.Location = New System.Drawing.Point(214, 141)
        Me.txtDetail1.Name = "txtDetail1"
        Me.txtDetail1.ReadOnly = True
        Me.txtDetail1.Size = New System.Drawing.Size(134, 20)
        Me.txtDetail1.TabIndex = 47
        Me.txtDetail1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labStartRow
        '
        Me.labStartRow.AutoSize = True
        Me.labStartRow.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.labStartRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.labStartRow.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labStartRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labStartRow.Location = New System.Drawing.Point(8, 67)
        Me.labStartRow.Name = "labStartRow"
        Me.labStartRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labStartRow.Size = New System.Drawing.Size(13, 14)
        Me.labStartRow.TabIndex = 49
        Me.labStartRow.Text = "0"
        Me.labStartRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labEndRow
        '
        Me.labEndRow.AutoSize = True
        Me.labEndRow.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.labEndRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.labEndRow.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labEndRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labEndRow.Location = New System.Drawing.Point(8, 117)
        Me.labEndRow.Name = "labEndRow"
        Me.labEndRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labEndRow.Size = New System.Drawing.Size(31, 14)
        Me.labEndRow.TabIndex = 50
        Me.labEndRow.Text = "2345"
        Me.labEndRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDetail2
        '
        Me.txtDetail2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtDetail2.BackColor = System.Drawing.Color.FloralWhite
        Me.txtDetail2.Location = New System.Drawing.Point(214, 167)
        Me.txtDetail2.Name = "txtDetail2"
        Me.txtDetail2.ReadOnly = True
        Me.txtDetail2.Size = New System.Drawing.Size(134, 20)
        Me.txtDetail2.TabIndex = 51
        Me.txtDetail2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labDetail2
        '
        Me.labDetail2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.labDetail2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labDetail2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDetail2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labDetail2.Location = New System.Drawing.Point(8, 169)
        Me.labDetail2.Name = "labDetail2"
        Me.labDetail2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDetail2.Size = New System.Drawing.Size(200, 15)
        Me.labDetail2.TabIndex = 52
        Me.labDetail2.Text = "Detail2"
        Me.labDetail2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripCell
        '
        Me.ToolStripCell.BackColor = System.Drawing.Color.FloralWhite
        Me.ToolStripCell.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripCell.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.butCoordinates, Me.butSlopeAspect, Me.butCurvature, Me.butFlow, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.tsbLeft, Me.tbPrec, Me.tsbRight, Me.tssbColorCoding})
        Me.ToolStripCell.Location = New System.Drawing.Point(0, 194)
        Me.ToolStripCell.Name = "ToolStripCell"
        Me.ToolStripCell.Size = New System.Drawing.Size(359, 25)
        Me.ToolStripCell.TabIndex = 53
        Me.ToolStripCell.Text = "ToolStrip1"
        '
        'butCoordinates
        '
        Me.butCoordinates.Checked = True
        Me.butCoordinates.CheckState = System.Windows.Forms.CheckState.Checked
        Me.butCoordinates.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.butCoordinates.Image = My.Resources.Resources.coordsXY
        Me.butCoordinates.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.butCoordinates.Name = "butCoordinates"
        Me.butCoordinates.Size = New System.Drawing.Size(23, 22)
        Me.butCoordinates.ToolTipText = "Cell center coordinates"
        '
        'butSlopeAspect
        '
        Me.butSlopeAspect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.butSlopeAspect.Image = My.Resources.Resources.SlopeAspect
        Me.butSlopeAspect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.butSlopeAspect.Name = "butSlopeAspect"
        Me.butSlopeAspect.Size = New System.Drawing.Size(23, 22)
        Me.butSlopeAspect.Text = "ToolStripButton1"
        Me.butSlopeAspect.ToolTipText = "Slope / Aspect"
        '
        'butCurvature
        '
        Me.butCurvature.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.butCurvature.Image = My.Resources.Resources.curvature
        Me.butCurvature.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.butCurvature.Name = "butCurvature"
        Me.butCurvature.Size = New System.Drawing.Size(23, 22)
        Me.butCurvature.Text = "ToolStripButton1"
        Me.butCurvature.ToolTipText = "Curvature"
        '
        'butFlow
        '
        Me.butFlow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.butFlow.Image = My.Resources.Resources.flow
        Me.butFlow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.butFlow.Name = "butFlow"
        Me.butFlow.Size = New System.Drawing.Size(23, 22)
        Me.butFlow.Text = "ToolStripButton1"
        Me.butFlow.ToolTipText = "Flow direction"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(58, 22)
        Me.ToolStripLabel1.Text = "Precision:"
        '
        'tsbLeft
        '
        Me.tsbLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbLeft.Image = My.Resources.Resources.imgMovePrevious
        Me.tsbLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLeft.Name = "tsbLeft"
        Me.tsbLeft.Size = New System.Drawing.Size(23, 22)
        Me.tsbLeft.Text = "ToolStripButton1"
        Me.tsbLeft.ToolTipText = "Decrease"
        '
        'tbPrec
        '
        Me.tbPrec.BackColor = System.Drawing.Color.FloralWhite
        Me.tbPrec.Name = "tbPrec"
        Me.tbPrec.Size = New System.Drawing.Size(20, 25)
        Me.tbPrec.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tsbRight
        '
        Me.tsbRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRight.Image = My.Resources.Resources.imgMoveNext
        Me.tsbRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRight.Name = "tsbRight"
        Me.tsbRight.Size = New System.Drawing.Size(23, 22)
        Me.tsbRight.Text = "ToolStripButton2"
        Me.tsbRight.ToolTipText = "Increase"
        '
        'tssbColorCoding
        '
        Me.tssbColorCoding.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColorOffToolStripMenuItem, Me.ColorOnToolStripMenuItem})
        Me.tssbColorCoding.Image = My.Resources.Resources.colorCodingOff
        Me.tssbColorCoding.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tssbColorCoding.Name = "tssbColorCoding"
        Me.tssbColorCoding.Size = New System.Drawing.Size(108, 22)
        Me.tssbColorCoding.Text = "Color coding"
        '
        'ColorOffToolStripMenuItem
        '
        Me.ColorOffToolStripMenuItem.Image = My.Resources.Resources.colorCodingOff
        Me.ColorOffToolStripMenuItem.Name = "ColorOffToolStripMenuItem"
        Me.ColorOffToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ColorOffToolStripMenuItem.Text = "Off"
        '
        'ColorOnToolStripMenuItem
        '
        Me.ColorOnToolStripMenuItem.Image = My.Resources.Resources.colorCodingOn
        Me.ColorOnToolStripMenuItem.Name = "ColorOnToolStripMenuItem"
        Me.ColorOnToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ColorOnToolStripMenuItem.Text = "On"
        '
        'labCol
        '
        Me.labCol.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.labCol.BackColor = System.Drawing.Color.FloralWhite
        Me.labCol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labCol.Cursor = System.Windows.Forms.Cursors.Default
        Me.labCol.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labCol.Location = New System.Drawing.Point(180, 44)
        Me.labCol.Name = "labCol"
        Me.labCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labCol.Size = New System.Drawing.Size(50, 17)
        Me.labCol.TabIndex = 54
        Me.labCol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labRow
        '
        Me.labRow.BackColor = System.Drawing.Color.FloralWhite
        Me.labRow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRow.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labRow.Location = New System.Drawing.Point(8, 92)
        Me.labRow.Name = "labRow"
        Me.labRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labRow.Size = New System.Drawing.Size(50, 17)
        Me.labRow.TabIndex = 55
        Me.labRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlRaster
        '
        Me.pnlRaster.BackColor = System.Drawing.Color.FloralWhite
        Me.pnlRaster.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlRaster.Controls.Add(Me.labRaster)
        Me.pnlRaster.Controls.Add(Me.labType)
        Me.pnlRaster.Location = New System.Drawing.Point(2, 2)
        Me.pnlRaster.Name = "pnlRaster"
        Me.pnlRaster.Size = New System.Drawing.Size(123, 36)
        Me.pnlRaster.TabIndex = 56
        '
        'labType
        '
        Me.labType.AutoSize = True
        Me.labType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labType.Location = New System.Drawing.Point(1, 18)
        Me.labType.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labType.Name = "labType"
        Me.labType.Size = New System.Drawing.Size(70, 13)
        Me.labType.TabIndex = 0
        Me.labType.Text = "Type: Integer"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.FloralWhite
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.55357!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.44643!))
        Me.TableLayoutPanel1.Controls.Add(Me.labCellSize, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.labNodata, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.labMinValue, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.labMaxValue, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(126, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(233, 36)
        Me.TableLayoutPanel1.TabIndex = 57
        '
        'labCellSize
        '
        Me.labCellSize.AutoSize = True
        Me.labCellSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labCellSize.Location = New System.Drawing.Point(5, 2)
        Me.labCellSize.Name = "labCellSize"
        Me.labCellSize.Size = New System.Drawing.Size(51, 13)
        Me.labCellSize.TabIndex = 58
        Me.labCellSize.Text = "Cell size: "
        '
        'labNodata
        '
        Me.labNodata.AutoSize = True
        Me.labNodata.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labNodata.Location = New System.Drawing.Point(5, 19)
        Me.labNodata.Name = "labNodata"
        Me.labNodata.Size = New System.Drawing.Size(64, 15)
        Me.labNodata.TabIndex = 1
        Me.labNodata.Text = "NoData: -100000000"
        '
        'labMinValue
        '
        Me.labMinValue.AutoSize = True
        Me.labMinValue.Location = New System.Drawing.Point(119, 2)
        Me.labMinValue.Name = "labMinValue"
        Me.labMinValue.Size = New System.Drawing.Size(30, 13)
        Me.labMinValue.TabIndex = 2
        Me.labMinValue.Text = "Min: "
        '
        'labMaxValue
        '
        Me.labMaxValue.AutoSize = True
        Me.labMaxValue.Location = New System.Drawing.Point(119, 19)
        Me.labMaxValue.Name = "labMaxValue"
        Me.labMaxValue.Size = New System.Drawing.Size(30, 13)
        Me.labMaxValue.TabIndex = 3
        Me.labMaxValue.Text = "Max:"
        '
        'frmETS_CellInspector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(359, 219)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.pnlRaster)
        Me.Controls.Add(Me.labRow)
        Me.Controls.Add(Me.labCol)
        Me.Controls.Add(Me.ToolStripCell)
        Me.Controls.Add(Me.labDetail2)
        Me.Controls.Add(Me.txtDetail2)
        Me.Controls.Add(Me.labEndRow)
        Me.Controls.Add(Me.labStartRow)
        Me.Controls.Add(Me.txtDetail1)
        Me.Controls.Add(Me.dgvCells)
        Me.Controls.Add(Me.labDetail1)
        Me.Controls.Add(Me.labStartCol)
        Me.Controls.Add(Me.labEndCol)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(766, 253)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(366, 253)
        Me.Name = "frmETS_CellInspector"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Raster Cell Inspector"
        Me.TopMost = True
        CType(Me.dgvCells, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripCell.ResumeLayout(False)
        Me.ToolStripCell.PerformLayout()
        Me.pnlRaster.ResumeLayout(False)
        Me.pnlRaster.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents labDetail1 As System.Windows.Forms.Label
    Public WithEvents labEndCol As System.Windows.Forms.Label
    Public WithEvents labStartCol As System.Windows.Forms.Label
    Public WithEvents labRaster As System.Windows.Forms.Label
    Friend WithEvents dgvCells As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtDetail1 As System.Windows.Forms.TextBox
    Public WithEvents labStartRow As System.Windows.Forms.Label
    Public WithEvents labEndRow As System.Windows.Forms.Label
    Friend WithEvents txtDetail2 As System.Windows.Forms.TextBox
    Public WithEvents labDetail2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripCell As System.Windows.Forms.ToolStrip
    Friend WithEvents butCoordinates As System.Windows.Forms.ToolStripButton
    Friend WithEvents butSlopeAspect As System.Windows.Forms.ToolStripButton
    Friend WithEvents butCurvature As System.Windows.Forms.ToolStripButton
    Friend WithEvents butFlow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbPrec As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsbLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRight As System.Windows.Forms.ToolStripButton
    Public WithEvents labCol As System.Windows.Forms.Label
    Public WithEvents labRow As System.Windows.Forms.Label
    Friend WithEvents pnlRaster As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents labMaxValue As System.Windows.Forms.Label
    Friend WithEvents labMinValue As System.Windows.Forms.Label
    Friend WithEvents labNodata As System.Windows.Forms.Label
    Friend WithEvents labType As System.Windows.Forms.Label
    Friend WithEvents tssbColorCoding As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ColorOffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorOnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents labCellSize As System.Windows.Forms.Label

End Class
