' Lets the user pick a project file, passes it to ETSProject.ETS_ProcessProject to fill
' layerCollection, and lists the resulting layer definitions in an ObjectListView. Each row's icon
' and tooltip come from that definition's status. The cmdResultShape click handler reads those
' statuses to choose the message shown and whether Continue (btnSave) is enabled. Continue and
' Cancel close the dialog with OK or Cancel, so the outcome is read after ShowDialog returns.
' Line-of-sight projects also check the observer point against the first layer's surface.
Imports System.Runtime.InteropServices
Imports BrightIdeasSoftware
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto


Public Class frmETS_OpenProject
    Private _mainForm As frmETS_Profile
    ''' <summary>
    ''' Holds ZalsaZo.importDef items, one per layer the project names; the list view and getters
    ''' cast every item to that type.
    ''' </summary>
    Public layerCollection As New Collection

    ''' <summary>
    ''' Starts with Continue disabled until a project validates, registers the "OK" and "Error"
    ''' icons, and wires the getters that turn each row's status into an icon and a tooltip.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)
        MyBase.New()
        InitializeComponent()
        Try
            _mainForm = mainForm
            btnSave.Enabled = False
            imgList.Images.Add("OK", My.Resources.Ok16)
            imgList.Images.Add("Error", My.Resources.Error16)
            cLayer.ImageGetter = AddressOf cLayerImageGetter
            listViewLayers.CellToolTipGetter = AddressOf listViewTooltipGetter
        Catch Ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Closes with DialogResult.OK; the button can only be pressed after the validation below has
    ''' enabled it.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch Ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Closes with DialogResult.Cancel whatever state the validation left.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reruns the whole validation each time a file is chosen; cancelling the file dialog clears
    ''' the path and disables Continue.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResultShape.Click
        Try
            Dim pStatus As Boolean
            Dim projectType, errMessage As String
            Dim i As Integer
            Dim pDef As ZalsaZo.importDef
            Dim pDef1 As ZalsaZo.importDef
            If Me.fileOpenDialog.ShowDialog = DialogResult.OK Then
                Me.txtFileName.Text = Me.fileOpenDialog.FileName
                errMessage = String.Empty
                projectType = String.Empty
                ' layerCollection, projectType and errMessage are handed over here and read back
                ' afterwards to build the message and list.
                pStatus = ETSProject.ETS_ProcessProject(Me.txtFileName.Text, layerCollection, projectType, errMessage)
                ' On failure the error text is shown, the list is hidden, and any project type
                ' other than "Visibility" is reported as Profile.
                If pStatus = False Then
                    Me.labMessage.Text = errMessage
                    If projectType = "Visibility" Then
                        Me.labProjType.Text = "Project type: Line of sight"
                    Else
                        Me.labProjType.Text = "Project type: Profile"
                    End If
                    Me.listViewLayers.Visible = False
                    Me.btnSave.Enabled = False
                Else
                    i = 0
                    ' With an empty collection the list shows no rows, a message is shown and
                    ' Continue is disabled.
                    listViewLayers.SetObjects(layerCollection)

                    Me.listViewLayers.Visible = True
                    If Me.layerCollection.Count > 0 Then
                        ' i counts the items whose status is exactly "OK"; for example, three
                        ' layers with two valid give i = 2.
                        For Each pDef In Me.layerCollection
                            If pDef.pStatus = "OK" Then
                                i = i + 1
                            End If
                        Next
                        If i > 0 Then
                            If projectType = "Visibility" Then ' Visibility
                                ' A VB Collection is 1-based, so this is the first layer. Its
                                ' surface alone is sampled at the observer point, whatever the
                                ' status of the other layers.
                                pDef1 = Me.layerCollection(1)
                                Dim layerName As String
                                Dim zValue As Double
                                layerName = pDef1.pName
                                zValue = ETSProfiles.ETS_GetPointZValue(layerName, ETSDeclarations.pVisibilityObserver)
                                ' If the observer point's surface value equals dNoData, no line of
                                ' sight can be computed, so Continue stays disabled.
                                If zValue = dNoData Then ' NoData point, can't do line of sight
                                    Me.labMessage.Text = "The observer point has NoData value on surface " & layerName & ".  Line of sight can not be calculated."
                                    Me.btnSave.Enabled = False
                                Else
                                    Me.btnSave.Enabled = True
                                End If
                            Else
                                ' Profile projects may continue with some invalid layers. With
                                ' three layers and i = 2 the partial-load message appears but
                                ' Continue is still enabled; only i = 0 disables it.
                                If i = Me.layerCollection.Count Then
                                    Me.labMessage.Text = "All layers in the Project file are valid.  Press continue to load them."
                                    Me.btnSave.Enabled = True
                                Else
                                    Me.labMessage.Text = "Not all layers are valid in the current Map.  If you continue, only the valid layers will be loaded."
                                    Me.btnSave.Enabled = True
                                End If
                            End If
                        Else
                            Me.labMessage.Text = "All layers in the Project file are not valid in the current Map. Project can not be loaded."
                            Me.btnSave.Enabled = False
                        End If
                    Else
                        Me.labMessage.Text = "The Project file contains no layers. Project can not be loaded."
                        Me.btnSave.Enabled = False
                    End If
                End If
            Else
                Me.txtFileName.Text = String.Empty
                Me.btnSave.Enabled = False
            End If
        Catch ex As Exception
            ETlogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":cmdResultShape_Click", False)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a row's status to an image key: "OK" gives "Ok", and any other status gives "Error". On
    ''' an exception, such as a row that isn't an importDef, it logs and returns Nothing.
    ''' </summary>
    Private Function cLayerImageGetter(ByVal rowObject As Object) As Object
        Dim cLayerImage As Object
        Try
            Dim pStatus As String
            Dim pDef As ZalsaZo.importDef
            pDef = rowObject
            pStatus = pDef.pStatus
            If pStatus = "OK" Then
                cLayerImage = "Ok"
            Else
                cLayerImage = "Error"
            End If

        Catch ex As Exception
            ETlogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":cLayerImageGetter", False)
            cLayerImage = Nothing
        End Try
        Return cLayerImage
    End Function
    ''' <summary>
    ''' Uses the row's status text as the tooltip for every column, since col is never consulted; on
    ''' failure it logs and returns an empty tip.
    ''' </summary>
    Private Function listViewTooltipGetter(ByVal col As BrightIdeasSoftware.OLVColumn, ByVal modelObject As Object) As String
        Dim tip As String
        Try
            Dim pDef As ZalsaZo.importDef
            pDef = modelObject

            tip = pDef.pStatus

            Return tip
        Catch ex As Exception
            ETlogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString, Me.Name & ":listViewTooltipGetter", False)
            Return String.Empty
        End Try
    End Function

End Class
