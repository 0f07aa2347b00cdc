' Stand-in for the ArcGIS Pro host program, written from this project's calls; not the real program.
' It reads an add-in's Config.daml, creates its module and buttons, opens one map with the layers named
' on the command line as the active map, and shows one button per registered button plus the map's layers.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Mapping

Public Class ProHost
    Inherits Form

    ''' <summary>The add-in's buttons by their DAML id.</summary>
    Public ReadOnly Buttons As New Dictionary(Of String, Contracts.Button)
    Public ReadOnly Map As Map
    Private ReadOnly lstLayers As New ListBox With {.Dock = DockStyle.Fill}

    Public Shared Sub Main(args As String())
        Application.Run(New ProHost(args(0), args.Skip(1)))
    End Sub

    Public Sub New(damlPath As String, layerPaths As IEnumerable(Of String))
        Dim daml As New XmlDocument
        daml.Load(damlPath)
        Dim root As XmlElement = daml.DocumentElement
        Dim asm As Assembly = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(damlPath)), root.GetAttribute("defaultAssembly")))
        Dim make = Function(e As XmlElement) Activator.CreateInstance(asm.GetType(root.GetAttribute("defaultNamespace") & "." & e.GetAttribute("className"), True))
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        For Each m As XmlElement In daml.GetElementsByTagName("insertModule")
            FrameworkApplication.Modules(m.GetAttribute("id")) = make(m)
            For Each b As XmlElement In m.GetElementsByTagName("controls").Cast(Of XmlElement).SelectMany(Function(c) c.GetElementsByTagName("button").Cast(Of XmlElement))
                Dim id As String = b.GetAttribute("id")
                Buttons(id) = make(b)
                Dim cmd As New System.Windows.Forms.Button With {.Text = b.GetAttribute("caption"), .AutoSize = True}
                AddHandler cmd.Click, Sub() Press(id)
                bar.Controls.Add(cmd)
            Next
        Next
        Map = MapFactory.Instance.CreateMap("Map")
        For Each p As String In layerPaths
            LayerFactory.Instance.CreateLayer(New Uri(Path.GetFullPath(p)), Map)
        Next
        MapView.Active = New MapView(Map)
        Controls.Add(lstLayers)
        Controls.Add(bar)
        Text = "Pro host stand-in - " & Path.GetFileName(damlPath)
        ShowLayers()
    End Sub

    ''' <summary>Clicks the add-in button with this DAML id, as the host's ribbon does.</summary>
    Public Sub Press(id As String)
        GetType(Contracts.Button).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Buttons(id), Nothing)
        ShowLayers()
    End Sub

    Private Sub ShowLayers()
        lstLayers.Items.Clear()
        For Each lyr As Layer In Map.GetLayersAsFlattenedList()
            lstLayers.Items.Add(lyr.Name)
        Next
    End Sub
End Class
