' Stand-in for the Pro host's ArcGIS.Desktop.Core and ArcGIS.Desktop.Mapping libraries, written from this project's calls; not the real library.
Imports System.IO
Imports ArcGIS.Desktop.Mapping

Namespace ArcGIS.Desktop.Core
    ''' <summary>The open project: it holds its items, here the maps.</summary>
    Public Class Project
        Public Shared ReadOnly Property Current As New Project
        Friend ReadOnly Items As New List(Of Object)

        Public Function GetItems(Of T)() As IEnumerable(Of T)
            Return Items.OfType(Of T)().ToList()
        End Function
    End Class
End Namespace

Namespace ArcGIS.Desktop.Mapping
    Public Class Layer
        Public ReadOnly Property Name As String

        Friend Sub New(path As String)
            Name = IO.Path.GetFileNameWithoutExtension(path)
        End Sub
    End Class

    Public Class Map
        Friend ReadOnly Layers As New List(Of Layer)

        Public Function GetLayersAsFlattenedList() As IReadOnlyList(Of Layer)
            Return Layers.ToList()
        End Function
    End Class

    ''' <summary>A map as an item of the project.</summary>
    Public Class MapProjectItem
        Private ReadOnly _map As Map

        Friend Sub New(map As Map)
            _map = map
        End Sub

        Public Function GetMap() As Map
            Return _map
        End Function
    End Class

    Public Class MapFactory
        Public Shared ReadOnly Property Instance As New MapFactory

        ''' <summary>Creates an empty map and adds it to the current project.</summary>
        Public Function CreateMap(name As String) As Map
            Dim m As New Map()
            Core.Project.Current.Items.Add(New MapProjectItem(m))
            Return m
        End Function
    End Class

    Public Class LayerFactory
        Public Shared ReadOnly Property Instance As New LayerFactory

        ''' <summary>Adds the file or folder dataset at the uri to the map as a layer.</summary>
        Public Function CreateLayer(dataUri As Uri, map As Map) As Layer
            Dim p As String = dataUri.LocalPath
            If Not File.Exists(p) AndAlso Not Directory.Exists(p) Then Throw New FileNotFoundException("Failed to add data: " & p, p)
            Dim lyr As New Layer(p)
            map.Layers.Add(lyr)
            Return lyr
        End Function
    End Class

    ''' <summary>A view of a map; Active is the view the user works in, or Nothing.</summary>
    Public Class MapView
        Public Shared Property Active As MapView
        Public ReadOnly Property Map As Map

        Public Sub New(map As Map)
            Me.Map = map
        End Sub
    End Class
End Namespace
