' How the tool tests (visibility, surface, cell inspector, hydrology) pick the surface and click on the map.
Imports ArcMap
Imports ZaldeRia

Public Module ToolDriving
    ''' <summary>Picks the surface layer in the surface combo, as a user does (its caption starts with the layer's name).</summary>
    Public Sub UseSurface(host As ArcMapHost, name As String)
        Dim combo = DirectCast(host.Find("ETS_SurfaceLayerCombo").Instance, ESRI.ArcGIS.Desktop.AddIns.ComboBox)
        Dim item = combo.items.FirstOrDefault(Function(i) i.Caption.StartsWith(name))
        Assert.True(item IsNot Nothing, "the surface combo does not list " & name)
        host.SelectItem("ETS_SurfaceLayerCombo", item.Caption)
        host.UpdateAll()
    End Sub

    ''' <summary>The panel pixel of a map point, as whole pixels.</summary>
    Public Function Px(host As ArcMapHost, x As Double, y As Double) As Drawing.Point
        Dim p = host.ToPixel(x, y)
        Return New Drawing.Point(CInt(p.X), CInt(p.Y))
    End Function

    ''' <summary>Clicks the current tool at a map point.</summary>
    Public Sub ClickAt(host As ArcMapHost, x As Double, y As Double)
        Dim p = Px(host, x, y)
        host.Click(p.X, p.Y)
    End Sub

    ''' <summary>The map's graphics with the name (groups included).</summary>
    Public Function Graphics(host As ArcMapHost, name As String) As List(Of ESRI.ArcGIS.Carto.IElement)
        Return host.Map.Elements.Where(Function(e) CType(e, ESRI.ArcGIS.Carto.IElementProperties).Name = name).ToList()
    End Function

    ''' <summary>Closes chart windows left open by earlier tests (the visibility tools stay disabled beside a profile chart).</summary>
    Public Sub CloseCharts()
        For Each f In Application.OpenForms.OfType(Of frmETS_Profile)().ToList()
            CloseChart(f)
        Next
    End Sub
End Module
