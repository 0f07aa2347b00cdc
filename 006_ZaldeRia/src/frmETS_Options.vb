''' <summary>
''' Lets the user edit the profile chart's look and scaling. initChartProperties fills the choice
''' lists through populateValues, then loads every control from My.Settings; for auto z scale, auto
''' chart base and the elevation labels it reads the main form's cControl instead. While the dialog
''' is open, the picker buttons hold the pending colour or font in their own BackColor, ForeColor
''' and Font, and the two fill-type combos show or hide the colour, hatch and gradient inputs. Apply
''' copies every control back into My.Settings through updateSettings, then calls the main form's
''' updateChartSettings with a flag saying whether the sampling inputs changed. Close only cancels,
''' so values already applied stay in effect.
''' </summary>
Public Class frmETS_Options

    ''' <summary>
    ''' Owning profile form. It is read for cControl's current scale, base and elevation values, and
    ''' updateSettings calls back into it to redraw.
    ''' </summary>
    Private _mainForm As frmETS_Profile
    ''' <summary>
    ''' Only stores the reference. The parameter is never reassigned, so ByRef has no effect on the
    ''' caller's variable.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)

        ' This call is required by the designer.
        InitializeComponent()

        _mainForm = mainForm

    End Sub
#Region "Property Routines"
    ''' <summary>
    ''' Must run before the form is shown so the controls reflect the stored settings. The combo
    ''' lists are filled first because setting a ComboBox's Text to a matching item selects that
    ''' item. For cmbFillType and cmbChartFillType this raises SelectedIndexChanged, which decides
    ''' which fill inputs are visible. populateValues appends items without clearing, so a second
    ''' call on the same instance lists each choice twice.
    ''' </summary>
    Public Sub initChartProperties()
        Try

            Call populateValues()

            'title
            Me.chkTitle.Checked = My.Settings.TitleVisible
            Me.txtTitle.Text = My.Settings.TitleText
            Me.chkTitleBack.Checked = My.Settings.TitleBackDisplay
            Me.btnTitleBack.BackColor = My.Settings.TitleBackColor
            Me.btnTitleLine.BackColor = My.Settings.TitleBackLineColor
            ' The font button's back colour mirrors the title background, so its preview shows
            ' title text as it would look on that background. btnTitleBack_Click keeps the two
            ' buttons in step.
            Me.btnTitleFont.BackColor = My.Settings.TitleBackColor
            Me.btnTitleFont.ForeColor = My.Settings.TitleColor
            Me.btnTitleFont.Font = My.Settings.TitleFont

            'background
            Me.cmbFillType.Text = My.Settings.ControlFillType
            Me.btnFillColor.BackColor = My.Settings.ControlFillColor
            Me.btnFillColor2.BackColor = My.Settings.ControlFillColor2
            Me.cmbHatch.Text = My.Settings.ControlFillHatchStyle
            Me.cmbGradient.Text = My.Settings.ControlFillGradientStyle

            'Chart lines
            Me.cmbChartLineStyle.Text = My.Settings.ChartLineStyle
            Me.btnChartLineColor.BackColor = My.Settings.ChartLineColor
            ' Integer settings are shown as text here, and updateSettings turns them back into
            ' numbers with CInt.
            Me.cmbChartLineWidth.Text = My.Settings.ChartLineWidth.ToString

            'chart area
            Me.cmbChartFillType.Text = My.Settings.ChartFillType
            Me.btnChartFillColor.BackColor = My.Settings.ChartFillColor
            Me.btnChartFillColor2.BackColor = My.Settings.ChartFillColor2
            Me.cmbChartHatch.Text = My.Settings.ChartFillHatchStyle
            Me.cmbChartGradient.Text = My.Settings.ChartFillGradientStyle

            'axis font
            Me.btnXFont.Font = My.Settings.AxisXFont
            Me.btnYfont.Font = My.Settings.AxisYFont
            Me.btnXFont.ForeColor = My.Settings.AxisXFontColor
            Me.btnYfont.ForeColor = My.Settings.AxisYFontColor

            'tick lines
            Me.btnMajorXTickColor.BackColor = My.Settings.XmajorTickColor
            Me.cmbMajorXTickLength.Text = My.Settings.XmajorTickLength.ToString
            Me.cmbMajorXTickWidth.Text = My.Settings.XmajorTickWidth.ToString
            Me.chkMajorXTickVisible.Checked = My.Settings.XmajorTickVisible
            Me.btnMinorXTickColor.BackColor = My.Settings.XminorTickColor
            Me.cmbMinorXTickLength.Text = My.Settings.XminorTickLength.ToString
            Me.cmbMinorXTickWidth.Text = My.Settings.XminorTickWidth.ToString
            Me.chkMinorXTickVisible.Checked = My.Settings.XminorTickVisible

            Me.btnMajorYTickColor.BackColor = My.Settings.YmajorTickColor
            Me.cmbMajorYTickLength.Text = My.Settings.YmajorTickLength.ToString
            Me.cmbMajorYTickWidth.Text = My.Settings.YmajorTickWidth.ToString
            Me.chkMajorYTickVisible.Checked = My.Settings.YmajorTickVisible
            Me.btnMinorYTickColor.BackColor = My.Settings.YminorTickColor
            Me.cmbMinorYTickLength.Text = My.Settings.YminorTickLength.ToString
            Me.cmbMinorYTickWidth.Text = My.Settings.YminorTickWidth.ToString
            Me.chkMinorYTickVisible.Checked = My.Settings.YminorTickVisible

            'grid lines
            Me.btnMajorXColor.BackColor = My.Settings.XmajorGridColor
            Me.cmbMajorXStyle.Text = My.Settings.XmajorGridStyle
            Me.cmbMajorXWidth.Text = My.Settings.XmajorGridWidth.ToString
            Me.chkMajorXVisible.Checked = My.Settings.XmajorGridVisible
            Me.btnMinorXColor.BackColor = My.Settings.XminorGridColor
            Me.cmbMinorXStyle.Text = My.Settings.XminorGridStyle
            Me.cmbMinorXWidth.Text = My.Settings.XminorGridWidth.ToString
            Me.chkMinorXVisible.Checked = My.Settings.XminorGridVisible

            'grid lines
            Me.btnMajorYColor.BackColor = My.Settings.YmajorGridColor
            Me.cmbMajorYStyle.Text = My.Settings.YmajorGridStyle
            Me.cmbMajorYWidth.Text = My.Settings.YmajorGridWidth.ToString
            Me.chkMajorYVisible.Checked = My.Settings.YmajorGridVisible
            Me.btnMinorYColor.BackColor = My.Settings.YminorGridColor
            Me.cmbMinorYStyle.Text = My.Settings.YminorGridStyle
            Me.cmbMinorYWidth.Text = My.Settings.YminorGridWidth.ToString
            Me.chkMinorYVisible.Checked = My.Settings.YminorGridVisible


            'z scale
            If My.Settings.ZScaleAuto = True Then
                Me.rdAuto.Checked = True
                Me.txtZScale.Text = _mainForm.cControl.zScale.ToString("F2")
                Me.txtZScale.ReadOnly = True

            Else
                ' User mode shows the last stored user value with two decimals and makes the box
                ' editable.
                Me.rdUser.Checked = True
                Me.txtZScale.Text = My.Settings.UserZScale.ToString("F2")
                Me.txtZScale.ReadOnly = False
            End If

            'chartBase
            If My.Settings.ChartBaseAuto = True Then
                Me.rdBaseAuto.Checked = True
                Me.txtChartBase.Text = _mainForm.cControl.chartPane.chartBase.ToString
                Me.txtChartBase.ReadOnly = True

            Else
                Me.rdBaseUser.Checked = True
                Me.txtChartBase.Text = My.Settings.ChartBase.ToString
                Me.txtChartBase.ReadOnly = False
            End If
            'get elevations
            Me.labMinElevation.Text = "Min Elevation: " & _mainForm.cControl.minHeight.ToString("F2")
            Me.labMaxElevation.Text = "Max Elevation: " & _mainForm.cControl.maxHeight.ToString("F2")

            ' In auto mode the box ends up showing the pane's current chartBase rounded to whole
            ' units. In user mode the stored ChartBase value written above is kept.
            If Me.rdBaseAuto.Checked = True Then
                Me.txtChartBase.Text = _mainForm.cControl.chartPane.chartBase.ToString("F0")
            End If

            'sample distance
            Me.txtSampleDistance.Text = My.Settings.SampleDistance.ToString
            Me.chkSample.Checked = My.Settings.TinUseSample

        Catch ex As Exception
            Dim message, header As String
            message = ex.Message & ET_GetVerString()
            header = Me.Name & ":initChartProperties"
            Call ET_WriteLogEntry(message, header, False)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the title background colour. The dialog opens on the current colour. Any result other
    ''' than Cancel is copied to both btnTitleBack and the title font button, so the font preview
    ''' matches. Errors are swallowed.
    ''' </summary>
    Private Sub btnTitleBack_Click(sender As Object, e As EventArgs) Handles btnTitleBack.Click
        Try
            Me.optionColorDialog.Color = Me.btnTitleBack.BackColor
            If Me.optionColorDialog.ShowDialog() <> DialogResult.Cancel Then
                'reset backcolor
                Me.btnTitleBack.BackColor = Me.optionColorDialog.Color
                'reset font button backcolor
                Me.btnTitleFont.BackColor = Me.optionColorDialog.Color

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Picks the title line colour. The button's BackColor holds the pending value, which
    ''' updateSettings stores as TitleBackLineColor.
    ''' </summary>
    Private Sub btnTitleLine_Click(sender As Object, e As EventArgs) Handles btnTitleLine.Click
        Try
            Me.optionColorDialog.Color = Me.btnTitleLine.BackColor
            If Me.optionColorDialog.ShowDialog() <> DialogResult.Cancel Then
                'reset backcolor
                Me.btnTitleLine.BackColor = Me.optionColorDialog.Color
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the title, X axis and Y axis font buttons, and sender tells which one was clicked.
    ''' Each button's Font and ForeColor hold the pending choice, so the dialog starts from that
    ''' choice and updateSettings reads it back from the same button.
    ''' </summary>
    Private Sub btnFont_Click(sender As Object, e As EventArgs) Handles btnTitleFont.Click, btnXFont.Click, btnYfont.Click
        Try
            Dim btn As Button
            btn = DirectCast(sender, Button)

            Me.optionFontDialog.Font = btn.Font
            Me.optionFontDialog.Color = btn.ForeColor
            If Me.optionFontDialog.ShowDialog() <> DialogResult.Cancel Then
                btn.Font = Me.optionFontDialog.Font
                btn.ForeColor = Me.optionFontDialog.Color
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows only the inputs the chosen background fill needs. None hides all of them. Solid shows
    ''' one colour. Hatch adds a back colour and a hatch style. Gradient adds an end colour and a
    ''' gradient direction. The second colour label is renamed for each mode because one button
    ''' serves both meanings. Text that matches none of the four leaves visibility unchanged. Values
    ''' in hidden inputs are still saved by updateSettings.
    ''' </summary>
    Private Sub cmbFillType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFillType.SelectedIndexChanged
        'background
        Try
            If Me.cmbFillType.Text = "None" Then
                Me.labFillColor.Visible = False
                Me.btnFillColor.Visible = False
                Me.labFillColor2.Visible = False
                Me.btnFillColor2.Visible = False
                Me.labHatch.Visible = False
                Me.cmbHatch.Visible = False
                Me.labGradient.Visible = False
                Me.cmbGradient.Visible = False

            ElseIf Me.cmbFillType.Text = "Solid" Then
                Me.labFillColor.Visible = True
                Me.labFillColor.Text = "Color:"
                Me.btnFillColor.Visible = True
                Me.labFillColor2.Visible = False
                Me.btnFillColor2.Visible = False
                Me.labHatch.Visible = False
                Me.cmbHatch.Visible = False
                Me.labGradient.Visible = False
                Me.cmbGradient.Visible = False

            ElseIf Me.cmbFillType.Text = "Hatch" Then
                Me.labFillColor.Visible = True
                Me.labFillColor.Text = "Color:"
                Me.labFillColor2.Text = "Back Color:"
                Me.btnFillColor.Visible = True
                Me.labFillColor2.Visible = True
                Me.btnFillColor2.Visible = True
                Me.labHatch.Visible = True
                Me.cmbHatch.Visible = True
                Me.labGradient.Visible = False
                Me.cmbGradient.Visible = False

            ElseIf Me.cmbFillType.Text = "Gradient" Then
                Me.labFillColor.Visible = True
                Me.labFillColor.Text = "Start Color:"
                Me.labFillColor2.Text = "End Color:"
                Me.btnFillColor.Visible = True
                Me.labFillColor2.Visible = True
                Me.btnFillColor2.Visible = True
                Me.labHatch.Visible = False
                Me.cmbHatch.Visible = False
                Me.labGradient.Visible = True
                Me.cmbGradient.Visible = True

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same rules as cmbFillType_SelectedIndexChanged to the chart area's fill inputs.
    ''' </summary>
    Private Sub cmbChartFillType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbChartFillType.SelectedIndexChanged
        Try
            If Me.cmbChartFillType.Text = "None" Then
                Me.labChartFillColor.Visible = False
                Me.btnChartFillColor.Visible = False
                Me.labChartFillColor2.Visible = False
                Me.btnChartFillColor2.Visible = False
                Me.labChartHatch.Visible = False
                Me.cmbChartHatch.Visible = False
                Me.labChartGradient.Visible = False
                Me.cmbChartGradient.Visible = False

            ElseIf Me.cmbChartFillType.Text = "Solid" Then
                Me.labChartFillColor.Visible = True
                Me.labChartFillColor.Text = "Color:"
                Me.btnChartFillColor.Visible = True
                Me.labChartFillColor2.Visible = False
                Me.btnChartFillColor2.Visible = False
                Me.labChartHatch.Visible = False
                Me.cmbChartHatch.Visible = False
                Me.labChartGradient.Visible = False
                Me.cmbChartGradient.Visible = False

            ElseIf Me.cmbChartFillType.Text = "Hatch" Then
                Me.labChartFillColor.Visible = True
                Me.labChartFillColor.Text = "Color:"
                Me.labChartFillColor2.Text = "Back Color:"
                Me.btnChartFillColor.Visible = True
                Me.labChartFillColor2.Visible = True
                Me.btnChartFillColor2.Visible = True
                Me.labChartHatch.Visible = True
                Me.cmbChartHatch.Visible = True
                Me.labChartGradient.Visible = False
                Me.cmbChartGradient.Visible = False

            ElseIf Me.cmbChartFillType.Text = "Gradient" Then
                Me.labChartFillColor.Visible = True
                Me.labChartFillColor.Text = "Start Color:"
                Me.labChartFillColor2.Text = "End Color:"
                Me.btnChartFillColor.Visible = True
                Me.labChartFillColor2.Visible = True
                Me.btnChartFillColor2.Visible = True
                Me.labChartHatch.Visible = False
                Me.cmbChartHatch.Visible = False
                Me.labChartGradient.Visible = True
                Me.cmbChartGradient.Visible = True

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' One handler for the thirteen plain colour buttons. A button's BackColor is both the dialog's
    ''' starting colour and the place the chosen colour is kept until updateSettings copies it to
    ''' My.Settings. Cancel leaves it unchanged.
    ''' </summary>
    Private Sub btnColor_Click(sender As Object, e As EventArgs) Handles btnChartFillColor.Click,
        btnChartFillColor2.Click, btnChartLineColor.Click, btnFillColor.Click, btnFillColor2.Click, btnMajorXColor.Click,
        btnMajorXTickColor.Click, btnMajorYColor.Click, btnMajorYTickColor.Click, btnMinorXColor.Click, btnMinorXTickColor.Click,
        btnMinorYColor.Click, btnMinorYTickColor.Click

        Try
            Dim btn As Button
            btn = DirectCast(sender, Button)


            Me.optionColorDialog.Color = btn.BackColor
            If Me.optionColorDialog.ShowDialog() <> DialogResult.Cancel Then
                'reset backcolor
                btn.BackColor = Me.optionColorDialog.Color

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies without closing the dialog. updateSettings catches and logs its own errors, so this
    ''' outer catch only guards the call itself.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        Try
            Call updateSettings()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets DialogResult to Cancel before closing. Settings already written by Apply are neither
    ''' written again nor rolled back.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Close the dialog
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies every control into My.Settings in order, then asks the main form to redraw. CInt,
    ''' CSng and CDbl throw on text that is not a number, such as an empty width box. When that
    ''' happens the catch logs the error, settings assigned before that line keep their new values,
    ''' later ones keep their old values, and updateChartSettings is not called. My.Settings is
    ''' changed in memory only, because this method does not call Save.
    ''' </summary>
    Private Sub updateSettings()
        Try
            'Background
            My.Settings.ControlFillType = Me.cmbFillType.Text
            My.Settings.ControlFillColor = Me.btnFillColor.BackColor
            My.Settings.ControlFillColor2 = Me.btnFillColor2.BackColor
            My.Settings.ControlFillGradientStyle = Me.cmbGradient.Text
            My.Settings.ControlFillHatchStyle = Me.cmbHatch.Text

            'title
            My.Settings.TitleText = Me.txtTitle.Text
            My.Settings.TitleFont = Me.btnTitleFont.Font
            My.Settings.TitleColor = Me.btnTitleFont.ForeColor
            My.Settings.TitleBackColor = Me.btnTitleBack.BackColor
            My.Settings.TitleBackLineColor = Me.btnTitleLine.BackColor
            My.Settings.TitleBackDisplay = Me.chkTitleBack.Checked
            My.Settings.TitleVisible = Me.chkTitle.Checked

            'Chart lines
            My.Settings.ChartLineStyle = Me.cmbChartLineStyle.Text
            My.Settings.ChartLineColor = Me.btnChartLineColor.BackColor
            ' CInt rounds halves to even, so "2.5" stores 2 and "3.5" stores 4.
            My.Settings.ChartLineWidth = CInt(Me.cmbChartLineWidth.Text)

            'chart area
            My.Settings.ChartFillType = Me.cmbChartFillType.Text
            My.Settings.ChartFillColor = Me.btnChartFillColor.BackColor
            My.Settings.ChartFillColor2 = Me.btnChartFillColor2.BackColor
            My.Settings.ChartFillHatchStyle = Me.cmbChartHatch.Text
            My.Settings.ChartFillGradientStyle = Me.cmbChartGradient.Text

            'axis font
            My.Settings.AxisXFont = Me.btnXFont.Font
            My.Settings.AxisXFontColor = Me.btnXFont.ForeColor
            My.Settings.AxisYFont = Me.btnYfont.Font
            My.Settings.AxisYFontColor = Me.btnYfont.ForeColor


            'tick lines
            My.Settings.XmajorTickColor = Me.btnMajorXTickColor.BackColor
            My.Settings.XmajorTickLength = CInt(Me.cmbMajorXTickLength.Text)
            My.Settings.XmajorTickWidth = CInt(Me.cmbMajorXTickWidth.Text)
            My.Settings.XmajorTickVisible = Me.chkMajorXTickVisible.Checked
            My.Settings.XminorTickColor = Me.btnMinorXTickColor.BackColor
            My.Settings.XminorTickLength = CInt(Me.cmbMinorXTickLength.Text)
            My.Settings.XminorTickWidth = CInt(Me.cmbMinorXTickWidth.Text)
            My.Settings.XminorTickVisible = Me.chkMinorXTickVisible.Checked

            My.Settings.YmajorTickColor = Me.btnMajorYTickColor.BackColor
            My.Settings.YmajorTickLength = CInt(Me.cmbMajorYTickLength.Text)
            My.Settings.YmajorTickWidth = CInt(Me.cmbMajorYTickWidth.Text)
            My.Settings.YmajorTickVisible = Me.chkMajorYTickVisible.Checked
            My.Settings.YminorTickColor = Me.btnMinorYTickColor.BackColor
            My.Settings.YminorTickLength = CInt(Me.cmbMinorYTickLength.Text)
            My.Settings.YminorTickWidth = CInt(Me.cmbMinorYTickWidth.Text)
            My.Settings.YminorTickVisible = Me.chkMinorYTickVisible.Checked

            'grid lines
            My.Settings.XmajorGridColor = Me.btnMajorXColor.BackColor
            My.Settings.XmajorGridStyle = Me.cmbMajorXStyle.Text
            My.Settings.XmajorGridWidth = CInt(Me.cmbMajorXWidth.Text)
            My.Settings.XmajorGridVisible = Me.chkMajorXVisible.Checked
            My.Settings.XminorGridColor = Me.btnMinorXColor.BackColor
            My.Settings.XminorGridStyle = Me.cmbMinorXStyle.Text
            My.Settings.XminorGridWidth = CInt(Me.cmbMinorXWidth.Text)
            My.Settings.XminorGridVisible = Me.chkMinorXVisible.Checked

            'grid lines
            My.Settings.YmajorGridColor = Me.btnMajorYColor.BackColor
            My.Settings.YmajorGridStyle = Me.cmbMajorYStyle.Text
            My.Settings.YmajorGridWidth = CInt(Me.cmbMajorYWidth.Text)
            My.Settings.YmajorGridVisible = Me.chkMajorYVisible.Checked
            My.Settings.YminorGridColor = Me.btnMinorYColor.BackColor
            My.Settings.YminorGridStyle = Me.cmbMinorYStyle.Text
            My.Settings.YminorGridWidth = CInt(Me.cmbMinorYWidth.Text)
            My.Settings.YminorGridVisible = Me.chkMinorYVisible.Checked

            'z Scale
            My.Settings.ZScaleAuto = Me.rdAuto.Checked
            If Me.rdUser.Checked = True Then
                My.Settings.UserZScale = CDbl(Me.txtZScale.Text)
            End If


            'Chart base
            My.Settings.ChartBaseAuto = Me.rdBaseAuto.Checked
            ' ChartBase is stored in both modes. In auto mode it is the value the read-only box
            ' showed, for example the pane's chartBase rounded to whole units by
            ' initChartProperties.
            My.Settings.ChartBase = CSng(Me.txtChartBase.Text)

            'finds what changed
            Dim distChange As Boolean = False
            If CDbl(Me.txtSampleDistance.Text) <> My.Settings.SampleDistance Then
                My.Settings.SampleDistance = CDbl(Me.txtSampleDistance.Text)
                distChange = True
            End If

            If Me.chkSample.Checked <> My.Settings.TinUseSample Then
                My.Settings.TinUseSample = Me.chkSample.Checked
                distChange = True
            End If

            ' Runs after every setting has been written, so anything the main form reads from
            ' My.Settings is already current.
            _mainForm.updateChartSettings(distChange)

        Catch ex As Exception
            Dim message, header As String

            message = ex.Message & ET_GetVerString()
            header = Me.Name & ":updateSettings"
            Call ET_WriteLogEntry(message, header, False)

        End Try
    End Sub

    ''' <summary>
    ''' Fills the choice lists. The style strings are spelled as member names of the GDI+
    ''' HatchStyle, LinearGradientMode and DashStyle enumerations. initChartProperties selects an
    ''' entry by setting Text, so a stored value is selected only if it matches one of the items
    ''' added here.
    ''' </summary>
    Private Sub populateValues()
        Try
            Dim i As Integer
            'populate combo boxes
            Me.cmbFillType.Items.Add("None")
            Me.cmbFillType.Items.Add("Solid")
            Me.cmbFillType.Items.Add("Hatch")
            Me.cmbFillType.Items.Add("Gradient")

            Me.cmbHatch.Items.Add("Horizontal")
            Me.cmbHatch.Items.Add("Vertical")
            Me.cmbHatch.Items.Add("ForwardDiagonal")
            Me.cmbHatch.Items.Add("BackwardDiagonal")
            Me.cmbHatch.Items.Add("Cross")
            Me.cmbHatch.Items.Add("DiagonalCross")

            Me.cmbGradient.Items.Add("Horizontal")
            Me.cmbGradient.Items.Add("Vertical")
            Me.cmbGradient.Items.Add("ForwardDiagonal")
            Me.cmbGradient.Items.Add("BackwardDiagonal")

            Me.cmbChartLineStyle.Items.Add("Solid")
            Me.cmbChartLineStyle.Items.Add("Dash")
            Me.cmbChartLineStyle.Items.Add("Dot")
            Me.cmbChartLineStyle.Items.Add("DashDot")
            Me.cmbChartLineStyle.Items.Add("DashDotDot")

            Me.cmbChartFillType.Items.Add("None")
            Me.cmbChartFillType.Items.Add("Solid")
            Me.cmbChartFillType.Items.Add("Hatch")
            Me.cmbChartFillType.Items.Add("Gradient")

            Me.cmbChartHatch.Items.Add("Horizontal")
            Me.cmbChartHatch.Items.Add("Vertical")
            Me.cmbChartHatch.Items.Add("ForwardDiagonal")
            Me.cmbChartHatch.Items.Add("BackwardDiagonal")
            Me.cmbChartHatch.Items.Add("Cross")
            Me.cmbChartHatch.Items.Add("DiagonalCross")

            Me.cmbChartGradient.Items.Add("Horizontal")
            Me.cmbChartGradient.Items.Add("Vertical")
            Me.cmbChartGradient.Items.Add("ForwardDiagonal")
            Me.cmbChartGradient.Items.Add("BackwardDiagonal")

            Me.cmbMajorXStyle.Items.Add("Solid")
            Me.cmbMajorXStyle.Items.Add("Dash")
            Me.cmbMajorXStyle.Items.Add("Dot")
            Me.cmbMajorXStyle.Items.Add("DashDot")
            Me.cmbMajorXStyle.Items.Add("DashDotDot")

            Me.cmbMinorXStyle.Items.Add("Solid")
            Me.cmbMinorXStyle.Items.Add("Dash")
            Me.cmbMinorXStyle.Items.Add("Dot")
            Me.cmbMinorXStyle.Items.Add("DashDot")
            Me.cmbMinorXStyle.Items.Add("DashDotDot")

            Me.cmbMajorYStyle.Items.Add("Solid")
            Me.cmbMajorYStyle.Items.Add("Dash")
            Me.cmbMajorYStyle.Items.Add("Dot")
            Me.cmbMajorYStyle.Items.Add("DashDot")
            Me.cmbMajorYStyle.Items.Add("DashDotDot")

            Me.cmbMinorYStyle.Items.Add("Solid")
            Me.cmbMinorYStyle.Items.Add("Dash")
            Me.cmbMinorYStyle.Items.Add("Dot")
            Me.cmbMinorYStyle.Items.Add("DashDot")
            Me.cmbMinorYStyle.Items.Add("DashDotDot")

            ' Offers widths 1 to 5 for the chart line and for every tick and grid width combo. One
            ' loop keeps all nine lists identical.
            For i = 1 To 5
                Me.cmbChartLineWidth.Items.Add(i.ToString)
                Me.cmbMajorXTickWidth.Items.Add(i.ToString)
                Me.cmbMinorXTickWidth.Items.Add(i.ToString)
                Me.cmbMajorYTickWidth.Items.Add(i.ToString)
                Me.cmbMinorYTickWidth.Items.Add(i.ToString)
                Me.cmbMajorXWidth.Items.Add(i.ToString)
                Me.cmbMinorXWidth.Items.Add(i.ToString)
                Me.cmbMajorYWidth.Items.Add(i.ToString)
                Me.cmbMinorYWidth.Items.Add(i.ToString)
            Next
        Catch ex As Exception
            Dim message, header As String

            message = ex.Message & ET_GetVerString()
            header = Me.Name & ":populateValues"
            Call ET_WriteLogEntry(message, header, False)

        End Try
    End Sub

    ''' <summary>
    ''' In auto mode the box shows the vertical exaggeration the pane implies: pixels per unit of
    ''' height divided by pixels per unit of distance. With paneWidth 800 and xMax 400, xScale is 2.
    ''' With paneHeight 300 and a y range of 50, zScale is 6, so the box shows "3.00". Leaving auto
    ''' restores the stored user value and unlocks the box. Errors are swallowed.
    ''' </summary>
    Private Sub rdAuto_CheckedChanged(sender As Object, e As EventArgs) Handles rdAuto.CheckedChanged
        Try
            If Me.rdAuto.Checked = True Then
                Dim xScale As Double
                Dim zScale As Double

                'get xScale
                xScale = (_mainForm.cControl.chartPane.paneWidth / _mainForm.cControl.chartPane.xMax)

                zScale = (_mainForm.cControl.chartPane.paneHeight / (_mainForm.cControl.chartPane.yMax - _mainForm.cControl.chartPane.yMin))

                Me.txtZScale.Text = (zScale / xScale).ToString("F2")
                Me.txtZScale.ReadOnly = True

            Else
                Me.txtZScale.Text = My.Settings.UserZScale.ToString("F2")
                Me.txtZScale.ReadOnly = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Auto mode shows the pane's yMin unformatted. User mode shows the stored ChartBase and allows
    ''' editing. When the dialog opens, initChartProperties overwrites the auto value with the
    ''' pane's chartBase.
    ''' </summary>
    Private Sub rdBaseAuto_CheckedChanged(sender As Object, e As EventArgs) Handles rdBaseAuto.CheckedChanged
        Try
            If Me.rdBaseAuto.Checked = True Then
                Me.txtChartBase.Text = _mainForm.cControl.chartPane.yMin.ToString
                Me.txtChartBase.ReadOnly = True

            Else
                Me.txtChartBase.Text = My.Settings.ChartBase.ToString
                Me.txtChartBase.ReadOnly = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ET_CheckNumber decides from the box and the typed character whether to block the key.
    ''' Putting True in Handled stops the character from reaching the box.
    ''' </summary>
    Private Sub txtZScale_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZScale.KeyPress
        Try
            Dim txtBox As TextBox
            Dim keyAscii As Char

            txtBox = DirectCast(sender, TextBox)
            keyAscii = e.KeyChar
            e.Handled = ET_CheckNumber(txtBox, keyAscii, False)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the same key filtering as txtZScale_KeyPress. The box's text is later read with CSng
    ''' in updateSettings.
    ''' </summary>
    Private Sub txtChartBase_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtChartBase.KeyPress
        Try
            Dim txtBox As TextBox
            Dim keyAscii As Char
            txtBox = DirectCast(sender, TextBox)
            keyAscii = e.KeyChar
            'apply check number function to prevent user from entering letters and what not
            e.Handled = ET_CheckNumber(txtBox, keyAscii, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same key filtering to the major X tick length input, whose text updateSettings
    ''' converts with CInt.
    ''' </summary>
    Private Sub cmbMajorXTickLength_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbMajorXTickLength.KeyPress
        Try
            Dim txtBox As TextBox
            Dim keyAscii As Char

            txtBox = DirectCast(sender, TextBox)
            keyAscii = e.KeyChar
            e.Handled = ET_CheckNumber(txtBox, keyAscii, False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same key filtering as cmbMajorXTickLength_KeyPress, for the minor X tick length.
    ''' </summary>
    Private Sub cmbMinorXTickLength_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbMinorXTickLength.KeyPress
        Try
            Dim txtBox As TextBox
            Dim keyAscii As Char

            txtBox = DirectCast(sender, TextBox)
            keyAscii = e.KeyChar
            e.Handled = ET_CheckNumber(txtBox, keyAscii, False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same key filtering, for the major Y tick length.
    ''' </summary>
    Private Sub cmbMajorYTickLength_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbMajorYTickLength.KeyPress
        Try
            Dim txtBox As TextBox
            Dim keyAscii As Char

            txtBox = DirectCast(sender, TextBox)
            keyAscii = e.KeyChar
            e.Handled = ET_CheckNumber(txtBox, keyAscii, False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same key filtering, for the minor Y tick length.
    ''' </summary>
    Private Sub cmbMinorYTickLength_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbMinorYTickLength.KeyPress
        Try
            Dim txtBox As TextBox
            Dim keyAscii As Char

            txtBox = DirectCast(sender, TextBox)
            keyAscii = e.KeyChar
            e.Handled = ET_CheckNumber(txtBox, keyAscii, False)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the same key filtering. The text is later read with CDbl and compared with
    ''' SampleDistance to decide distChange.
    ''' </summary>
    Private Sub txtSampleDistance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSampleDistance.KeyPress
        Try
            Dim txtBox As TextBox
            Dim keyAscii As Char

            txtBox = DirectCast(sender, TextBox)
            keyAscii = e.KeyChar
            e.Handled = ET_CheckNumber(txtBox, keyAscii, False)

        Catch ex As Exception

        End Try
    End Sub

#End Region


End Class
