' Lets the user read raster cell values under the cursor: pressing on the map opens a top-most
' inspector form for the surface named in the shared sVisibilitySurface, and dragging keeps it
' updated. OnMouseDown rebuilds the form through createForm, which caches the raster and its
' parameters and then calls showForm, whenever the surface changed or the form was closed. While
' the button is held, each point inside the cached extent goes to updateForm, which reads the cell
' and its eight neighbours and passes them to the form; points outside clear it. OnActivate must
' run first, since the mouse handlers convert screen points through the active view it stores.
Option Explicit On
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ETSCommonApp
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.Display

Public Class ETS_RasterCellInspector
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool

#Region "Class Member Variables"
    Private pApp As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    Private m_bEnabled As Boolean = True

    Private m_pActiveView As IActiveView
    Private m_pDispTrans As IDisplayTransformation

    'ets
    Private m_pRaster As IRaster2
    ''' <summary>
    ''' Raster description filled by createForm for the surface named in m_sFormSurface; showForm
    ''' hands these values to a new form, and the mouse handlers test points against m_pExtent.
    ''' </summary>
    Private m_pixelType As rstPixelType
    Private m_typeDisplay As String = String.Empty
    Private m_dCellSize As Double
    Private m_pExtent As IEnvelope
    Private m_pRowCount As Integer
    Private m_pColCount As Integer
    Private m_dNoData As Double
    Private m_minValue As Double
    Private m_maxValue As Double
    ''' <summary>
    ''' Current map point and the column and row of the cell it falls in, set by the mouse handlers
    ''' and updateForm; m_pZvalue holds that cell's value, or the NoData value when the raster
    ''' returns Nothing for it.
    ''' </summary>
    Private m_pPoint As IPoint
    Private m_pZvalue As Double
    Private m_pCol As Integer
    Private m_pRow As Integer
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event
    ''' <summary>
    ''' True from a press that landed on a usable raster until the button is released, so plain
    ''' mouse moves do not refresh the form.
    ''' </summary>
    Private m_pActive As Boolean = False
    ''' <summary>
    ''' Surface that the current form and cached raster were built for; OnMouseDown compares it with
    ''' sVisibilitySurface to decide when to rebuild.
    ''' </summary>
    Private m_sFormSurface As String = String.Empty

#End Region

    ''' <summary>
    ''' Stores the application in the shared ETHelperFunctions.m_App, which OnUpdate, OnActivate and
    ''' showForm read.
    ''' </summary>
    Sub New()
        Try
            ETHelperFunctions.m_App = My.ArcMap.Application
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the tool only while the active view is a map, not for example the page layout.
    ''' Raster layers are queried only while the shared rlCount is zero; once it is nonzero the tool
    ''' stays enabled until something resets rlCount, such as ETS_PopulateSurfaceLayersCombo
    ''' refreshing it.
    ''' </summary>
    Protected Overrides Sub OnUpdate()
        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = CType(pApp.Document, IMxDocument)

            Dim pAV As IActiveView = pMxDoc.ActiveView
            Dim colls As New Collection
            If TypeOf pAV Is IMap Then
                If rlCount = 0 Then
                    ' A Nothing result and an empty collection both leave the tool disabled;
                    ' otherwise the count is kept so later updates skip this query.
                    colls = ET_GfenlaNiaLayers("RASTER", True, 0)
                    If colls Is Nothing Then
                        m_bEnabled = False
                    Else
                        rlCount = colls.Count
                        If rlCount = 0 Then
                            m_bEnabled = False
                        Else
                            m_bEnabled = True
                        End If
                    End If
                Else
                    If formCellInspector Is Nothing Then
                        m_bEnabled = True
                    Else
                        If formCellInspector.IsDisposed Then
                            m_bEnabled = True
                        Else
                            m_bEnabled = True
                        End If
                    End If
                    m_bEnabled = True
                End If
            Else
                m_bEnabled = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Set after the Try so that, if an exception was shown, the tool keeps the last computed
        ' state.
        Enabled = m_bEnabled
    End Sub

    ''' <summary>
    ''' Stores the focus map as the active view, attaches to its basic graphics layer events,
    ''' releases the document reference and then clears the application's current tool.
    ''' </summary>
    Protected Sub OnClick()
        Try
            pApp = ETHelperFunctions.m_App
            MsgBox("click cellinspector")
            pMxDoc = CType(pApp.Document, IMxDocument)

            m_pActiveView = pMxDoc.FocusMap
            m_pGraphicsContainerEvents = pMxDoc.FocusMap.BasicGraphicsLayer

        Catch ex As Exception
            MsgBox("Error in ETS_RasterCellINspector_OnClick Error:" + ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try

        My.ArcMap.Application.CurrentTool = Nothing
    End Sub

    Protected Overrides Sub OnActivate()
        MyBase.OnActivate()
        Try
            pApp = ETHelperFunctions.m_App
            pMxDoc = CType(pApp.Document, IMxDocument)
            ' The mouse handlers convert screen points through this view; if this step fails the
            ' exception is ignored and m_pActiveView keeps its previous value.
            m_pActiveView = pMxDoc.FocusMap
            'Hook up the graphics constainer events with our code
            m_pGraphicsContainerEvents = pMxDoc.FocusMap.BasicGraphicsLayer

        Catch ex As Exception

        End Try
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)
        
        Try
            ' With no surface chosen in the surface combo, the press does nothing.
            If sVisibilitySurface = String.Empty Then
                Exit Sub
            End If
            ' The form, m_pRaster and m_pExtent come from createForm, which runs again when the
            ' surface changed or the form was closed. With no extent the press is ignored.
            If formCellInspector Is Nothing OrElse formCellInspector.IsDisposed OrElse m_sFormSurface <> sVisibilitySurface Then
                If formCellInspector IsNot Nothing AndAlso Not formCellInspector.IsDisposed Then
                    formCellInspector.Dispose()
                End If
                ' Cleared first so that, if createForm fails or the surface is not a raster, the
                ' check below ignores the press instead of using the previous raster's extent.
                m_pExtent = Nothing
                m_sFormSurface = sVisibilitySurface
                Dim sType As String = ET_SurfaceLayerType(sVisibilitySurface)
                If sType = "RASTER" Then
                    createForm()
                End If
            End If
            If m_pExtent Is Nothing OrElse formCellInspector Is Nothing OrElse formCellInspector.IsDisposed Then
                Exit Sub
            End If
            ' Marks a drag as started so OnMouseMove keeps updating until OnMouseUp resets the
            ' flag.
            m_pActive = True
            m_pPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            ' Bounds are inclusive, so a point on the extent's edge still reads a cell; any point
            ' outside clears the form rather than leaving old values shown.
            If m_pPoint.X >= m_pExtent.XMin AndAlso m_pPoint.X <= m_pExtent.XMax AndAlso _
               m_pPoint.Y >= m_pExtent.YMin AndAlso m_pPoint.Y <= m_pExtent.YMax Then
                updateForm()
            Else
                clearForm()
            End If
        Catch ex As Exception
            MsgBox("Error in ETS_RasterCellInspector Error:" + ex.Message)
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_RasterCellInspector_OnMouseDown")
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseMove(arg)
        Try
            If sVisibilitySurface = String.Empty Then
                Exit Sub
            End If
            If formCellInspector Is Nothing Then
                Exit Sub
            End If

            ' Updates only while a press that hit a raster is held; the point test is the same as
            ' in OnMouseDown.
            If m_pActive Then
                m_pPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
                If m_pPoint.X >= m_pExtent.XMin AndAlso m_pPoint.X <= m_pExtent.XMax AndAlso _
                   m_pPoint.Y >= m_pExtent.YMin AndAlso m_pPoint.Y <= m_pExtent.YMax Then
                    updateForm()
                Else
                    clearForm()
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_RasterCellInspector_OnMouseMove")
        End Try
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseUp(arg)
        Try
            m_pActive = False
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_RasterCellInspector_OnMouseUp")
        End Try
    End Sub

    ''' <summary>
    ''' Caches the raster parameters and statistics from the selected surface each time the form
    ''' is made.
    ''' </summary>
    Private Sub createForm()
        Try

            'Open the raster
            Dim pRLayer As ILayer = ET_GetRasterLayer(sVisibilitySurface)
            ' An unknown layer name leaves every cached field as it was, so OnMouseDown still
            ' finds m_pExtent empty and ignores the press.
            If pRLayer Is Nothing Then
                Exit Sub
            End If
            Dim pRstLayer = CType(pRLayer, IRasterLayer)
            m_pRaster = CType(pRstLayer.Raster, IRaster2)

            ' Supplies the pixel type, NoData value, cell size, column and row counts and extent
            ' in one call; the extent is what the mouse handlers test points against.
            ETG_GetParamsFromRaster(m_pRaster, m_pixelType, m_dNoData, m_dCellSize, m_pColCount, m_pRowCount, m_pExtent)

            ' Statistics of band index 0 give the minimum and maximum shown on the form; the
            ' maximum is passed before the minimum.
            ETG_GetRasterStats(m_pRaster, 0, m_maxValue, m_minValue)

            'Find the pixel type name
            If m_pixelType = rstPixelType.PT_UCHAR Or m_pixelType = rstPixelType.PT_CHAR Or m_pixelType = rstPixelType.PT_USHORT _
                Or m_pixelType = rstPixelType.PT_SHORT Or m_pixelType = rstPixelType.PT_ULONG Or m_pixelType = rstPixelType.PT_LONG Then
                m_typeDisplay = "Integer"
            ElseIf m_pixelType = rstPixelType.PT_FLOAT Then
                m_typeDisplay = "Single"
            ElseIf m_pixelType = rstPixelType.PT_DOUBLE Then
                m_typeDisplay = "Double"
            End If

            ' Runs last because the form is built from the fields set above; pixel types outside
            ' the three groups leave m_typeDisplay unchanged.
            showForm(sVisibilitySurface)

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_RasterCellInspector: createForm")
        End Try
    End Sub

    Private Sub showForm(ByVal rasterName As String)
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)

        Dim bSynch As Boolean

        Try
            ' A missing or disposed form is recreated from the cached fields and shown; an
            ' existing hidden form is shown again with its old values, and a visible one is left
            ' alone.
            If formCellInspector Is Nothing Then
                formCellInspector = New frmETS_CellInspector(rasterName, m_pRowCount, m_pColCount, _
                                                        m_dCellSize, m_typeDisplay, m_dNoData, m_minValue, m_maxValue)
                bSynch = True
            Else
                If formCellInspector.IsDisposed Then
                    formCellInspector = New frmETS_CellInspector(rasterName, m_pRowCount, m_pColCount, _
                                                        m_dCellSize, m_typeDisplay, m_dNoData, m_minValue, m_maxValue)
                    bSynch = True
                Else
                    If formCellInspector.Visible = True Then
                        bSynch = False
                    Else
                        bSynch = True
                    End If
                End If
            End If
            If bSynch = True Then
                With formCellInspector
                    ' TopMost keeps the form above the ArcMap window while the user drags over the
                    ' map.
                    .TopMost = True
                    .Show()
                End With
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_RasterCellInspector: showForm")
        End Try
    End Sub

    Private Sub updateForm()

        Try
            ' Map coordinates become a raster column and row; for example, a point in column 10,
            ' row 5 leads to neighbour reads at columns 9 to 11 and rows 4 to 6.
            m_pCol = m_pRaster.ToPixelColumn(m_pPoint.X)
            m_pRow = m_pRaster.ToPixelRow(m_pPoint.Y)

            Dim dblUpperLeftX As Double
            Dim dblUpperLeftY As Double
            ' The map coordinates IRaster2 reports for the cell are passed on as its position, not
            ' the coordinates of the clicked point.
            dblUpperLeftX = m_pRaster.ToMapX(m_pCol)
            dblUpperLeftY = m_pRaster.ToMapY(m_pRow)

            ' Band 0 is read; a Nothing result is shown as the cached NoData value, and each
            ' neighbour below follows the same rule.
            Dim pValue As Object = m_pRaster.GetPixelValue(0, m_pCol, m_pRow)
            If pValue Is Nothing Then
                m_pZvalue = m_dNoData
            Else
                m_pZvalue = CDbl(pValue)
            End If

            ' Row minus one is the row above, since raster rows count downward from the top.
            Dim pVUL As Object = m_pRaster.GetPixelValue(0, m_pCol - 1, m_pRow - 1)
            Dim dVUL As Double
            If pVUL Is Nothing Then
                dVUL = m_dNoData
            Else
                dVUL = CDbl(pVUL)
            End If

            Dim pVU As Object = m_pRaster.GetPixelValue(0, m_pCol, m_pRow - 1)
            Dim dVU As Double
            If pVU Is Nothing Then
                dVU = m_dNoData
            Else
                dVU = CDbl(pVU)
            End If

            Dim pVUR As Object = m_pRaster.GetPixelValue(0, m_pCol + 1, m_pRow - 1)
            Dim dVUR As Double
            If pVUR Is Nothing Then
                dVUR = m_dNoData
            Else
                dVUR = CDbl(pVUR)
            End If

            Dim pVL As Object = m_pRaster.GetPixelValue(0, m_pCol - 1, m_pRow)
            Dim dVL As Double
            If pVL Is Nothing Then
                dVL = m_dNoData
            Else
                dVL = CDbl(pVL)
            End If

            Dim pVR As Object = m_pRaster.GetPixelValue(0, m_pCol + 1, m_pRow)
            Dim dVR As Double
            If pVR Is Nothing Then
                dVR = m_dNoData
            Else
                dVR = CDbl(pVR)
            End If

            Dim pVDL As Object = m_pRaster.GetPixelValue(0, m_pCol - 1, m_pRow + 1)
            Dim dVDL As Double
            If pVDL Is Nothing Then
                dVDL = m_dNoData
            Else
                dVDL = CDbl(pVDL)
            End If

            Dim pVD As Object = m_pRaster.GetPixelValue(0, m_pCol, m_pRow + 1)
            Dim dVD As Double
            If pVD Is Nothing Then
                dVD = m_dNoData
            Else
                dVD = CDbl(pVD)
            End If

            Dim pVDR As Object = m_pRaster.GetPixelValue(0, m_pCol + 1, m_pRow + 1)
            Dim dVDR As Double
            If pVDR Is Nothing Then
                dVDR = m_dNoData
            Else
                dVDR = CDbl(pVDR)
            End If


            With formCellInspector

                ' The nine values go in row-major order from upper-left to lower-right, with the
                ' clicked cell at index 4. If any read above throws, the catch logs it and the
                ' form keeps its previous contents.
                .updateCells(New Double() {dVUL, dVU, dVUR, dVL, m_pZvalue, dVR, dVDL, dVD, dVDR}, m_pCol, m_pRow, _
                                dblUpperLeftX, dblUpperLeftY)
            End With

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_RasterCellInspector: updateForm")
        End Try
        
    End Sub

    Private Sub clearForm()
        Try
            ' Delegates to the form's own clear; used for points outside the extent.
            formCellInspector.clearForm()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_RasterCellInspector: clearForm")
        End Try
      
    End Sub

#Region "File changed"

#End Region

End Class
