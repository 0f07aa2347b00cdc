' Edits the point and label symbology of one interpoint profile layer, and chooses which surface
' its interpoint values are taken from. The caller builds the form with the main profile form,
' then calls initInterPointProperties. That call keeps the symbology in workProfile, fills the
' lists and copies the stored settings onto the controls. Until Apply, the chosen colors and font
' live only in the buttons' BackColor, ForeColor and Font. Apply writes them back into
' workProfile, recalculates intersects if the surface changed, and asks the main form to redraw.
' Close writes nothing.
Option Strict Off
Option Explicit On

Public Class frmETS_InterPointOptions

    ''' <summary>
    ''' Gives access to cControl's name and profile collections and to updateProfileSymbol; it is
    ''' set only by the constructor, so init and Apply both depend on it.
    ''' </summary>
    Private _mainForm As frmETS_Profile
    ''' <summary>
    ''' Set by initInterPointProperties; updateSettings writes the control values into this object,
    ''' so init must run before Apply or the first assignment fails and is logged.
    ''' </summary>
    Public workProfile As ZalsaZo.profileSymbology

    Public Sub New(ByRef mainForm As frmETS_Profile)
        InitializeComponent()
        _mainForm = mainForm
    End Sub

    ''' <summary>
    ''' Items are appended to the point type, size and surface lists without clearing, so each
    ''' further call adds every list entry again.
    ''' </summary>
    Public Sub initInterPointProperties(ByRef pProfileSym As ZalsaZo.profileSymbology)

        Try
            ' populateValues runs next so the size and type entries exist before the stored values
            ' are matched against them.
            Me.workProfile = pProfileSym

            'Populate combo-boxes list with values
            'from local variables
            Call populateValues()

            'Get current profile layer settings
            'from profile symbology
            txtLayerName.Text = pProfileSym.Name
            cmbPointType.Text = pProfileSym.symbol.Type.ToString
            ' Setting Text on a ComboBox selects the matching item when one exists: a stored Size
            ' of 4 selects "4", but 12 matches nothing, leaving SelectedItem empty, which later
            ' makes Apply fail at the size step.
            cmbPointSize.Text = pProfileSym.symbol.Size.ToString
            btnPointLine.BackColor = pProfileSym.symbol.Border.color
            btnPointFill.BackColor = pProfileSym.symbol.Fill.pColor
            ' The fill and border colors are held as the buttons' back colors, which is where
            ' updateSettings reads them back from.
            optLayer.Checked = pProfileSym.layerSymbol

            'Code to suppor specific selection of surface to display
            'related interpoint values
            Dim pProfiles As ZalsaZo.pInter
            Dim profile As ZalsaZo.layerDef

            'Get current label settings
            btnLabelFont.Font = pProfileSym.symbol.labelFont
            btnLabelFont.ForeColor = pProfileSym.symbol.labelColor
            chkLabelBack.Checked = pProfileSym.symbol.labelBackDisplay
            btnLabelBack.BackColor = pProfileSym.symbol.labelBackground
            btnLabelLine.BackColor = pProfileSym.symbol.labelBorder
            ' Any nonzero labelVisible ticks the box; on Apply it is written back as either
            ' ShowFieldValues.symbol or ShowFieldValues.none.
            chkLabels.Checked = Not (pProfileSym.symbol.labelVisible = 0)

            ' Positions 1 to 9 map to opt1 to opt9; any other value checks no option here.
            If pProfileSym.symbol.labelPosition = 1 Then
                opt1.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 2 Then
                opt2.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 3 Then
                opt3.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 4 Then
                opt4.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 5 Then
                opt5.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 6 Then
                opt6.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 7 Then
                opt7.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 8 Then
                opt8.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 9 Then
                opt9.Checked = True
            End If

            ' Only entries whose pType equals "Surface" exactly are offered, so the surface list
            ' holds surface names only.
            For Each profile In _mainForm.cControl.colNames
                If profile.pType = "Surface" Then
                    cmbSurface.Items.Add(profile.pName)
                End If
            Next

            ' The interpoint's profile entry is looked up by the layer name; its Surface holds the
            ' name of the surface it is related to.
            pProfiles = _mainForm.cControl.ColProfiles(pProfileSym.Name)
            ' If the stored surface is not a listed Surface name, nothing is selected and Text is
            ' empty, so Apply will keep the stored surface.
            cmbSurface.Text = pProfiles.Surface

        Catch ex As Exception
            ' The error text, with the version string appended, is logged under the form name and
            ' method, and initialisation stops at the failing step.
            Dim msgString As String = ex.Message & ET_GetVerString()
            Dim modVar As String = Me.Name & ":initInterPointProperties"

            ET_WriteLogEntry(msgString, modVar, False)
        End Try
    End Sub

    Private Sub btnPointFill_Click(sender As System.Object, e As System.EventArgs) Handles btnPointFill.Click
        'Purpose: Handles Interpoint color change
        '-----------------------------------------------------------
        'Returns: Pass
        '-----------------------------------------------------------

        Try

            ' Seeding the dialog with the current color means Cancel leaves the button, and so the
            ' pending setting, unchanged.
            ColorDialog.Color = btnPointFill.BackColor
            If ColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

                btnPointFill.BackColor = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnPointLine_Click(sender As System.Object, e As System.EventArgs) Handles btnPointLine.Click
        'Purpose: Handles Interpoint color change
        '-----------------------------------------------------------
        'Returns: Pass
        '-----------------------------------------------------------

        Try

            ColorDialog.Color = btnPointLine.BackColor
            If ColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

                btnPointLine.BackColor = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnLabelFont_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelFont.Click
        'Purpose: Handles Label font change
        '-----------------------------------------------------------
        'Returns: Pass
        '-----------------------------------------------------------

        Try

            ' The dialog starts from the current label font and color; on OK both are kept on the
            ' button until Apply.
            FontDialog.Font = btnLabelFont.Font
            FontDialog.Color = btnLabelFont.ForeColor
            If FontDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

                btnLabelFont.Font = FontDialog.Font
                btnLabelFont.ForeColor = FontDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnLabelBack_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelBack.Click
        'Purpose: Handles Label backcolor change
        '-----------------------------------------------------------
        'Returns: Pass
        '-----------------------------------------------------------

        Try

            ColorDialog.Color = btnLabelBack.BackColor
            If ColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

                btnLabelBack.BackColor = ColorDialog.Color
                ' The label background is also painted behind the font button so the font sample
                ' shows on it; init does not do this, so the preview appears only after a change.
                btnLabelFont.BackColor = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnLabelLine_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelLine.Click
        'Purpose: Handles Label line change
        '-----------------------------------------------------------
        'Returns: Pass
        '-----------------------------------------------------------

        Try

            ColorDialog.Color = btnLabelLine.BackColor
            If ColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

                btnLabelLine.BackColor = ColorDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click
        'Purpose: To update changes
        '-----------------------------------------------------------
        'Returns: Pass
        '-----------------------------------------------------------

        Try
            ' updateSettings logs its own errors; this Try only catches what escapes that call.
            Call updateSettings()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        'Purpose: To handle form termination
        '-----------------------------------------------------------
        'Returns: Pass
        '-----------------------------------------------------------

        Try
            ' The result is Cancel whenever this button closes the form, even after Apply has
            ' already committed changes.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub updateSettings()
        'Sub: updateSettings()
        'Purpose: Update profile symbology settings
        'Inputs: Pass
        'Returns: Pass
        '---------------------------------------------------------------
        Dim pProfiles As ZalsaZo.pInter
        Dim baseProfiles As ZalsaZo.Profile

        Try

            'Populate profile symbology element with user
            'configured style from GUI form
            Me.workProfile.symbol.Type = ZalsaZo.profileHelper.getSymbolType(cmbPointType.Text)
            ' CType parses the selected size string; if no item is selected, the call fails and
            ' the remaining settings below are not written, though Type above already is.
            Me.workProfile.symbol.Size = CType(cmbPointSize.SelectedItem.ToString, Integer)

            Me.workProfile.symbol.Fill.pColor = btnPointFill.BackColor
            Me.workProfile.symbol.Border.color = btnPointLine.BackColor
            Me.workProfile.layerSymbol = optLayer.Checked

            Me.workProfile.symbol.labelFont = btnLabelFont.Font
            Me.workProfile.symbol.labelColor = btnLabelFont.ForeColor
            Me.workProfile.symbol.labelBackDisplay = chkLabelBack.Checked
            Me.workProfile.symbol.labelBackground = btnLabelBack.BackColor
            Me.workProfile.symbol.labelBorder = btnLabelLine.BackColor
            ' Unticked labels become ShowFieldValues.none, ticked ones ShowFieldValues.symbol.
            If chkLabels.Checked Then
                Me.workProfile.symbol.labelVisible = ShowFieldValues.symbol
            Else
                Me.workProfile.symbol.labelVisible = ShowFieldValues.none
            End If

            ' If no option is checked, labelPosition keeps its previous value.
            If opt1.Checked Then
                Me.workProfile.symbol.labelPosition = 1
            ElseIf opt2.Checked Then
                Me.workProfile.symbol.labelPosition = 2
            ElseIf opt3.Checked Then
                Me.workProfile.symbol.labelPosition = 3
            ElseIf opt4.Checked Then
                Me.workProfile.symbol.labelPosition = 4
            ElseIf opt5.Checked Then
                Me.workProfile.symbol.labelPosition = 5
            ElseIf opt6.Checked Then
                Me.workProfile.symbol.labelPosition = 6
            ElseIf opt7.Checked Then
                Me.workProfile.symbol.labelPosition = 7
            ElseIf opt8.Checked Then
                Me.workProfile.symbol.labelPosition = 8
            ElseIf opt9.Checked Then
                Me.workProfile.symbol.labelPosition = 9
            End If

            'Code modified to support different surface to show
            'related profile values for each interpoint.
            'First locate interpoint related surface 
            pProfiles = _mainForm.cControl.ColProfiles(Me.workProfile.Name)

            ' Empty text (a stored surface that was not listed) or an unchanged name skips
            ' recalculation. For example, stored "Ground" with "Bedrock" chosen reassigns the
            ' surface and recalculates the intersects.
            If cmbSurface.Text <> "" AndAlso pProfiles.Surface <> cmbSurface.Text Then

                'Then re-assign surface and re-calculate intersects
                pProfiles.Surface = cmbSurface.Text
                ' The base profile is looked up by the newly assigned surface name, so the
                ' assignment above must come first.
                baseProfiles = _mainForm.cControl.ColProfiles(pProfiles.Surface)
                ' The interpoint paths are recomputed against the new surface profile, updating
                ' the entry fetched from ColProfiles.
                ETSProfiles.ETS_calculateInterPaths(pProfiles, baseProfiles)

            End If

            'Now update GUI to reflect changes in symbology
            _mainForm.updateProfileSymbol(Me.workProfile.Name, False)

        Catch ex As Exception
            Dim msgString As String = ex.Message & ET_GetVerString()
            Dim modVar As String = Me.Name & ":updateSettings"

            ET_WriteLogEntry(msgString, modVar, False)
        End Try

    End Sub

    Private Sub populateValues()
        'Sub: popluateValues()
        'Purpose: Populate all form values
        'Inputs: Pass
        'Returns: Pass
        '---------------------------------------------------------------

        Try

            'Set selections on point type combobox
            cmbPointType.Items.Add("Square")
            ' These names are the strings passed to getSymbolType on Apply.
            cmbPointType.Items.Add("Diamond")
            cmbPointType.Items.Add("Triangle")
            cmbPointType.Items.Add("Circle")
            cmbPointType.Items.Add("Plus")
            cmbPointType.Items.Add("Star")
            cmbPointType.Items.Add("TriangleDown")

            'Set selections on point size combobox
            For i As Integer = 1 To 10
                ' Sizes are stored as strings 1 to 10; Apply converts the selected string back to
                ' an Integer, so only this range can be applied.
                cmbPointSize.Items.Add(i.ToString)
            Next

        Catch ex As Exception
            Dim msgString As String = ex.Message & ET_GetVerString()
            Dim modVar As String = Me.Name & ":populateValues"

            ' A failure here is logged, and init then goes on to set the controls from the stored
            ' profile.
            ET_WriteLogEntry(msgString, modVar, False)
        End Try
    End Sub
End Class
