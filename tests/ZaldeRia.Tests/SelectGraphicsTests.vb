' ETS_SelectGraphics: the dialog selects the map's graphics by name and type, groups and deletes them.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

Public Class SelectGraphicsTests
    ''' <summary>Fills the dialog's name and type boxes and presses its button.</summary>
    Private Shared Sub Choose(form As Form, name As String, type As String, button As String)
        DirectCast(Part(form, "cmbNames"), ComboBox).Text = name
        DirectCast(Part(form, "cmbTypes"), ComboBox).Text = type
        Press(form, button)
    End Sub

    <Fact>
    Public Sub TheDialogSelectsGroupsAndDeletesGraphicsByNameAndType()
        Dim host = StartHost(WriteSlope(NewFolder()))
        Dim graphics = CType(host.Map, IGraphicsContainer), selected = ""
        ' Two lines are named road and one marker is named well; the cast makes IElement the array
        ' literal's element type.
        For Each e In {New LineElement With {.Geometry = Shape(False, {500010, 5000020}, {500100, 5000020})}, New LineElement With {.Geometry = Shape(False, {500010, 5000040}, {500100, 5000040})},
                       CType(New MarkerElement With {.Geometry = New Point With {.X = 500050, .Y = 5000050}}, IElement)}
            CType(e, IElementProperties).Name = If(TypeOf e Is MarkerElement, "well", "road")
            graphics.AddElement(e, 0)
        Next
        ' Answering presses the tool and hands the dialog it opens to the callback.
        Answering(Sub() host.Press("ETS_SelectGraphics"),
                  Sub(f)
                      ' A road/Marker choice comes first, then road/Line; the label is read after
                      ' the second, so its 2 counts the two road lines.
                      Choose(f, "road", "Marker", "cmdSelect")
                      Choose(f, "road", "Line", "cmdSelect")
                      selected = DirectCast(Part(f, "labSelected"), Label).Text
                      Press(f, "cmdGroupElements")
                      ' With the roads grouped, the well marker is selected and deleted, leaving
                      ' the group as the map's only element.
                      Choose(f, "well", "AllTypes", "cmdSelect")
                      Press(f, "cmdDelete")
                      Press(f, "cmdClose")
                  End Sub)
        Assert.Equal("2", selected)
        Dim group = DirectCast(host.Map.Elements.Single(), GroupElement)
        Assert.Equal({"road", "road"}, group.Elements.Select(Function(e) CType(e, IElementProperties).Name))
        host.Map.DeleteElement(group)
        ' Once the group is removed the map has no graphics, and the tool shows only this message.
        Assert.Equal({"No graphic elements in the map"}, Answering(Sub() host.Press("ETS_SelectGraphics")))
    End Sub
End Class
