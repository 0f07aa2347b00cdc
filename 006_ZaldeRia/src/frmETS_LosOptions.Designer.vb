<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_LosOptions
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labObserver = New System.Windows.Forms.Label
        Me.txtObserverOffset = New System.Windows.Forms.TextBox
        Me.labTarget = New System.Windows.Forms.Label
        Me.txtTargetOffset = New System.Windows.Forms.TextBox
        Me.labVisible = New System.Windows.Forms.Label
        Me.btnColorVisible = New System.Windows.Forms.Button
        Me.labInvisible = New System.Windows.Forms.Label
        Me.btnColorInvisible = New System.Windows.Forms.Button
        Me.labNoData = New System.Windows.Forms.Label
        Me.btnColorNoData = New System.Windows.Forms.Button
        Me.labLineWidth = New System.Windows.Forms.Label
        Me.cmbLineWidth = New System.Windows.Forms.ComboBox
        Me.labLineStyle = New System.Windows.Forms.Label
        Me.cmbLineStyle = New System.Windows.Forms.ComboBox
        Me.chkEarthCurv = New System.Windows.Forms.CheckBox
        Me.chkRefraction = New System.Windows.Forms.CheckBox
        Me.txtRefraction = New System.Windows.Forms.TextBox
        Me.chkRadio = New System.Windows.Forms.CheckBox
        Me.txtRadio = New System.Windows.Forms.TextBox
        Me.btnDefaults = New System.Windows.Forms.Button
        Me.chkBreaklines = New System.Windows.Forms.CheckBox
        Me.labRotation = New System.Windows.Forms.Label
        Me.txtRotationAngle = New System.Windows.Forms.TextBox
        Me.chkDeletePrev = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.colorDialog = New System.Windows.Forms.ColorDialog
        Me.SuspendLayout()
        '
        'labObserver
        '
        Me.labObserver.AutoSize = True
        Me.labObserver.Location = New System.Drawing.Point(12, 15)
        Me.labObserver.Name = "labObserver"
        Me.labObserver.Size = New System.Drawing.Size(110, 13)
        Me.labObserver.TabIndex = 0
        Me.labObserver.Text = "Observer offset:"
        '
        'txtObserverOffset
        '
        Me.txtObserverOffset.Location = New System.Drawing.Point(140, 12)
        Me.txtObserverOffset.Name = "txtObserverOffset"
        Me.txtObserverOffset.Size = New System.Drawing.Size(80, 20)
        Me.txtObserverOffset.TabIndex = 1
        '
        'labTarget
        '
        Me.labTarget.AutoSize = True
        Me.labTarget.Location = New System.Drawing.Point(12, 41)
        Me.labTarget.Name = "labTarget"
        Me.labTarget.Size = New System.Drawing.Size(110, 13)
        Me.labTarget.TabIndex = 2
        Me.labTarget.Text = "Target offset:"
        '
        'txtTargetOffset
        '
        Me.txtTargetOffset.Location = New System.Drawing.Point(140, 38)
        Me.txtTargetOffset.Name = "txtTargetOffset"
        Me.txtTargetOffset.Size = New System.Drawing.Size(80, 20)
        Me.txtTargetOffset.TabIndex = 3
        '
        'labVisible
        '
        Me.labVisible.AutoSize = True
        Me.labVisible.Location = New System.Drawing.Point(12, 67)
        Me.labVisible.Name = "labVisible"
        Me.labVisible.Size = New System.Drawing.Size(110, 13)
        Me.labVisible.TabIndex = 4
        Me.labVisible.Text = "Visible color:"
        '
        'btnColorVisible
        '
        Me.btnColorVisible.Location = New System.Drawing.Point(140, 62)
        Me.btnColorVisible.Name = "btnColorVisible"
        Me.btnColorVisible.Size = New System.Drawing.Size(80, 23)
        Me.btnColorVisible.TabIndex = 5
        '
        'labInvisible
        '
        Me.labInvisible.AutoSize = True
        Me.labInvisible.Location = New System.Drawing.Point(12, 96)
        Me.labInvisible.Name = "labInvisible"
        Me.labInvisible.Size = New System.Drawing.Size(110, 13)
        Me.labInvisible.TabIndex = 6
        Me.labInvisible.Text = "Invisible color:"
        '
        'btnColorInvisible
        '
        Me.btnColorInvisible.Location = New System.Drawing.Point(140, 91)
        Me.btnColorInvisible.Name = "btnColorInvisible"
        Me.btnColorInvisible.Size = New System.Drawing.Size(80, 23)
        Me.btnColorInvisible.TabIndex = 7
        '
        'labNoData
        '
        Me.labNoData.AutoSize = True
        Me.labNoData.Location = New System.Drawing.Point(12, 125)
        Me.labNoData.Name = "labNoData"
        Me.labNoData.Size = New System.Drawing.Size(110, 13)
        Me.labNoData.TabIndex = 8
        Me.labNoData.Text = "No data color:"
        '
        'btnColorNoData
        '
        Me.btnColorNoData.Location = New System.Drawing.Point(140, 120)
        Me.btnColorNoData.Name = "btnColorNoData"
        Me.btnColorNoData.Size = New System.Drawing.Size(80, 23)
        Me.btnColorNoData.TabIndex = 9
        '
        'labLineWidth
        '
        Me.labLineWidth.AutoSize = True
        Me.labLineWidth.Location = New System.Drawing.Point(12, 152)
        Me.labLineWidth.Name = "labLineWidth"
        Me.labLineWidth.Size = New System.Drawing.Size(110, 13)
        Me.labLineWidth.TabIndex = 10
        Me.labLineWidth.Text = "Line width:"
        '
        'cmbLineWidth
        '
        Me.cmbLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineWidth.Location = New System.Drawing.Point(140, 149)
        Me.cmbLineWidth.Name = "cmbLineWidth"
        Me.cmbLineWidth.Size = New System.Drawing.Size(80, 21)
        Me.cmbLineWidth.TabIndex = 11
        '
        'labLineStyle
        '
        Me.labLineStyle.AutoSize = True
        Me.labLineStyle.Location = New System.Drawing.Point(12, 179)
        Me.labLineStyle.Name = "labLineStyle"
        Me.labLineStyle.Size = New System.Drawing.Size(110, 13)
        Me.labLineStyle.TabIndex = 12
        Me.labLineStyle.Text = "Line style:"
        '
        'cmbLineStyle
        '
        Me.cmbLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineStyle.Location = New System.Drawing.Point(140, 176)
        Me.cmbLineStyle.Name = "cmbLineStyle"
        Me.cmbLineStyle.Size = New System.Drawing.Size(80, 21)
        Me.cmbLineStyle.TabIndex = 13
        '
        'chkEarthCurv
        '
        Me.chkEarthCurv.AutoSize = True
        Me.chkEarthCurv.Location = New System.Drawing.Point(12, 203)
        Me.chkEarthCurv.Name = "chkEarthCurv"
        Me.chkEarthCurv.Size = New System.Drawing.Size(208, 17)
        Me.chkEarthCurv.TabIndex = 14
        Me.chkEarthCurv.Text = "Earth curvature"
        '
        'chkRefraction
        '
        Me.chkRefraction.AutoSize = True
        Me.chkRefraction.Location = New System.Drawing.Point(12, 226)
        Me.chkRefraction.Name = "chkRefraction"
        Me.chkRefraction.Size = New System.Drawing.Size(120, 17)
        Me.chkRefraction.TabIndex = 15
        Me.chkRefraction.Text = "Refraction"
        '
        'txtRefraction
        '
        Me.txtRefraction.Location = New System.Drawing.Point(140, 224)
        Me.txtRefraction.Name = "txtRefraction"
        Me.txtRefraction.Size = New System.Drawing.Size(80, 20)
        Me.txtRefraction.TabIndex = 16
        '
        'chkRadio
        '
        Me.chkRadio.AutoSize = True
        Me.chkRadio.Location = New System.Drawing.Point(12, 252)
        Me.chkRadio.Name = "chkRadio"
        Me.chkRadio.Size = New System.Drawing.Size(120, 17)
        Me.chkRadio.TabIndex = 17
        Me.chkRadio.Text = "Earth radius factor"
        '
        'txtRadio
        '
        Me.txtRadio.Location = New System.Drawing.Point(140, 250)
        Me.txtRadio.Name = "txtRadio"
        Me.txtRadio.Size = New System.Drawing.Size(80, 20)
        Me.txtRadio.TabIndex = 18
        '
        'btnDefaults
        '
        Me.btnDefaults.Location = New System.Drawing.Point(140, 276)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(80, 23)
        Me.btnDefaults.TabIndex = 19
        Me.btnDefaults.Text = "Defaults"
        '
        'chkBreaklines
        '
        Me.chkBreaklines.AutoSize = True
        Me.chkBreaklines.Location = New System.Drawing.Point(12, 305)
        Me.chkBreaklines.Name = "chkBreaklines"
        Me.chkBreaklines.Size = New System.Drawing.Size(208, 17)
        Me.chkBreaklines.TabIndex = 20
        Me.chkBreaklines.Text = "Draw break lines"
        '
        'labRotation
        '
        Me.labRotation.AutoSize = True
        Me.labRotation.Location = New System.Drawing.Point(12, 331)
        Me.labRotation.Name = "labRotation"
        Me.labRotation.Size = New System.Drawing.Size(110, 13)
        Me.labRotation.TabIndex = 21
        Me.labRotation.Text = "Rotation angle:"
        '
        'txtRotationAngle
        '
        Me.txtRotationAngle.Location = New System.Drawing.Point(140, 328)
        Me.txtRotationAngle.Name = "txtRotationAngle"
        Me.txtRotationAngle.Size = New System.Drawing.Size(80, 20)
        Me.txtRotationAngle.TabIndex = 22
        '
        'chkDeletePrev
        '
        Me.chkDeletePrev.AutoSize = True
        Me.chkDeletePrev.Location = New System.Drawing.Point(12, 354)
        Me.chkDeletePrev.Name = "chkDeletePrev"
        Me.chkDeletePrev.Size = New System.Drawing.Size(208, 17)
        Me.chkDeletePrev.TabIndex = 23
        Me.chkDeletePrev.Text = "Delete previous line of sight"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(64, 380)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 24
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(145, 380)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "Cancel"
        '
        'frmETS_LosOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(232, 415)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkDeletePrev)
        Me.Controls.Add(Me.txtRotationAngle)
        Me.Controls.Add(Me.labRotation)
        Me.Controls.Add(Me.chkBreaklines)
        Me.Controls.Add(Me.btnDefaults)
        Me.Controls.Add(Me.txtRadio)
        Me.Controls.Add(Me.chkRadio)
        Me.Controls.Add(Me.txtRefraction)
        Me.Controls.Add(Me.chkRefraction)
        Me.Controls.Add(Me.chkEarthCurv)
        Me.Controls.Add(Me.cmbLineStyle)
        Me.Controls.Add(Me.labLineStyle)
        Me.Controls.Add(Me.cmbLineWidth)
        Me.Controls.Add(Me.labLineWidth)
        Me.Controls.Add(Me.btnColorNoData)
        Me.Controls.Add(Me.labNoData)
        Me.Controls.Add(Me.btnColorInvisible)
        Me.Controls.Add(Me.labInvisible)
        Me.Controls.Add(Me.btnColorVisible)
        Me.Controls.Add(Me.labVisible)
        Me.Controls.Add(Me.txtTargetOffset)
        Me.Controls.Add(Me.labTarget)
        Me.Controls.Add(Me.txtObserverOffset)
        Me.Controls.Add(Me.labObserver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_LosOptions"
        Me.ShowInTaskbar = False
        Me.Text = "Line of Sight Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labObserver As System.Windows.Forms.Label
    Friend WithEvents txtObserverOffset As System.Windows.Forms.TextBox
    Friend WithEvents labTarget As System.Windows.Forms.Label
    Friend WithEvents txtTargetOffset As System.Windows.Forms.TextBox
    Friend WithEvents labVisible As System.Windows.Forms.Label
    Friend WithEvents btnColorVisible As System.Windows.Forms.Button
    Friend WithEvents labInvisible As System.Windows.Forms.Label
    Friend WithEvents btnColorInvisible As System.Windows.Forms.Button
    Friend WithEvents labNoData As System.Windows.Forms.Label
    Friend WithEvents btnColorNoData As System.Windows.Forms.Button
    Friend WithEvents labLineWidth As System.Windows.Forms.Label
    Friend WithEvents cmbLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents labLineStyle As System.Windows.Forms.Label
    Friend WithEvents cmbLineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkEarthCurv As System.Windows.Forms.CheckBox
    Friend WithEvents chkRefraction As System.Windows.Forms.CheckBox
    Friend WithEvents txtRefraction As System.Windows.Forms.TextBox
    Friend WithEvents chkRadio As System.Windows.Forms.CheckBox
    Friend WithEvents txtRadio As System.Windows.Forms.TextBox
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents chkBreaklines As System.Windows.Forms.CheckBox
    Friend WithEvents labRotation As System.Windows.Forms.Label
    Friend WithEvents txtRotationAngle As System.Windows.Forms.TextBox
    Friend WithEvents chkDeletePrev As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents colorDialog As System.Windows.Forms.ColorDialog
End Class
