' Draws a surface profile directly on the map view. Each profile point's height above a chosen
' base is multiplied by a vertical scale, and the result becomes the length of a line
' perpendicular to the polyline in pPolyline; the tips of those lines are joined into offset
' profile segments. The owning profile form supplies the default scale and base, and the profiles
' keyed by surface name. Preview stores the symbol settings, removes earlier graphics, rebuilds
' four geometry lists and draws them as named graphic elements; Save rebuilds the same lists and
' writes the chosen groups to a new polyline feature class. pPolyline must be set before either
' runs.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ZaldeRia.ZalsaZo

Public Class frmETS_ProfileOnView
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Line along which the profile is laid out. gzalsaZoGeometries reads it as a point collection
  ''' and reads its vertex 1 at the first station, so it needs at least two vertices.
  ''' </summary>
  Public pPolyline As IPolyline

  Private _mainForm As frmETS_Profile
  ''' <summary>
  ''' Subtracted from every profile height before scaling; read again from txtBase on each rebuild.
  ''' </summary>
  Private _profileBase As Double = 0 'Profile Base
  ''' <summary>
  ''' "Left" or "Right", taken from the option buttons and passed to ProfileSupport.ET_PerpLine.
  ''' </summary>
  Private _side As String 'Profile Side (Right or Left)

  ''' <summary>
  ''' Polyline through the position of every station on pPolyline, in station order; drawn and saved
  ''' as the base line.
  ''' </summary>
  Private _profileBaseLine As IPolyline
  ''' <summary>
  ''' Offset profile segments that join perpendicular tips. A segment is closed each time a station
  ''' flagged as a vertex is reached.
  ''' </summary>
  Private _profileLines As List(Of IPolyline)
  ''' <summary>
  ''' Perpendiculars at vertex stations, including the extra one built at an interior vertex against
  ''' the direction of the next segment.
  ''' </summary>
  Private _profileVertices As List(Of IPolyline)
  ''' <summary>
  ''' Perpendiculars at ordinary stations that have a height; drawn and saved as data points.
  ''' </summary>
  Private _profileVerticals As List(Of IPolyline)

  ''' <summary>
  ''' Set only from the save dialog and read by saveProfileGeometries, which takes no parameters.
  ''' </summary>
  Private _outFileName As String
  Private _saveProfile As Boolean
  Private _saveBaseLine As Boolean
  Private _saveVertices As Boolean
  Private _saveDataPoints As Boolean

  ''' <summary>
  ''' These names tag the drawn elements for drawing, deleting and grouping, and are also written to
  ''' ET_Descr on save, so the four groups stay separable.
  ''' </summary>
  Private Const constProfile As String = "ETSProfile_ProfileLine"
  Private Const constBase As String = "ETSProfile_ProfileBase"
  Private Const constVertex As String = "ETSProfile_ProfileVertex"
  Private Const constData As String = "ETSProfile_ProfileDataPoint"

  Public Sub New(ByRef mainForm As frmETS_Profile)
    MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
    Try

      _mainForm = mainForm

      ' Style, width and colour choices are loaded from My.Settings, so the form reopens with the
      ' symbols of the last preview.
      populateCombos()
      opLeft.Checked = True

      'Fill fields
      txtZScale.Text = _mainForm.cControl.zScale.ToString("F2")
      ' Defaults come from the chart. The scale keeps two decimals and the base is rounded to a
      ' whole number, e.g. 1.5 becomes "1.50" and 123.6 becomes "124".
      txtBase.Text = _mainForm.cControl.chartPane.chartBase.ToString("F0")

      ' Filling the text boxes above already raises TextChanged. With no surface chosen, the
      ' actions stay off until validatePage sees all three inputs.
      cmdSave.Enabled = False
      cmdPreview.Enabled = False
      cmdOK.Enabled = False

    Catch ex As Exception
      ' Constructor failures are logged with the version string and not rethrown, so the form
      ' still opens.
      Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
      Dim sProcName As String = Me.Name & ":New"
      ETLogs.ET_WriteLogEntry(sMsg, sProcName, False)
    End Try
  End Sub

  Private Sub cmbSurface_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSurface.TextChanged
    Try
      ' Save, Preview and OK are enabled together once the surface name, z scale and base are all
      ' non-empty.
      validatePage()
    Catch ex As Exception

    End Try
  End Sub

  Private Sub txtZScale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZScale.KeyPress
    Dim KeyAscii As Char
    Try
      KeyAscii = e.KeyChar
      ' The result of ET_CheckNumber becomes Handled, so a True result discards the keystroke
      ' before it reaches the box.
      e.Handled = ETCommon.ET_CheckNumber(CType(sender, TextBox), KeyAscii, False)
    Catch ex As Exception

    End Try
  End Sub

  Private Sub txtBase_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBase.TextChanged
    Try
      validatePage()
    Catch ex As Exception

    End Try
  End Sub

  Private Sub txtBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBase.KeyPress
    Dim KeyAscii As Char
    Try
      KeyAscii = e.KeyChar
      e.Handled = ETCommon.ET_CheckNumber(CType(sender, TextBox), KeyAscii, False)
    Catch ex As Exception

    End Try
  End Sub

  Private Sub txtZScale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZScale.TextChanged
    Try
      validatePage()
    Catch ex As Exception

    End Try
  End Sub

  Private Sub cmdLineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLineColor.Click, cmdCrossColor.Click, cmdVertColor.Click, cmdDataColor.Click
    Try
      ' This one handler serves all four colour buttons. Each button's BackColor is where its
      ' colour is stored; drawing and saveSettings read it from there.
      Dim cmdColorButton As Button = CType(sender, Button)

      optionColorDialog.Color = cmdColorButton.BackColor
      ' The dialog opens on the current colour, and Cancel leaves that colour unchanged.
      If optionColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then _
        cmdColorButton.BackColor = optionColorDialog.Color

    Catch ex As Exception

    End Try
  End Sub

  Private Sub cmdPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreview.Click
    Try
      ' Settings are stored first, so the chosen symbols persist even if a later step fails.
      saveSettings()

      'Delete previous graphics
      deleteGraphics()

      ' Deleting first keeps repeated previews from stacking copies. If the rebuild throws, for
      ' example on a non-numeric scale, it logs the error and this catch swallows it, so nothing
      ' is drawn.
      gzalsaZoGeometries()

      drawProfileOnView()

    Catch ex As Exception

    End Try

  End Sub

  '*****************************************************************
  'Name: cmdSave_Click
  'Inputs:
  '       sender, e : standard click
  'Outputs: None
  'Calls:
  'Example Call: called when clicked
  'Dependency: next module frmETS_SaveGraphicsAsLayer
  'Date: 11/12/08
  'Modification: changed to add selection to the resulting file
  '*****************************************************************
  Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click

    Try
      ' The profile name defaults to the surface name. Each group's checkbox starts checked only
      ' when that group's style is not "None".
      Dim frmSaveAs As frmETS_SaveGraphicsAsLayer = New frmETS_SaveGraphicsAsLayer()
      frmSaveAs.txtProfile.Text = cmbSurface.Text
      frmSaveAs.chkProfile.Checked = cmbLineStyle.Text <> "None"
      frmSaveAs.chkBase.Checked = cmbCrossStyle.Text <> "None"
      frmSaveAs.chkVert.Checked = cmbVertStyle.Text <> "None"
      frmSaveAs.chkData.Checked = cmbDataStyle.Text <> "None"

      'show the save dialog
      If frmSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then

        ' Choices are kept in fields for saveProfileGeometries. Geometries are rebuilt next, so
        ' the saved shapes match the current inputs even if Preview was never pressed.
        _outFileName = frmSaveAs.txtResult.Text
        _saveProfile = frmSaveAs.chkProfile.Checked
        _saveBaseLine = frmSaveAs.chkBase.Checked
        _saveVertices = frmSaveAs.chkVert.Checked
        _saveDataPoints = frmSaveAs.chkData.Checked

        'get selections
        gzalsaZoGeometries()

        'save selections
        saveProfileGeometries()

      End If

    Catch ex As Exception

    End Try
  End Sub

  '*****************************************************************
  'Name: cmdOk_Click
  'Inputs:
  'Outputs: None
  'Calls:
  'Example Call: called when clicked
  'Dependency 
  'Date: 
  'Modification:
  '*****************************************************************
  Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
    ' Groups every element carrying one of the four names into a single graphic named
    ' "ETSProfileOnViewGraphic", then closes. The FormClosed handler then runs deleteGraphics on
    ' the same four names.
    Try
      Dim layerList As List(Of String) = New List(Of String)()
      layerList.Add(constProfile)
      layerList.Add(constBase)
      layerList.Add(constVertex)
      layerList.Add(constData)
      ETSGraphics.ETS_GroupGraphicsByName("ETSProfileOnViewGraphic", layerList, True)

      'Exit Subroutine
      Me.Close()
    Catch ex As Exception

    End Try

  End Sub

  Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Try
      'cancel
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      ' Setting DialogResult closes a form shown modally; Close also covers a form shown
      ' modelessly.
      Me.Close()

    Catch ex As Exception

    End Try
  End Sub

  Private Sub populateCombos()
    Try
      cmbLineStyle.Items.Clear()
      cmbCrossStyle.Items.Clear()
      cmbVertStyle.Items.Clear()
      cmbDataStyle.Items.Clear()

      'Load a list of styles for profile
      Dim aStyles As String() = {"Solid", "Dash", "Dot", "Dash-Dot", "Dash-Dot-Dot", "None"}

      ' All four style lists share this order. drawProfileOnView passes SelectedIndex as the style
      ' code, from 0 for Solid to 4 for Dash-Dot-Dot; "None" sits at 5 and is never drawn.
      cmbLineStyle.Items.AddRange(aStyles)
      cmbCrossStyle.Items.AddRange(aStyles)
      cmbVertStyle.Items.AddRange(aStyles)
      cmbDataStyle.Items.AddRange(aStyles)


      'Load settings
      cmbLineStyle.Text = My.Settings.GrLineStyle
      cmbCrossStyle.Text = My.Settings.GrCrossStyle
      cmbVertStyle.Text = My.Settings.GrVertStyle
      cmbDataStyle.Text = My.Settings.GrDataStyle

      cmbLineWidth.Items.Clear()
      cmbCrossWidth.Items.Clear()
      cmbVertWidth.Items.Clear()
      cmbDataWidth.Items.Clear()
      Dim i As Integer
      ' Widths are offered as the text "1" to "5"; drawProfileOnView and saveSettings convert them
      ' back with CInt.
      For i = 1 To 5
        cmbLineWidth.Items.Add(i.ToString)
        cmbCrossWidth.Items.Add(i.ToString)
        cmbVertWidth.Items.Add(i.ToString)
        cmbDataWidth.Items.Add(i.ToString)
      Next

      'Load settings
      cmbLineWidth.Text = My.Settings.GrLineWidth.ToString
      cmbCrossWidth.Text = My.Settings.GrCrossWidth.ToString
      cmbVertWidth.Text = My.Settings.GrVertWidth.ToString
      cmbDataWidth.Text = My.Settings.GrDataWidth.ToString

      'Load settings
      cmdLineColor.BackColor = My.Settings.GrLineColor
      cmdCrossColor.BackColor = My.Settings.GrCrossColor
      cmdVertColor.BackColor = My.Settings.GrVertColor
      cmdDataColor.BackColor = My.Settings.GrDataColor


    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Walks the profile's points in station order, placing each station on pPolyline and building up
  ''' the base line, the perpendiculars and the offset segments. ptNum is the index of the vertex
  ''' that starts the current segment, so pPtCr.Point(ptNum + 2) ends the next one. Example with
  ''' three vertices: the first station aims at vertex 1. At the vertex-1 station ptNum is 0, and 0
  ''' + 2 &lt; 3, so a new segment starts aimed at vertex 2 and ptNum becomes 1. At the vertex-2
  ''' station 1 + 2 &lt; 3 fails, so no segment starts.
  ''' </summary>
  Private Sub gzalsaZoGeometries()

    Dim profileVertAngle As Double 'Vertical offset at vertices (Resets on each Z pass)
    Dim n As Integer 'Station number - relative to profile, and profile point list
    Dim ptNum As Integer 'Point count - relative to cross-section point collection
    Dim pPtCr As IPointCollection 'Cross-section point collection
    Dim pProfilePt As IPoint 'A particular vertex/point along the cross-section line
    Dim pCrossSection As IPointCollection 'The cross-section base line
    Dim pPerpLine As IPointCollection 'Current segment of the profile line
    Dim pVertLine As IPolyline
    Dim zFactor As Double 'Z scale factor - default = 1
    Dim pProfile As Profile
    Dim surfaceName As String
    Dim startPoint As IPoint
    Dim perPoint As IPoint
    Dim enumProfilePt As profPoint

    Try

      surfaceName = cmbSurface.Text

      startPoint = New ESRI.ArcGIS.Geometry.Point()
      perPoint = New ESRI.ArcGIS.Geometry.Point()

      'Initialization
      pProfilePt = New ESRI.ArcGIS.Geometry.Point()
      pPerpLine = Nothing
      ' Placeholder only; it is replaced from txtZScale before it is used.
      zFactor = 10
      pPtCr = pPolyline

      ' Fresh lists on every call, so a rebuild never appends to the geometries of an earlier
      ' preview.
      _profileLines = New List(Of IPolyline)
      _profileVertices = New List(Of IPolyline)
      _profileVerticals = New List(Of IPolyline)

      ' The surface name in cmbSurface selects the profile, and its pointList drives the loop
      ' below.
      pProfile = _mainForm.cControl.colProfiles(surfaceName)
      n = 0
      If opLeft.Checked Then
        _side = "Left"
      Else
        _side = "Right"
      End If
      ' CDbl throws on text that is not a number. validatePage only checks for empty text, so bad
      ' input stops the rebuild here.
      zFactor = CDbl(txtZScale.Text)
      _profileBase = CDbl(txtBase.Text)
      pCrossSection = New ESRI.ArcGIS.Geometry.Polyline

      For Each enumProfilePt In pProfile.pointList

        ' startPoint receives the point at map distance Station along pPolyline. With
        ' esriNoExtension, a station beyond either end lands on that end.
        pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, enumProfilePt.Station, False, startPoint)

        ' perPoint holds the previous station's position through the whole loop; at the first
        ' station it is seeded with the current one.
        If n = 0 Then
          'if n=0, find the next vertex up from the first station
          perPoint.PutCoords(startPoint.X, startPoint.Y)
          pProfilePt = pPtCr.Point(1)
          'Create and add the first vertex viz a perpendicular
          If enumProfilePt.Height <> dNoData Then
            ' The offset length is the height above the base times the scale. For example, height
            ' 125, base 100 and scale 2 give 50; a height below the base gives a negative value.
            profileVertAngle = (enumProfilePt.Height - _profileBase) * zFactor
            ' The first perpendicular runs from perPoint toward vertex 1 on the selected side, and
            ' its tip starts the first offset segment.
            pVertLine = ProfileSupport.ET_PerpLine(perPoint, pProfilePt, _side, profileVertAngle, True)
            _profileVertices.Add(pVertLine)
            pCrossSection.AddPoint(perPoint)
            pPerpLine = New ESRI.ArcGIS.Geometry.Polyline()
            pPerpLine.AddPoint(pVertLine.ToPoint)
          Else
            ' With no height at the first station, the base line still starts here, but the first
            ' segment starts empty.
            pCrossSection.AddPoint(perPoint)
            pPerpLine = New ESRI.ArcGIS.Geometry.Polyline()
          End If
          'Set the point index
          ptNum = 0
        Else
          ' At later stations pProfilePt holds the current station and perPoint the previous one.
          pProfilePt.PutCoords(startPoint.X, startPoint.Y)
          If enumProfilePt.Height <> dNoData Then
            'Base off of perpendiculars to the last two arbitrary points (pProfilePt and perpPt)
            profileVertAngle = (enumProfilePt.Height - _profileBase) * zFactor

            ' The point order here is the reverse of the first-station call, and the side name is
            ' swapped along with it.
            If _side = "Right" Then
              pVertLine = ProfileSupport.ET_PerpLine(pProfilePt, perPoint, "Left", profileVertAngle, True)
            Else
              pVertLine = ProfileSupport.ET_PerpLine(pProfilePt, perPoint, "Right", profileVertAngle, True)
            End If

            'Create perpendicular offset line
            If (enumProfilePt.Type And profPointType.ptVertice) = profPointType.ptVertice Then

              'Add the perp line to the end of the line array
              _profileVertices.Add(pVertLine)
              'Add perpPt to the end of the Profile-line array
              pCrossSection.AddPoint(pProfilePt)
              'Draw the pCrossSection portion of the profile line
              pPerpLine.AddPoint(pVertLine.ToPoint)

              ' perPoint moves to this vertex, so later perpendiculars measure direction from it.
              perPoint.PutCoords(pProfilePt.X, pProfilePt.Y)
              _profileLines.Add(pPerpLine)
              'Get the next vertex
              If ptNum + 2 < pPtCr.PointCount Then
                ' At an interior vertex, a second perpendicular of the same length is built toward
                ' the following vertex, so the next segment starts from a tip measured against the
                ' new direction.
                pProfilePt = pPtCr.Point(ptNum + 2)
                'Create the perpendicular at perpPt
                pVertLine = ProfileSupport.ET_PerpLine(perPoint, pProfilePt, _side, profileVertAngle, True)
                'Create the next segment
                pPerpLine = New Polyline()
                pPerpLine.AddPoint(pVertLine.ToPoint())
                _profileVertices.Add(pVertLine)

                ' ptNum advances only here and in the no-height vertex branch, one step per vertex
                ' passed.
                ptNum = ptNum + 1
              End If

            Else

              'Add the perp line to the end of the line array
              _profileVerticals.Add(pVertLine)
              'Add perpPt to the end of the Profile-line array
              pCrossSection.AddPoint(pProfilePt)
              'Draw the pCrossSection portion of the profile line
              pPerpLine.AddPoint(pVertLine.ToPoint)

              ' At an ordinary station the tip extends the current segment; no segment is closed.
              perPoint.PutCoords(pProfilePt.X, pProfilePt.Y)

            End If

          Else

            ' A vertex without a height still closes the current segment, but adds no tip for that
            ' vertex.
            If (enumProfilePt.Type And profPointType.ptVertice) = profPointType.ptVertice Then

              'Only occurs at bends - no pass determined
              'Add pProfilePt to pLine
              pCrossSection.AddPoint(pProfilePt)
              'End pLine
              _profileLines.Add(pPerpLine)
              'Bump the point numbers
              perPoint.PutCoords(pProfilePt.X, pProfilePt.Y)
              If ptNum + 2 < pPtCr.PointCount Then
                ' The new segment starts empty; its first point comes from the next station.
                ptNum = ptNum + 1
                'Create the next segment
                pPerpLine = New Polyline()
              End If

            Else
              'Vertical offset angle not available, add this point to both segments
              pCrossSection.AddPoint(pProfilePt)
              ' With no height at an ordinary station, the station point itself joins the offset
              ' segment, so the profile drops back to the line there.
              pPerpLine.AddPoint(pProfilePt)

            End If

          End If

        End If 'end first station check
        n = n + 1

      Next 'end loop

      _profileBaseLine = pCrossSection

    Catch ex As Exception
      Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
      Dim sProcName As String = Me.Name & ":gzalsaZoGeometries"
      ETLogs.ET_WriteLogEntry(sMsg, sProcName, False)
      ' Rethrown so that Preview and Save stop before drawing or writing.
      Throw
    End Try

  End Sub


  ''' <summary>
  ''' Draws in this order: data perpendiculars, vertex perpendiculars, base line, then offset
  ''' segments, each tagged with its name constant so deleteGraphics can find it. A group whose
  ''' style is "None" is skipped. A width that is not a number throws, and the empty catch then
  ''' skips every remaining group.
  ''' </summary>
  Private Sub drawProfileOnView()

    Dim pPerpLine As IPolyline
    Dim pVertLine As IPolyline
    Dim pLine As IPolyline

    Try

      'draw datapoints offsets
      For Each pPerpLine In _profileVerticals

        'check draw
        If cmbDataStyle.Text <> "None" Then ETSGraphics.ETS_DrawPolyline(pPerpLine, True, constData, cmdDataColor.BackColor.ToArgb, CInt(cmbDataWidth.Text), cmbDataStyle.SelectedIndex)

      Next

      'draw vertex offsets
      For Each pVertLine In _profileVertices
        'check draw
        If cmbVertStyle.Text <> "None" Then ETSGraphics.ETS_DrawPolyline(pVertLine, True, constVertex, cmdVertColor.BackColor.ToArgb, CInt(cmbVertWidth.Text), cmbVertStyle.SelectedIndex)

      Next

      'draw base line
      'check draw
      If cmbCrossStyle.Text <> "None" Then ETSGraphics.ETS_DrawPolyline(_profileBaseLine, True, constBase, cmdCrossColor.BackColor.ToArgb, CInt(cmbCrossWidth.Text), cmbCrossStyle.SelectedIndex)


      'draw base line that follows offsets
      For Each pLine In _profileLines
        'check draw
        If cmbLineStyle.Text <> "None" Then ETSGraphics.ETS_DrawPolyline(pLine, True, constProfile, cmdLineColor.BackColor.ToArgb, CInt(cmbLineWidth.Text), cmbLineStyle.SelectedIndex)

      Next

    Catch ex As Exception

    End Try
  End Sub


  ''' <summary>
  ''' Creates a polyline feature class named _outFileName, writes each group chosen in the save
  ''' dialog as features tagged in ET_Descr with its name constant, and adds the class to the focus
  ''' map.
  ''' </summary>
  Private Sub saveProfileGeometries()

    Dim pLine As IPolyline
    Dim pBaseLine As IPolyline
    Dim pVertLine As IPolyline
    Dim pDataLine As IPolyline

    Dim mxdoc As IMxDocument
    Dim targetmap As IMap
    Dim app As IApplication
    Dim pFld As Integer
    Dim pCursor As IFeatureCursor = Nothing

    ' Fetched outside the Try, so a failure here reaches the empty catch in cmdSave_Click without
    ' being logged.
    app = CType(ETHelperFunctions.m_App, IApplication)
    mxdoc = CType(app.Document, IMxDocument)
    targetmap = mxdoc.FocusMap

    Try

      Dim pProfFClass As IFeatureClass = ETSProfiles.ETS_CreateProfileFClass(_outFileName, "Polyline")

      ' The buffered insert cursor collects rows until Flush. One feature buffer is reused for
      ' every row, and its Shape and ET_Descr are overwritten before each insert.
      pCursor = pProfFClass.Insert(True)
      Dim pFeatBuff As IFeatureBuffer = pProfFClass.CreateFeatureBuffer()

      'Get field for description
      pFld = pProfFClass.FindField("ET_Descr")

      'saved from Save dialog
      If _saveProfile Then
        ' pFld is -1 when ET_Descr is missing; features are then written without a description.
        For i As Integer = 0 To _profileLines.Count - 1
          pLine = _profileLines(i)
          ' The map's spatial reference is set on the stored geometry itself, so it stays on the
          ' shape if the shape is drawn again later.
          pLine.SpatialReference = targetmap.SpatialReference
          pFeatBuff.Shape = pLine
          'Set field
          If pFld <> -1 Then
            pFeatBuff.Value(pFld) = constProfile
          End If
          'Insert the feature
          pCursor.InsertFeature(pFeatBuff)
        Next
      End If

      'saved from Save dialog
      If _saveBaseLine Then
        pBaseLine = _profileBaseLine
        pBaseLine.SpatialReference = targetmap.SpatialReference
        pFeatBuff.Shape = pBaseLine
        If pFld <> -1 Then
          pFeatBuff.Value(pFld) = constBase
        End If
        pCursor.InsertFeature(pFeatBuff)
      End If

      'saved from Save dialog
      If _saveVertices Then
        For i As Integer = 0 To _profileVertices.Count - 1
          pVertLine = _profileVertices(i)
          pVertLine.SpatialReference = targetmap.SpatialReference
          pFeatBuff.Shape = pVertLine
          If pFld <> -1 Then
            pFeatBuff.Value(pFld) = constVertex
          End If
          pCursor.InsertFeature(pFeatBuff)
        Next
      End If

      'saved from Save dialog
      If _saveDataPoints Then
        For i As Integer = 0 To _profileVerticals.Count - 1
          pDataLine = _profileVerticals(i)
          pDataLine.SpatialReference = targetmap.SpatialReference
          pFeatBuff.Shape = pDataLine
          If pFld <> -1 Then
            pFeatBuff.Value(pFld) = constData
          End If
          pCursor.InsertFeature(pFeatBuff)
        Next
      End If

      ' Flush writes the buffered rows before the class is added to the map.
      pCursor.Flush()

      'check exists
      ETLayers.ET_AddLayerToMap(pProfFClass, targetmap)

      ' This message appears only on success; failures are logged and give no message.
      MsgBox("Data saved to " & _outFileName)

    Catch ex As Exception
      Dim sMsg As String = ex.Message & ETCommon.ET_GetVerString()
      Dim sProcName As String = Me.Name & ":saveProfileGeometries"
      ETLogs.ET_WriteLogEntry(sMsg, sProcName, False)
    Finally
      ' The cursor is released in Finally, so this also runs when writing fails.
      ETCommon.ET_ReleaseObject(pCursor)
      mxdoc = Nothing
      targetmap = Nothing
    End Try
  End Sub

  Private Sub saveSettings()
    Try

      ' A width that is not a number throws at its CInt, leaving the later widths and the colours
      ' unsaved.
      My.Settings.GrLineStyle = cmbLineStyle.Text
      My.Settings.GrCrossStyle = cmbCrossStyle.Text
      My.Settings.GrVertStyle = cmbVertStyle.Text
      My.Settings.GrDataStyle = cmbDataStyle.Text

      My.Settings.GrLineWidth = CInt(cmbLineWidth.Text)
      My.Settings.GrCrossWidth = CInt(cmbCrossWidth.Text)
      My.Settings.GrVertWidth = CInt(cmbVertWidth.Text)
      My.Settings.GrDataWidth = CInt(cmbDataWidth.Text)

      My.Settings.GrLineColor = cmdLineColor.BackColor
      My.Settings.GrCrossColor = cmdCrossColor.BackColor
      My.Settings.GrVertColor = cmdVertColor.BackColor
      My.Settings.GrDataColor = cmdDataColor.BackColor


    Catch ex As Exception

    End Try
  End Sub

  Private Sub validatePage()
    Try
      cmdSave.Enabled = False
      cmdPreview.Enabled = False
      cmdOK.Enabled = False

      ' Only empty text is checked here; numeric validity is left to CDbl in gzalsaZoGeometries.
      If cmbSurface.Text <> String.Empty AndAlso txtZScale.Text <> String.Empty AndAlso txtBase.Text <> String.Empty Then

        cmdSave.Enabled = True
        cmdPreview.Enabled = True
        cmdOK.Enabled = True

      End If

    Catch ex As Exception

    End Try

  End Sub


  '*****************************************************************
  'Name: deleteGraphics
  'Inputs:
  '
  'Outputs: None
  'Calls:
  'Example Call: called when clicked
  'Dependency 
  'Date: 
  'Modification:
  '*****************************************************************
  Private Sub deleteGraphics()
    ' Runs before each preview and when the form closes, removing elements by each of the four
    ' names.
    Try
      ETSGraphics.ETS_DeleteGraphicElements(constData, True, False)
      ETSGraphics.ETS_DeleteGraphicElements(constVertex, True, False)
      ETSGraphics.ETS_DeleteGraphicElements(constBase, True, False)
      ETSGraphics.ETS_DeleteGraphicElements(constProfile, True, False)


    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Runs however the form closes: OK, Cancel or the window's close box.
  ''' </summary>
  Private Sub frmETS_ProfileOnView_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    Try
      'Delete previous graphics
      deleteGraphics()
    Catch ex As Exception

    End Try
  End Sub
End Class
