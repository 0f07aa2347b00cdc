<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_OpenProject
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_OpenProject))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.labFile = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.listViewLayers = New BrightIdeasSoftware.ObjectListView()
        Me.cLayer = New BrightIdeasSoftware.OLVColumn()
        Me.cLayerType = New BrightIdeasSoftware.OLVColumn()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.fileOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.labProjType = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        CType(Me.listViewLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(143, 221)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(60, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Continue"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(209, 221)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'labFile
        '
        Me.labFile.AutoSize = True
        Me.labFile.BackColor = System.Drawing.SystemColors.Control
        Me.labFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.labFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labFile.Location = New System.Drawing.Point(12, 18)
        Me.labFile.Name = "labFile"
        Me.labFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labFile.Size = New System.Drawing.Size(55, 13)
        Me.labFile.TabIndex = 16
        Me.labFile.Text = "File name:"
        '
        'txtFileName
        '
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(73, 15)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(167, 20)
        Me.txtFileName.TabIndex = 17
        '
        'listViewLayers
        '
        Me.listViewLayers.AllColumns.Add(Me.cLayer)
        Me.listViewLayers.AllColumns.Add(Me.cLayerType)
        Me.listViewLayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cLayer, Me.cLayerType})
        Me.listViewLayers.FullRowSelect = True
        Me.listViewLayers.Location = New System.Drawing.Point(15, 83)
        Me.listViewLayers.MultiSelect = False
        Me.listViewLayers.Name = "listViewLayers"
        Me.listViewLayers.ShowGroups = False
        Me.listViewLayers.Size = New System.Drawing.Size(256, 132)
        Me.listViewLayers.SmallImageList = Me.imgList
        Me.listViewLayers.TabIndex = 18
        Me.listViewLayers.UseCompatibleStateImageBehavior = False
        Me.listViewLayers.View = System.Windows.Forms.View.Details
        '
        'cLayer
        '
        Me.cLayer.AspectName = "pName"
        Me.cLayer.IsEditable = False
        Me.cLayer.MaximumWidth = 150
        Me.cLayer.MinimumWidth = 50
        Me.cLayer.Text = "Layer"
        Me.cLayer.Width = 150
        '
        'cLayerType
        '
        Me.cLayerType.AspectName = "pType"
        Me.cLayerType.FillsFreeSpace = True
        Me.cLayerType.IsEditable = False
        Me.cLayerType.Width = 100
        '
        'imgList
        '
        Me.imgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'fileOpenDialog
        '
        Me.fileOpenDialog.Filter = "Profile Projects(.etprj)|*.etprj|All files|*.*"
        '
        'labMessage
        '
        Me.labMessage.Location = New System.Drawing.Point(12, 55)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(256, 25)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Select file name of the project file."
        '
        'labProjType
        '
        Me.labProjType.Location = New System.Drawing.Point(12, 39)
        Me.labProjType.Name = "labProjType"
        Me.labProjType.Size = New System.Drawing.Size(256, 16)
        Me.labProjType.TabIndex = 22
        Me.labProjType.Text = "Project type:"
        Me.labProjType.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(246, 15)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 20
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'frmETS_OpenProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(281, 258)
        Me.Controls.Add(Me.labProjType)
        Me.Controls.Add(Me.labMessage)
        Me.Controls.Add(Me.cmdResultShape)
        Me.Controls.Add(Me.listViewLayers)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.labFile)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(360, 290)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(260, 290)
        Me.Name = "frmETS_OpenProject"
        Me.Text = "Open Project"
        CType(Me.listViewLayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents labFile As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents listViewLayers As BrightIdeasSoftware.ObjectListView
    Friend WithEvents cLayer As BrightIdeasSoftware.OLVColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Friend WithEvents fileOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents labProjType As System.Windows.Forms.Label
    Friend WithEvents cLayerType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents imgList As System.Windows.Forms.ImageList
End Class
