' Adds the profile window's menu and toolbar handlers: cross-section animation along the profile
' line, rotation of the visibility line, dialogs that draw the profile on the map view or layout,
' property pages for each chart item, saving on close, and the table-of-contents tree setup. The
' cross-section handler sets the shared route state (routePolyline, routePosition,
' routeCrossSecStep, routeCrossSecLength, bAnimation). The animation buttons then move
' routePosition along the route and call ETS_MoveCrossSection. checkAniTools enables each button
' from where the position lies. The rotation handlers turn _polyline about its start point and
' call rotateVisibility after each turn. The long loops call Application.DoEvents so a stop click
' can set rotStop or animStop.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ZaldeRia.ZalsaZo

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

#Region "Add cross sections to profile"
    Private Sub tsmCrossSections_Click(sender As Object, e As EventArgs) Handles tsmCrossSections.Click

        Try
            ' The dialog's defaults come from the profile line's length. For a length of 1234.5,
            ' the label shows "1234.50", the cross-section length defaults to 10% ("123") and the
            ' step to 5% ("62"), with F0 rounding to whole units.
            Dim frmCSOptions As New frmETS_CrossSection

            frmCSOptions.labLength.Text = _polyline.Length.ToString("F2")
            frmCSOptions.txtCross.Text = (_polyline.Length * 0.1).ToString("F0")
            frmCSOptions.txtLength.Text = (_polyline.Length * 0.05).ToString("F0")
            ' Places the dialog 20 px right of and 40 px below this form's corner, clamped so
            ' neither coordinate is negative. The other dialog handlers place their dialogs the
            ' same way.
            Dim upperleft As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If upperleft.X < 0 Then upperleft.X = 0
            If upperleft.Y < 0 Then upperleft.Y = 0
            frmCSOptions.Location = upperleft
            If frmCSOptions.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The text box strings are converted implicitly when stored, so non-numeric input
                ' throws and is logged by the Catch below. The animation always starts at the
                ' route's beginning.
                routeCrossSecLength = frmCSOptions.txtCross.Text
                routeCrossSecStep = frmCSOptions.txtLength.Text
                routePosition = 0

                ' Draw cross section at 'routePosition'
                Dim pPoints As IPointCollection = _polyline
                ' Only the first two vertices of the profile line are used to build the segment
                ' passed to ETS_GetCrossSection, so a line with fewer than two points draws
                ' nothing.
                If pPoints.PointCount >= 2 Then
                    Dim pStartPoint As IPoint = pPoints.Point(0)
                    Dim pEndPoint As IPoint = pPoints.Point(1)
                    Dim pCrossLine As ILine = New Line
                    pCrossLine.PutCoords(pStartPoint, pEndPoint)

                    Dim pCrossPolyline As IPolyline = ETS_GetCrossSection(pCrossLine)

                    ' Draw route polyline and cross section line
                    routePolyline = _polyline
                    ' Earlier cross-section graphics are removed first so only the current one is
                    ' shown. The route goes under its own tag so aniStop can delete it separately
                    ' from the moving cross-section graphics.
                    ETS_DeleteGraphicElements("ETSCrossSectionLineGraphic", True, False)
                    ETS_DrawPolyline(routePolyline, True, "ETSCrossSectionLineRoute", 0, 2, 0)
                    ETS_DrawPolyline(pCrossPolyline, True, "ETSCrossSectionLineGraphic", 16711680, 1, 0)
                    ETS_DrawPoint(pCrossPolyline.FromPoint, True, "ETSCrossSectionLineGraphic", 2, 65280, 0)
                    ETS_DrawPoint(pCrossPolyline.ToPoint, True, "ETSCrossSectionLineGraphic", 2, 16711680, 0)

                    ' Adjust chart to cross section's length
                    Dim paneDef As chartDetails = cControl.chartPane
                    paneDef.xMin = 0
                    paneDef.xMax = pCrossPolyline.Length
                    paneDef.scaleX = paneDef.paneWidth / paneDef.xMax
                    paneDef.offsetX = 0
                    cControl.chartPane = paneDef

                    ' The flag is set before newProfile is called, so it already reads True while
                    ' the chart is rebuilt for the cross section. checkAniTools then finds
                    ' position 0 and enables only the forward buttons.
                    bAnimation = True
                    ' Asign cross section to 'newProfile'
                    newProfile(pCrossPolyline)
                    checkAniTools()
                    aniToolbar.Visible = True
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tsmCrossSections_Click", False)
        End Try
    End Sub
#End Region

#Region "Draw profile on view"
    Private Sub tsmDrawProfileOnView_Click(sender As Object, e As EventArgs) Handles tsmDrawProfileOnView.Click
        Try
            Dim frmProfOnView As New frmETS_ProfileOnView(Me)
            ' Only layers of type "Surface" are offered in the dialog's surface list.
            For Each profDef As layerDef In cControl.colNames
                If profDef.pType = "Surface" Then frmProfOnView.cmbSurface.Items.Add(profDef.pName)
            Next
            frmProfOnView.pPolyline = _polyline
            Dim upperleft As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If upperleft.X < 0 Then upperleft.X = 0
            If upperleft.Y < 0 Then upperleft.Y = 0
            frmProfOnView.Location = upperleft
            frmProfOnView.ShowDialog()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tsmDrawProfileOnView_Click", False)
        End Try
    End Sub
#End Region

#Region "Draw Profile On Layout"
    Private Sub tsmDrawProfileOnLayout_Click(sender As Object, e As EventArgs) Handles tsmDrawProfileOnLayout.Click
        Try
            Dim drawProfileLayForm As New frmETS_ProfileOnLayout(Me)
            drawProfileLayForm.pPolyline = _polyline
            Dim upperleft As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If upperleft.X < 0 Then upperleft.X = 0
            If upperleft.Y < 0 Then upperleft.Y = 0
            drawProfileLayForm.Location = upperleft
            drawProfileLayForm.ShowDialog()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tsmDrawProfileOnLayout_Click", False)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Hands the new item to the chart control, then reloads the tree from colNames so the table of
    ''' contents lists it.
    ''' </summary>
    Public Sub addNewProfile(ByVal newProfile As Object)
        Try
            cControl.addProfile(newProfile)
            tlvTOC.SetObjects(cControl.colNames)
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":addNewProfile", False)
        End Try
    End Sub

    ''' <summary>
    ''' Yes saves to the current project file, or asks for a file name when none is set. No closes
    ''' without saving, and Cancel stops the close. If the user cancels the save file dialog, the
    ''' form still closes unsaved.
    ''' </summary>
    Private Sub frmETS_Profile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim pMxDoc As IMxDocument = m_App.Document
        Try
            Dim result As MsgBoxResult = MsgBox("Do you want to save the project?", MsgBoxStyle.YesNoCancel)
            If result = MsgBoxResult.Yes Then
                If _projectFileName <> String.Empty Then
                    ' ETS_SaveProject reports success as a Boolean, and failures are reported to
                    ' the user only by message, with details left in the log.
                    Dim projectFile As Boolean = ETS_SaveProject(_projectFileName, _displayType, cControl)
                    If projectFile = True Then
                        MsgBox("Project saved in file " & _projectFileName)
                    Else
                        MsgBox("Error saving the project. See Log file for details.")
                    End If
                Else
                    If sfdProject.ShowDialog = DialogResult.OK Then
                        Dim projectFile As Boolean = ETS_SaveProject(sfdProject.FileName, _displayType, cControl)
                        If projectFile = True Then
                            MsgBox("Project saved in file " & sfdProject.FileName)
                        Else
                            MsgBox("Error saving the project. See Log file for details.")
                        End If
                    End If
                End If
            ElseIf result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If

            ' When the form really closes, every graphic in the focus map tagged
            ' "ET_Profile_Graphic" has its tag cleared, so later profile windows no longer treat
            ' it as theirs. The graphics themselves stay on the map.
            If Not (e.Cancel) Then
                Dim pGraphicContainer As IGraphicsContainer = pMxDoc.FocusMap
                ' Reset is required before the first Next so the enumeration starts at the first
                ' element. Next returns Nothing after the last one, which ends the loop.
                pGraphicContainer.Reset()
                Dim pElement As IElement = pGraphicContainer.Next
                Do Until pElement Is Nothing
                    Dim pElementProp As IElementProperties2 = pElement
                    Dim pCustomProperty As Object = pElementProp.CustomProperty
                    If Not pCustomProperty Is Nothing Then
                        Dim customPropertyValue As String = pCustomProperty.ToString

                        If customPropertyValue = "ET_Profile_Graphic" Then
                            pElementProp.CustomProperty = Nothing
                        End If
                    End If
                    pElement = pGraphicContainer.Next
                Loop
                ' Returns focus to the hosting application's main window.
                SetForegroundWindow(m_App.hWnd)
            End If

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":frmETSProfile_FormClosed", False)
        Finally
            ' Releases the document reference whether or not an exception occurred.
            pMxDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens the options dialog that matches the kind of chart item named profName, but only when
    ''' its stored symbology is a profileSymbology. Items of any other kind, or a pInter whose Type
    ''' is neither "Point" nor "Polyline", open nothing. After an OK, the form is repainted to show
    ''' the new settings.
    ''' </summary>
    Private Sub openPropertyPage(ByVal profName As String)
        Try
            Dim upperleft As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If TypeOf (cControl.ColSymbology(profName)) Is profileSymbology Then
                Dim profSymbFromChart As profileSymbology = cControl.ColSymbology(profName)
                If TypeOf (cControl.ColProfiles(profName)) Is Profile Then
                    Dim profOptions As New frmETS_ProfileOptions(Me)
                    profOptions.initProfileProperties(profSymbFromChart)
                    profOptions.Location = upperleft
                    If profOptions.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.Refresh()
                    End If
                ElseIf TypeOf (cControl.ColProfiles(profName)) Is pInter Then
                    Dim pInterForm As pInter = cControl.ColProfiles(profName)
                    If pInterForm.Type = "Point" Then
                        Dim interPointOptions As New frmETS_InterPointOptions(Me)
                        interPointOptions.initInterPointProperties(profSymbFromChart)
                        interPointOptions.Location = upperleft
                        If interPointOptions.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Me.Refresh()
                        End If
                    ElseIf pInterForm.Type = "Polyline" Then
                        Dim interLineOptions As New frmETS_InterLineOptions(Me)
                        interLineOptions.initInterLineProperties(profSymbFromChart)
                        interLineOptions.Location = upperleft
                        If interLineOptions.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Me.Refresh()
                        End If
                    End If
                ElseIf TypeOf (cControl.ColProfiles(profName)) Is pPoint Then
                    Dim pointpointForm As pPoint = cControl.ColProfiles(profName)
                    ' This dialog gets the item name instead of a symbology object, so it looks up
                    ' its own settings.
                    Dim pointptOptions As New frmETS_PointPointOptions(Me, profName)
                    pointptOptions.Location = upperleft
                    If pointptOptions.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.Refresh()
                    End If
                End If

            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":openPropertyPage", False)
        End Try
    End Sub

#Region "Visibility Tools"
    Private Sub visRotateClock_Click(sender As Object, e As EventArgs) Handles visRotateClock.Click
        Try
            ' Converts the configured step from degrees to radians. The minus sign turns the line
            ' clockwise, since positive angles in ITransform2D.Rotate turn counterclockwise. A 10°
            ' setting gives about -0.1745 rad.
            Dim rotAngle As Double = -1 * My.Settings.VisRotationAngle * Math.PI / 180
            Dim pBasePoint As IPoint = _polyline.FromPoint
            ' The polyline is rotated in place about its own start point, so the start stays fixed
            ' and only the direction changes. It is then assigned back before rotateVisibility
            ' reads it.
            Dim pTransform As ITransform2D = _polyline
            pTransform.Rotate(pBasePoint, rotAngle)
            _polyline = pTransform

            rotateVisibility()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":visRotateClock_Click", False)
        End Try
    End Sub

    Private Sub visRotateBack_Click(sender As Object, e As EventArgs) Handles visRotateBack.Click
        Try
            Dim rotAngle As Double = My.Settings.VisRotationAngle * Math.PI / 180
            Dim pBasePoint As IPoint = _polyline.FromPoint
            Dim pTransform As ITransform2D = _polyline
            pTransform.Rotate(pBasePoint, rotAngle)
            _polyline = pTransform

            rotateVisibility()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":visRotateBack_Click", False)
        End Try
    End Sub

    Private Sub visRotClock360_Click(sender As Object, e As EventArgs) Handles visRotClock360.Click
        Try
            Dim rotAngle As Double = -1 * My.Settings.VisRotationAngle * Math.PI / 180
            Dim pBasePoint As IPoint = _polyline.FromPoint
            rotStop = False
            ' Assigning the Double quotient to an Integer rounds it. A 10° step gives 36 turns for
            ' a full circle, while a 7° step gives 360 / 7 ≈ 51.43, so 51 turns and 357°.
            Dim rotTimes As Integer = 360 / My.Settings.VisRotationAngle
            For i As Integer = 1 To rotTimes
                ' rotStop is checked before each turn. The DoEvents call at the end of each pass
                ' lets a click on visRotStop set it, ending the loop with the line left at its
                ' last angle.
                If rotStop Then Exit For
                Dim pTransform As ITransform2D = _polyline
                pTransform.Rotate(pBasePoint, rotAngle)
                _polyline = pTransform
                rotateVisibility()
                Application.DoEvents()
            Next
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":visRotClock360_Click", False)
        End Try
    End Sub

    Private Sub visRotBack360_Click(sender As Object, e As EventArgs) Handles visRotBack360.Click
        Try
            Dim rotAngle As Double = My.Settings.VisRotationAngle * Math.PI / 180
            Dim pBasePoint As IPoint = _polyline.FromPoint
            rotStop = False
            ' The same turn count as the clockwise loop, but with a positive angle so the line
            ' turns counterclockwise.
            Dim rotTimes As Integer = 360 / My.Settings.VisRotationAngle
            For i As Integer = 1 To rotTimes
                If rotStop Then Exit For
                Dim pTransform As ITransform2D = _polyline
                pTransform.Rotate(pBasePoint, rotAngle)
                _polyline = pTransform
                rotateVisibility()
                Application.DoEvents()
            Next
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":visRotBack360_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the flag. A running full-circle loop sees it at its next pass.
    ''' </summary>
    Private Sub visRotStop_Click(sender As Object, e As EventArgs) Handles visRotStop.Click
        rotStop = True
    End Sub

    Private Sub visExtent_Click(sender As Object, e As EventArgs) Handles visExtent.Click
        Try
            updateVisibility()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":visExtent_Click", False)
        End Try
    End Sub
#End Region

#Region "Animation Tools"
    Private Sub aniStepFore_Click(sender As Object, e As EventArgs) Handles aniStepFore.Click
        Try
            'Move position 'routeCrossSecStep' m. forward
            Dim routeLen As Double = routePolyline.Length
            ' Steps are clamped to the route's end so the position equals routePolyline.Length
            ' exactly, which is what checkAniTools tests to disable the forward buttons. With a
            ' 100-unit route and a 30-unit step, the position runs 0, 30, 60, 90, 100.
            If routePosition + routeCrossSecStep > routeLen Then
                routePosition = routeLen
            Else
                routePosition = routePosition + routeCrossSecStep
            End If
            ETS_MoveCrossSection()
            checkAniTools()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":aniStepFore_Click", False)
        End Try
    End Sub

    Private Sub aniStepBack_Click(sender As Object, e As EventArgs) Handles aniStepBack.Click
        Try
            'Move position 'routeCrossSecStep' m. backward
            If routePosition - routeCrossSecStep <= 0 Then
                routePosition = 0
            Else
                routePosition = routePosition - routeCrossSecStep
            End If
            ETS_MoveCrossSection()
            checkAniTools()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":aniStepBack_Click", False)
        End Try
    End Sub

    Private Sub aniPlayFore_Click(sender As Object, e As EventArgs) Handles aniPlayFore.Click
        Try
            Dim routeLen As Double = routePolyline.Length
            animStop = False
            aniPause.Enabled = True
            ' Advances step by step until the end of the route, redrawing at each step. DoEvents
            ' lets aniPause set animStop between steps. On a pause, the loop exits early with only
            ' aniPause disabled. aniPause_Click then runs checkAniTools itself.
            While routePosition < routeLen
                If animStop = True Then
                    aniPause.Enabled = False
                    Exit Sub
                End If
                If routePosition + routeCrossSecStep > routeLen Then
                    routePosition = routeLen
                Else
                    routePosition = routePosition + routeCrossSecStep
                End If
                ETS_MoveCrossSection()
                Application.DoEvents()
            End While
            checkAniTools()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":aniPlayFore_Click", False)
        End Try
    End Sub

    Private Sub aniPlayBack_Click(sender As Object, e As EventArgs) Handles aniPlayBack.Click
        Try
            animStop = False
            aniPause.Enabled = True
            ' Mirror of forward play. With a 100-unit route and a 30-unit step, it moves 100, 70,
            ' 40, 10, 0 and stops at the route's start.
            While routePosition > 0
                If animStop = True Then
                    aniPause.Enabled = False
                    Exit Sub
                End If
                If routePosition - routeCrossSecStep <= 0 Then
                    routePosition = 0
                Else
                    routePosition = routePosition - routeCrossSecStep
                End If
                ETS_MoveCrossSection()
                Application.DoEvents()
            End While
            checkAniTools()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":aniPlayBack_Click", False)
        End Try
    End Sub

    Private Sub aniPause_Click(sender As Object, e As EventArgs) Handles aniPause.Click
        Try
            animStop = True
            checkAniTools()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":aniPause_Click", False)
        End Try
    End Sub

    Private Sub aniStop_Click(sender As Object, e As EventArgs) Handles aniStop.Click
        Try
            'Stop animation and return chart back to initial status
            Dim pPolyline As IPolyline = routePolyline
            ' Stopping also resets the position and step settings and hides the toolbar, so the
            ' next cross-section session starts fresh from the dialog.
            animStop = True
            routePosition = 0
            routeCrossSecLength = 0
            routeCrossSecStep = 0
            aniToolbar.Visible = False
            ' Delete cross section line on view
            ETS_DeleteGraphicElements("ETSCrossSectionLineGraphic", True, False)
            ETS_DeleteGraphicElements("ETSCrossSectionLineRoute", True, False)
            ' Initial status
            ETS_DrawPolyline(pPolyline, True, "ETSCrossSectionLineGraphic", 16711680, 1, 0)
            routePolyline = Nothing
            ' The flag is cleared before newProfile is called, so the chart is rebuilt as a normal
            ' profile along the whole route.
            bAnimation = False
            newProfile(pPolyline)
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":aniStop_Click", False)
        End Try
    End Sub

    Private Sub aniExtent_Click(sender As Object, e As EventArgs) Handles aniExtent.Click
        Try
            ' Starts from the chart's current height range and only widens it. Profile items and
            ' pPoint items can lower the minimum or raise the maximum, while pPoint values equal
            ' to dNoData are ignored. The chart is reconfigured only when the range actually grew.
            Dim minNewHeight As Single = cControl.minHeight
            Dim maxNewHeight As Single = cControl.maxHeight

            For Each profile As Object In cControl.ColProfiles
                If TypeOf (profile) Is Profile Then
                    Dim pProfile As Profile = profile
                    If CSng(pProfile.MinHeight) < minNewHeight Then minNewHeight = CSng(pProfile.MinHeight)
                    If CSng(pProfile.MaxHeight) > maxNewHeight Then maxNewHeight = CSng(pProfile.MaxHeight)
                ElseIf TypeOf (profile) Is pPoint Then
                    Dim ppointDef As pPoint = profile
                    If ppointDef.MinHeight <> dNoData AndAlso CSng(ppointDef.MinHeight) < minNewHeight Then minNewHeight = CSng(ppointDef.MinHeight)
                    If ppointDef.MaxHeight <> dNoData AndAlso CSng(ppointDef.MaxHeight) > maxNewHeight Then maxNewHeight = CSng(ppointDef.MaxHeight)
                End If
            Next
            If minNewHeight < cControl.minHeight Or maxNewHeight > cControl.maxHeight Then cControl.configAnimationExtent(minNewHeight, maxNewHeight)
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":visExtent_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the buttons from the current position: at 0 only forward moves, at exactly the route
    ''' length only backward moves, and anywhere between both. Pause is always disabled here because
    ''' no playback loop is running when this is called.
    ''' </summary>
    Private Sub checkAniTools()
        Try
            If routePosition = 0 Then
                aniStepBack.Enabled = False
                aniPlayBack.Enabled = False
                aniStepFore.Enabled = True
                aniPlayFore.Enabled = True
            ElseIf routePosition = routePolyline.Length Then
                aniStepBack.Enabled = True
                aniPlayBack.Enabled = True
                aniStepFore.Enabled = False
                aniPlayFore.Enabled = False
            Else
                aniStepBack.Enabled = True
                aniPlayBack.Enabled = True
                aniStepFore.Enabled = True
                aniPlayFore.Enabled = True
            End If
            aniPause.Enabled = False
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":checkAniTools", False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Configures the tree of chart items before loading it. The expansion, check state and tooltip
    ''' delegates have to be in place before SetObjects so the first drawing uses them.
    ''' </summary>
    Private Sub initTlvTOC()
        Try
            ' Set up delegates
            tlvTOC.CanExpandGetter = AddressOf tlvCanExpand
            tlvTOC.ChildrenGetter = AddressOf tlvExpand

            ' Handle how the icon and decoration are calculated
            TOC.ImageGetter = AddressOf tlvTocImageGetter

            ' Handle how the checkboxes are calculated
            tlvTOC.CheckStateGetter = AddressOf tlvTocCheckStateGetter
            tlvTOC.CheckStatePutter = AddressOf tlvTocCheckStatePutter

            ' Handle toolTip
            tlvTOC.CellToolTipGetter = AddressOf tlvTocTooltipGetter

            'Handle drag and drop
            Dim dropSink As New BrightIdeasSoftware.SimpleDropSink
            ' Drops are accepted only between rows, so dragging reorders items in the list rather
            ' than nesting one item under another.
            dropSink.CanDropBetween = True
            dropSink.CanDropOnItem = False
            dropSink.CanDropOnSubItem = False
            dropSink.CanDropOnBackground = False
            tlvTOC.DropSink = dropSink
            tlvTOC.DragSource = New BrightIdeasSoftware.SimpleDragSource

            Dim renderer As BrightIdeasSoftware.TreeListView.TreeRenderer = tlvTOC.TreeColumnRenderer
            renderer.IsShowLines = False
            tlvTOC.TreeColumnRenderer = renderer
            ' Tri-state checkboxes let a parent row show a mixed state when only some of its
            ' children are checked.
            tlvTOC.TriStateCheckBoxes = True

            tlvTOC.SetObjects(cControl.colNames)

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":initTlvTOC", False)
        End Try
    End Sub

End Class
