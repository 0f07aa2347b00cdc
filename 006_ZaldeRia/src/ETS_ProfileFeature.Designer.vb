Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms

Public Class ETS_ProfileFeature
    Inherits ESRI.ArcGIS.Desktop.AddIns.Tool

    Dim pApp As IApplication
    Dim pMxDoc As IMxDocument
    Dim pMap As IMap
    Private m_bEnabled As Boolean = True
    Private m_pActiveView As IActiveView

#Region "Event Variables"
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event
#End Region

    Public Sub New()
        MyBase.New()

        Try

            m_App = My.ArcMap.Application

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Protected Overrides Sub OnUpdate()
        Try
            pApp = m_App
            pMxDoc = pApp.Document
            m_pActiveView = pMxDoc.ActiveView

            Dim pFeatureClass As IFeatureClass
            Dim pFeatureLayer As IFeatureLayer

            Dim col As New Collection

            If TypeOf m_pActiveView Is IMap Then  'Check if in LayoutView
                If sVisibilitySurface <> String.Empty Then
                    If ET_GetLayerType(sVisibilitySurface) <> "FEATURE" Then
                        m_bEnabled = False
                        Exit Try
                    Else
                        pFeatureLayer = ET_getLayer(sVisibilitySurface)
                        pFeatureClass = pFeatureLayer.FeatureClass
                        If ET_FCHasZ(pFeatureClass) Then
                            m_bEnabled = True
                        Else
                            If rlCount = 0 Then
                                col = ET_GfenlaNiaLayers("RTETT", True, 0)
                                If col Is Nothing Then
                                    m_bEnabled = False
                                    Exit Try
                                Else
                                    rlCount = col.Count
                                    If rlCount = 0 Then
                                        m_bEnabled = False
                                        Exit Try
                                    Else
                                        m_bEnabled = True
                                        Exit Try
                                    End If
                                End If
                            Else
                                m_bEnabled = True
                            End If
                        End If
                        Exit Try
                    End If
                Else
                    m_bEnabled = False
                    Exit Try
                End If
            Else 'not in data frame
                m_bEnabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Enabled = m_bEnabled
    End Sub

#Region "Event Declarations"
    Protected Sub OnClick()

        Try
            pApp = m_App
            pMxDoc = pApp.Document
            m_pActiveView = pMxDoc.FocusMap

            m_pGraphicsContainerEvents = pMxDoc.FocusMap.BasicGraphicsLayer

        Catch ex As Exception
            MsgBox("Error in ETS_ProfileGraphic_OnClick Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
        End Try
        My.ArcMap.Application.CurrentTool = Nothing
    End Sub

#End Region

    Protected Overrides Sub OnMouseDown(ByVal arg As ESRI.ArcGIS.Desktop.AddIns.Tool.MouseEventArgs)
        MyBase.OnMouseDown(arg)

        pApp = m_App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim bView3D As Boolean
        Dim pView3D As IActiveView = pMap
        Dim pFeature As IFeature
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pGeoData As IGeoDataset
        Dim pEnv As IEnvelope
        Dim pSpatialReference As ISpatialReference
        Dim pPoint As IPoint
        Dim pFeatureCursor As IFeatureCursor
        Dim iFCount As Integer

        Try

            'Check if surfaceDisplay is defined
            If sVisibilitySurface = "" Then
                Exit Sub
            End If

            'Get TrackingLayer
            '***************************
            Dim sDataType As String
            sDataType = ET_GetLayerType(sVisibilitySurface)
            If sDataType = "FEATURE" Then
                pFeatureLayer = ET_getLayer(sVisibilitySurface)
                If pFeatureLayer Is Nothing Then Exit Sub
                pGeoData = pFeatureLayer
                pSpatialReference = pGeoData.SpatialReference
                pFeatureClass = pFeatureLayer.FeatureClass
            Else
                Exit Sub
            End If

            'Get Selected feature

            pPoint = pView3D.ScreenDisplay.DisplayTransformation.ToMapPoint(arg.X, arg.Y)
            pPoint.SpatialReference = pMap.SpatialReference
            pEnv = pPoint.Envelope
            pEnv.Expand(pMxDoc.SearchTolerance, pMxDoc.SearchTolerance, False)
            pEnv.SpatialReference = pMap.SpatialReference
            pEnv.Project(pSpatialReference)
            iFCount = ET_CountFeaturesSpatialy(pEnv, pFeatureClass, pSpatialReference, "Intersects")

            If iFCount = 0 Then
                Beep()
                Exit Sub
            End If
            ' Assume that only one feature is Selected

            pFeatureCursor = ET_FindFeaturesSpatialy(pEnv, pFeatureClass, pSpatialReference, "Intersects")

            pFeature = pFeatureCursor.NextFeature

            Dim pPolyline As IPolyline
            Dim pGC As IGeometryCollection
            Dim pGeom As IGeometry
            Dim pBoundary As ESRI.ArcGIS.Geometry.ITopologicalOperator2
            'Project Polyline if needed!!
            pGeom = pFeature.ShapeCopy
            If pGeom.GeometryType = esriGeometryType.esriGeometryPolygon Then
                pBoundary = pGeom
                pPolyline = pBoundary.Boundary
                pGC = pPolyline
                If pGC.GeometryCount > 1 Then
                    MsgBox("A single part feature should be selected!!")
                    bView3D = False
                    Exit Sub
                End If
            ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pPolyline = pGeom
                pGC = pPolyline
                If pGC.GeometryCount > 1 Then
                    MsgBox("A single part feature should be selected!!")
                    bView3D = False
                    Exit Sub
                End If
            Else
                MsgBox("Polygon or Polyline features supported only!!")
                bView3D = False
                Exit Sub
            End If

            pPolyline.SpatialReference = pFeature.Shape.SpatialReference
            pPolyline.Project(pSpatialReference)

            'dtd Move graphic cross-sectional line out of the way on the data...
            ETS_DeleteGraphicElements("ETSCrossSectionLineGraphic", True, False)

            'Create Profile and display it
            ETS_DisplayProfile(pPolyline, "Profile")

        Catch ex As Exception
            MsgBox("Error in ETS_ProfileFeature_OnMouseDown Error:" & ex.Message)
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
            ET_ReleaseObject(pFeatureCursor)

        End Try

    End Sub

End Class
