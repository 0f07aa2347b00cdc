' Add-in extension that keeps the surface combo and the profile chart in step with the map
' document. Enabling it runs Initialize, which records the instance, hooks document events and the
' focus map's view events, and fills the combo; disabling runs Uninitialize to unhook them. Each
' document, map or active-view change runs Initialize again so the view handlers follow the
' current focus map. Layer additions, deletions and content changes refill the combo, and content
' changes and deletions also rename or remove chart profiles whose layers changed.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ETSCommonApp
Imports ESRI.ArcGIS.Desktop.AddIns
Imports System.Windows.Forms
Partial Public Class ZaldeRiaExtension
    Inherits ESRI.ArcGIS.Desktop.AddIns.Extension

    Private pApp As IApplication
    Private m_Map As ESRI.ArcGIS.Carto.IMap
    ''' <summary>
    ''' Set only by Initialize; IsExtensionEnabled and GetExtension read it to find the running
    ''' extension.
    ''' </summary>
    Private Shared s_extension As ZaldeRiaExtension
    ''' <summary>
    ''' Event sources currently hooked; Uninitialize removes exactly these handlers and clears the
    ''' fields, so Nothing means nothing is hooked.
    ''' </summary>
    Private m_docEvents As IDocumentEvents_Event
    Private m_viewEvents As IActiveViewEvents_Event

    Public Sub New()

    End Sub

#Region "Extension Code"

    ''' <summary>
    ''' State is stored before the hooks change, so OnGetState and IsExtensionEnabled already report
    ''' the new state; an exception is shown and the method returns False.
    ''' </summary>
    Protected Overrides Function OnSetState(newState As ESRI.ArcGIS.Desktop.AddIns.ExtensionState) As Boolean
        Try
            State = newState

            If newState = ESRI.ArcGIS.Desktop.AddIns.ExtensionState.Enabled Then
                Initialize()
            Else
                Uninitialize()
            End If

            Return MyBase.OnSetState(newState)

        Catch ex As Exception
            MsgBox(ex.Message + "=state")
            Return False
        End Try
    End Function

    Protected Overrides Function OnGetState() As ESRI.ArcGIS.Desktop.AddIns.ExtensionState
        Return State
    End Function

    ''' <summary>
    ''' Used by the surface combo's OnUpdate; when no instance has been recorded it asks ArcMap to
    ''' look the extension up, and returns False if s_extension is still Nothing afterwards.
    ''' </summary>
    Friend Shared Function IsExtensionEnabled() As Boolean
        Try
            ' Get the extension
            If s_extension Is Nothing Then
                GetExtension()
            End If

            If s_extension Is Nothing Then Return False

            ' Return the enabled state
            Return s_extension.State = ESRI.ArcGIS.Desktop.AddIns.ExtensionState.Enabled
        Catch ex As Exception
            MsgBox(ex.Message + "=isenabled")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks ArcMap to find the extension by its add-in ID, then returns s_extension, which only
    ''' Initialize sets, so the result is Nothing until the extension has been enabled.
    ''' </summary>
    Private Shared Function GetExtension() As ZaldeRiaExtension
        Try
            If s_extension Is Nothing Then
                Dim uid As ESRI.ArcGIS.esriSystem.IUID = New ESRI.ArcGIS.esriSystem.UID()
                uid.Value = My.ThisAddIn.IDs.ZaldeRiaExtension

                Dim m_Application As ESRI.ArcGIS.Framework.IApplication
                m_Application = My.ArcMap.Application
                ' Find the extension
                m_Application.FindExtensionByCLSID(uid)
            End If
            Return s_extension
        Catch ex As Exception
            MsgBox(ex.Message + "=isenabled")
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Makes this the extension instance, hooks the document events and the focus map's view
    ''' events to the handlers below (unhooking earlier ones first, since every document event runs
    ''' this again) and fills the surface combo.
    ''' </summary>
    Private Sub Initialize()
        s_extension = Me
        pApp = My.ArcMap.Application
        ETHelperFunctions.m_App = pApp
        Uninitialize()
        m_docEvents = My.ArcMap.Events
        AddHandler m_docEvents.NewDocument, AddressOf OnNewDocument
        AddHandler m_docEvents.OpenDocument, AddressOf OnOpenDocument
        AddHandler m_docEvents.MapsChanged, AddressOf OnMapsChanged
        AddHandler m_docEvents.ActiveViewChanged, AddressOf OnActiveViewChanged
        ' The view events come from whichever map has focus at this moment and fire for that map
        ' only.
        m_Map = My.ArcMap.Document.FocusMap
        m_viewEvents = CType(m_Map, IActiveViewEvents_Event)
        AddHandler m_viewEvents.ContentsChanged, AddressOf ViewOnContentsChanged
        AddHandler m_viewEvents.ItemAdded, AddressOf ViewOnItemAdded
        AddHandler m_viewEvents.ItemDeleted, AddressOf ViewOnItemDeleted
        ETS_PopulateSurfaceLayersCombo()
    End Sub

    ''' <summary>
    ''' Each block runs only when its source is set, so calling this with nothing hooked, as the
    ''' first Initialize does, has no effect.
    ''' </summary>
    Private Sub Uninitialize()
        If Not m_docEvents Is Nothing Then
            RemoveHandler m_docEvents.NewDocument, AddressOf OnNewDocument
            RemoveHandler m_docEvents.OpenDocument, AddressOf OnOpenDocument
            RemoveHandler m_docEvents.MapsChanged, AddressOf OnMapsChanged
            RemoveHandler m_docEvents.ActiveViewChanged, AddressOf OnActiveViewChanged
            m_docEvents = Nothing
        End If
        If Not m_viewEvents Is Nothing Then
            RemoveHandler m_viewEvents.ContentsChanged, AddressOf ViewOnContentsChanged
            RemoveHandler m_viewEvents.ItemAdded, AddressOf ViewOnItemAdded
            RemoveHandler m_viewEvents.ItemDeleted, AddressOf ViewOnItemDeleted
            m_viewEvents = Nothing
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Refills the surface combo from scratch: first the layers returned by ET_GfenlaNiaLayers,
    ''' then those from ET_GetFeatureLayers, skipping captions already added so each name appears
    ''' once. Returns False when the combo has not been constructed yet or a step throws; lCode
    ''' names that step in the error message.
    ''' </summary>
    Private Function ETS_PopulateSurfaceLayersCombo() As Boolean

        Dim lCode As Integer


        Dim plColFeatureLayers As New Collection
        Dim plColSurfaceLayers As List(Of String)

        Dim pCombo As ETS_SurfaceLayerCombo = ETS_SurfaceLayerCombo.GetSelectionComboBox
        ' Before the combo has been constructed there is nothing to fill, and rlCount is not
        ' refreshed either.
        If pCombo Is Nothing Then
            Return False
        End If
        plColSurfaceLayers = New List(Of String)
        Try
            Dim sOldText As String
            lCode = 1
            sOldText = ""
            pCombo.ClearAll()
            lCode = 11
            lCode = 12
            plColFeatureLayers = ET_GfenlaNiaLayers("RTETT", True, 0)  'handle all old layers and one old ending
            lCode = 13
            Dim bFound As Boolean
            bFound = False
            If plColFeatureLayers Is Nothing Then
                ' rlCount is shared with the raster cell inspector's OnUpdate, which re-queries
                ' layers only while it is zero, so this keeps the tool's enable state in step with
                ' the map.
                rlCount = 0
            Else
                rlCount = plColFeatureLayers.Count
                If plColFeatureLayers.Count > 0 Then
                    ' Collections are 1-based. The caption list is shared by both loops, so a
                    ' layer returned by both queries is listed once.
                    For lt As Integer = 1 To plColFeatureLayers.Count
                        If plColFeatureLayers(lt).ToString = sOldText Then
                            bFound = True
                        End If
                        lCode = 11
                        If Not plColSurfaceLayers.Contains(plColFeatureLayers(lt).ToString) Then
                            pCombo.AddItem(plColFeatureLayers(lt).ToString)
                            plColSurfaceLayers.Add(plColFeatureLayers(lt).ToString)
                        End If
                    Next
                End If
            End If

            lCode = 2
            ' Feature layers are appended after the first group, with the same duplicate filter.
            plColFeatureLayers = ET_GetFeatureLayers("PgPl", True)
            If (Not plColFeatureLayers Is Nothing) Then
                If plColFeatureLayers.Count > 0 Then
                    For lt As Integer = 1 To plColFeatureLayers.Count
                        If plColFeatureLayers(lt).ToString = sOldText Then
                            bFound = True
                        End If
                        If Not plColSurfaceLayers.Contains(plColFeatureLayers(lt).ToString) Then
                            pCombo.AddItem(plColFeatureLayers(lt).ToString)
                            plColSurfaceLayers.Add(plColFeatureLayers(lt).ToString)
                        End If
                    Next
                End If
            End If
            lCode = 9
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & "==" & lCode.ToString)
            Return False
        Finally
            plColFeatureLayers = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Reconciles the profile chart with the map's layers, then refills the surface combo; the
    ''' refill happens even when no chart form is open.
    ''' </summary>
    Private Sub ViewOnContentsChanged()
        Try
            Dim pApp As IApplication
            pApp = m_App

            ' Set the pMap. This assumes that right now the doc is a ArcMap and NOT a Scene
            Dim pMxDoc As IMxDocument
            Dim pMap As IMap
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap
            If (Not chartForm Is Nothing) AndAlso (Not chartForm.IsDisposed) Then
                ' dict maps each map layer name to its source; dict2 collects one name-to-source
                ' entry per chart profile, keeping the first entry for a repeated name. The loop
                ' below runs over this copy, so ColProfiles can be changed inside it without
                ' disturbing the enumeration.
                Dim dict As Dictionary(Of String, String) = ETS_GetMapLayers()
                Dim dict2 As New Dictionary(Of String, String)

                For Each entry In chartForm.cControl.ColProfiles
                    If (TypeOf (entry) Is ZalsaZo.Profile) Then
                        Dim p As ZalsaZo.Profile = DirectCast(entry, ZalsaZo.Profile)
                        If Not dict2.ContainsKey(p.Name) Then
                            dict2.Add(p.Name, p.Source)
                        End If
                    ElseIf (TypeOf (entry) Is ZalsaZo.pInter) Then
                        Dim p As ZalsaZo.pInter = DirectCast(entry, ZalsaZo.pInter)
                        If Not dict2.ContainsKey(p.Name) Then
                            dict2.Add(p.Name, p.Source)
                        End If
                    ElseIf (TypeOf (entry) Is ZalsaZo.pPoint) Then
                        Dim p As ZalsaZo.pPoint = DirectCast(entry, ZalsaZo.pPoint)
                        If Not dict2.ContainsKey(p.Name) Then
                            dict2.Add(p.Name, p.Source)
                        End If
                    End If
                Next

                For Each kvp As KeyValuePair(Of String, String) In dict2
                    Dim sprofile As String = kvp.Key
                    Dim ssource As String = kvp.Value
                    ' Three cases follow. A name still in the map with a different source loses
                    ' its profile. A name gone from the map whose source belongs to another layer
                    ' is renamed to that layer: profile A with source S, with the map now showing
                    ' layer B on source S, becomes B. A source no longer in the map loses its
                    ' profile.
                    If dict.ContainsKey(sprofile) Then
                        If Not ssource = dict(sprofile) Then
                            ' The chart is activated only when removeProfile reports that the
                            ' profile existed.
                            Dim bExists As Boolean = chartForm.removeProfile(sprofile, True)
                            If bExists Then
                                chartForm.Activate()
                            End If
                        End If
                    Else
                        Dim smapLayer As String = String.Empty
                        If dict.ContainsValue(ssource) Then
                            ' When several map layers share the source, the first one found gives
                            ' the new name.
                            For Each kvp2 As KeyValuePair(Of String, String) In dict
                                If kvp2.Value = ssource Then
                                    smapLayer = kvp2.Key
                                    Exit For
                                End If
                            Next
                            If Not smapLayer = String.Empty Then
                                ' Collection keys cannot be edited, so the renamed item is removed
                                ' and added again under its new name; the name list and any
                                ' symbology keyed by the old name are moved the same way.
                                Dim profile = chartForm.cControl.ColProfiles.Item(sprofile)
                                If (TypeOf (profile) Is ZalsaZo.Profile) Then
                                    Dim p As ZalsaZo.Profile = DirectCast(profile, ZalsaZo.Profile)
                                    p.Name = smapLayer
                                    chartForm.cControl.ColProfiles.Remove(sprofile)
                                    chartForm.cControl.ColProfiles.Add(p, p.Name)
                                    For Each cprofile In chartForm.cControl.colNames
                                        If cprofile.pName = sprofile Then
                                            cprofile.pName = smapLayer
                                        End If
                                    Next
                                    If chartForm.cControl.ColSymbology.Contains(sprofile) Then
                                        Dim psym As ZalsaZo.profileSymbology = DirectCast(chartForm.cControl.ColSymbology.Item(sprofile), ZalsaZo.profileSymbology)
                                        psym.Name = smapLayer
                                        chartForm.cControl.ColSymbology.Remove(sprofile)
                                        chartForm.cControl.ColSymbology.Add(psym, psym.Name)
                                    End If

                                    ' Only a renamed Profile updates the Surface references held
                                    ' by pInter and pPoint entries, so they keep pointing at the
                                    ' renamed surface.
                                    For Each cprofile In chartForm.cControl.ColProfiles
                                        If (TypeOf (cprofile) Is ZalsaZo.pInter) Then
                                            Dim pInt As ZalsaZo.pInter = DirectCast(cprofile, ZalsaZo.pInter)
                                            If pInt.Surface = sprofile Then
                                                pInt.Surface = smapLayer
                                            End If
                                        ElseIf (TypeOf (cprofile) Is ZalsaZo.pPoint) Then
                                            Dim pPnt As ZalsaZo.pPoint = DirectCast(cprofile, ZalsaZo.pPoint)
                                            If pPnt.Surface = sprofile Then
                                                pPnt.Surface = smapLayer
                                            End If
                                        End If
                                    Next
                                    chartForm.Activate()
                                ElseIf (TypeOf (profile) Is ZalsaZo.pInter) Then
                                    Dim p As ZalsaZo.pInter = DirectCast(profile, ZalsaZo.pInter)
                                    p.Name = smapLayer
                                    chartForm.cControl.ColProfiles.Remove(sprofile)
                                    chartForm.cControl.ColProfiles.Add(p, p.Name)
                                    For Each cprofile In chartForm.cControl.colNames
                                        If cprofile.pName = sprofile Then
                                            cprofile.pName = smapLayer
                                        End If
                                    Next
                                    If chartForm.cControl.ColSymbology.Contains(sprofile) Then
                                        Dim psym As ZalsaZo.profileSymbology = DirectCast(chartForm.cControl.ColSymbology.Item(sprofile), ZalsaZo.profileSymbology)
                                        psym.Name = smapLayer
                                        chartForm.cControl.ColSymbology.Remove(sprofile)
                                        chartForm.cControl.ColSymbology.Add(psym, psym.Name)
                                    End If
                                    chartForm.Activate()
                                ElseIf (TypeOf (profile) Is ZalsaZo.pPoint) Then
                                    Dim p As ZalsaZo.pPoint = DirectCast(profile, ZalsaZo.pPoint)
                                    p.Name = smapLayer
                                    chartForm.cControl.ColProfiles.Remove(sprofile)
                                    chartForm.cControl.ColProfiles.Add(p, p.Name)
                                    For Each cprofile In chartForm.cControl.colNames
                                        If cprofile.pName = sprofile Then
                                            cprofile.pName = smapLayer
                                        End If
                                    Next
                                    If chartForm.cControl.ColSymbology.Contains(sprofile) Then
                                        Dim psym As ZalsaZo.profileSymbology = DirectCast(chartForm.cControl.ColSymbology.Item(sprofile), ZalsaZo.profileSymbology)
                                        psym.Name = smapLayer
                                        chartForm.cControl.ColSymbology.Remove(sprofile)
                                        chartForm.cControl.ColSymbology.Add(psym, psym.Name)
                                    End If
                                    chartForm.Activate()
                                End If
                            End If
                        Else
                            Dim bExists As Boolean = chartForm.removeProfile(sprofile, True)
                            If bExists Then
                                chartForm.Activate()
                            End If
                        End If
                    End If
                Next
            End If
            Dim bResult As Boolean
            ' The combo is refilled after the chart work so that new, removed or renamed layers
            ' show in it.
            bResult = ETS_PopulateSurfaceLayersCombo()
        Catch ex As Exception
            MsgBox(ex.Message & " ETS_SurfaceLayerCombo_ViewOnContentsChanged")
        End Try
    End Sub
    ''' <summary>
    ''' A layer added to the focus map only needs the combo refilled.
    ''' </summary>
    Private Sub ViewOnItemAdded(ByVal Item As Object)
        Try
            Dim bResult As Boolean = ETS_PopulateSurfaceLayersCombo()
        Catch ex As Exception
            MsgBox("Error in ETS_SurfaceLayerCombo_ViewOnItemAdded Error:" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The combo is refilled first; then an open chart drops the profile whose name matches the
    ''' deleted layer's name.
    ''' </summary>
    Private Sub ViewOnItemDeleted(ByVal Item As Object)
        Try
            Dim bResult As Boolean = ETS_PopulateSurfaceLayersCombo()
            If TypeOf Item Is ILayer Then
                If (Not chartForm Is Nothing) AndAlso (Not chartForm.IsDisposed) Then
                    Dim pLayer As ILayer = DirectCast(Item, ILayer)
                    Dim bExists As Boolean = chartForm.removeProfile(pLayer.Name, True)
                    If bExists Then
                        chartForm.Activate()
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("Error in ETS_SurfaceLayerCombo_ViewOnItemDeleted Error:" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Each document, map or active-view change reruns Initialize, which unhooks the old sources,
    ''' hooks the current focus map and refills the combo.
    ''' </summary>
    Private Sub OnNewDocument()
        Try
            Initialize()
        Catch ex As Exception
            MsgBox("Error in ETS_SurfaceLayerCombo_OnNewDocument Error:" & ex.Message)
        End Try
    End Sub
    Private Sub OnOpenDocument()
        Try
            Initialize()
        Catch ex As Exception
            MsgBox("Error in ETS_SurfaceLayerCombo_OnOpenDocument Error:" & ex.Message)
        End Try
    End Sub
    Private Sub OnMapsChanged()
        Try
            Initialize()
        Catch ex As Exception
            MsgBox("Error in ETS_SurfaceLayerCombo_OnMapsChanged Error:" & ex.Message)
        End Try
    End Sub
    Private Sub OnActiveViewChanged()
        Try
            Initialize()
        Catch ex As Exception
            MsgBox("Error in ETS_SurfaceLayerCombo_OnActiveViewChanged Error:" & ex.Message)
        End Try
    End Sub

End Class
