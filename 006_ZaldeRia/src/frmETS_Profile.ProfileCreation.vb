Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Output
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Location
Imports ZaldeRia.ZalsaZo
Imports System.Collections.Generic


Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
    Public WithEvents cControl As chartControl

    Public ReadOnly Property pPolyline() As IPolyline
        Get
            Return _polyline
        End Get
    End Property

    Public ReadOnly Property DisplayType() As String
        Get
            Return _displayType
        End Get
    End Property

    Private _imageListSmall As New ImageList

    Private _projectFileName As String = String.Empty
#End Region

    ''' <summary>
    ''' Creates a profile based on the input polyline. The parameter dType specifies the type of data that will be 
    ''' controlled by the form, when set to "Profile" normal profiles are built and when set to "Visibility" line
    ''' of sight analysis is performed.
    ''' </summary>
    ''' <param name="pPolyline"></param>
    ''' <param name="dType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pPolyline As IPolyline, ByVal dType As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' If no valid polyline was inputted, close the window.
            If pPolyline Is Nothing Then
                Close()
                Return
            End If

            ' If a valid polyline was inputted, assign it to the global variable.
            _polyline = pPolyline
            ' The ZAware flag decides whether an extra profile is built from the line's own Z
            ' values.
            Dim pZAware As IZAware = _polyline

            ' Assign the display type to the global variable.
            _displayType = dType

            ' Create a new chart control.
            cControl = New chartControl

            ' Give a control a name so it can be destroyed before the form is destroyed.
            cControl.Name = "ZalsaZo.chartControl"

            ' Clear the profile collection from any previous profile.
            cControl.ColProfiles = New Collection

            ' The mode string is compared exactly. A value other than "Visibility" or "Profile"
            ' builds no profile at all.
            If _displayType = "Visibility" Then

                ' If user wants to display visibility analysis, call the drawVisibility procedure 
                ' that does the visibility analysis and displays it on the profile and map.
                drawVisibility()

                ' Disable controls for surface profiles.
                Me.tsmAddSurface.Enabled = False
                Me.tsmAddLayer.Enabled = False
                Me.tsmLosSettings.Enabled = True

                ' Modify the caption.
                Me.Text = "ETS Line of sight"

            ElseIf _displayType = "Profile" Then

                ' If user wants to display a profile build profile and display it on the form.
                ' Get the profile from a z-aware polyline, if file is not z-aware build
                ' a polyline using the ZalsaZos form functionality.
                Dim colList As Collection

                ' If no profile layer is open, get straight profiles.
                colList = ETS_GzalsaZos(_polyline)

                ' If there are no profile layers build Z aware profiles if supported.
                If colList Is Nothing Then

                    ' Build a Z aware profile using Z-aware polylines.
                    If pZAware.ZAware Then

                        ' The key set is rebuilt, so only the Z profile is in the collection.
                        cControl.ColProfiles = New Collection

                        Dim UpSPprofile As Profile
                        UpSPprofile = ETS_GetPolylineZProfile(_polyline)

                        ' Collection.Add raises an exception on a duplicate key. Each profile is
                        ' keyed by its Name, which later lookups by layer name rely on.
                        cControl.ColProfiles.Add(UpSPprofile, UpSPprofile.Name)
                    Else

                        ' A line with no layers and no Z values has nothing to plot.
                        MsgBox("No valid profile was obtained.")
                        Me.Close()
                        Return
                    End If
                Else
                    ' Add the returned collection of profiles to the control.
                    cControl.ColProfiles = colList

                    ' If a valid profile was obtained and the line is z-aware add a surface profile
                    ' to te profile.
                    If pZAware.ZAware Then

                        Dim zProfile As Profile
                        zProfile = ETS_GetPolylineZProfile(_polyline)
                        ' If the Z profile's Name matches a profile already returned, Add throws.
                        ' The Catch then logs it, and the chart control is never added to the
                        ' form.
                        cControl.ColProfiles.Add(zProfile, zProfile.Name)
                    End If
                End If

                ' Configure the chart to accept the different types of profiles it will contain.
                cControl.configChart()

                ' Enable surface profile controls.
                Me.tsmAddSurface.Enabled = True
                Me.tsmAddLayer.Enabled = True
                Me.tsmLosSettings.Enabled = False

                ' Modify the caption.
                Me.Text = "ETS Profile"
            End If

            ' Configure control appearance and events.
            cControl.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            cControl.BackColor = System.Drawing.SystemColors.Control
            ' Initial size only. Activated and OnResize recompute location and size.
            cControl.Size = New System.Drawing.Size(678, 480)
            cControl.TabIndex = 2
            _imageListSmall.ImageSize = New System.Drawing.Size(80, 20)
            _imageListSmall.ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
            Me.Controls.Add(cControl)

            ' The toolbars are placed left to right after the menu. aniToolbar and visToolbar
            ' share the same slot.
            mainToolbar.Left = mainMenu.Right
            aniToolbar.Left = mainToolbar.Right
            visToolbar.Left = mainToolbar.Right

            If _displayType = "Visibility" Then

                ' Make sure surface profile buttons are disabled.
                tsmAddSurface.Enabled = False
                tsmCrossSections.Enabled = False

                visToolbar.Visible = True
            Else

                ' Enable surface profile buttons.
                tsmAddSurface.Enabled = True
                tsmCrossSections.Enabled = True

                visToolbar.Visible = False
            End If

            ' Make animation toobar not visible by default. This is a global variable.
            bAnimation = False
            aniToolbar.Visible = False

            ' Initialize the tlvc.
            initTlvTOC()

        Catch ex As Exception

            ' Oops.
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString()
            Dim strRoutineName As String = Me.Name & ":New"
            ET_WriteLogEntry(strError, strRoutineName, False)
        End Try

    End Sub

    ''' <summary>
    ''' Redraws the visibility analysis with the input polyline.
    ''' </summary>
    ''' <param name="pPolyline"></param>
    ''' <remarks></remarks>
    Public Sub newVisibilityProfile(ByVal pPolyline As IPolyline)
        Try
            ' Visibility mode only. A Profile form's collection holds no visibility surface to
            ' redraw.
            If _displayType <> "Visibility" Then

                MsgBox("The profile form is not in Line of Sight mode. Close it and use the tool to open it in the right mode.")
                Exit Sub
            End If

            ' A missing line leaves the current analysis untouched.
            If pPolyline Is Nothing Then
                Exit Sub
            Else
                ' Assign the polyline to the variable.
                _polyline = pPolyline
            End If

            ' If user wants to display visibility analysis, call the drawVisibility procedure 
            ' that does the visibility analysis and displays it on the profile and map.
            drawVisibility()
        Catch ex As Exception

            ' Oops.
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString()
            Dim strRoutineName As String = Me.Name & ":newVisibilityProfile"
            ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Displays a new profile based on the input polyline.
    ''' </summary>
    ''' <param name="pPolyline"></param>
    ''' <remarks></remarks>
    Public Sub newProfile(ByVal pPolyline As IPolyline)
        Dim colList As Collection
        Dim pZAware As IZAware
        Dim oProfile As Object
        Dim layerDef As layerDef
        Dim layerName As String

        Try
            ' Any mode other than "Visibility" is treated as Profile mode here.
            If _displayType = "Visibility" Then

                MsgBox("The profile form is not in Profile mode. Close it and use the tool to open it in the right mode.")
                Exit Sub
            End If

            If pPolyline Is Nothing Then
                Exit Sub
            End If

            colList = New Collection

            ' Refresh profile info if a new polyline is inputted
            pZAware = pPolyline

            ' Evaluate all layers.
            For Each layerDef In cControl.colNames
                ' Determine if profile is z-aware and reload if necessary
                layerName = layerDef.pName
                ' Collection.Item with a string key raises an exception when the key is absent.
                ' Every pName in colNames must therefore have an entry in ColProfiles under the
                ' same key, or the update stops at the Catch below.
                oProfile = cControl.ColProfiles.Item(layerName)

                ' Check if the current object is a profile.
                If TypeOf oProfile Is Profile Then

                    Dim tProf As Profile
                    tProf = oProfile

                    ' Profiles of type "PolylineZ" come from the line's own Z values. All others
                    ' are sampled again from the layer of the same name.
                    If tProf.Type <> "PolylineZ" Then

                        ' If profile is not Z-Aware.
                        Dim newProf As Profile
                        newProf = ETS_GzalsaZo(layerName, pPolyline)

                        If newProf IsNot Nothing Then

                            ' Get updated information.
                            tProf.pointList = newProf.pointList
                            tProf.MinStationing = newProf.MinStationing
                            tProf.MaxStationing = newProf.MaxStationing
                            tProf.MinHeight = newProf.MinHeight
                            tProf.MaxHeight = newProf.MaxHeight

                        Else

                            ' if no object was returned then create an straight - 0 height profile
                            Dim point As New profPoint
                            Dim lpoint As New List(Of profPoint)

                            point.Station = 0
                            ' -1000000000 is the no-height marker also tested in the point loop
                            ' below. As a Single it is exactly representable (10^9 = 512 x
                            ' 1953125, which fits the 24-bit mantissa), so it still equals the
                            ' Double literal after widening.
                            point.Height = dNoData
                            point.Type = ETEnumerations.pType.Vertex
                            lpoint.Add(point)

                            point.Station = pPolyline.Length
                            point.Height = dNoData
                            point.Type = ETEnumerations.pType.Vertex
                            lpoint.Add(point)
                            tProf.pointList = lpoint

                            ' Get updated information.
                            tProf.MinStationing = 0.0
                            tProf.MaxStationing = pPolyline.Length
                            ' Min is set above max, so the height range holds no real value.
                            tProf.MinHeight = 999999999.0
                            tProf.MaxHeight = -999999999.0
                        End If
                    Else

                        ' If the profile is Z-Aware.
                        Dim newProf2 As Profile
                        newProf2 = ETS_GetPolylineZProfile(pPolyline)

                        If newProf2 IsNot Nothing Then

                            ' Get updated information.
                            tProf.pointList = newProf2.pointList
                            tProf.MinStationing = newProf2.MinStationing
                            tProf.MaxStationing = newProf2.MaxStationing
                            tProf.MinHeight = newProf2.MinHeight
                            tProf.MaxHeight = newProf2.MaxHeight
                        Else

                            ' If no object was returned then create an straight - 0 height profile.
                            Dim point As New profPoint
                            Dim lpoint As New List(Of profPoint)

                            point.Station = 0
                            point.Height = dNoData
                            point.Type = ETEnumerations.pType.Vertex
                            lpoint.Add(point)

                            point.Station = pPolyline.Length
                            point.Height = dNoData
                            point.Type = ETEnumerations.pType.Vertex
                            lpoint.Add(point)
                            tProf.pointList = lpoint

                            ' Get updated information.
                            tProf.MinStationing = 0
                            tProf.MaxStationing = pPolyline.Length
                            tProf.MinHeight = 999999999.0
                            tProf.MaxHeight = -999999999.0
                        End If
                    End If
                End If

            Next layerDef

            ' Evaluate all Point layers and update the profile contained 
            ' in the collection to reflect changes in the polylines.
            For Each layerDef In cControl.colNames
                ' Get the name of the point/interpolation layer.
                layerName = layerDef.pName

                ' Get the element from the profile collection to propertly process it.
                oProfile = cControl.ColProfiles.Item(layerName)

                ' Check if the current object is a interpolation layer.
                If TypeOf oProfile Is pInter Then

                    ' Convert to sampling layer.
                    Dim tProf As pInter
                    tProf = oProfile

                    Dim colPoints As List(Of sInter)

                    ' Get updated information and update it in the collection.
                    colPoints = ETS_GetInterLayer(pPolyline, layerName, tProf.NameField)
                    tProf.pointList = colPoints

                    ' Recalculate Intersection points and paths.
                    Dim tempSurf As Profile
                    ' Uses the surface profile that the first loop has just updated for pPolyline.
                    ' Moving this ahead of that loop would compute crossing paths against the
                    ' previous line.
                    tempSurf = cControl.ColProfiles.Item(tProf.Surface)
                    ETS_calculateInterPaths(tProf, tempSurf)
                ElseIf TypeOf oProfile Is pPoint Then

                    ' Cast the object from the profile collection to the pPoint type.
                    Dim tProf As pPoint
                    tProf = CType(oProfile, pPoint)

                    ' Get updated information.
                    Dim colPoints As List(Of sPoint)
                    ' The layer is queried again with the settings stored on the profile, so the
                    ' user's earlier choices carry over to the new line.
                    colPoints = ETS_GetPointLayer(pPolyline, layerName, tProf.Surface, tProf.NameField, tProf.Buffer, _
                              tProf.Type, tProf.elevationType, tProf.bStacked, tProf.definitionList)

                    ' Update the points collection.
                    tProf.pointList = colPoints

                    ' Calculate min and max heights of the point.
                    Dim pointCounter As Integer = 0
                    Dim minHeight As Double = 999999999.0
                    Dim maxHeight As Double = -999999999.0

                    Dim pHigh, pLow As Double

                    ' If no points were returned loop nevers happens
                    If colPoints.Count > 0 Then
                        For Each pointelement As sPoint In colPoints

                            ' A point counts toward the height range only when both its base and
                            ' point heights differ from the no-height marker.
                            If pointelement.pHeight <> dNoData _
                              And pointelement.bHeight <> dNoData Then

                                ' Either height may be the lower one. For example, bHeight 120 and
                                ' pHeight 95 give pLow 95 and pHigh 120.
                                pLow = Math.Min(pointelement.bHeight, pointelement.pHeight)
                                pHigh = Math.Max(pointelement.bHeight, pointelement.pHeight)
                                If pLow < minHeight Then minHeight = pLow
                                If pHigh > maxHeight Then maxHeight = pHigh
                            End If

                        Next
                        ' Still at the start value means no point had both heights, so the
                        ' no-height marker is stored instead.
                        If minHeight <> 999999999.0 Then

                            tProf.MinHeight = minHeight
                        Else

                            tProf.MinHeight = dNoData
                        End If

                        If maxHeight <> -999999999.0 Then

                            tProf.MaxHeight = maxHeight
                        Else

                            tProf.MaxHeight = dNoData
                        End If
                    Else

                        tProf.MinHeight = dNoData
                        tProf.MaxHeight = dNoData
                    End If

                End If
            Next layerDef

            ' Delete animation line if a new polyline is created
            ' do not delete the animation line if new profile
            ' is created because of route change
            If bAnimation = False Then

                ' Stop all animation, delete animtion line from map and unload animation toolbar.
                animStop = True
                routePosition = 0.0
                routeCrossSecLength = 0.0
                routeCrossSecStep = 0.0
                aniToolbar.Visible = False
                routePolyline = Nothing

                ' Delete animation line from map.
                ETS_DeleteGraphicElements("ETSCrossSectionLineRoute", True, False)
            End If

            ' Assign the polyline to the global variable.
            _polyline = pPolyline

            ' Clear labels and markers.
            cControl.ColLabelPoints.Clear()

            ' Do not calculate chart extent and default extent if a new profile
            ' is created because of a route change.
            If bAnimation = False Then
                ' Recalculate the chart extent and default extent.
                cControl.calculateExtent()
                cControl.configExtent()
            End If

            ' Refresh the tlvc.
            tlvTOC.RefreshObjects(cControl.colNames)
            Refresh()

        Catch ex As Exception

            ' Oops.
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString()
            Dim strRoutineName As String = Me.Name & ":newProfile"
            ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

#Region "Profile Drawing"

    ''' <summary>
    ''' Rebuilds the line-of-sight chart from the chosen visibility surface and draws the result on
    ''' the map. On failure it logs and keeps the earlier chart.
    ''' </summary>
    Friend Sub drawVisibility()
        Try
            ' Get a selected surface that will be used to create the profiles.
            Dim visSurfaceName As String = ETSDeclarations.sVisibilitySurface
            Dim visSurface As Profile
            ' Stored so rotateVisibility keeps using this surface even if sVisibilitySurface
            ' changes afterwards.
            _visibilitySurface = ETSDeclarations.sVisibilitySurface
            visSurface = ETS_GzalsaZo(visSurfaceName, _polyline)
            ' Leaves before anything is cleared, so the previous chart and map drawing stay as
            ' they were.
            If visSurface Is Nothing Then Exit Sub

            ' Clear the profiles, the TLV names and the labels.
            cControl.ColProfiles.Clear()
            cControl.colNames.Clear()
            cControl.ColLabelPoints.Clear()

            cControl.ColProfiles.Add(visSurface, visSurface.Name)

            ' Configure the chart to accept the different types of profiles it will contain.
            cControl.configChart()

            ' Draw visibility profile.
            cControl.calculateVisibility(visSurface)
            cControl.configExtent()

            tlvTOC.Roots = cControl.colNames
            ' Needs at least one row in colNames after calculateVisibility. Items(0) raises an
            ' exception on an empty list.
            tlvTOC.RefreshItem(tlvTOC.Items(0))
            tlvTOC.Invalidate()
            ' Uses visCollection, which calculateVisibility fills, so this must come after it.
            ETS_DrawVisibilityOnMap(_polyline, cControl.visCollection)

            Refresh()
        Catch ex As Exception : Dim strError As String = ex.Message & ETCommon.ET_GetVerString() : Dim strRoutineName As String = Me.Name & ":drawVisibility" : ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only redraws the visibility lines on map. The form should be resized after calling this procedure.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub rotateVisibility()
        Try
            ' Get a selected surface that will be used to create the profiles.
            Dim visSurfaceName As String = _visibilitySurface
            Dim visSurface As Profile
            visSurface = ETS_GzalsaZo(visSurfaceName, _polyline)
            If visSurface Is Nothing Then Exit Sub

            ' A keyed Collection entry cannot be overwritten, so it is removed and added again. If
            ' no entry has that name, Remove throws and nothing is redrawn.
            cControl.ColProfiles.Remove(visSurface.Name)
            cControl.ColProfiles.Add(visSurface, visSurface.Name)

            ' Draw visibility profile.
            cControl.calculateVisibility(visSurface)

            ETS_DrawVisibilityOnMap(_polyline, cControl.visCollection)

            Refresh()
        Catch ex As Exception : Dim strError As String = ex.Message & ETCommon.ET_GetVerString() : Dim strRoutineName As String = Me.Name & ":rotateVisibility" : ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

#End Region

#Region "Form Control"
    Private Sub frmETSProfile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Set the ArcMap window at the background of the app.
            Dim pApp As IApplication
            pApp = ETHelperFunctions.m_App

            ' GWL_HWNDPARENT makes the ArcMap window the owner of this form, so the form
            ' stays above it. The previous owner handle is returned into ArcMaphWnd.
            ArcMaphWnd = SetWindowLong(Me.Handle.ToInt32, GWL_HWNDPARENT, pApp.hWnd)

        Catch ex As Exception
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString() : Dim strRoutineName As String = Me.Name & ":frmETSProfile_Load" : ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

    Private Sub frmETSProfile_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            ' Get a reference to the toc visibility.
            _tocVisible = tlvTOC.Visible

            ' Resize the chartControl according to the toc visibility,
            If _tocVisible = True Then
                Dim TOCWidth As Integer = tlvTOC.Width

                ' Resize the control to make sure that everything supposed to fit is visible.
                cControl.Location = New System.Drawing.Point(TOCWidth, 25)
                ' The chart fills the client area right of the table, below a 25-pixel top strip.
                ' For example, a client area of 800x600 with a 200-pixel table gives location
                ' (200,25) and size 600x575.
                cControl.Size = New System.Drawing.Size(Me.ClientSize.Width - TOCWidth, Me.ClientSize.Height - 25)
            Else

                ' Resize the control to be the whole form.
                cControl.Location = New System.Drawing.Point(1, 25)
                cControl.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - 25)
            End If
            ' Two decimals, so a zScale of 1.5 shows " Z Scale:1.50".
            Me.tslZScale.Text = " Z Scale:" + cControl.zScale.ToString("F2")

            tlvTOC.Roots = cControl.colNames
            tlvTOC.BuildList()
            cControl.Refresh()

        Catch ex As Exception
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString() : Dim strRoutineName As String = Me.Name & ":frmETSProfile_Activated" : ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Try
            ' Base handling runs first so the form's own layout and Resize handlers are not
            ' skipped.
            MyBase.OnResize(e)
            ' Resize can fire during InitializeComponent, before cControl exists. It can also fire
            ' after the constructor returned early with no chart.
            If cControl IsNot Nothing Then
                ' Resize the chartControl according to the toc visibility,
                If _tocVisible = True Then
                    Dim TOCWidth As Integer = tlvTOC.Width

                    ' Resize the control to make sure that everything supposed to fit is visible.
                    cControl.Location = New System.Drawing.Point(TOCWidth, 25)
                    cControl.Size = New System.Drawing.Size(Me.ClientSize.Width - TOCWidth, Me.ClientSize.Height - 25)
                Else

                    ' Resize the control to be the whole form.
                    cControl.Location = New System.Drawing.Point(1, 25)
                    cControl.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - 25)
                End If

                Me.tslZScale.Text = " Z Scale:" + cControl.zScale.ToString("F2")
            End If

        Catch ex As Exception
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString() : Dim strRoutineName As String = Me.Name & ":OnResize" : ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

#End Region


#Region "Frm ETS_Profile Menu Control"
    ''' <summary>
    ''' Unchecks all tool buttons, checks the zoom in tool, sets the cursor, set Tool to ZoomIn.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles tZoomIn.Click

        Try
            ' Activate the zoom in tool.
            cControl.Tool = "ZoomIn"

            ' Set tool states for the tool bar.
            For Each obj In mainToolbar.Items
                If TypeOf (obj) Is ToolStripButton Then
                    Dim obju As ToolStripButton = CType(obj, ToolStripButton)
                    obju.CheckState = CheckState.Unchecked
                End If
            Next

            tZoomIn.CheckState = CheckState.Checked
            ' The measure text box belongs to the measure tool only, so it is hidden when another
            ' tool is picked.
            tsMeasureText.Visible = False

            ' Set the cursor to a zoom in icon.
            Dim stream As New IO.MemoryStream(My.Resources.cursorZoomIn)
            cControl.Cursor = New System.Windows.Forms.Cursor(stream)
        Catch ex As Exception

            ' Oops.
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString()
            Dim strRoutineName As String = Me.Name & ":tZoomIn_Click"
            ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks all tool buttons, checks the zoom out tool, sets the cursor, set Tool to ZoomOut.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles tZoomOut.Click

        Try
            ' Activate the zoom out tool.
            cControl.Tool = "ZoomOut"

            ' Set tool states for the tool bar.
            For Each obj In mainToolbar.Items
                If TypeOf (obj) Is ToolStripButton Then
                    Dim obju As ToolStripButton = CType(obj, ToolStripButton)
                    obju.CheckState = CheckState.Unchecked
                End If
            Next

            tZoomOut.CheckState = CheckState.Checked
            tsMeasureText.Visible = False

            ' Set the cursor to a zoom out icon.
            Dim stream As New IO.MemoryStream(My.Resources.cursorZoomOut)
            cControl.Cursor = New System.Windows.Forms.Cursor(stream)
        Catch ex As Exception

            ' Oops.
            Dim strError As String = ex.Message & ETCommon.ET_GetVerString()
            Dim strRoutineName As String = Me.Name & ":tZoomOut_Click"
            ET_WriteLogEntry(strError, strRoutineName, False)
        End Try
    End Sub
#End Region

End Class
