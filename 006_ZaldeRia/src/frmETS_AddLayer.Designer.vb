<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_AddLayer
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
        Me.addWizard = New NorlaTro.Wizard()
        Me.WizardPage1 = New NorlaTro.WizardPage()
        Me.labUnits = New System.Windows.Forms.Label()
        Me.txtBuffer = New System.Windows.Forms.TextBox()
        Me.labBuffer = New System.Windows.Forms.Label()
        Me.lstFields = New System.Windows.Forms.ComboBox()
        Me.labS2 = New System.Windows.Forms.Label()
        Me.cmbSurface = New System.Windows.Forms.ComboBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.WizardPage2 = New NorlaTro.WizardPage()
        Me.chkStacked = New System.Windows.Forms.CheckBox()
        Me.labGraph = New System.Windows.Forms.Label()
        Me.lblRecType = New System.Windows.Forms.Label()
        Me.cmbRecordType = New System.Windows.Forms.ComboBox()
        Me.lblDisplayType = New System.Windows.Forms.Label()
        Me.cmbDisplayType = New System.Windows.Forms.ComboBox()
        Me.WizardPage3 = New NorlaTro.WizardPage()
        Me.defListView = New BrightIdeasSoftware.ObjectListView()
        Me.cField = New BrightIdeasSoftware.OLVColumn()
        Me.cImage = New BrightIdeasSoftware.OLVColumn()
        Me.cLabel = New BrightIdeasSoftware.OLVColumn()
        Me.menuList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbFields = New System.Windows.Forms.ComboBox()
        Me.lblField = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.defImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.addWizard.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        CType(Me.defListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menuList.SuspendLayout()
        Me.SuspendLayout()
        'addWizard
        Me.addWizard.Controls.Add(Me.WizardPage1)
        Me.addWizard.Controls.Add(Me.WizardPage2)
        Me.addWizard.Controls.Add(Me.WizardPage3)
        Me.addWizard.HelpTitle = "Add feature layer"
        Me.addWizard.Location = New System.Drawing.Point(12, 12)
        Me.addWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.addWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.addWizard.Name = "addWizard"
        Me.addWizard.Pages.Add(Me.WizardPage1)
        Me.addWizard.Pages.Add(Me.WizardPage2)
        Me.addWizard.Pages.Add(Me.WizardPage3)
        Me.addWizard.Size = New System.Drawing.Size(460, 290)
        Me.addWizard.StartItemIndex = 0
        Me.addWizard.TabIndex = 0
        'WizardPage1
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.labUnits)
        Me.WizardPage1.Controls.Add(Me.txtBuffer)
        Me.WizardPage1.Controls.Add(Me.labBuffer)
        Me.WizardPage1.Controls.Add(Me.lstFields)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.cmbSurface)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "Cleans the gaps in a polyline dataset representing contours."
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        'labUnits
        Me.labUnits.AutoSize = True
        Me.labUnits.Location = New System.Drawing.Point(230, 165)
        Me.labUnits.Name = "labUnits"
        Me.labUnits.Size = New System.Drawing.Size(39, 13)
        Me.labUnits.TabIndex = 38
        Me.labUnits.Text = "Meters"
        Me.labUnits.Visible = False
        'txtBuffer
        Me.txtBuffer.Location = New System.Drawing.Point(134, 162)
        Me.txtBuffer.Name = "txtBuffer"
        Me.txtBuffer.Size = New System.Drawing.Size(81, 20)
        Me.txtBuffer.TabIndex = 37
        Me.txtBuffer.Text = "10"
        Me.txtBuffer.Visible = False
        'labBuffer
        Me.labBuffer.AutoSize = True
        Me.labBuffer.Location = New System.Drawing.Point(15, 165)
        Me.labBuffer.Name = "labBuffer"
        Me.labBuffer.Size = New System.Drawing.Size(93, 13)
        Me.labBuffer.TabIndex = 36
        Me.labBuffer.Text = "4. Buffer distance:"
        Me.labBuffer.Visible = False
        'lstFields
        Me.lstFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.Location = New System.Drawing.Point(15, 135)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(254, 21)
        Me.lstFields.TabIndex = 28
        Me.lstFields.Visible = False
        'labS2
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 115)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(187, 17)
        Me.labS2.TabIndex = 22
        Me.labS2.Text = "3. Select label field"
        Me.labS2.Visible = False
        'cmbSurface
        Me.cmbSurface.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSurface.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbSurface.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSurface.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbSurface.Location = New System.Drawing.Point(15, 85)
        Me.cmbSurface.Name = "cmbSurface"
        Me.cmbSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbSurface.Size = New System.Drawing.Size(254, 22)
        Me.cmbSurface.TabIndex = 21
        Me.cmbSurface.Visible = False
        'cmbLay
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 35)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        'labS1
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 65)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "2. Specify related surface"
        Me.labS1.Visible = False
        'labS0
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 15)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "1. Select layer"
        'WizardPage2
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.chkStacked)
        Me.WizardPage2.Controls.Add(Me.labGraph)
        Me.WizardPage2.Controls.Add(Me.lblRecType)
        Me.WizardPage2.Controls.Add(Me.cmbRecordType)
        Me.WizardPage2.Controls.Add(Me.lblDisplayType)
        Me.WizardPage2.Controls.Add(Me.cmbDisplayType)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = "Cleans the gaps in a polyline dataset representing contours."
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        'chkStacked
        Me.chkStacked.AutoSize = True
        Me.chkStacked.Location = New System.Drawing.Point(134, 134)
        Me.chkStacked.Name = "chkStacked"
        Me.chkStacked.Size = New System.Drawing.Size(96, 17)
        Me.chkStacked.TabIndex = 36
        Me.chkStacked.Text = "Stacked graph"
        Me.chkStacked.UseVisualStyleBackColor = True
        Me.chkStacked.Visible = False
        'labGraph
        Me.labGraph.BackColor = System.Drawing.SystemColors.Control
        Me.labGraph.Cursor = System.Windows.Forms.Cursors.Default
        Me.labGraph.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labGraph.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labGraph.Location = New System.Drawing.Point(15, 25)
        Me.labGraph.Name = "labGraph"
        Me.labGraph.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labGraph.Size = New System.Drawing.Size(177, 17)
        Me.labGraph.TabIndex = 32
        Me.labGraph.Text = "5. Graph characteristics"
        'lblRecType
        Me.lblRecType.AutoSize = True
        Me.lblRecType.Location = New System.Drawing.Point(15, 95)
        Me.lblRecType.Name = "lblRecType"
        Me.lblRecType.Size = New System.Drawing.Size(113, 13)
        Me.lblRecType.TabIndex = 31
        Me.lblRecType.Text = "Field values represent:"
        'cmbRecordType
        Me.cmbRecordType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecordType.FormattingEnabled = True
        Me.cmbRecordType.Location = New System.Drawing.Point(134, 92)
        Me.cmbRecordType.Name = "cmbRecordType"
        Me.cmbRecordType.Size = New System.Drawing.Size(120, 21)
        Me.cmbRecordType.TabIndex = 30
        'lblDisplayType
        Me.lblDisplayType.AutoSize = True
        Me.lblDisplayType.Location = New System.Drawing.Point(15, 60)
        Me.lblDisplayType.Name = "lblDisplayType"
        Me.lblDisplayType.Size = New System.Drawing.Size(62, 13)
        Me.lblDisplayType.TabIndex = 29
        Me.lblDisplayType.Text = "Graph type:"
        'cmbDisplayType
        Me.cmbDisplayType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisplayType.FormattingEnabled = True
        Me.cmbDisplayType.Location = New System.Drawing.Point(134, 57)
        Me.cmbDisplayType.Name = "cmbDisplayType"
        Me.cmbDisplayType.Size = New System.Drawing.Size(120, 21)
        Me.cmbDisplayType.TabIndex = 28
        'WizardPage3
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.Controls.Add(Me.defListView)
        Me.WizardPage3.Controls.Add(Me.cmbFields)
        Me.WizardPage3.Controls.Add(Me.lblField)
        Me.WizardPage3.Controls.Add(Me.btnAdd)
        Me.WizardPage3.FinishEnabled = False
        Me.WizardPage3.HelpText = "Page help text"
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 23
        Me.WizardPage3.TabStop = False
        'defListView
        Me.defListView.AllColumns.Add(Me.cField)
        Me.defListView.AllColumns.Add(Me.cImage)
        Me.defListView.AllColumns.Add(Me.cLabel)
        Me.defListView.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.SingleClick
        Me.defListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cField, Me.cImage, Me.cLabel})
        Me.defListView.ContextMenuStrip = Me.menuList
        Me.defListView.FullRowSelect = True
        Me.defListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.defListView.IsSimpleDragSource = True
        Me.defListView.IsSimpleDropSink = True
        Me.defListView.Location = New System.Drawing.Point(6, 52)
        Me.defListView.MultiSelect = False
        Me.defListView.Name = "defListView"
        Me.defListView.OwnerDraw = True
        Me.defListView.RowHeight = 20
        Me.defListView.ShowGroups = False
        Me.defListView.Size = New System.Drawing.Size(273, 142)
        Me.defListView.TabIndex = 6
        Me.defListView.UseCompatibleStateImageBehavior = False
        Me.defListView.View = System.Windows.Forms.View.Details
        'cField
        Me.cField.AspectName = "pField"
        Me.cField.ImageAspectName = ""
        Me.cField.IsEditable = False
        Me.cField.MaximumWidth = 100
        Me.cField.MinimumWidth = 80
        Me.cField.Text = "Field"
        Me.cField.Width = 90
        'cImage
        Me.cImage.AspectName = ""
        Me.cImage.ImageAspectName = "pImage"
        Me.cImage.IsEditable = False
        Me.cImage.MaximumWidth = 60
        Me.cImage.MinimumWidth = 30
        Me.cImage.Text = "Symbol"
        Me.cImage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'cLabel
        Me.cLabel.AspectName = "pLabel"
        Me.cLabel.MinimumWidth = 60
        Me.cLabel.Text = "Label"
        Me.cLabel.Width = 117
        'menuList
        Me.menuList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmRemove})
        Me.menuList.Name = "menuList"
        Me.menuList.Size = New System.Drawing.Size(125, 26)
        'tsmRemove
        Me.tsmRemove.Name = "tsmRemove"
        Me.tsmRemove.Size = New System.Drawing.Size(124, 22)
        Me.tsmRemove.Text = "Remove"
        'cmbFields
        Me.cmbFields.FormattingEnabled = True
        Me.cmbFields.Location = New System.Drawing.Point(77, 24)
        Me.cmbFields.Name = "cmbFields"
        Me.cmbFields.Size = New System.Drawing.Size(139, 21)
        Me.cmbFields.TabIndex = 5
        'lblField
        Me.lblField.AutoSize = True
        Me.lblField.Location = New System.Drawing.Point(6, 28)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(65, 13)
        Me.lblField.TabIndex = 4
        Me.lblField.Text = "Select Field:"
        'btnAdd
        Me.btnAdd.Location = New System.Drawing.Point(222, 23)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(57, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        'defImageList
        Me.defImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.defImageList.ImageSize = New System.Drawing.Size(30, 20)
        Me.defImageList.TransparentColor = System.Drawing.Color.Transparent
        'frmETS_AddLayer
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.addWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETS_AddLayer"
        Me.Text = "Select layer"
        Me.addWizard.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.WizardPage3.PerformLayout()
        CType(Me.defListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menuList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents addWizard As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbSurface As System.Windows.Forms.ComboBox
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lblRecType As System.Windows.Forms.Label
    Friend WithEvents cmbRecordType As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplayType As System.Windows.Forms.Label
    Friend WithEvents cmbDisplayType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFields As System.Windows.Forms.ComboBox
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents defListView As BrightIdeasSoftware.ObjectListView
    Friend WithEvents cField As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cImage As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cLabel As BrightIdeasSoftware.OLVColumn
    Friend WithEvents defImageList As System.Windows.Forms.ImageList
    Friend WithEvents menuList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstFields As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labGraph As System.Windows.Forms.Label
    Friend WithEvents chkStacked As System.Windows.Forms.CheckBox
    Friend WithEvents labUnits As System.Windows.Forms.Label
    Friend WithEvents txtBuffer As System.Windows.Forms.TextBox
    Friend WithEvents labBuffer As System.Windows.Forms.Label
End Class
