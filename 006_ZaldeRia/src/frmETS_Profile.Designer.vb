Partial Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_Profile))
        Me.mainMenu = New System.Windows.Forms.MenuStrip()
        Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmLegend = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmSaveProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveProjectAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOpenProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmAddSurface = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAddLayer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmSaveInCurrentLayer = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveInNewLayer = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmExportProfileAsTextFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveAsImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmProfileSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmLosSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSampleDistance = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmData = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmViewProfileData = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmVeiwProfileStatistics = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAddLabelAtStation = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDeleteAllLabels = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCrossSections = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDrawProfileOnView = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDrawProfileOnLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.ofdProject = New System.Windows.Forms.OpenFileDialog()
        Me.sfdProject = New System.Windows.Forms.SaveFileDialog()
        Me.profileMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miProfileProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.miShowDataPoints = New System.Windows.Forms.ToolStripMenuItem()
        Me.miActivateProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.miCreateProfileLabels = New System.Windows.Forms.ToolStripMenuItem()
        Me.miRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mainToolbar = New System.Windows.Forms.ToolStrip()
        Me.tZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.tZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.tPan = New System.Windows.Forms.ToolStripButton()
        Me.tZoomAll = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tZoomInFixed = New System.Windows.Forms.ToolStripButton()
        Me.tZoomOutFixed = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tIdentify = New System.Windows.Forms.ToolStripButton()
        Me.tMeasure = New System.Windows.Forms.ToolStripButton()
        Me.tsMeasureText = New System.Windows.Forms.ToolStripTextBox()
        Me.tLabel = New System.Windows.Forms.ToolStripButton()
        Me.tDeleteLabel = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslZScale = New System.Windows.Forms.ToolStripLabel()
        Me.visToolbar = New System.Windows.Forms.ToolStrip()
        Me.visRotBack360 = New System.Windows.Forms.ToolStripButton()
        Me.visRotateBack = New System.Windows.Forms.ToolStripButton()
        Me.visRotStop = New System.Windows.Forms.ToolStripButton()
        Me.visRotateClock = New System.Windows.Forms.ToolStripButton()
        Me.visRotClock360 = New System.Windows.Forms.ToolStripButton()
        Me.visExtent = New System.Windows.Forms.ToolStripButton()
        Me.aniToolbar = New System.Windows.Forms.ToolStrip()
        Me.aniPlayBack = New System.Windows.Forms.ToolStripButton()
        Me.aniStepBack = New System.Windows.Forms.ToolStripButton()
        Me.aniPause = New System.Windows.Forms.ToolStripButton()
        Me.aniStepFore = New System.Windows.Forms.ToolStripButton()
        Me.aniPlayFore = New System.Windows.Forms.ToolStripButton()
        Me.aniStop = New System.Windows.Forms.ToolStripButton()
        Me.aniExtent = New System.Windows.Forms.ToolStripButton()
        Me.dialogSaveAsImage = New System.Windows.Forms.SaveFileDialog()
        Me.tlvTOC = New BrightIdeasSoftware.TreeListView()
        Me.TOC = New BrightIdeasSoftware.OLVColumn()
        Me.tsmExportStatistics = New System.Windows.Forms.ToolStripMenuItem()
        Me.mainMenu.SuspendLayout()
        Me.profileMenu.SuspendLayout()
        Me.mainToolbar.SuspendLayout()
        Me.visToolbar.SuspendLayout()
        Me.aniToolbar.SuspendLayout()
        CType(Me.tlvTOC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mainMenu
        '
        Me.mainMenu.Dock = System.Windows.Forms.DockStyle.None
        Me.mainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmSettings, Me.tsmData, Me.tsmProfile})
        Me.mainMenu.Location = New System.Drawing.Point(200, 0)
        Me.mainMenu.Name = "mainMenu"
        Me.mainMenu.Size = New System.Drawing.Size(284, 24)
        Me.mainMenu.TabIndex = 1
        Me.mainMenu.Text = "Main Menu"
        '
        'tsmFile
        '
        Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmLegend, Me.ToolStripSeparator3, Me.tsmSaveProject, Me.tsmSaveProjectAs, Me.tsmOpenProject, Me.ToolStripSeparator4, Me.tsmAddSurface, Me.tsmAddLayer, Me.ToolStripSeparator5, Me.tsmSaveInCurrentLayer, Me.tsmSaveInNewLayer, Me.tsmExportProfileAsTextFile, Me.tsmExportStatistics, Me.tsmSaveAsImage})
        Me.tsmFile.Name = "tsmFile"
        Me.tsmFile.Size = New System.Drawing.Size(35, 20)
        Me.tsmFile.Text = "File"
        '
        'tsmLegend
        '
        Me.tsmLegend.Name = "tsmLegend"
        Me.tsmLegend.Size = New System.Drawing.Size(259, 22)
        Me.tsmLegend.Text = "Hide Table of contents"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(256, 6)
        '
        'tsmSaveProject
        '
        Me.tsmSaveProject.Name = "tsmSaveProject"
        Me.tsmSaveProject.Size = New System.Drawing.Size(259, 22)
        Me.tsmSaveProject.Text = "Save Project"
        '
        'tsmSaveProjectAs
        '
        Me.tsmSaveProjectAs.Name = "tsmSaveProjectAs"
        Me.tsmSaveProjectAs.Size = New System.Drawing.Size(259, 22)
        Me.tsmSaveProjectAs.Text = "Save Project As"
        '
        'tsmOpenProject
        '
        Me.tsmOpenProject.Name = "tsmOpenProject"
        Me.tsmOpenProject.Size = New System.Drawing.Size(259, 22)
        Me.tsmOpenProject.Text = "Open Project"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(256, 6)
        '
        'tsmAddSurface
        '
        Me.tsmAddSurface.Name = "tsmAddSurface"
        Me.tsmAddSurface.Size = New System.Drawing.Size(259, 22)
        Me.tsmAddSurface.Text = "Add Surface"
        '
        'tsmAddLayer
        '
        Me.tsmAddLayer.Name = "tsmAddLayer"
        Me.tsmAddLayer.Size = New System.Drawing.Size(259, 22)
        Me.tsmAddLayer.Text = "Add Layer"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(256, 6)
        '
        'tsmSaveInCurrentLayer
        '
        Me.tsmSaveInCurrentLayer.Name = "tsmSaveInCurrentLayer"
        Me.tsmSaveInCurrentLayer.Size = New System.Drawing.Size(259, 22)
        Me.tsmSaveInCurrentLayer.Text = "Save profile in currently edited layer"
        '
        'tsmSaveInNewLayer
        '
        Me.tsmSaveInNewLayer.Name = "tsmSaveInNewLayer"
        Me.tsmSaveInNewLayer.Size = New System.Drawing.Size(259, 22)
        Me.tsmSaveInNewLayer.Text = "Save profile in a new feature class"
        '
        'tsmExportProfileAsTextFile
        '
        Me.tsmExportProfileAsTextFile.Name = "tsmExportProfileAsTextFile"
        Me.tsmExportProfileAsTextFile.Size = New System.Drawing.Size(259, 22)
        Me.tsmExportProfileAsTextFile.Text = "Export profile as text file"
        '
        'tsmSaveAsImage
        '
        Me.tsmSaveAsImage.Name = "tsmSaveAsImage"
        Me.tsmSaveAsImage.Size = New System.Drawing.Size(259, 22)
        Me.tsmSaveAsImage.Text = "Save as image"
        '
        'tsmSettings
        '
        Me.tsmSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmProfileSettings, Me.tsmLosSettings, Me.tsmSampleDistance})
        Me.tsmSettings.Name = "tsmSettings"
        Me.tsmSettings.Size = New System.Drawing.Size(58, 20)
        Me.tsmSettings.Text = "Settings"
        '
        'tsmProfileSettings
        '
        Me.tsmProfileSettings.Name = "tsmProfileSettings"
        Me.tsmProfileSettings.Size = New System.Drawing.Size(184, 22)
        Me.tsmProfileSettings.Text = "Profile settings"
        '
        'tsmLosSettings
        '
        Me.tsmLosSettings.Name = "tsmLosSettings"
        Me.tsmLosSettings.Size = New System.Drawing.Size(184, 22)
        Me.tsmLosSettings.Text = "Line of sight settings"
        '
        'tsmSampleDistance
        '
        Me.tsmSampleDistance.Name = "tsmSampleDistance"
        Me.tsmSampleDistance.Size = New System.Drawing.Size(184, 22)
        Me.tsmSampleDistance.Text = "Sample Distance"
        '
        'tsmData
        '
        Me.tsmData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmViewProfileData, Me.tsmVeiwProfileStatistics})
        Me.tsmData.Name = "tsmData"
        Me.tsmData.Size = New System.Drawing.Size(42, 20)
        Me.tsmData.Text = "Data"
        '
        'tsmViewProfileData
        '
        Me.tsmViewProfileData.Name = "tsmViewProfileData"
        Me.tsmViewProfileData.Size = New System.Drawing.Size(186, 22)
        Me.tsmViewProfileData.Text = "View Profile Data"
        '
        'tsmVeiwProfileStatistics
        '
        Me.tsmVeiwProfileStatistics.Name = "tsmVeiwProfileStatistics"
        Me.tsmVeiwProfileStatistics.Size = New System.Drawing.Size(186, 22)
        Me.tsmVeiwProfileStatistics.Text = "Veiw Profile Statistics"
        '
        'tsmProfile
        '
        Me.tsmProfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAddLabelAtStation, Me.tsmDeleteAllLabels, Me.tsmCrossSections, Me.tsmDrawProfileOnView, Me.tsmDrawProfileOnLayout})
        Me.tsmProfile.Name = "tsmProfile"
        Me.tsmProfile.Size = New System.Drawing.Size(49, 20)
        Me.tsmProfile.Text = "Profile"
        '
        'tsmAddLabelAtStation
        '
        Me.tsmAddLabelAtStation.Name = "tsmAddLabelAtStation"
        Me.tsmAddLabelAtStation.Size = New System.Drawing.Size(250, 22)
        Me.tsmAddLabelAtStation.Text = "Add Label at Station"
        '
        'tsmDeleteAllLabels
        '
        Me.tsmDeleteAllLabels.Name = "tsmDeleteAllLabels"
        Me.tsmDeleteAllLabels.Size = New System.Drawing.Size(250, 22)
        Me.tsmDeleteAllLabels.Text = "Delete All Labels"
        '
        'tsmCrossSections
        '
        Me.tsmCrossSections.Name = "tsmCrossSections"
        Me.tsmCrossSections.Size = New System.Drawing.Size(250, 22)
        Me.tsmCrossSections.Text = "Profile Cross-sections Along Route"
        '
        'tsmDrawProfileOnView
        '
        Me.tsmDrawProfileOnView.Name = "tsmDrawProfileOnView"
        Me.tsmDrawProfileOnView.Size = New System.Drawing.Size(250, 22)
        Me.tsmDrawProfileOnView.Text = "Draw Profile on View"
        '
        'tsmDrawProfileOnLayout
        '
        Me.tsmDrawProfileOnLayout.Name = "tsmDrawProfileOnLayout"
        Me.tsmDrawProfileOnLayout.Size = New System.Drawing.Size(250, 22)
        Me.tsmDrawProfileOnLayout.Text = "Draw Profile on Layout"
        '
        'ofdProject
        '
        Me.ofdProject.Filter = "Profile Projects(*.etprj)|*.etprj|All files(*.*)|*.*"
        '
        'sfdProject
        '
        Me.sfdProject.Filter = "Profile Projects(*.etprj)|*.etprj|All files(*.*)|*.*"
        '
        'profileMenu
        '
        Me.profileMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miProfileProperties, Me.miShowDataPoints, Me.miActivateProfile, Me.miCreateProfileLabels, Me.miRemove})
        Me.profileMenu.Name = "profileMenu"
        Me.profileMenu.Size = New System.Drawing.Size(185, 114)
        '
        'miProfileProperties
        '
        Me.miProfileProperties.Name = "miProfileProperties"
        Me.miProfileProperties.Size = New System.Drawing.Size(184, 22)
        Me.miProfileProperties.Text = "Properties"
        '
        'miShowDataPoints
        '
        Me.miShowDataPoints.CheckOnClick = True
        Me.miShowDataPoints.Name = "miShowDataPoints"
        Me.miShowDataPoints.Size = New System.Drawing.Size(184, 22)
        Me.miShowDataPoints.Text = "Show Data Points"
        '
        'miActivateProfile
        '
        Me.miActivateProfile.Name = "miActivateProfile"
        Me.miActivateProfile.Size = New System.Drawing.Size(184, 22)
        Me.miActivateProfile.Text = "Set Identify"
        '
        'miCreateProfileLabels
        '
        Me.miCreateProfileLabels.Checked = True
        Me.miCreateProfileLabels.CheckOnClick = True
        Me.miCreateProfileLabels.CheckState = System.Windows.Forms.CheckState.Checked
        Me.miCreateProfileLabels.Name = "miCreateProfileLabels"
        Me.miCreateProfileLabels.Size = New System.Drawing.Size(184, 22)
        Me.miCreateProfileLabels.Text = "Create Profile Labels"
        '
        'miRemove
        '
        Me.miRemove.Name = "miRemove"
        Me.miRemove.Size = New System.Drawing.Size(184, 22)
        Me.miRemove.Text = "Remove"
        '
        'mainToolbar
        '
        Me.mainToolbar.Dock = System.Windows.Forms.DockStyle.None
        Me.mainToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tZoomIn, Me.tZoomOut, Me.tPan, Me.tZoomAll, Me.tsSeparator1, Me.tZoomInFixed, Me.tZoomOutFixed, Me.tsSeparator2, Me.tIdentify, Me.tMeasure, Me.tsMeasureText, Me.tLabel, Me.tDeleteLabel, Me.tsSeparator3, Me.tslZScale})
        Me.mainToolbar.Location = New System.Drawing.Point(392, 0)
        Me.mainToolbar.Name = "mainToolbar"
        Me.mainToolbar.Size = New System.Drawing.Size(350, 25)
        Me.mainToolbar.TabIndex = 18
        Me.mainToolbar.Text = "Main Toolbar"
        '
        'tZoomIn
        '
        Me.tZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tZoomIn.Image = My.Resources.Resources.ZoomInTool_B_16
        Me.tZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tZoomIn.Name = "tZoomIn"
        Me.tZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.tZoomIn.Text = "Zoom In"
        '
        'tZoomOut
        '
        Me.tZoomOut.CheckOnClick = True
        Me.tZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tZoomOut.Image = My.Resources.Resources.ZoomOutTool_B_16
        Me.tZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tZoomOut.Name = "tZoomOut"
        Me.tZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.tZoomOut.Text = "Zoom Out"
        '
        'tPan
        '
        Me.tPan.CheckOnClick = True
        Me.tPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tPan.Image = My.Resources.Resources.PanTool16
        Me.tPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tPan.Name = "tPan"
        Me.tPan.Size = New System.Drawing.Size(23, 22)
        Me.tPan.Text = "Pan"
        '
        'tZoomAll
        '
        Me.tZoomAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tZoomAll.Image = My.Resources.Resources.ZoomFullExtent16
        Me.tZoomAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tZoomAll.Name = "tZoomAll"
        Me.tZoomAll.Size = New System.Drawing.Size(23, 22)
        Me.tZoomAll.Text = "Zoom All"
        '
        'tsSeparator1
        '
        Me.tsSeparator1.Name = "tsSeparator1"
        Me.tsSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tZoomInFixed
        '
        Me.tZoomInFixed.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tZoomInFixed.Image = My.Resources.Resources.ZoomFixedZoomIn_B_16
        Me.tZoomInFixed.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tZoomInFixed.Name = "tZoomInFixed"
        Me.tZoomInFixed.Size = New System.Drawing.Size(23, 22)
        Me.tZoomInFixed.Text = "Fixed Zoom In"
        Me.tZoomInFixed.ToolTipText = "Fixed Zoom In"
        '
        'tZoomOutFixed
        '
        Me.tZoomOutFixed.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tZoomOutFixed.Image = My.Resources.Resources.ZoomFixedZoomOut_B_16
        Me.tZoomOutFixed.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tZoomOutFixed.Name = "tZoomOutFixed"
        Me.tZoomOutFixed.Size = New System.Drawing.Size(23, 22)
        Me.tZoomOutFixed.Text = "Fixed Zoom Out"
        '
        'tsSeparator2
        '
        Me.tsSeparator2.Name = "tsSeparator2"
        Me.tsSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tIdentify
        '
        Me.tIdentify.CheckOnClick = True
        Me.tIdentify.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tIdentify.Image = My.Resources.Resources.IdentifyTool16
        Me.tIdentify.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tIdentify.Name = "tIdentify"
        Me.tIdentify.Size = New System.Drawing.Size(23, 22)
        Me.tIdentify.Text = "Identify"
        '
        'tMeasure
        '
        Me.tMeasure.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tMeasure.Image = My.Resources.Resources.MeasureTool16
        Me.tMeasure.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tMeasure.Name = "tMeasure"
        Me.tMeasure.Size = New System.Drawing.Size(23, 22)
        Me.tMeasure.Text = "Measure"
        '
        'tsMeasureText
        '
        Me.tsMeasureText.Name = "tsMeasureText"
        Me.tsMeasureText.Size = New System.Drawing.Size(60, 25)
        Me.tsMeasureText.TextBox.MinimumSize = New System.Drawing.Size(60, 0)
        Me.tsMeasureText.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tsMeasureText.Visible = False
        '
        'tLabel
        '
        Me.tLabel.CheckOnClick = True
        Me.tLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tLabel.Image = My.Resources.Resources.LabelPoint
        Me.tLabel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tLabel.Name = "tLabel"
        Me.tLabel.Size = New System.Drawing.Size(23, 22)
        Me.tLabel.Text = "Label"
        '
        'tDeleteLabel
        '
        Me.tDeleteLabel.CheckOnClick = True
        Me.tDeleteLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tDeleteLabel.Image = My.Resources.Resources.RemoveLabel
        Me.tDeleteLabel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tDeleteLabel.Name = "tDeleteLabel"
        Me.tDeleteLabel.Size = New System.Drawing.Size(23, 22)
        Me.tDeleteLabel.Text = "Delete Label"
        '
        'tsSeparator3
        '
        Me.tsSeparator3.Name = "tsSeparator3"
        Me.tsSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tslZScale
        '
        Me.tslZScale.AutoSize = False
        Me.tslZScale.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tslZScale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslZScale.Name = "tslZScale"
        Me.tslZScale.Size = New System.Drawing.Size(90, 22)
        Me.tslZScale.Text = "Z Scale:"
        '
        'visToolbar
        '
        Me.visToolbar.Dock = System.Windows.Forms.DockStyle.None
        Me.visToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.visRotBack360, Me.visRotateBack, Me.visRotStop, Me.visRotateClock, Me.visRotClock360, Me.visExtent})
        Me.visToolbar.Location = New System.Drawing.Point(742, 0)
        Me.visToolbar.Name = "visToolbar"
        Me.visToolbar.Size = New System.Drawing.Size(150, 25)
        Me.visToolbar.TabIndex = 19
        Me.visToolbar.Text = "ToolStrip1"
        '
        'visRotBack360
        '
        Me.visRotBack360.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.visRotBack360.Image = My.Resources.Resources.RotB360
        Me.visRotBack360.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.visRotBack360.Name = "visRotBack360"
        Me.visRotBack360.Size = New System.Drawing.Size(23, 22)
        Me.visRotBack360.Text = "Rotate Counterclockwise 360 degrees"
        '
        'visRotateBack
        '
        Me.visRotateBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.visRotateBack.Image = CType(resources.GetObject("visRotateBack.Image"), System.Drawing.Image)
        Me.visRotateBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.visRotateBack.Name = "visRotateBack"
        Me.visRotateBack.Size = New System.Drawing.Size(23, 22)
        Me.visRotateBack.Text = "Rotate Counterclockwise"
        '
        'visRotStop
        '
        Me.visRotStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.visRotStop.Image = My.Resources.Resources.imgPause
        Me.visRotStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.visRotStop.Name = "visRotStop"
        Me.visRotStop.Size = New System.Drawing.Size(23, 22)
        Me.visRotStop.Text = "Pause"
        '
        'visRotateClock
        '
        Me.visRotateClock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.visRotateClock.Image = CType(resources.GetObject("visRotateClock.Image"), System.Drawing.Image)
        Me.visRotateClock.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.visRotateClock.Name = "visRotateClock"
        Me.visRotateClock.Size = New System.Drawing.Size(23, 22)
        Me.visRotateClock.Text = "Rotate Clockwise"
        '
        'visRotClock360
        '
        Me.visRotClock360.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.visRotClock360.Image = My.Resources.Resources.RotF360
        Me.visRotClock360.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.visRotClock360.Name = "visRotClock360"
        Me.visRotClock360.Size = New System.Drawing.Size(23, 22)
        Me.visRotClock360.Text = "Rotate Clockwise 360 degrees"
        '
        'visExtent
        '
        Me.visExtent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.visExtent.Image = My.Resources.Resources.RecalcExtent
        Me.visExtent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.visExtent.Name = "visExtent"
        Me.visExtent.Size = New System.Drawing.Size(23, 22)
        Me.visExtent.Text = "Recalculate Extent"
        '
        'aniToolbar
        '
        Me.aniToolbar.Dock = System.Windows.Forms.DockStyle.None
        Me.aniToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.aniPlayBack, Me.aniStepBack, Me.aniPause, Me.aniStepFore, Me.aniPlayFore, Me.aniStop, Me.aniExtent})
        Me.aniToolbar.Location = New System.Drawing.Point(770, 0)
        Me.aniToolbar.Name = "aniToolbar"
        Me.aniToolbar.Size = New System.Drawing.Size(173, 25)
        Me.aniToolbar.TabIndex = 22
        Me.aniToolbar.Text = "ToolStrip1"
        '
        'aniPlayBack
        '
        Me.aniPlayBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.aniPlayBack.Image = My.Resources.Resources.imgMoveFirst
        Me.aniPlayBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.aniPlayBack.Name = "aniPlayBack"
        Me.aniPlayBack.Size = New System.Drawing.Size(23, 22)
        Me.aniPlayBack.Text = "Animate back"
        '
        'aniStepBack
        '
        Me.aniStepBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.aniStepBack.Image = My.Resources.Resources.imgMovePrevious
        Me.aniStepBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.aniStepBack.Name = "aniStepBack"
        Me.aniStepBack.Size = New System.Drawing.Size(23, 22)
        Me.aniStepBack.Text = "Step back"
        '
        'aniPause
        '
        Me.aniPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.aniPause.Image = My.Resources.Resources.imgPause
        Me.aniPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.aniPause.Name = "aniPause"
        Me.aniPause.Size = New System.Drawing.Size(23, 22)
        Me.aniPause.Text = "Pause"
        '
        'aniStepFore
        '
        Me.aniStepFore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.aniStepFore.Image = My.Resources.Resources.imgMoveNext
        Me.aniStepFore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.aniStepFore.Name = "aniStepFore"
        Me.aniStepFore.Size = New System.Drawing.Size(23, 22)
        Me.aniStepFore.Text = "Step forward"
        '
        'aniPlayFore
        '
        Me.aniPlayFore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.aniPlayFore.Image = My.Resources.Resources.imgMoveLast
        Me.aniPlayFore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.aniPlayFore.Name = "aniPlayFore"
        Me.aniPlayFore.Size = New System.Drawing.Size(23, 22)
        Me.aniPlayFore.Text = "Animate forward"
        '
        'aniStop
        '
        Me.aniStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.aniStop.Image = My.Resources.Resources.imgStop
        Me.aniStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.aniStop.Name = "aniStop"
        Me.aniStop.Size = New System.Drawing.Size(23, 22)
        Me.aniStop.Text = "Close"
        '
        'aniExtent
        '
        Me.aniExtent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.aniExtent.Image = My.Resources.Resources.RecalcExtent
        Me.aniExtent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.aniExtent.Name = "aniExtent"
        Me.aniExtent.Size = New System.Drawing.Size(23, 22)
        Me.aniExtent.Text = "Recalculate Extent"
        '
        'dialogSaveAsImage
        '
        Me.dialogSaveAsImage.Title = "Save As Image"
        '
        'tlvTOC
        '
        Me.tlvTOC.AllColumns.Add(Me.TOC)
        Me.tlvTOC.CheckBoxes = True
        Me.tlvTOC.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TOC})
        Me.tlvTOC.Dock = System.Windows.Forms.DockStyle.Left
        Me.tlvTOC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlvTOC.FullRowSelect = True
        Me.tlvTOC.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.tlvTOC.Location = New System.Drawing.Point(0, 0)
        Me.tlvTOC.MultiSelect = False
        Me.tlvTOC.Name = "tlvTOC"
        Me.tlvTOC.OwnerDraw = True
        Me.tlvTOC.RowHeight = 25
        Me.tlvTOC.SelectColumnsOnRightClick = False
        Me.tlvTOC.ShowGroups = False
        Me.tlvTOC.ShowImagesOnSubItems = True
        Me.tlvTOC.ShowItemToolTips = True
        Me.tlvTOC.ShowSortIndicators = False
        Me.tlvTOC.Size = New System.Drawing.Size(200, 517)
        Me.tlvTOC.TabIndex = 20
        Me.tlvTOC.TriStateCheckBoxes = True
        Me.tlvTOC.UseCompatibleStateImageBehavior = False
        Me.tlvTOC.UseTranslucentSelection = True
        Me.tlvTOC.View = System.Windows.Forms.View.Details
        Me.tlvTOC.VirtualMode = True
        '
        'TOC
        '
        Me.TOC.AspectName = "pName"
        Me.TOC.FillsFreeSpace = True
        Me.TOC.IsEditable = False
        Me.TOC.MaximumWidth = 196
        Me.TOC.MinimumWidth = 196
        Me.TOC.Text = "Table of contents"
        Me.TOC.Width = 196
        '
        'tsmExportStatistics
        '
        Me.tsmExportStatistics.Name = "tsmExportStatistics"
        Me.tsmExportStatistics.Size = New System.Drawing.Size(259, 22)
        Me.tsmExportStatistics.Text = "Export profile statistics"
        '
        'frmETS_Profile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ClientSize = New System.Drawing.Size(1050, 517)
        Me.Controls.Add(Me.tlvTOC)
        Me.Controls.Add(Me.mainMenu)
        Me.Controls.Add(Me.mainToolbar)
        Me.Controls.Add(Me.visToolbar)
        Me.Controls.Add(Me.aniToolbar)
        Me.Name = "frmETS_Profile"
        Me.Text = "ETS Profile"
        Me.mainMenu.ResumeLayout(False)
        Me.mainMenu.PerformLayout()
        Me.profileMenu.ResumeLayout(False)
        Me.mainToolbar.ResumeLayout(False)
        Me.mainToolbar.PerformLayout()
        Me.visToolbar.ResumeLayout(False)
        Me.visToolbar.PerformLayout()
        Me.aniToolbar.ResumeLayout(False)
        Me.aniToolbar.PerformLayout()
        CType(Me.tlvTOC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
