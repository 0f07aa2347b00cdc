' Declares part of a Windows Forms form that holds toolbar and menu controls declared WithEvents,
' so Handles clauses can bind to their events. It also holds private state: a polyline, a display
' type string, a list of graph definitions and visibility flags, plus a public animation flag.
Imports ZaldeRia.ZalsaZo
Imports ZaldeRia.ZalsaZoClass
Imports ZaldeRia.PublicScope

Imports System.ComponentModel

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"
    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form's cleanup run even if disposing the component container
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose call (disposing True)
            ' and only when a container exists, so a Nothing container is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' The form owns this container, and Dispose releases it.
    ''' </summary>
    Private components As IContainer
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmProfileSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmLosSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tZoomInFixed As System.Windows.Forms.ToolStripButton
    Friend WithEvents tZoomOutFixed As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tMeasure As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsMeasureText As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents miShowDataPoints As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents visExtent As System.Windows.Forms.ToolStripButton
    Friend WithEvents aniExtent As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmExportStatistics As System.Windows.Forms.ToolStripMenuItem
#End Region

    Private _polyline As IPolyline
    Private _displayType As String
    ''' <summary>
    ''' Uses the List generic, so items keep their insertion order and duplicates are allowed.
    ''' </summary>
    Private _pDefList As List(Of graphDefinition)
    Private _tocVisible As Boolean


    Private ArcMaphWnd As Long


    Private _visibilitySurface As String

    'animation
    Public bAnimation As Boolean

End Class
