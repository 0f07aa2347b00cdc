' Combo box that lists the surfaces the extension offers. The extension fills it through the
' shared instance, and the user's choice is published in the shared sVisibilitySurface and
' ETHelperFunctions.m_SSL for other tools such as the raster cell inspector. It is enabled only
' while the extension is enabled.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ETSCommonApp
Imports ESRI.ArcGIS.Desktop.AddIns


Public Class ETS_SurfaceLayerCombo
    Inherits ESRI.ArcGIS.Desktop.AddIns.ComboBox

    ''' <summary>
    ''' Set by the constructor to the most recently built instance; GetSelectionComboBox returns it,
    ''' and ClearAll, AddItem and ETS_SelectedItem act on it rather than on Me. It is Nothing until
    ''' a combo has been constructed.
    ''' </summary>
    Private Shared s_comboBoxSL As ETS_SurfaceLayerCombo
    Private pApp As IApplication

    Public Sub New()
        s_comboBoxSL = Me
        Try
           
            ETHelperFunctions.m_App = My.ArcMap.Application
        Catch ex As Exception
            MsgBox(ex.Message + "=ETS_SurfaceLayerCombo_new")
        End Try
    End Sub

    ''' <summary>
    ''' Retrieve the ComboBox control.
    ''' </summary>
    Friend Shared Function GetSelectionComboBox() As ETS_SurfaceLayerCombo
        Return s_comboBoxSL
    End Function

    Protected Overrides Sub OnUpdate()
        Enabled = ZaldeRiaExtension.IsExtensionEnabled()
    End Sub

    Friend Sub ClearAll()
        s_comboBoxSL.Clear()
    End Sub

    Friend Sub AddItem(ByVal itemName As String)

        ' The cookie returned by Add is what Selected and OnSelChange later report for this item.
        Dim retCookie As Integer = s_comboBoxSL.Add(itemName)


    End Sub

    Friend Function ETS_SelectedItem() As String

        Try
            ' Selected holds the cookie of the chosen item, so the caption is found by matching
            ' cookies; a negative value or no match gives an empty string.
            Dim sel As Integer = s_comboBoxSL.Selected
            If sel >= 0 Then
                For Each item As ESRI.ArcGIS.Desktop.AddIns.ComboBox.Item In s_comboBoxSL.items
                    If (sel = item.Cookie) Then Return item.Caption
                Next
                Return String.Empty
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            MsgBox(Err.Description + "ETS_SurfaceLayerCombo_sel_item")
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Handle selection changes in the ComboBox control.
    ''' </summary>

    Protected Overrides Sub OnSelChange(ByVal cookie As Integer)
        ' Cleared before anything else, so a cleared selection (cookie -1) leaves m_SSL empty
        ' while sVisibilitySurface keeps its previous value.
        ETHelperFunctions.m_SSL = ""
        Try

            If cookie = -1 Then Exit Sub

            ' Set to "None" first so that a cookie with no matching item still replaces the
            ' previous surface; the cell inspector compares this name with the one its form was
            ' built for.
            sVisibilitySurface = "None"

            For Each item As ESRI.ArcGIS.Desktop.AddIns.ComboBox.Item In Me.items
                If (cookie = item.Cookie) Then
                    ETHelperFunctions.m_SSL = item.Caption
                    sVisibilitySurface = item.Caption
                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(Err.Description & "ETS_SurfaceLayerCombo_sel_changed")
        End Try

    End Sub


End Class
