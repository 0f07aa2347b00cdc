' A dialog that edits how one profile line is drawn and labelled: line style, width and colour,
' label font, colours, visibility and position, and the surface the line is tied to. The caller
' builds it with the main profile form and then calls initInterLineProperties. That call fills the
' choice lists and copies the profile's values into the controls. The colour and font buttons keep
' the user's choices in their own colours and fonts until Apply, when updateSettings writes them
' back into workProfile and asks the main form to redraw. Close discards anything not yet applied.
Imports ZaldeRia.ETCommon

Public Class frmETS_InterLineOptions

    ''' <summary>
    ''' Supplies the layer and profile collections through cControl, and receives
    ''' updateProfileSymbol after each apply.
    ''' </summary>
    Dim _mainForm As frmETS_Profile

    ''' <summary>
    ''' Set only by initInterLineProperties; updateSettings writes into it, so it must be set before
    ''' Apply is pressed.
    ''' </summary>
    Public workProfile As ZaldeRia.ZalsaZo.profileSymbology

    Public Sub New(ByRef mainForm As frmETS_Profile)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _mainForm = mainForm
    End Sub

    ''' <summary>
    ''' populateValues runs first because SelectedItem can only select an item already in the
    ''' thickness list.
    ''' </summary>
    Public Sub initInterLineProperties(ByRef pProfileSym As ZaldeRia.ZalsaZo.profileSymbology)
        Try

            workProfile = pProfileSym
            populateValues()
            txtLayerName.Text = pProfileSym.Name
            cmbLineType.Text = pProfileSym.line.style.ToString
            ' The width text must match one of the items "1" to "10"; otherwise nothing is
            ' selected and updateSettings leaves the width unchanged.
            cmbLineThickness.SelectedItem = pProfileSym.line.width.ToString
            btnLineColor.BackColor = pProfileSym.line.color

            ' Hides and disables the colour button under the same rule as optLayer_CheckedChanged.
            If pProfileSym.layerSymbol = True Then
                optLayer.Checked = pProfileSym.layerSymbol
                btnLineColor.Visible = False
                btnLineColor.Enabled = False
            Else
                optUser.Checked = True
                btnLineColor.Visible = True
                btnLineColor.Enabled = True
            End If

            optLayer.Checked = pProfileSym.layerSymbol
            btnLabelFont.Font = pProfileSym.symbol.labelFont
            btnLabelFont.ForeColor = pProfileSym.symbol.labelColor
            chkLabelBack.Checked = pProfileSym.symbol.labelBackDisplay
            btnLabelBack.BackColor = pProfileSym.symbol.labelBackground
            btnLabelLine.BackColor = pProfileSym.symbol.labelBorder
            chkLabels.Checked = Not (pProfileSym.symbol.labelVisible = 0)

            ' labelPosition packs two choices into one number: the tens digit is the place along
            ' the line (0 Left, 1 Middle, 2 Right) and the units digit picks one of opt1 to opt9,
            ' so 13 means Middle with opt3.
            Dim LocationOnLine As Integer = pProfileSym.symbol.labelPosition \ 10
            If LocationOnLine = 0 Then
                cmbLocationOnLine.Text = "Left"
            ElseIf LocationOnLine = 1 Then
                cmbLocationOnLine.Text = "Middle"
            ElseIf LocationOnLine = 2 Then
                cmbLocationOnLine.Text = "Right"
            End If

            ' A units digit of 0 leaves every opt button as it was.
            Dim LabelPosition As Integer = pProfileSym.symbol.labelPosition Mod 10
            If LabelPosition = 1 Then
                opt1.Checked = True
            ElseIf LabelPosition = 2 Then
                opt2.Checked = True
            ElseIf LabelPosition = 3 Then
                opt3.Checked = True
            ElseIf LabelPosition = 4 Then
                opt4.Checked = True
            ElseIf LabelPosition = 5 Then
                opt5.Checked = True
            ElseIf LabelPosition = 6 Then
                opt6.Checked = True
            ElseIf LabelPosition = 7 Then
                opt7.Checked = True
            ElseIf LabelPosition = 8 Then
                opt8.Checked = True
            ElseIf LabelPosition = 9 Then
                opt9.Checked = True
            End If

            ' Offers only layer definitions whose type is "Surface" as surfaces.
            For Each pColNames As ZalsaZo.layerDef In _mainForm.cControl.colNames
                If pColNames.pType = "Surface" Then
                    cmbSurface.Items.Add(pColNames.pName)
                End If
            Next

            ' The profile's entry in ColProfiles is looked up by name; if the lookup fails, the
            ' Catch leaves only the surface text unset.
            Dim pInter As ZalsaZo.pInter = _mainForm.cControl.ColProfiles(pProfileSym.Name)
            cmbSurface.Text = pInter.Surface
        Catch ex As Exception
            ' An exception ends the loading at the failing line, so later controls keep their
            ' designer values; it is logged, not rethrown.
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Me.Name + ":initInterLineProperties", False)
        End Try
    End Sub

    ''' <summary>
    ''' The chosen colour lives only in the button's BackColor until Apply copies it into the
    ''' profile.
    ''' </summary>
    Private Sub btnLineColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLineColor.Click
        Try

            ColorDialog.Color = btnLineColor.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnLineColor.BackColor = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The button previews the label, so both its font and its ForeColor carry the choice.
    ''' </summary>
    Private Sub btnLabelFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLabelFont.Click
        Try

            FontDialog.Font = btnLabelFont.Font
            FontDialog.Color = btnLabelFont.ForeColor
            If FontDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                btnLabelFont.Font = FontDialog.Font
                btnLabelFont.ForeColor = FontDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Also paints the font button's background so the label preview shows the chosen backdrop.
    ''' </summary>
    Private Sub btnLabelBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLabelBack.Click
        Try

            ColorDialog.Color = btnLabelBack.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnLabelBack.BackColor = ColorDialog.Color
                btnLabelFont.BackColor = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnLabelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLabelLine.Click
        Try

            ColorDialog.Color = btnLabelLine.BackColor
            If ColorDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                btnLabelLine.BackColor = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Apply leaves the dialog open, so changes can be applied again and again; errors inside
    ''' updateSettings are logged there.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try

            updateSettings()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try

            ' Close always reports Cancel, whether or not Apply was used.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies every control back into workProfile, recomputes intersection paths if the surface
    ''' changed, and then has the main form redraw the symbol by profile name.
    ''' </summary>
    Private Sub updateSettings()
        Try
            workProfile.line.style = ZalsaZo.profileHelper.getDashStyle(cmbLineType.Text)
            workProfile.line.color = btnLineColor.BackColor
            ' Leaves the width unchanged when no thickness is selected.
            If cmbLineThickness.SelectedItem IsNot Nothing Then workProfile.line.width = CInt(cmbLineThickness.SelectedItem.ToString)
            workProfile.layerSymbol = optLayer.Checked
            workProfile.symbol.labelFont = btnLabelFont.Font
            workProfile.symbol.labelColor = btnLabelFont.ForeColor
            workProfile.symbol.labelBackDisplay = chkLabelBack.Checked
            workProfile.symbol.labelBackground = btnLabelBack.BackColor
            workProfile.symbol.labelBorder = btnLabelLine.BackColor
            If chkLabels.Checked = True Then
                workProfile.symbol.labelVisible = ShowFieldValues.symbol
            Else
                workProfile.symbol.labelVisible = ShowFieldValues.none
            End If
            ' Label Position
            Dim LabelPosition As Integer
            ' If no option is checked, LabelPosition stays 0.
            If opt1.Checked = True Then
                LabelPosition = 1
            ElseIf opt2.Checked = True Then
                LabelPosition = 2
            ElseIf opt3.Checked = True Then
                LabelPosition = 3
            ElseIf opt4.Checked = True Then
                LabelPosition = 4
            ElseIf opt5.Checked = True Then
                LabelPosition = 5
            ElseIf opt6.Checked = True Then
                LabelPosition = 6
            ElseIf opt7.Checked = True Then
                LabelPosition = 7
            ElseIf opt8.Checked = True Then
                LabelPosition = 8
            ElseIf opt9.Checked = True Then
                LabelPosition = 9
            End If
            ' Label location
            Dim LabelLocation As Integer
            ' Text outside the three entries counts as Left (0); the result mirrors the decoding
            ' in initInterLineProperties, so Right with opt7 gives 20 + 7 = 27.
            If cmbLocationOnLine.Text = "Left" Then
                LabelLocation = 0
            ElseIf cmbLocationOnLine.Text = "Middle" Then
                LabelLocation = 10
            ElseIf cmbLocationOnLine.Text = "Right" Then
                LabelLocation = 20
            End If
            workProfile.symbol.labelPosition = LabelLocation + LabelPosition

            Dim pInter As ZalsaZo.pInter = _mainForm.cControl.ColProfiles(workProfile.Name)
            ' Paths are recomputed only when a non-empty surface differs from the stored one.
            If cmbSurface.Text <> "" AndAlso pInter.Surface <> cmbSurface.Text Then
                pInter.Surface = cmbSurface.Text
                ' The new surface name is used as a key into ColProfiles to find the profile that
                ' the paths are computed against.
                Dim pProfile As ZalsaZo.Profile = _mainForm.cControl.ColProfiles(pInter.Surface)
                ETSProfiles.ETS_calculateInterPaths(pInter, pProfile)
            End If
            ' Update the line
            _mainForm.updateProfileSymbol(workProfile.Name, False)

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Me.Name + ":updateSettings", False)
        End Try
    End Sub

    ''' <summary>
    ''' The line-type names are later passed to getDashStyle, and thickness runs from 1 to 10.
    ''' </summary>
    Private Sub populateValues()
        Try

            cmbLineType.Items.Add("Solid")
            cmbLineType.Items.Add("Dash")
            cmbLineType.Items.Add("Dot")
            cmbLineType.Items.Add("DashDot")
            cmbLineType.Items.Add("DashDotDot")

            Me.cmbLocationOnLine.Items.Add("Left")
            Me.cmbLocationOnLine.Items.Add("Middle")
            Me.cmbLocationOnLine.Items.Add("Right")

            For i As Integer = 1 To 10
                cmbLineThickness.Items.Add(i.ToString)
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the line colour button hidden and disabled whenever the layer option is chosen.
    ''' </summary>
    Private Sub optLayer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLayer.CheckedChanged
        Try

            If optLayer.Checked = True Then
                btnLineColor.Visible = False
                btnLineColor.Enabled = False
            Else
                btnLineColor.Visible = True
                btnLineColor.Enabled = True
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
