' Stand-in for the host's ESRI.ArcGIS.Catalog library, written from this project's calls; not the real library.
Namespace ESRI.ArcGIS.Catalog
Public Class GxFilterBasicTypesClass
    Implements IGxObjectFilter
End Class
Public Class GxFilterdBASEFilesClass
    Implements IGxObjectFilter
End Class
Public Class GxFilterFeatureClassesClass
    Implements IGxObjectFilter
End Class
Public Class GxFilterRasterDatasetsClass
    Implements IGxObjectFilter
End Class
Public Class GxFilterTextFilesClass
    Implements IGxObjectFilter
End Class
Public Class GxFilterTINDatasetsClass
    Implements IGxObjectFilter
End Class
Public Class GxFilterWorkspacesClass
    Implements IGxObjectFilter
End Class
Public Interface IEnumGxObject
    ReadOnly Property [Next] As IGxObject
    Sub Reset()
End Interface
Public Interface IGxObject
    ReadOnly Property Category As String
    ReadOnly Property ClassID As esriSystem.UID
    ReadOnly Property FullName As String
    ReadOnly Property InternalObjectName As esriSystem.IName
    ReadOnly Property IsValid As Boolean
End Interface
''' <summary>
''' Empty here, whereas the real interface declares CanDisplayObject, CanChooseObject and similar
''' tests that decide what dialogs offer.
''' </summary>
Public Interface IGxObjectFilter
End Interface
Public Interface IGxObjectFilterCollection
    Sub AddFilter(p1 As IGxObjectFilter, p2 As Boolean)
End Interface
End Namespace
