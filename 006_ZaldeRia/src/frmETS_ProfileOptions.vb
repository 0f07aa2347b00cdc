' Edits one profile symbology through a tabbed dialog covering line and fill, data points, labels
' and vertical lines. The caller builds the form with the owning profile form, then calls
' initProfileProperties, which fills the choice lists and copies each stored value into a control.
' Colour and font buttons hold the picked values: their click handlers change only the button's
' own colours, and updateSettings later reads those colours back. Apply runs updateSettings, which
' writes every control into workProfile and then gives the owning form the profile name; Close
' writes nothing back.
Imports ZaldeRia.ZalsaZo

Public Class frmETS_ProfileOptions
    ''' <summary>
    ''' Symbology being edited; it must be set by initProfileProperties before Apply is used, since
    ''' updateSettings writes through it.
    ''' </summary>
    Public workProfile As profileSymbology

    ''' <summary>
    ''' Owning profile form, kept so updateSettings can pass it the profile name once all fields are
    ''' written.
    ''' </summary>
    Private _mainForm As frmETS_Profile

    ''' <summary>
    ''' Only the owning form is given here; the profile to edit arrives later through
    ''' initProfileProperties.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _mainForm = mainForm
    End Sub
    ''' <summary>
    ''' Loads one symbology into the dialog. The three visibility fields pointVisible, labelVisible
    ''' and verticalVisible are flag sets tested with bit 4 for the maximum, 2 for the minimum and 1
    ''' for vertices. An exception is logged and stops loading, so the controls after the failing
    ''' line keep their earlier values.
    ''' </summary>
    Public Sub initProfileProperties(ByRef pProfileSym As profileSymbology)
        Try
            workProfile = pProfileSym
            ' Lists must be filled first, because assigning SelectedItem only matches an item
            ' already in a combo's list; thickness, precision and the vertical style and width
            ' would otherwise find nothing to select.
            populateValues()
            'General Tab
            txtLayerName.Text = pProfileSym.Name
            cmbLineType.Text = pProfileSym.line.style.ToString
            btnLineColor.BackColor = pProfileSym.line.color
            cmbLineThickness.SelectedItem = pProfileSym.line.width.ToString
            ' Setting the fill type text can select a list item and so raise
            ' cmbFillType_SelectedIndexChanged, which shows only the colour, hatch and gradient
            ' controls that fit this type.
            cmbFillType.Text = pProfileSym.fill.pType.ToString
            btnFillColor.BackColor = pProfileSym.fill.pColor
            btnFillColor2.BackColor = pProfileSym.fill.pColor2
            cmbTransparency.Text = pProfileSym.fill.pTransparency.ToString
            cmbHatch.Text = pProfileSym.fill.pHatch.ToString
            cmbGradient.Text = pProfileSym.fill.pGradientMode.ToString
            'DataPoints Tab
            chkDataVisible.Checked = pProfileSym.symbol.visible
            ' Worked example: pointVisible 5 gives (5 And 4)=4, so At Max is checked, (5 And 2)=0,
            ' so At Min is clear, and (5 And 1)=1, so Vertices is checked.
            chkAtMax.Checked = (pProfileSym.symbol.pointVisible And 4) = 4
            chkAtMin.Checked = (pProfileSym.symbol.pointVisible And 2) = 2
            chkVertices.Checked = (pProfileSym.symbol.pointVisible And 1) = 1
            cmbPointType.Text = pProfileSym.symbol.Type.ToString
            cmbPointSize.Text = pProfileSym.symbol.Size.ToString
            btnPointFill.BackColor = pProfileSym.symbol.Fill.pColor
            btnPointLine.BackColor = pProfileSym.symbol.Border.color
            'Labels Tab
            chkLabelMax.Checked = (pProfileSym.symbol.labelVisible And 4) = 4
            chkLabelMin.Checked = (pProfileSym.symbol.labelVisible And 2) = 2
            chkLabelVertex.Checked = (pProfileSym.symbol.labelVisible And 1) = 1
            ' The font button itself carries the label font and text colour, and updateSettings
            ' reads both back from it.
            btnLabelFont.Font = pProfileSym.symbol.labelFont
            btnLabelFont.ForeColor = pProfileSym.symbol.labelColor
            cmbPrec.SelectedItem = pProfileSym.symbol.labelPrecision.ToString
            chkLabelBack.Checked = pProfileSym.symbol.labelBackDisplay
            btnLabelBack.BackColor = pProfileSym.symbol.labelBackground
            btnLabelLine.BackColor = pProfileSym.symbol.labelBorder
            'Verticals
            chkVertMax.Checked = (pProfileSym.symbol.verticalVisible And 4) = 4
            chkVertMin.Checked = (pProfileSym.symbol.verticalVisible And 2) = 2
            chkVertVertex.Checked = (pProfileSym.symbol.verticalVisible And 1) = 1
            cmbVertStyle.SelectedItem = pProfileSym.symbol.Vertical.style.ToString
            cmbVertWidth.SelectedItem = pProfileSym.symbol.Vertical.width.ToString
            btnVertColor.BackColor = pProfileSym.symbol.Vertical.color
            'Positions
            If pProfileSym.symbol.labelPosition = eProfileLabelPosition.eTopRight Then
                opt1.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eTop Then
                opt2.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eTopLeft Then
                opt3.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eRight Then
                opt4.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eMiddle Then
                opt5.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eLeft Then
                opt6.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eBottomRight Then
                opt7.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eBottom Then
                opt8.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = eProfileLabelPosition.eBottomLeft Then
                opt9.Checked = True
            End If
        Catch ex As Exception
            ' The log entry is the exception message followed by the ET_GetVerString text, tagged
            ' with the form name and method name.
            Dim errMessage As String = ex.Message + ET_GetVerString()
            ET_WriteLogEntry(errMessage, Me.Name + ":initProfileProperties", False)
        End Try
    End Sub

    ''' <summary>
    ''' Each colour button opens the shared ColorDialog seeded with its own colour and keeps the new
    ''' colour only when the dialog isn't cancelled; any error is ignored and the button keeps its
    ''' colour.
    ''' </summary>
    Private Sub btnLineColor_Click(sender As Object, e As System.EventArgs) Handles btnLineColor.Click
        Try
            ColorDialog.Color = btnLineColor.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnLineColor.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Primary fill colour; the Gradient type relabels it Start Color.
    ''' </summary>
    Private Sub btnFillColor_Click(sender As Object, e As System.EventArgs) Handles btnFillColor.Click
        Try
            ColorDialog.Color = btnFillColor.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnFillColor.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Second fill colour, shown only for Hatch as the back colour and for Gradient as the end
    ''' colour.
    ''' </summary>
    Private Sub btnFillColor2_Click(sender As Object, e As System.EventArgs) Handles btnFillColor2.Click
        Try
            ColorDialog.Color = btnFillColor2.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnFillColor2.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows only the controls that apply to the chosen fill type: None hides every fill setting,
    ''' Solid shows one colour and transparency, Hatch adds the back colour and hatch pattern, and
    ''' Gradient adds the end colour and gradient mode. Any other text leaves visibility as it was.
    ''' Hidden controls keep their values, and updateSettings still writes them.
    ''' </summary>
    Private Sub cmbFillType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFillType.SelectedIndexChanged
        Try
            If cmbFillType.Text = "None" Then
                labFillColor.Visible = False
                btnFillColor.Visible = False
                labFillColor2.Visible = False
                btnFillColor2.Visible = False
                labTransparency.Visible = False
                cmbTransparency.Visible = False
                labHatch.Visible = False
                cmbHatch.Visible = False
                labGradient.Visible = False
                cmbGradient.Visible = False
            ElseIf cmbFillType.Text = "Solid" Then
                labFillColor.Visible = True
                labFillColor.Text = "Color:"
                btnFillColor.Visible = True
                labFillColor2.Visible = False
                btnFillColor2.Visible = False
                labTransparency.Visible = True
                cmbTransparency.Visible = True
                labHatch.Visible = False
                cmbHatch.Visible = False
                labGradient.Visible = False
                cmbGradient.Visible = False
            ElseIf cmbFillType.Text = "Hatch" Then
                labFillColor.Visible = True
                labFillColor.Text = "Color:"
                ' Hatch and Gradient share the same two colour rows and only change their
                ' captions.
                labFillColor2.Text = "Back Color:"
                btnFillColor.Visible = True
                labFillColor2.Visible = True
                btnFillColor2.Visible = True
                labTransparency.Visible = True
                cmbTransparency.Visible = True
                labHatch.Visible = True
                cmbHatch.Visible = True
                labGradient.Visible = False
                cmbGradient.Visible = False
            ElseIf cmbFillType.Text = "Gradient" Then
                labFillColor.Visible = True
                labFillColor.Text = "Start Color:"
                labFillColor2.Text = "End Color:"
                btnFillColor.Visible = True
                labFillColor2.Visible = True
                btnFillColor2.Visible = True
                labTransparency.Visible = True
                cmbTransparency.Visible = True
                labHatch.Visible = False
                cmbHatch.Visible = False
                labGradient.Visible = True
                cmbGradient.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Point fill colour, later stored in symbol.Fill.pColor.
    ''' </summary>
    Private Sub btnPointFill_Click(sender As Object, e As System.EventArgs) Handles btnPointFill.Click
        Try
            ColorDialog.Color = btnPointFill.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnPointFill.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Point border colour, later stored in symbol.Border.color.
    ''' </summary>
    Private Sub btnPointLine_Click(sender As Object, e As System.EventArgs) Handles btnPointLine.Click
        Try
            ColorDialog.Color = btnPointLine.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnPointLine.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The font dialog is seeded with the button's font and text colour, so the button previews the
    ''' label and holds both values for updateSettings.
    ''' </summary>
    Private Sub btnLabelFont_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelFont.Click
        Try
            FontDialog.Font = btnLabelFont.Font
            FontDialog.Color = btnLabelFont.ForeColor
            If FontDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnLabelFont.Font = FontDialog.Font
                btnLabelFont.ForeColor = FontDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The background colour also goes onto the font button's back, so the preview shows the label
    ''' text against its background.
    ''' </summary>
    Private Sub btnLabelBack_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelBack.Click
        Try
            ColorDialog.Color = btnLabelBack.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnLabelBack.BackColor = ColorDialog.Color
                btnLabelFont.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Label border colour, read back from this button by updateSettings.
    ''' </summary>
    Private Sub btnLabelLine_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelLine.Click
        Try
            ColorDialog.Color = btnLabelLine.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnLabelLine.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colour of the vertical lines, stored in symbol.Vertical.color.
    ''' </summary>
    Private Sub btnVertColor_Click(sender As System.Object, e As System.EventArgs) Handles btnVertColor.Click
        Try
            ColorDialog.Color = btnVertColor.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnVertColor.BackColor = ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Apply is the only path that writes control values back; the dialog stays open, so Apply can
    ''' be pressed again after further edits.
    ''' </summary>
    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click
        Try
            updateSettings()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the result to Cancel and closes without calling updateSettings, so only changes already
    ''' applied remain.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Copies every control into workProfile. Combo text is turned back into enum values by the
    ''' profileHelper get functions and into numbers by CInt, then the owning form is given the
    ''' profile name. An exception part way through is logged, leaves the fields written so far
    ''' changed and skips the call to the owning form.
    ''' </summary>
    Private Sub updateSettings()
        Try
            workProfile.line.style = profileHelper.getDashStyle(cmbLineType.Text)
            workProfile.line.color = btnLineColor.BackColor
            ' If nothing is selected, the stored width is kept.
            If cmbLineThickness.SelectedItem IsNot Nothing Then workProfile.line.width = CInt(cmbLineThickness.SelectedItem.ToString)
            workProfile.fill.pType = profileHelper.getFillStyle(cmbFillType.Text)
            workProfile.fill.pColor = btnFillColor.BackColor
            workProfile.fill.pColor2 = btnFillColor2.BackColor
            workProfile.fill.pTransparency = CInt(cmbTransparency.Text)
            workProfile.fill.pHatch = profileHelper.getHatchStyle(cmbHatch.Text)
            workProfile.fill.pGradientMode = profileHelper.getGradientStyle(cmbGradient.Text)
            workProfile.symbol.visible = chkDataVisible.Checked
            ' VB turns a checked True into -1, so 0 - Checked gives 1 or 0, which scales each
            ' eProfileVisibility flag; with At Max and Vertices checked the sum is eAtMax plus
            ' eAtVertices. initProfileProperties reads the result back through bits 4, 2 and 1.
            workProfile.symbol.pointVisible = (0 - chkAtMax.Checked) * eProfileVisibility.eAtMax + _
                (0 - chkAtMin.Checked) * eProfileVisibility.eAtMin + _
                (0 - chkVertices.Checked) * eProfileVisibility.eAtVertices
            workProfile.symbol.Type = profileHelper.getSymbolType(cmbPointType.Text)
            ' Point size, label precision and vertical width are read from SelectedItem, so each
            ' depends on a list item being selected in its combo.
            workProfile.symbol.Size = CInt(cmbPointSize.SelectedItem.ToString)
            workProfile.symbol.Fill.pColor = btnPointFill.BackColor
            workProfile.symbol.Border.color = btnPointLine.BackColor
            ' Label flags are built the same way from the three label check boxes.
            workProfile.symbol.labelVisible = (0 - chkLabelMax.Checked) * eProfileVisibility.eAtMax + _
              (0 - chkLabelMin.Checked) * eProfileVisibility.eAtMin + _
              (0 - chkLabelVertex.Checked) * eProfileVisibility.eAtVertices
            ' Font and text colour come from the font button, which btnLabelFont_Click keeps
            ' current.
            workProfile.symbol.labelFont = btnLabelFont.Font
            workProfile.symbol.labelColor = btnLabelFont.ForeColor
            workProfile.symbol.labelPrecision = CInt(cmbPrec.SelectedItem.ToString)
            workProfile.symbol.labelBackDisplay = chkLabelBack.Checked
            workProfile.symbol.labelBackground = btnLabelBack.BackColor
            workProfile.symbol.labelBorder = btnLabelLine.BackColor
            ' Vertical flags follow the same 1-or-0 times flag sum.
            workProfile.symbol.verticalVisible = (0 - chkVertMax.Checked) * eProfileVisibility.eAtMax + _
             (0 - chkVertMin.Checked) * eProfileVisibility.eAtMin + _
             (0 - chkVertVertex.Checked) * eProfileVisibility.eAtVertices
            workProfile.symbol.Vertical.style = profileHelper.getDashStyle(cmbVertStyle.Text)
            workProfile.symbol.Vertical.width = CInt(cmbVertWidth.SelectedItem.ToString)
            workProfile.symbol.Vertical.color = btnVertColor.BackColor
            'Positions
            If opt1.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eTopRight
            ElseIf opt2.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eTop
            ElseIf opt3.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eTopLeft
            ElseIf opt4.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eRight
            ElseIf opt5.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eMiddle
            ElseIf opt6.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eLeft
            ElseIf opt7.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eBottomRight
            ElseIf opt8.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eBottom
            ElseIf opt9.Checked = True Then
                workProfile.symbol.labelPosition = eProfileLabelPosition.eBottomLeft
            End If
            ' Called only after every field is written, so the owning form receives the profile
            ' name when the complete new settings are in place.
            _mainForm.updateProfileSymbol(workProfile.Name, False)
        Catch ex As Exception
            Dim errMessage As String = ex.Message + ET_GetVerString()
            ET_WriteLogEntry(errMessage, Me.Name + ":updateSettings", False)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the fixed choice lists. Their strings are the text that initProfileProperties compares
    ''' with each stored value's ToString output and that updateSettings passes to the profileHelper
    ''' functions.
    ''' </summary>
    Private Sub populateValues()
        Try
            'Fill Values in Combobox
            'General Tab
            cmbLineType.Items.Add("Solid")
            cmbLineType.Items.Add("Dash")
            cmbLineType.Items.Add("Dot")
            cmbLineType.Items.Add("DashDot")
            cmbLineType.Items.Add("DashDotDot")
            ' Line widths 1 to 10, matched as text against the stored width's ToString.
            For i As Integer = 1 To 10
                cmbLineThickness.Items.Add(i.ToString)
            Next
            cmbFillType.Items.Add("None")
            cmbFillType.Items.Add("Solid")
            cmbFillType.Items.Add("Hatch")
            cmbFillType.Items.Add("Gradient")
            ' Transparency choices run from 0 to 100 inclusive, 101 entries, and updateSettings
            ' reads the chosen text back with CInt.
            For i As Integer = 0 To 100
                cmbTransparency.Items.Add(i.ToString)
            Next
            cmbHatch.Items.Add("Horizontal")
            cmbHatch.Items.Add("Vertical")
            cmbHatch.Items.Add("ForwardDiagonal")
            cmbHatch.Items.Add("BackwardDiagonal")
            cmbHatch.Items.Add("Cross")
            cmbHatch.Items.Add("DiagonalCross")
            ' Gradient modes offer the four directions and leave out the two cross patterns listed
            ' for hatching.
            cmbGradient.Items.Add("Horizontal")
            cmbGradient.Items.Add("Vertical")
            cmbGradient.Items.Add("ForwardDiagonal")
            cmbGradient.Items.Add("BackwardDiagonal")
            'Data Points Tab
            cmbPointType.Items.Add("Square")
            cmbPointType.Items.Add("Diamond")
            cmbPointType.Items.Add("Triangle")
            cmbPointType.Items.Add("Circle")
            cmbPointType.Items.Add("Plus")
            cmbPointType.Items.Add("Star")
            cmbPointType.Items.Add("TriangleDown")
            For i As Integer = 1 To 10
                cmbPointSize.Items.Add(i.ToString)
            Next
            'Labels Tab
            For i As Integer = 0 To 5
                cmbPrec.Items.Add(i.ToString)
            Next
            'Verticals
            cmbVertStyle.Items.Add("Solid")
            cmbVertStyle.Items.Add("Dash")
            cmbVertStyle.Items.Add("Dot")
            cmbVertStyle.Items.Add("DashDot")
            cmbVertStyle.Items.Add("DashDotDot")
            ' Vertical line widths 1 to 10, matched by text like the main line thickness.
            For i As Integer = 1 To 10
                cmbVertWidth.Items.Add(i.ToString)
            Next
        Catch ex As Exception
            ' A failure here is logged with the same message format, and loading goes on with
            ' whatever lists were filled.
            Dim errMessage As String = ex.Message + ET_GetVerString()
            ET_WriteLogEntry(errMessage, Me.Name + ":populateValues", False)
        End Try
    End Sub
End Class
