' An ArcMap add-in button that shows a history dialog read from an XML file under the user's temp
' folder, then adds the dataset the user picks to the focused map. ETS_DatasetType sorts the
' returned path into Feature, Raster or Tin. Each branch opens the dataset with its own helper and
' adds it as a layer, or shows a message when the open returns Nothing. Any exception is shown in
' a message box. The document and map references are released in Finally whether or not an error
' occurred.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports GarteMex
Imports System.IO

Public Class ETS_Results
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
    Public Sub New()
    End Sub

    Protected Overrides Sub OnClick()
        'Open a Results form to view the list and open a dataset
        Dim pApp As IApplication = My.ArcMap.Application
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        ' These are assigned before the Try, so the Finally block always has both references to
        ' release.
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Try
            Dim RetVal As DialogResult
            Dim sDatasetPath As String = ""
            Dim sHistoryFile As String
            ' This uses the user-scope "temp" variable rather than the process environment; the
            ' history file sits in its ET_Temp subfolder.
            sHistoryFile = System.Environment.GetEnvironmentVariable("temp", EnvironmentVariableTarget.User)
            sHistoryFile &= "\ET_Temp\ETS_History.xml"
            Using ETW As New EtHistoryViewForm(sHistoryFile)
                ETW.Text = "ET Surface Results"
                RetVal = ETW.ShowDialog()
                ' ReturnPath is read inside the Using block, before the form is disposed.
                sDatasetPath = ETW.ReturnPath
            End Using
            ' Cancelling the dialog adds nothing; only OK uses the chosen path.
            If RetVal = DialogResult.OK Then
                ' A type string other than these three matches no branch, so nothing is added.
                Dim sDatasetType As String = ETS_DatasetType(sDatasetPath)
                If sDatasetType = "Feature" Then
                    Dim pFC As IFeatureClass = ET_FeatureClasses.ET_FCFromString(sDatasetPath)
                    If Not pFC Is Nothing Then
                        Call ET_AddLayerToMap(pFC, pMap)
                    Else
                        MsgBox("Cannot open dataset " & sDatasetPath)
                    End If
                ElseIf sDatasetType = "Raster" Then
                    Dim pRaster As IRasterDataset2 = ET_FeatureClasses.ET_RasterFromString(sDatasetPath)
                    If Not pRaster Is Nothing Then
                        ' The layer is named from the file-name part of the path, so
                        ' "C:\data\dem.tif" gives "dem.tif".
                        Dim sRasterFile As String = Path.GetFileName(sDatasetPath)
                        Call ETG_RasterFiles.ET_AddRasterLayerToMap(sRasterFile, pRaster, pMap)
                    Else
                        MsgBox("Cannot open Raster dataset " & sDatasetPath)
                    End If
                ElseIf sDatasetType = "Tin" Then
                    Dim pTin As ITin = ETG_ReadWriteRasters.ETG_OpenTin(sDatasetPath)
                    If Not pTin Is Nothing Then
                        Dim sTinFile As String = Path.GetFileName(sDatasetPath)
                        Call ET_AddTinToMap(sTinFile, pTin, pMap)
                    Else
                        MsgBox("Cannot open TIN dataset " & sDatasetPath)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Sub

    Protected Overrides Sub OnUpdate()

    End Sub
End Class
