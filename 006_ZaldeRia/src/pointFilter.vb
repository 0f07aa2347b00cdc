' Hides Surface_Value graph definitions from an ObjectListView unless their type is Point.
Imports BrightIdeasSoftware

Public Class pointFilter
    Implements IModelFilter

    Public Function Filter(ByVal ModelObject As Object) As Boolean Implements IModelFilter.Filter
        ' Any model that isn't a graphDefinition makes CType throw.
        Dim x = CType(ModelObject, ZalsaZo.graphDefinition)
        If x.pField = "Surface_Value" And x.pType <> "Point" Then Return False
        Return True
    End Function
End Class
