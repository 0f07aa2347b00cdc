' Saves and restores chart projects as XML. ETS_SaveProject writes a Project root carrying Version
' and ProjectType. It then adds Control, Chart, Title, AxisX and AxisY sections copied from
' My.Settings, a LineOfSight section for Visibility projects, and a Layers list built from the
' chart control's colNames. ETS_ProcessProject reads a file without changing the chart and
' records, for each layer, whether it can be rebuilt on the current map. ETS_LoadProject rebuilds
' surface profiles first and then the Inter and Point layers that depend on them, copies the
' stored sections back into My.Settings and installs the results on the control.
Imports System.Xml
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesRaster
Imports System.IO


''' <summary>
''' Every constant below is an XML element or attribute name shared by the writer and the readers of
''' this module, so writer and readers agree only while both use them. Renaming a value changes the
''' file layout, and files written under the old name then fail at the first SelectSingleNode that
''' returns Nothing. Some texts occur twice: cSymbol and cDefSymbol are both "Symbol", while
''' cFillColor and cDefFillColor, and likewise cLineColor and cDefLineColor, equal the literals used
''' in several CreateNode and SelectSingleNode calls, so a change must cover those literals as well.
''' </summary>
Module ETSProject
    'constants for project structure
    Private Const cProject As String = "Project"
        ''' <summary>
        ''' Version and ProjectType are attributes of the Project root, not child elements. The
        ''' writer stores Version as a fixed text, and the readers use ProjectType to choose between
        ''' the Visibility and the Profile handling.
        ''' </summary>
        Private Const cVersion As String = "Version"
        Private Const cProjectType As String = "ProjectType"

        Private Const cTitle As String = "Title"

        Private Const cLayers As String = "Layers"
        Private Const cLayer As String = "Layer"

        ''' <summary>
        ''' Children of the Control element. Their values come straight from the Control* entries of
        ''' My.Settings and go back there in ETS_UpdateControl, so they describe the application's
        ''' current appearance settings rather than anything held by one chart control object.
        ''' </summary>
        Private Const constControl As String = "Control"
        Private Const cControlFillType As String = "ControlFillType"
        Private Const cControlFillColor As String = "ControlFillColor"
        Private Const cControlFillColor2 As String = "ControlFillColor2"
        Private Const cControlFillGradientStyle As String = "ControlFillGradientStyle"
        Private Const cControlFillHatchStyle As String = "ControlFillHatchStyle"
        Private Const cControlFillTransparency As String = "ControlFillTransparency"
        Private Const cControlBorderColor As String = "ControlBorderColor"
        Private Const cControlBorderWidth As String = "ControlBorderWidth"
        Private Const cControlBorderStyle As String = "ControlBorderStyle"

        ''' <summary>
        ''' Children of the Chart element, written by ETS_CreateChartNode and read by
        ''' ETS_UpdateChart. Style and fill type texts are stored exactly as they sit in
        ''' My.Settings, colors as signed ARGB integers and the line width as an integer.
        ''' </summary>
        Private Const cChart As String = "Chart"
        Private Const cChartLineStyle As String = "ChartLineStyle"
        Private Const cChartLineColor As String = "ChartLineColor"
        Private Const cChartLineWidth As String = "ChartLineWidth"
        Private Const cChartFillType As String = "ChartFillType"
        Private Const cChartFillColor As String = "ChartFillColor"
        Private Const cChartFillColor2 As String = "ChartFillColor2"
        Private Const cChartFillGradientStyle As String = "ChartFillGradientStyle"
        Private Const cChartFillHatchStyle As String = "ChartFillHatchStyle"

        ''' <summary>
        ''' Children of the Title element. TitleFont holds four children named by the cSymbolFont*
        ''' constants further down, the same names used under SymbolFont, AxisXFont and AxisYFont,
        ''' so those four constants govern every font in the file.
        ''' </summary>
        Private Const cTitleText As String = "TitleText"
        Private Const cTitleFont As String = "TitleFont"
        Private Const cTitleColor As String = "TitleColor"
        Private Const cTitleBackColor As String = "TitleBackColor"
        Private Const cTitleBackFillType As String = "TitleBackFillType"
        Private Const cTitleBackLineColor As String = "TitleBackLineColor"
        Private Const cTitleBackDisplay As String = "TitleBackDisplay"
        Private Const cTitleVisible As String = "TitleVisible"
        Private Const cTitleLeft As String = "TitleLeft"
        Private Const cTitleTop As String = "TitleTop"


        ''' <summary>
        ''' The AxisX group covers the X axis font and font color, the major and minor ticks and the
        ''' major and minor grid lines. The AxisY group after it has the same shape with Y names,
        ''' and each entry is one child element holding one My.Settings value.
        ''' </summary>
        Private Const cAxisX As String = "AxisX"
        Private Const cAxisXFont As String = "AxisXFont"
        Private Const cAxisXFontColor As String = "AxisXFontColor"
        Private Const cXmajorTickColor As String = "XmajorTickColor"
        Private Const cXmajorTickLength As String = "XmajorTickLength"
        Private Const cXmajorTickWidth As String = "XmajorTickWidth"
        Private Const cXmajorTickVisible As String = "XmajorTickVisible"
        Private Const cXminorTickColor As String = "XminorTickColor"
        Private Const cXminorTickLength As String = "XminorTickLength"
        Private Const cXminorTickWidth As String = "XminorTickWidth"
        Private Const cXminorTickVisible As String = "XminorTickVisible"
        Private Const cXmajorGridColor As String = "XmajorGridColor"
        Private Const cXmajorGridStyle As String = "XmajorGridStyle"
        Private Const cXmajorGridWidth As String = "XmajorGridWidth"
        Private Const cXmajorGridVisible As String = "XmajorGridVisible"
        Private Const cXminorGridColor As String = "XminorGridColor"
        Private Const cXminorGridStyle As String = "XminorGridStyle"
        Private Const cXminorGridWidth As String = "XminorGridWidth"
        Private Const cXminorGridVisible As String = "XminorGridVisible"

        Private Const cAxisY As String = "AxisY"
        Private Const cAxisYFont As String = "AxisYFont"
        Private Const cAxisYFontColor As String = "AxisYFontColor"
        Private Const cYmajorTickColor As String = "YmajorTickColor"
        Private Const cYmajorTickLength As String = "YmajorTickLength"
        Private Const cYmajorTickWidth As String = "YmajorTickWidth"
        Private Const cYmajorTickVisible As String = "YmajorTickVisible"
        Private Const cYminorTickColor As String = "YminorTickColor"
        Private Const cYminorTickLength As String = "YminorTickLength"
        Private Const cYminorTickWidth As String = "YminorTickWidth"
        Private Const cYminorTickVisible As String = "YminorTickVisible"
        Private Const cYmajorGridColor As String = "YmajorGridColor"
        Private Const cYmajorGridStyle As String = "YmajorGridStyle"
        Private Const cYmajorGridWidth As String = "YmajorGridWidth"
        Private Const cYmajorGridVisible As String = "YmajorGridVisible"
        Private Const cYminorGridColor As String = "YminorGridColor"
        Private Const cYminorGridStyle As String = "YminorGridStyle"
        Private Const cYminorGridWidth As String = "YminorGridWidth"
        Private Const cYminorGridVisible As String = "YminorGridVisible"

        ''' <summary>
        ''' LineOfSight and its children appear in a file only when it was saved with the project
        ''' type "Visibility", and ETS_LoadProject applies them only for that type.
        ''' </summary>
        Private Const cLineOfSight As String = "LineOfSight"

        Private Const cVisObserverOffset As String = "VisObserverOffset"
        Private Const cVisTargetOffset As String = "VisTargetOffset"
        Private Const cVisColorVisible As String = "VisColorVisible"
        Private Const cVisColorInvisible As String = "VisColorInvisible"
        Private Const cVisLineWidth As String = "VisLineWidth"
        Private Const cVisLineStyle As String = "VisLineStyle"

        Private Const cVisEarthCurv As String = "VisEarthCurv"
        Private Const cVisRefraction As String = "VisRefraction"
        Private Const cVisRadio As String = "VisRadio"
        Private Const cVisRefractionValue As String = "VisRefractionValue"
        Private Const cVisRadioValue As String = "VisRadioValue"
        Private Const cVisDrawBreaklines As String = "VisDrawBreaklines"
        Private Const cVisRotationAngle As String = "VisRotationAngle"
        Private Const cVisDeletePrev As String = "VisDeletePrev"

        ''' <summary>
        ''' Per-layer children. cSurface serves twice: as the LayerType text of a surface layer, and
        ''' as the child of an Inter or Point layer that names the surface layer it is measured
        ''' against.
        ''' </summary>
        Private Const cName As String = "Name"
        Private Const cLayerType As String = "LayerType"
        Private Const cDisplayType As String = "DisplayType"
        Private Const cSource As String = "Source"
        Private Const cSurface As String = "Surface"
        Private Const cNameField As String = "NameField"

        ''' <summary>
        ''' Buffer, ElevationType, Stacked and DefinitionList are written only for Point layers, and
        ''' only the Point branches of the readers look for them.
        ''' </summary>
        Private Const cBuffer As String = "Buffer"
        Private Const cElevationType As String = "ElevationType"
        Private Const cStacked As String = "Stacked"
        Private Const cDefinitionList As String = "DefinitionList"

        ''' <summary>
        ''' Children of one GraphDefinition under DefinitionList. Lookups are made relative to the
        ''' GraphDefinition node, so its Symbol, FillColor and LineColor children never clash with
        ''' the elements of the same names under Symbology.
        ''' </summary>
        Private Const cGraphDefinition As String = "GraphDefinition"
        Private Const cDefField As String = "Field"
        Private Const cDefType As String = "Type"
        Private Const cDefLabel As String = "Label"
        Private Const cDefSymbol As String = "Symbol"
        Private Const cDefLineType As String = "LineType"
        Private Const cDefFillColor As String = "FillColor"
        Private Const cDefLineColor As String = "LineColor"
        Private Const cDefSize As String = "Size"

        ''' <summary>
        ''' Children of the Symbology element written for every layer: SymbologyType, a Line group,
        ''' a Fill group and a Symbol group, followed by three Boolean flags.
        ''' </summary>
        Private Const cSymbology As String = "Symbology"
        Private Const cSymbologyType As String = "SymbologyType"

        Private Const cLine As String = "Line"
        Private Const cLineWidth As String = "LineWidth"
        Private Const cLineColor As String = "LineColor"
        Private Const cLineStyle As String = "LineStyle"
        Private Const cLineVisible As String = "LineVisible"

        Private Const cFill As String = "Fill"
        Private Const cFillType As String = "FillType"
        Private Const cFillColor As String = "FillColor"
        Private Const cFillColor2 As String = "FillColor2"
        Private Const cFillHatch As String = "FillHatch"
        Private Const cFillGradient As String = "FillGradient"
        Private Const cFillTransparency As String = "FillTransparency"

        ''' <summary>
        ''' Names used inside the Symbol group. The group element itself is created and read with
        ''' the literal "Symbol", which has the same text as cSymbol.
        ''' </summary>
        Private Const cSymbol As String = "Symbol"
        Private Const cSymbolBorder As String = "SymbolBorder"
        Private Const cSymbolLineWidth As String = "SymbolLineWidth"
        Private Const cSymbolLineColor As String = "SymbolLineColor"
        Private Const cSymbolLineStyle As String = "SymbolLineStyle"
        Private Const cSymbolLineVisible As String = "SymbolLineVisible"

        Private Const cSymbolFill As String = "SymbolFill"
        Private Const cSymbolFillType As String = "SymbolFillType"
        Private Const cSymbolFillColor As String = "SymbolFillColor"
        Private Const cSymbolFillColor2 As String = "SymbolFillColor2"
        Private Const cSymbolFillHatch As String = "SymbolFillHatch"
        Private Const cSymbolFillGradient As String = "SymbolFillGradient"
        Private Const cSymbolFillTransparency As String = "SymbolFillTransparency"

        Private Const cSymbolSize As String = "SymbolSize"
        Private Const cSymbolType As String = "SymbolType"
        Private Const cSymbolPointVisible As String = "SymbolPointVisible"

        ''' <summary>
        ''' The four font parts. A Font object is not stored as such, only its family name, size,
        ''' style and unit, and the readers build a new Font from these four values.
        ''' </summary>
        Private Const cSymbolFont As String = "SymbolFont"
        Private Const cSymbolFontFamily As String = "SymbolFontFamily"
        Private Const cSymbolFontSize As String = "SymbolFontSize"
        Private Const cSymbolFontStyle As String = "SymbolFontStyle"
        Private Const cSymbolFontUnit As String = "SymbolFontUnit"

        Private Const cSymbolLabelColor As String = "SymbolLabelColor"
        Private Const cSymbolLabelBackground As String = "SymbolLabelBackground"
        Private Const cSymbolLabelBorder As String = "SymbolLabelBorder"
        Private Const cSymbolPrecision As String = "SymbolPrecision"
        Private Const cSymbolBackDisplay As String = "SymbolBackDisplay"
        Private Const cSymbolLabelVisible As String = "SymbolLabelVisible"
        Private Const cSymbolLabelFromName As String = "SymbolLabelFromName"
        Private Const cSymbolLabelPosition As String = "SymbolLabelPosition"
        ''' <summary>
        ''' SymbolVertical holds a line with the same four fields as Line and SymbolBorder (width,
        ''' color, style, visibility), stored under the Vertical* names.
        ''' </summary>
        Private Const cSymbolVertical As String = "SymbolVertical"
        Private Const cVerticalWidth As String = "VerticalWidth"
        Private Const cVerticalColor As String = "VerticalColor"
        Private Const cVerticalStyle As String = "VerticalStyle"
        Private Const cVerticalVisible As String = "VerticalVisible"


        ''' <summary>
        ''' Flags that close the Symbol group (SymbolVerticalVisible, SymbolVisible) and the
        ''' Symbology element (ProfileVisible, LabelPoints, LayerSymbol).
        ''' </summary>
        Private Const cSymbolVerticalVisible As String = "SymbolVerticalVisible"
        Private Const cSymbolVisible As String = "SymbolVisible"
        Private Const cProfileVisible As String = "ProfileVisible"
        Private Const cLabelPoints As String = "LabelPoints"
        Private Const cLayerSymbol As String = "LayerSymbol"

    ''' <summary>
    ''' Writes the whole project for ccontrol to the file projName and returns True on success.
    ''' projType is stored in the ProjectType attribute, and when it is "Visibility" it also causes
    ''' the LineOfSight node to be written. Every entry of ccontrol.colNames must have an object
    ''' under the same key in ColSymbology, and a Surface, Inter or Point entry must also have one
    ''' in ColProfiles; a missing key makes Collection.Item throw, and the save then returns False.
    ''' </summary>
    Friend Function ETS_SaveProject(ByVal projName As String, ByVal projType As String, ByRef ccontrol As ZalsaZo.chartControl) As Boolean
        ' The file is opened with FileMode.Create only after the document is built, so a failure
        ' while building leaves an existing file untouched. If opening the file throws, for
        ' example on an invalid path or a locked file, the error is logged and False is returned.
        Dim fs As FileStream = Nothing
        Dim projDoc As XmlDocument
        Dim projNode As XmlNode

        Try
            projDoc = New XmlDocument

            ' Elements are created with an empty namespace URI, so the readers can select them by
            ' their bare names without a namespace manager.
            projNode = projDoc.CreateNode(XmlNodeType.Element, cProject, "")

            'Add attribute "Version" for Project
            Dim oAttributeVer As XmlAttribute
            oAttributeVer = projDoc.CreateAttribute(cVersion)
            ' The version is a fixed text written into every file, not a value taken from the
            ' application.
            oAttributeVer.Value = "2.0"
            projNode.Attributes.Append(oAttributeVer)

            'Add attribute "Type" for Project
            Dim oAttributeType As XmlAttribute
            oAttributeType = projDoc.CreateAttribute(cProjectType)
            ' The caller's projType is written unchanged. ETS_ProcessProject later compares it
            ' with chartForm.DisplayType, and ETS_LoadProject tests it for "Visibility".
            oAttributeType.Value = projType
            projNode.Attributes.Append(oAttributeType)

            'append project node to projDoc
            projDoc.AppendChild(projNode)

            'CONTROL 
            projNode.AppendChild(ETS_CreateControlNode(projDoc))
            'CHART 
            projNode.AppendChild(ETS_CreateChartNode(projDoc))
            'TITLE 
            projNode.AppendChild(ETS_CreateTitleNode(projDoc))
            'AXIS-X 
            projNode.AppendChild(ETS_CreateXAxisNode(projDoc))
            'AXIS-Y 
            projNode.AppendChild(ETS_CreateYAxisNode(projDoc))

            'LOS parameters
            If projType = "Visibility" Then
                ' Only Visibility projects get the LineOfSight node; any other projType produces a
                ' file without it.
                projNode.AppendChild(ETS_CreateLosNode(projDoc))
            End If


            'LAYER MODEL
            Dim layersNode As XmlNode

            ' Layer elements are added under Layers in the order of ccontrol.colNames, and a
            ' profile project that is loaded back rebuilds colNames in this same file order.
            layersNode = projDoc.CreateNode(XmlNodeType.Element, cLayers, "")
            projNode.AppendChild(layersNode)

            Dim layerNode As XmlNode


            ' Each layerDef supplies the name used as the key into ColProfiles and ColSymbology,
            ' and the type that decides which children are written. Types other than Surface,
            ' Inter and Point get only Name, LayerType and Symbology.
            For Each lyrDef As ZalsaZo.layerDef In ccontrol.colNames

                layerNode = projDoc.CreateNode(XmlNodeType.Element, cLayer, "")

                Dim layerName As XmlNode
                layerName = projDoc.CreateNode(XmlNodeType.Element, cName, "")
                layerName.InnerText = lyrDef.pName
                layerNode.AppendChild(layerName)

                Dim layerType As XmlNode
                layerType = projDoc.CreateNode(XmlNodeType.Element, cLayerType, "")
                layerType.InnerText = lyrDef.pType
                layerNode.AppendChild(layerType)

                Dim layerSource As XmlNode
                layerSource = projDoc.CreateNode(XmlNodeType.Element, cSource, "")

                ' A surface layer stores only its Source; on load its profile is computed again
                ' from the map along the current polyline.
                If lyrDef.pType = cSurface Then
                    Dim lyrPr As ZalsaZo.Profile
                    ' Collection.Item by key throws when the name is absent, which ends the save
                    ' in the Catch with False and leaves any existing file untouched.
                    lyrPr = ccontrol.ColProfiles.Item(lyrDef.pName)
                    layerSource.InnerText = lyrPr.Source
                    layerNode.AppendChild(layerSource)
                ElseIf lyrDef.pType = "Inter" Then

                    Dim lyrInter As ZalsaZo.pInter
                    ' CType throws InvalidCastException when the stored object is not a pInter,
                    ' which also ends the save with False.
                    lyrInter = CType(ccontrol.ColProfiles.Item(lyrDef.pName), ZalsaZo.pInter)

                    layerSource.InnerText = lyrInter.Source
                    layerNode.AppendChild(layerSource)

                    Dim dispType As XmlNode
                    dispType = projDoc.CreateNode(XmlNodeType.Element, cDisplayType, "")
                    ' DisplayType records the Inter object's Type text. On load, the Inter branch
                    ' sets Type again from the shape type of the live feature class.
                    dispType.InnerText = lyrInter.Type
                    layerNode.AppendChild(dispType)
               
                    Dim layerSurface As XmlNode
                    layerSurface = projDoc.CreateNode(XmlNodeType.Element, cSurface, "")
                    ' Surface names the surface layer this Inter layer is measured against. On
                    ' load that surface must already have been rebuilt, or the Inter layer is
                    ' dropped.
                    layerSurface.InnerText = lyrInter.Surface
                    layerNode.AppendChild(layerSurface)

                    Dim nameField As XmlNode
                    nameField = projDoc.CreateNode(XmlNodeType.Element, cNameField, "")
                    ' NameField is the field name handed to ETS_GetInterLayer when the project is
                    ' checked or loaded.
                    nameField.InnerText = lyrInter.NameField
                    layerNode.AppendChild(nameField)

                ElseIf lyrDef.pType = "Point" Then
                    Dim lyrPPoint As ZalsaZo.pPoint
                    ' The Point branch writes everything ETS_GetPointLayer needs on load: display
                    ' type, surface, name field, buffer, elevation type, stacking flag and the
                    ' graph definitions. A stored object that is not a pPoint makes CType throw
                    ' and the save return False.
                    lyrPPoint = CType(ccontrol.ColProfiles.Item(lyrDef.pName), ZalsaZo.pPoint)

                    layerSource.InnerText = lyrPPoint.Source
                    layerNode.AppendChild(layerSource)

                    Dim dispType As XmlNode
                    dispType = projDoc.CreateNode(XmlNodeType.Element, cDisplayType, "")
                    dispType.InnerText = lyrPPoint.Type
                    layerNode.AppendChild(dispType)

                    Dim lyrSurface As XmlNode
                    lyrSurface = projDoc.CreateNode(XmlNodeType.Element, cSurface, "")
                    lyrSurface.InnerText = lyrPPoint.Surface
                    layerNode.AppendChild(lyrSurface)

                    Dim nameField As XmlNode
                    nameField = projDoc.CreateNode(XmlNodeType.Element, cNameField, "")
                    nameField.InnerText = lyrPPoint.NameField
                    layerNode.AppendChild(nameField)

                    Dim lyrBuffer As XmlNode
                    lyrBuffer = projDoc.CreateNode(XmlNodeType.Element, cBuffer, "")
                    ' Buffer is written with a point as the decimal sign, whatever the culture.
                    lyrBuffer.InnerText = lyrPPoint.Buffer.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    layerNode.AppendChild(lyrBuffer)

                    Dim eleType As XmlNode
                    eleType = projDoc.CreateNode(XmlNodeType.Element, cElevationType, "")
                    eleType.InnerText = lyrPPoint.elevationType
                    layerNode.AppendChild(eleType)

                    Dim stacked As XmlNode
                    stacked = projDoc.CreateNode(XmlNodeType.Element, cStacked, "")
                    ' Boolean.ToString gives "True" or "False", the texts CBool accepts when the
                    ' Point layer is read back.
                    stacked.InnerText = lyrPPoint.bStacked.ToString()
                    layerNode.AppendChild(stacked)

                    Dim definitionList As XmlNode
                    definitionList = projDoc.CreateNode(XmlNodeType.Element, cDefinitionList, "")

                    ' Definitions are written in list order and read back by
                    ' ETS_GetGraphDefinitions in document order, so their order survives a save
                    ' and a load.
                    For Each gdef As ZalsaZo.graphDefinition In lyrPPoint.definitionList

                        Dim definitionNode As XmlNode
                        definitionNode = projDoc.CreateNode(XmlNodeType.Element, cGraphDefinition, "")

                        Dim defField As XmlNode
                        defField = projDoc.CreateNode(XmlNodeType.Element, cDefField, "")
                        defField.InnerText = gdef.pField
                        definitionNode.AppendChild(defField)


                        Dim defType As XmlNode
                        defType = projDoc.CreateNode(XmlNodeType.Element, cDefType, "")
                        defType.InnerText = gdef.pType
                        definitionNode.AppendChild(defType)


                        Dim defLabel As XmlNode
                        defLabel = projDoc.CreateNode(XmlNodeType.Element, cDefLabel, "")
                        defLabel.InnerText = gdef.pLabel
                        definitionNode.AppendChild(defLabel)

                        Dim defSymbol As XmlNode
                        ' The literal "Symbol" equals cDefSymbol; this element sits inside
                        ' GraphDefinition, not inside Symbology.
                        defSymbol = projDoc.CreateNode(XmlNodeType.Element, "Symbol", "")
                        defSymbol.InnerText = gdef.pSymbol
                        definitionNode.AppendChild(defSymbol)

                        Dim defLineType As XmlNode
                        defLineType = projDoc.CreateNode(XmlNodeType.Element, cDefLineType, "")
                        defLineType.InnerText = gdef.lineType
                        definitionNode.AppendChild(defLineType)

                        Dim defFillColor As XmlNode
                        defFillColor = projDoc.CreateNode(XmlNodeType.Element, "FillColor", "")
                        ' Colors are stored as the signed ARGB integer; opaque red, for example,
                        ' gives -65536, which Color.FromArgb(CInt(...)) turns back into opaque
                        ' red. pColor goes to FillColor and pColor2 to LineColor, and the
                        ' graphDefinition constructor receives them back in that order.
                        defFillColor.InnerText = gdef.pColor.ToArgb().ToString()
                        definitionNode.AppendChild(defFillColor)

                        Dim defLineColor As XmlNode
                        defLineColor = projDoc.CreateNode(XmlNodeType.Element, "LineColor", "")
                        defLineColor.InnerText = gdef.pColor2.ToArgb().ToString()
                        definitionNode.AppendChild(defLineColor)

                        Dim defSize As XmlNode
                        defSize = projDoc.CreateNode(XmlNodeType.Element, cDefSize, "")
                        ' Size is read back with CInt, so it must be the text of a whole number.
                        defSize.InnerText = gdef.pSize.ToString()
                        definitionNode.AppendChild(defSize)

                        definitionList.AppendChild(definitionNode)

                    Next
                 
                    ' DefinitionList is appended even when the list is empty.
                    ' ETS_GetGraphDefinitions then finds no GraphDefinition children and returns
                    ' an empty list.
                    layerNode.AppendChild(definitionList)

                End If


                '-- Layer Symbology --'
                Dim lyrSymbology As ZalsaZo.profileSymbology

                ' Every layer, whatever its type, needs a profileSymbology under its own name in
                ' ColSymbology. A missing key, or an object of another type, throws and the save
                ' returns False.
                lyrSymbology = CType(ccontrol.ColSymbology.Item(lyrDef.pName), ZalsaZo.profileSymbology)

                'CREAR NODO RaÌZ PARA SYMBOLOGY'
                Dim symbologyNode As XmlNode
                symbologyNode = projDoc.CreateNode(XmlNodeType.Element, cSymbology, "")

                Dim definitionTypeNode As XmlNode
                definitionTypeNode = projDoc.CreateNode(XmlNodeType.Element, cSymbologyType, "")
                ' SymbologyType is read back as plain text into profileSymbology.Type.
                definitionTypeNode.InnerText = lyrSymbology.Type
                symbologyNode.AppendChild(definitionTypeNode)

                'pLine 
                Dim pLineNode, pLineWidth, pLineColor, pLineStyle, pLineVisible As XmlNode

                'Instantiate node
                pLineNode = projDoc.CreateNode(XmlNodeType.Element, cLine, "")
                ' The Line group holds the width, color, style and visibility of the profile line.
                ' ETS_GetSymbology reads these four children and builds a BaseLine from them.
                pLineWidth = projDoc.CreateNode(XmlNodeType.Element, cLineWidth, "")
                pLineColor = projDoc.CreateNode(XmlNodeType.Element, "LineColor", "")
                pLineStyle = projDoc.CreateNode(XmlNodeType.Element, cLineStyle, "")
                pLineVisible = projDoc.CreateNode(XmlNodeType.Element, cLineVisible, "")

                'assign values to elements
                pLineWidth.InnerText = lyrSymbology.line.width.ToString()
                pLineColor.InnerText = lyrSymbology.line.color.ToArgb().ToString()
                ' The dash style is written by its enum name, such as "Dash", and turned back into
                ' a DashStyle by ZalsaZo.profileHelper.getDashStyle.
                pLineStyle.InnerText = lyrSymbology.line.style.ToString()
                ' Visibility is written as "True" or "False" and read back with CBool.
                pLineVisible.InnerText = lyrSymbology.line.visible.ToString()

                'Append final elements to pCurve node
                pLineNode.AppendChild(pLineWidth)
                pLineNode.AppendChild(pLineColor)
                pLineNode.AppendChild(pLineStyle)
                pLineNode.AppendChild(pLineVisible)

                'append pCurce node (hijo de symbology) to symbology
                symbologyNode.AppendChild(pLineNode)

                'pFill 
                Dim pFillNode, pFillType, pFillColor, pFillColor2, pFillHatch, pFillGradient, pFillTransparency As XmlNode

                'Instantiate node
                pFillNode = projDoc.CreateNode(XmlNodeType.Element, cFill, "")
                ' The Fill group carries the fill type, both colors, hatch, gradient mode and
                ' transparency. The same six fields recur under SymbolFill with Symbol-prefixed
                ' names.
                pFillType = projDoc.CreateNode(XmlNodeType.Element, cFillType, "")
                pFillColor = projDoc.CreateNode(XmlNodeType.Element, "FillColor", "")
                pFillColor2 = projDoc.CreateNode(XmlNodeType.Element, cFillColor2, "")
                pFillHatch = projDoc.CreateNode(XmlNodeType.Element, cFillHatch, "")
                pFillGradient = projDoc.CreateNode(XmlNodeType.Element, cFillGradient, "")
                pFillTransparency = projDoc.CreateNode(XmlNodeType.Element, cFillTransparency, "")

                'assign values to elements
                pFillType.InnerText = lyrSymbology.fill.pType.ToString()
                pFillColor.InnerText = lyrSymbology.fill.pColor.ToArgb().ToString()
                pFillColor2.InnerText = lyrSymbology.fill.pColor2.ToArgb().ToString()
                pFillHatch.InnerText = lyrSymbology.fill.pHatch.ToString()
                ' The gradient mode is written by its LinearGradientMode name, such as
                ' "Horizontal", and parsed by getGradientStyle. The hatch above is written by its
                ' HatchStyle name and parsed by getHatchStyle.
                pFillGradient.InnerText = lyrSymbology.fill.pGradientMode.ToString()
                ' Transparency is an integer and is read back with CInt.
                pFillTransparency.InnerText = lyrSymbology.fill.pTransparency.ToString()

                'Append final elements to cFill node
                pFillNode.AppendChild(pFillType)
                pFillNode.AppendChild(pFillColor)
                pFillNode.AppendChild(pFillColor2)
                pFillNode.AppendChild(pFillHatch)
                pFillNode.AppendChild(pFillGradient)
                pFillNode.AppendChild(pFillTransparency)

                'append cFill node (hijo de symbology) to symbology
                symbologyNode.AppendChild(pFillNode)

                'pSymbology 
                Dim pSymbolLineWidth, pSymbolLineColor, pSymbolLineStyle, pSymbolLineVisible As XmlNode
                Dim pSymbolFillType, pSymbolFillColor, pSymbolFillColor2, pSymbolFillHatch, pSymbolFillGradient, pSymbolFillTransparency As XmlNode


                'Instantiate node
                Dim symbolNode, pSymbolBorder, pSymbolFill As XmlNode
                ' The Symbol group describes the point markers: border, fill, size, type, label
                ' font, label colors, label options and the vertical line, followed by two
                ' visibility values.
                symbolNode = projDoc.CreateNode(XmlNodeType.Element, "Symbol", "")

                'Line Border (Symbol)
                pSymbolBorder = projDoc.CreateNode(XmlNodeType.Element, cSymbolBorder, "")
                pSymbolLineWidth = projDoc.CreateNode(XmlNodeType.Element, cSymbolLineWidth, "")
                pSymbolLineColor = projDoc.CreateNode(XmlNodeType.Element, cSymbolLineColor, "")
                pSymbolLineStyle = projDoc.CreateNode(XmlNodeType.Element, cSymbolLineStyle, "")
                pSymbolLineVisible = projDoc.CreateNode(XmlNodeType.Element, cSymbolLineVisible, "")


                ' The border width goes through ToString under the current culture and comes back
                ' through CSng, which also parses under the current culture.
                pSymbolLineWidth.InnerText = lyrSymbology.symbol.Border.width.ToString()
                pSymbolLineColor.InnerText = lyrSymbology.symbol.Border.color.ToArgb().ToString()
                pSymbolLineStyle.InnerText = lyrSymbology.symbol.Border.style.ToString()
                pSymbolLineVisible.InnerText = lyrSymbology.symbol.Border.visible.ToString()

                pSymbolBorder.AppendChild(pSymbolLineWidth)
                pSymbolBorder.AppendChild(pSymbolLineColor)
                pSymbolBorder.AppendChild(pSymbolLineStyle)
                pSymbolBorder.AppendChild(pSymbolLineVisible)

                'Append final elements to Symbol node
                symbolNode.AppendChild(pSymbolBorder)

                'Fill (Symbol)
                pSymbolFill = projDoc.CreateNode(XmlNodeType.Element, cSymbolFill, "")
                pSymbolFillType = projDoc.CreateNode(XmlNodeType.Element, cSymbolFillType, "")
                ' The marker fill is written field by field in the same order as the profile fill
                ' above, so the reader can mirror both with the same code shape.
                pSymbolFillType.InnerText = lyrSymbology.symbol.Fill.pType.ToString()
                pSymbolFillColor = projDoc.CreateNode(XmlNodeType.Element, cSymbolFillColor, "")
                pSymbolFillColor.InnerText = lyrSymbology.symbol.Fill.pColor.ToArgb().ToString()
                pSymbolFillColor2 = projDoc.CreateNode(XmlNodeType.Element, cSymbolFillColor2, "")
                pSymbolFillColor2.InnerText = lyrSymbology.symbol.Fill.pColor2.ToArgb().ToString()
                pSymbolFillHatch = projDoc.CreateNode(XmlNodeType.Element, cSymbolFillHatch, "")
                pSymbolFillHatch.InnerText = lyrSymbology.symbol.Fill.pHatch.ToString()
                pSymbolFillGradient = projDoc.CreateNode(XmlNodeType.Element, cSymbolFillGradient, "")
                pSymbolFillGradient.InnerText = lyrSymbology.symbol.Fill.pGradientMode.ToString()
                pSymbolFillTransparency = projDoc.CreateNode(XmlNodeType.Element, cSymbolFillTransparency, "")
                pSymbolFillTransparency.InnerText = lyrSymbology.symbol.Fill.pTransparency.ToString()

                pSymbolFill.AppendChild(pSymbolFillType)
                pSymbolFill.AppendChild(pSymbolFillColor)
                pSymbolFill.AppendChild(pSymbolFillColor2)
                pSymbolFill.AppendChild(pSymbolFillHatch)
                pSymbolFill.AppendChild(pSymbolFillGradient)
                pSymbolFill.AppendChild(pSymbolFillTransparency)

                symbolNode.AppendChild(pSymbolFill)

                'Size
                Dim pSymbolSize As XmlNode
                pSymbolSize = projDoc.CreateNode(XmlNodeType.Element, cSymbolSize, "")
                ' Marker size keeps a point as decimal sign and is read back through
                ' ETS_ReadDecimal.
                pSymbolSize.InnerText = lyrSymbology.symbol.Size.ToString(System.Globalization.CultureInfo.InvariantCulture)
                symbolNode.AppendChild(pSymbolSize)

                'Symbol
                Dim pSymbolType As XmlNode
                pSymbolType = projDoc.CreateNode(XmlNodeType.Element, cSymbolType, "")
                ' The marker type is written by name and mapped back to a ZalsaZo.symbolType by
                ' getSymbolType.
                pSymbolType.InnerText = lyrSymbology.symbol.Type.ToString()
                symbolNode.AppendChild(pSymbolType)

                'PointVisible
                Dim pSymbolPointVisible As XmlNode
                pSymbolPointVisible = projDoc.CreateNode(XmlNodeType.Element, cSymbolPointVisible, "")
                ' pointVisible is read back with CInt, so its text is that of a whole number
                ' rather than "True" or "False".
                pSymbolPointVisible.InnerText = lyrSymbology.symbol.pointVisible.ToString()
                symbolNode.AppendChild(pSymbolPointVisible)

                'symbolFont
                Dim pSymbolLabelFont, pSymbolFontFamily, pSymbolFontSize, pSymbolFontStyle, pSymbolFontUnit As XmlNode

                Dim fName As String
                Dim fSize As Single
                Dim fStyle As FontStyle
                Dim fUnit As GraphicsUnit

                ' The label Font is taken apart into family name, size, style and unit, since the
                ' file keeps only these four; ETS_GetSymbology builds a new Font from them.
                fName = lyrSymbology.symbol.labelFont.FontFamily.Name
                fSize = lyrSymbology.symbol.labelFont.Size
                fStyle = lyrSymbology.symbol.labelFont.Style
                fUnit = lyrSymbology.symbol.labelFont.Unit

                pSymbolLabelFont = projDoc.CreateNode(XmlNodeType.Element, cSymbolFont, "")

                pSymbolFontFamily = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontFamily, "")
                pSymbolFontFamily.InnerText = fName
                pSymbolFontSize = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontSize, "")
                ' The size is written with a point as the decimal sign, e.g. 8.25, so a project
                ' opens the same under any culture.
                pSymbolFontSize.InnerText = fSize.ToString(System.Globalization.CultureInfo.InvariantCulture)
                pSymbolFontStyle = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontStyle, "")
                ' FontStyle is a flags enum, so Bold together with Italic is written as "Bold,
                ' Italic", and that text is handed to getFontStyle on load.
                pSymbolFontStyle.InnerText = fStyle.ToString()
                pSymbolFontUnit = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontUnit, "")
                ' GraphicsUnit is written by name, such as "Point", and mapped back by
                ' getGraphicsUnit.
                pSymbolFontUnit.InnerText = fUnit.ToString()

                pSymbolLabelFont.AppendChild(pSymbolFontFamily)
                pSymbolLabelFont.AppendChild(pSymbolFontSize)
                pSymbolLabelFont.AppendChild(pSymbolFontStyle)
                pSymbolLabelFont.AppendChild(pSymbolFontUnit)
                symbolNode.AppendChild(pSymbolLabelFont)

                'SymbolLabelColor
                Dim pSymbolLabelColor, pSymbolLabelBackground, pSymbolLabelBorder, pSymbolPrecision, pSymbolBackDisplay As XmlNode
                pSymbolLabelColor = projDoc.CreateNode(XmlNodeType.Element, cSymbolLabelColor, "")
                ' The label text, background and border colors are stored as ARGB integers like
                ' every other color in the file.
                pSymbolLabelColor.InnerText = lyrSymbology.symbol.labelColor.ToArgb().ToString()
                symbolNode.AppendChild(pSymbolLabelColor)

                pSymbolLabelBackground = projDoc.CreateNode(XmlNodeType.Element, cSymbolLabelBackground, "")
                pSymbolLabelBackground.InnerText = lyrSymbology.symbol.labelBackground.ToArgb().ToString()
                symbolNode.AppendChild(pSymbolLabelBackground)

                pSymbolLabelBorder = projDoc.CreateNode(XmlNodeType.Element, cSymbolLabelBorder, "")
                pSymbolLabelBorder.InnerText = lyrSymbology.symbol.labelBorder.ToArgb().ToString()
                symbolNode.AppendChild(pSymbolLabelBorder)

                pSymbolPrecision = projDoc.CreateNode(XmlNodeType.Element, cSymbolPrecision, "")
                ' labelPrecision and labelPosition are read back with CInt; labelBackDisplay and
                ' labelFromName are read back with CBool.
                pSymbolPrecision.InnerText = lyrSymbology.symbol.labelPrecision.ToString()
                symbolNode.AppendChild(pSymbolPrecision)

                pSymbolBackDisplay = projDoc.CreateNode(XmlNodeType.Element, cSymbolBackDisplay, "")
                pSymbolBackDisplay.InnerText = lyrSymbology.symbol.labelBackDisplay.ToString()
                symbolNode.AppendChild(pSymbolBackDisplay)

                Dim pSymbolLabelVisible As XmlNode
                pSymbolLabelVisible = projDoc.CreateNode(XmlNodeType.Element, cSymbolLabelVisible, "")
                ' labelVisible, like pointVisible and verticalVisible, is read back with CInt
                ' rather than CBool.
                pSymbolLabelVisible.InnerText = lyrSymbology.symbol.labelVisible.ToString()
                symbolNode.AppendChild(pSymbolLabelVisible)

                'FromName
                Dim pSymbolLabelFromName As XmlNode
                pSymbolLabelFromName = projDoc.CreateNode(XmlNodeType.Element, cSymbolLabelFromName, "")
                pSymbolLabelFromName.InnerText = lyrSymbology.symbol.labelFromName.ToString()
                symbolNode.AppendChild(pSymbolLabelFromName)

                'LabelPosition
                Dim pSymbolLabelPosition As XmlNode
                pSymbolLabelPosition = projDoc.CreateNode(XmlNodeType.Element, cSymbolLabelPosition, "")
                pSymbolLabelPosition.InnerText = lyrSymbology.symbol.labelPosition.ToString()
                symbolNode.AppendChild(pSymbolLabelPosition)


                'Vertical Lines
                Dim pSymbolVertical As XmlNode

                'Instantiate node
                pSymbolVertical = projDoc.CreateNode(XmlNodeType.Element, cSymbolVertical, "")
                Dim pVerticalWidth, pVerticalColor, pVerticalStyle, pVerticalVisible As XmlNode
                pVerticalWidth = projDoc.CreateNode(XmlNodeType.Element, cVerticalWidth, "")
                pVerticalColor = projDoc.CreateNode(XmlNodeType.Element, cVerticalColor, "")
                pVerticalStyle = projDoc.CreateNode(XmlNodeType.Element, cVerticalStyle, "")
                pVerticalVisible = projDoc.CreateNode(XmlNodeType.Element, cVerticalVisible, "")

                pVerticalWidth.InnerText = lyrSymbology.symbol.Vertical.width.ToString()
                pVerticalColor.InnerText = lyrSymbology.symbol.Vertical.color.ToArgb().ToString()
                pVerticalStyle.InnerText = lyrSymbology.symbol.Vertical.style.ToString()
                pVerticalVisible.InnerText = lyrSymbology.symbol.Vertical.visible.ToString()

                pSymbolVertical.AppendChild(pVerticalWidth)
                pSymbolVertical.AppendChild(pVerticalColor)
                pSymbolVertical.AppendChild(pVerticalStyle)
                pSymbolVertical.AppendChild(pVerticalVisible)

                symbolNode.AppendChild(pSymbolVertical)

                'SymbolVerticalVisible
                Dim pSymbolVerticalVisible As XmlNode
                pSymbolVerticalVisible = projDoc.CreateNode(XmlNodeType.Element, cSymbolVerticalVisible, "")
                pSymbolVerticalVisible.InnerText = lyrSymbology.symbol.verticalVisible.ToString()
                symbolNode.AppendChild(pSymbolVerticalVisible)

                'symbolVisible 
                Dim pSymbolVisible As XmlNode
                pSymbolVisible = projDoc.CreateNode(XmlNodeType.Element, cSymbolVisible, "")
                ' SymbolVisible closes the Symbol group, and ETS_GetSymbology reads it with CBool.
                pSymbolVisible.InnerText = lyrSymbology.symbol.visible.ToString()
                symbolNode.AppendChild(pSymbolVisible)

                'Append pSymbol node (hijo de symbology) to symbology
                symbologyNode.AppendChild(symbolNode)

                'colPVisible 
                Dim pProfileVisibleNode As XmlNode
                pProfileVisibleNode = projDoc.CreateNode(XmlNodeType.Element, cProfileVisible, "")
                ' ProfileVisible, LabelPoints and LayerSymbol are direct children of Symbology,
                ' placed after the Symbol group, and are all read back with CBool.
                pProfileVisibleNode.InnerText = lyrSymbology.visible.ToString()
                symbologyNode.AppendChild(pProfileVisibleNode)

                'labelPoints 
                Dim pLabelPointsNode As XmlNode
                pLabelPointsNode = projDoc.CreateNode(XmlNodeType.Element, cLabelPoints, "")
                pLabelPointsNode.InnerText = lyrSymbology.labelPoints.ToString()
                symbologyNode.AppendChild(pLabelPointsNode)

                'layerSymbol 
                Dim pLayerSymbolNode As XmlNode
                pLayerSymbolNode = projDoc.CreateNode(XmlNodeType.Element, cLayerSymbol, "")
                pLayerSymbolNode.InnerText = lyrSymbology.layerSymbol.ToString()
                symbologyNode.AppendChild(pLayerSymbolNode)


                ' Symbology is the last child of each Layer. The readers locate it with
                ' SelectSingleNode by name, so its position among the siblings does not matter to
                ' them.
                layerNode.AppendChild(symbologyNode)

                'Append final elements
                layersNode.AppendChild(layerNode)

            Next


            fs = New FileStream(projName, FileMode.Create)
            projDoc.Save(fs)
            ' True is returned only after Save has written the whole document to the stream.
            Return True


        Catch ex As Exception
            Dim msg As String
            ' The log entry is the exception text followed by ETCommon.ET_GetVerString(). No
            ' message box is shown here; the caller only gets False.
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_SaveProject", False)
            Return False
        Finally
            ' The stream is closed on every path on which it was opened.
            If Not fs Is Nothing Then fs.Close()
        End Try


    End Function


    ''' <summary>
    ''' Checks a project file against the current map without touching the chart control.
    ''' importCollection is cleared and filled with one ZalsaZo.importDef per Surface, Inter and
    ''' Point layer, keyed by layer name, whose status is "OK" or a reason text. sDisplayType
    ''' receives the file's ProjectType and sMessage a text for the user. False is returned when the
    ''' type differs from chartForm.DisplayType, when no entry was made, or when reading fails.
    ''' </summary>
    Friend Function ETS_ProcessProject(ByVal projName As String, ByRef importCollection As Collection, ByRef sDisplayType As String, ByRef sMessage As String) As Boolean
        Dim xmlProjFile As New XmlDocument

        Try
            'load file
            xmlProjFile.XmlResolver = Nothing
            ' A missing file or malformed XML throws here and is reported through the Catch as an
            ' invalid format.
            xmlProjFile.Load(projName)

            ' The caller's collection is emptied first, so entries from an earlier check do not
            ' mix with this file's results.
            importCollection.Clear()

            Dim projNode, versionAttr, typeAttr As XmlNode
            Dim xmlField As XmlNode
            Dim projType As String


            ' SelectSingleNode on the document matches only a root element named Project. Any
            ' other root yields Nothing, and the attribute lookup on the next line throws into the
            ' Catch.
            projNode = xmlProjFile.SelectSingleNode(cProject)
            versionAttr = projNode.Attributes.GetNamedItem(cVersion)
            'Validate project type vs current display operation (if invalid, prompt error message)
            typeAttr = projNode.Attributes.GetNamedItem(cProjectType)
            projType = typeAttr.InnerText
            ' sDisplayType is set before the comparison, so the caller learns the file's type even
            ' when the file is rejected.
            sDisplayType = projType
            ' A type other than "Visibility" or "Profile" that differs from the view also returns
            ' False, with sMessage left as the caller passed it.
            If projType <> chartForm.DisplayType Then
                If projType = "Visibility" Then
                    ' Each message names the kind of project the current view accepts, which is
                    ' the opposite of the file's own type.
                    sMessage = "Only projects of type ""Profile"" can be opened, when in ""Profile"" view."
                ElseIf projType = "Profile" Then
                    sMessage = "Only projects of type ""Line of sight"" can be opened, when in ""Line of sight"" view."
                End If
                Return False
            End If

            'get node with the layers' model and extract all Attributes

            Dim layersNode As XmlNode
            Dim listNode As XmlNodeList

            layersNode = projNode.SelectSingleNode(cLayers)
            ' SelectNodes returns the Layer children in document order. A Layers element without
            ' any gives an empty list and later the no-layers message, while a missing Layers
            ' element makes this line throw.
            listNode = layersNode.SelectNodes(cLayer)

            Dim layerCollection As New List(Of ZalsaZo.layerDef)
            Dim profileCollection As New Collection
            Dim symbolCollection As New Collection
            Dim layerNames As New List(Of String)

            Dim layerNode As XmlNode
            Dim lName, lSource, lType As String

            'Process layers (only layer Surfaces) and generate profiles
            For Each xNode As XmlNode In listNode
                layerNode = xNode.SelectSingleNode(cName)
                lName = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cLayerType)
                lType = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cSource)
                lSource = layerNode.InnerText
                layerNames.Add(lName)

                ' Only layers typed Surface are handled in this pass; every other type waits for
                ' the second pass or is not recorded at all.
                If lType = cSurface Then
                    Dim surfaceLayers As New Collection
                    ' The returned collection is keyed by layer name and is fetched anew for each
                    ' surface layer. Only names found in it count as present in the map.
                    surfaceLayers = ETLayers.ET_GfenlaNiaLayers("RTETT", False, 0)

                    If surfaceLayers.Contains(lName) Then
                        Dim p As ZalsaZo.Profile
                        ' A profile is computed along chartForm.pPolyline purely as a test. The
                        ' result is dropped, and only Nothing versus an object decides the status.
                        p = ETSProfiles.ETS_GzalsaZo(lName, chartForm.pPolyline)
                        If Not p Is Nothing Then
                            'Add layer definition to list
                            Dim iDef As New ZalsaZo.importDef(lName, lType, "OK")
                            ' Collection keys ignore case and must be unique, so a second layer
                            ' whose name matches an earlier one, even in a different case, makes
                            ' Add throw and the whole check ends in the Catch.
                            importCollection.Add(iDef, lName)
                        Else
                            Dim iDef As New ZalsaZo.importDef(lName, lType, "Layer " & lName & " is not a surface")
                            importCollection.Add(iDef, lName)
                        End If
                    Else
                        Dim iDef As New ZalsaZo.importDef(lName, lType, "Layer " & lName & " is not present in the Map")
                        importCollection.Add(iDef, lName)
                    End If
                End If

            Next
            'End of first "For Each" loop

            'second loop to process Inter and Point layers
            For Each xNode As XmlNode In listNode

                layerNode = xNode.SelectSingleNode(cName)
                lName = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cLayerType)
                lType = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cSource)
                lSource = layerNode.InnerText

                ' An Inter entry reads DisplayType, Surface and NameField before anything else. A
                ' missing element throws here and ends the whole check in the Catch.
                If lType = "Inter" Then
                    Dim lyrDisplayType, lyrSurface, nameField As String
                    Dim lyrDisplay, lyrSrf As XmlNode


                    lyrDisplay = xNode.SelectSingleNode(cDisplayType)
                    lyrDisplayType = lyrDisplay.InnerText

                    lyrSrf = xNode.SelectSingleNode(cSurface)
                    lyrSurface = lyrSrf.InnerText

                    xmlField = xNode.SelectSingleNode(cNameField)
                    nameField = xmlField.InnerText

                    'validate the layer is present in the TOC
                    Dim intLayer As IFeatureLayer
                    ' ET_getLayer yields Nothing when no feature layer of that name is in the map,
                    ' and this case is reported as not present.
                    intLayer = ETLayers.ET_getLayer(lName)
                    Dim iDataset As IDataset
                    Dim iFeatureClass As IFeatureClass

                    If Not intLayer Is Nothing Then
                        iFeatureClass = intLayer.FeatureClass
                        ' The feature class is used through its IDataset interface to reach the
                        ' workspace path and the browse name.
                        iDataset = iFeatureClass
                        Dim iWorkspace As IWorkspace
                        iWorkspace = iDataset.Workspace
                        Dim strSource As String
                        strSource = iWorkspace.PathName & "\" & iDataset.BrowseName
                        'validate Surface was find in the import collection
                     
                        If importCollection.Contains(lyrSurface) Then
                            Dim surfDef As ZalsaZo.importDef
                            surfDef = importCollection.Item(lyrSurface)
                            If surfDef.pStatus = "OK" Then
                                Dim intSElevs As List(Of ZalsaZo.sInter)
                                ' A Nothing result from ETS_GetInterLayer is reported as the name
                                ' field being absent; the points it returns are not kept.
                                intSElevs = ETSProfiles.ETS_GetInterLayer(chartForm.pPolyline, lName, nameField)
                                If Not intSElevs Is Nothing Then
                                    Dim iDef As New ZalsaZo.importDef(lName, lType, "OK")
                                    importCollection.Add(iDef, lName)
                                Else
                                    Dim iDef As New ZalsaZo.importDef(lName, lType, "Field " & nameField & " was not found")
                                    importCollection.Add(iDef, lName)
                                End If
                            Else
                                Dim iDef As New ZalsaZo.importDef(lName, lType, "Surface " & lyrSurface & " is not valid.")
                                importCollection.Add(iDef, lName)
                            End If
                        Else
                            Dim iDef As New ZalsaZo.importDef(lName, lType, "Surface " & lyrSurface & " was not found")
                            importCollection.Add(iDef, lName)
                        End If
                    Else
                        Dim iDef As New ZalsaZo.importDef(lName, lType, "Layer " & lName & " is not present in the Map")
                        importCollection.Add(iDef, lName)
                    End If

                ElseIf lType = "Point" Then
                    ' The Point entry parses all of its stored parameters before looking at the
                    ' map. A malformed Buffer, Stacked or DefinitionList value therefore fails the
                    ' whole check, even when the layer is absent from the map.
                    Dim lyrDisplayType, lyrSurface, nameField As String
                    Dim lyrDisplay, lyrSrf As XmlNode

                    lyrDisplay = xNode.SelectSingleNode(cDisplayType)
                    lyrDisplayType = lyrDisplay.InnerText

                    lyrSrf = xNode.SelectSingleNode(cSurface)
                    lyrSurface = lyrSrf.InnerText

                    xmlField = xNode.SelectSingleNode(cNameField)
                    nameField = xmlField.InnerText

                    Dim buffV As Single

                    xmlField = xNode.SelectSingleNode(cBuffer)
                    ' Buffer is parsed by ETS_ReadDecimal, so text with either decimal sign is
                    ' accepted, and the result is narrowed to Single.
                    buffV = CSng(ETS_ReadDecimal(xmlField.InnerText))

                    Dim eleType As String
                    xmlField = xNode.SelectSingleNode(cElevationType)
                    eleType = xmlField.InnerText

                    Dim stacked As Boolean
                    xmlField = xNode.SelectSingleNode(cStacked)
                    ' CBool accepts the "True" or "False" text the save wrote; other text throws
                    ' and ends the check in the Catch.
                    stacked = CBool(xmlField.InnerText)

                    Dim defListNode As XmlNode
                    Dim definitionList As List(Of ZalsaZo.graphDefinition)

                    defListNode = xNode.SelectSingleNode(cDefinitionList)
                    ' When reading the definitions fails, ETS_GetGraphDefinitions shows a message
                    ' and returns Nothing, and that Nothing is what reaches the trial extraction
                    ' below.
                    definitionList = ETS_GetGraphDefinitions(defListNode)

                    'validate the layer is present in the TOC
                    Dim pointLayer As IFeatureLayer
                    pointLayer = ETLayers.ET_getLayer(lName)
                    Dim iDataset As IDataset
                    Dim iFeatureClass As IFeatureClass

                    If Not pointLayer Is Nothing Then


                        iFeatureClass = pointLayer.FeatureClass
                        iDataset = iFeatureClass
                        Dim iWorkspace As IWorkspace
                        iWorkspace = iDataset.Workspace
                        Dim strSource As String
                        strSource = iWorkspace.PathName & "\" & iDataset.BrowseName
                        ' The surface lookup has the same three outcomes as for Inter layers: not
                        ' found, not valid, or OK and on to the trial extraction.
                        If importCollection.Contains(lyrSurface) Then
                            Dim surfDef As ZalsaZo.importDef
                            surfDef = importCollection.Item(lyrSurface)
                            If surfDef.pStatus = "OK" Then
                                Dim pointSElevs As List(Of ZalsaZo.sPoint)
                                ' The trial extraction receives the same arguments the real load
                                ' uses, and a Nothing result is reported as a problem with the
                                ' layer fields.
                                pointSElevs = ETSProfiles.ETS_GetPointLayer(chartForm.pPolyline, lName, lyrSurface, nameField, buffV, lyrDisplayType, eleType, stacked, definitionList)
                                If Not pointSElevs Is Nothing Then
                                    Dim iDef As New ZalsaZo.importDef(lName, lType, "OK")
                                    importCollection.Add(iDef, lName)
                                Else
                                    Dim iDef As New ZalsaZo.importDef(lName, lType, "Problem with layer fields")
                                    importCollection.Add(iDef, lName)
                                End If
                            Else
                                Dim iDef As New ZalsaZo.importDef(lName, lType, "Surface " & lyrSurface & " is not valid.")
                                importCollection.Add(iDef, lName)
                            End If
                        Else
                            Dim iDef As New ZalsaZo.importDef(lName, lType, "Surface " & lyrSurface & " was not found")
                            importCollection.Add(iDef, lName)
                        End If
                    Else
                        Dim iDef As New ZalsaZo.importDef(lName, lType, "Layer " & lName & " is not present in the Map")
                        importCollection.Add(iDef, lName)
                    End If
                End If
            Next
            'End of second "For Each" loop

            'if the collection has no elements return false, otherwise process the project
            If importCollection.Count = 0 Then
                sMessage = "No valid layers were found im the Map. Project can not be loaded."
                Return False
            Else
                sMessage = String.Empty
            End If

            ' True does not mean every layer is usable; the caller reads pStatus of each entry.
            ' Symbology elements are not read here, so a file can pass this check and still fail
            ' in ETS_LoadProject.
            Return True
        Catch ex As Exception
            ' Any exception, from a missing element to a failed conversion or a duplicate key, is
            ' shown to the user as an invalid format while the details go to the log.
            sMessage = "Project file could not be loaded. Invalid format. See Log file for details."
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_ProcessProject", False)
            Return False
        Finally
            xmlProjFile = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the project in projName on cControl along pPolyline. Unlike ETS_ProcessProject, a
    ''' layer that cannot be rebuilt is skipped without any record, so only rebuilt layers reach the
    ''' collections. After the layers, the stored sections are written into My.Settings, and then
    ''' the Visibility or Profile path installs the results on the control.
    ''' </summary>
    Friend Function ETS_LoadProject(ByVal projName As String, ByRef cControl As ZalsaZo.chartControl, ByRef pPolyline As IPolyline) As Boolean
        Try
            Dim xmlProjFile As New XmlDocument

            'load file
            xmlProjFile.XmlResolver = Nothing
            ' A load failure throws into the Catch, which shows a general error box; no message
            ' text is handed back to the caller as ETS_ProcessProject does.
            xmlProjFile.Load(projName)

            Dim projNode, versionAttr, typeAttr As XmlNode
            Dim projType As String

            ' A root other than Project gives Nothing here, and the attribute lookup on the next
            ' line throws into the Catch.
            projNode = xmlProjFile.SelectSingleNode(cProject)
            versionAttr = projNode.Attributes.GetNamedItem(cVersion)
            typeAttr = projNode.Attributes.GetNamedItem(cProjectType)
            projType = typeAttr.InnerText

            Dim controlNode, chartNode, titleNode, axisXNode, axisYNode, losNode As XmlNode

            ' Each lookup yields Nothing when the element is absent. The matching ETS_Update*
            ' routine then fails on its first use, shows its own message and leaves the load
            ' running.
            controlNode = projNode.SelectSingleNode(constControl)
            chartNode = projNode.SelectSingleNode(cChart)
            titleNode = projNode.SelectSingleNode(cTitle)
            axisXNode = projNode.SelectSingleNode(cAxisX)
            axisYNode = projNode.SelectSingleNode(cAxisY)
            'line of sight parameters (used for visibility projects)
            losNode = projNode.SelectSingleNode(cLineOfSight)


            'get node with the layers' model and extract all Attributes

            Dim layersNode As XmlNode
            Dim listNode As XmlNodeList

            layersNode = projNode.SelectSingleNode(cLayers)
            listNode = layersNode.SelectNodes(cLayer)

            Dim layerCollection As New List(Of ZalsaZo.layerDef)
            ' profileCollection holds Profile, pInter and pPoint objects keyed by name.
            ' symbolCollection holds one profileSymbology for each rebuilt layer.
            ' importStatusCollection records the type of each rebuilt layer for the layerDef list
            ' built at the end.
            Dim profileCollection As New Collection
            Dim symbolCollection As New Collection
            Dim importStatusCollection As New Collection
            Dim layerNames As New List(Of String)

            Dim layerNode As XmlNode
            Dim lName, lSource, lType As String

            'Process layers (only layer Surfaces) and generate profiles
            For Each xNode As XmlNode In listNode
                layerNode = xNode.SelectSingleNode(cName)
                lName = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cLayerType)
                lType = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cSource)
                lSource = layerNode.InnerText
                layerNames.Add(lName)

                If lType = cSurface Then
                    Dim surfaceLayers As New Collection
                    surfaceLayers = ETLayers.ET_GfenlaNiaLayers("RTETT", False, 0)

                    If surfaceLayers.Contains(lName) Then
                        Dim p As ZalsaZo.Profile
                        ' The surface profile is computed along the pPolyline passed in, not along
                        ' chartForm.pPolyline as in ETS_ProcessProject.
                        p = ETSProfiles.ETS_GzalsaZo(lName, pPolyline)
                        ' A surface absent from the map, or one for which no profile comes back,
                        ' is skipped without any message.
                        If Not p Is Nothing Then

                            'add profile to collection
                            profileCollection.Add(p, p.Name)

                            'Create and populate the Symbology definition for this curve
                            Dim symbNode As XmlNode
                            symbNode = xNode.SelectSingleNode(cSymbology)

                            Dim profileSymb As ZalsaZo.profileSymbology
                            ' ETS_GetSymbology returns Nothing on failure; profileSymb.Name then
                            ' throws, and the load ends in the outer Catch.
                            profileSymb = ETS_GetSymbology(symbNode, lName)

                            'Add symbology to collection
                            symbolCollection.Add(profileSymb, profileSymb.Name)

                            'Add layer definition to list
                            Dim iDef As New ZalsaZo.importDef(lName, lType, "OK")
                            ' Status entries are made only for rebuilt layers, together with their
                            ' profile, so every key of profileCollection has a matching entry for
                            ' the final layerDef loop.
                            importStatusCollection.Add(iDef, lName)
                        End If
                    End If
                End If

            Next
            'End of first "For Each" loop

            'second loop to process Inter and Point layers
            For Each xNode As XmlNode In listNode

                layerNode = xNode.SelectSingleNode(cName)
                lName = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cLayerType)
                lType = layerNode.InnerText

                layerNode = xNode.SelectSingleNode(cSource)
                lSource = layerNode.InnerText

                ' An Inter layer is rebuilt only if it is in the map, its surface was rebuilt in
                ' the first pass and ETS_GetInterLayer returns points. A failure at any of these
                ' steps drops the layer with no status entry.
                If lType = "Inter" Then
                    Dim pInter As ZalsaZo.pInter
                    Dim lyrDisplayType, lyrSurface, nameField As String
                    Dim lyrDisplay, lyrSrf As XmlNode
                    Dim xmlField As XmlNode

                    lyrDisplay = xNode.SelectSingleNode(cDisplayType)
                    lyrDisplayType = lyrDisplay.InnerText

                    lyrSrf = xNode.SelectSingleNode(cSurface)
                    lyrSurface = lyrSrf.InnerText

                    xmlField = xNode.SelectSingleNode(cNameField)
                    nameField = xmlField.InnerText

                    'validate the layer is present in the TOC
                    Dim intLayer As IFeatureLayer
                    intLayer = ETLayers.ET_getLayer(lName)
                    Dim iDataset As IDataset
                    Dim iFeatureClass As IFeatureClass

                    If Not intLayer Is Nothing Then
                        iFeatureClass = intLayer.FeatureClass
                        iDataset = iFeatureClass
                        Dim iWorkspace As IWorkspace
                        iWorkspace = iDataset.Workspace
                        Dim strSource As String
                        strSource = iWorkspace.PathName & "\" & iDataset.BrowseName
                        'validate Surface was find in the profile collection
                        If profileCollection.Contains(lyrSurface) Then
                            Dim intSElevs As List(Of ZalsaZo.sInter)
                            intSElevs = ETSProfiles.ETS_GetInterLayer(pPolyline, lName, nameField)
                            If Not intSElevs Is Nothing Then
                                pInter = New ZalsaZo.pInter(lName)
                                pInter.NameField = nameField
                                ' The display type is derived from the geometry: polygons become
                                ' "Polyline" and polylines become "Point". Any other shape type
                                ' leaves Type as the constructor set it.
                                If iFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                    pInter.Type = "Polyline"
                                ElseIf iFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                    pInter.Type = "Point"
                                End If
                                ' Source is taken from the live layer as workspace path, a
                                ' backslash and browse name, not from the Source element of the
                                ' file.
                                pInter.Source = strSource
                                pInter.Surface = lyrSurface
                                pInter.pointList = intSElevs

                                'get the Surface profile to calculate the paths
                                Dim p As ZalsaZo.Profile
                                p = profileCollection.Item(lyrSurface)
                                ' The Inter paths are computed against the surface profile found
                                ' under the file's Surface name, before the Inter object is
                                ' stored.
                                ETSProfiles.ETS_calculateInterPaths(pInter, p)

                                'add profile to collection
                                profileCollection.Add(pInter, pInter.Name)

                                'Create and populate the Symbology definition for this curve
                                Dim symbNode As XmlNode
                                symbNode = xNode.SelectSingleNode(cSymbology)

                                Dim profileSymb As ZalsaZo.profileSymbology
                                profileSymb = ETS_GetSymbology(symbNode, lName)

                                'Add symbology to collection
                                symbolCollection.Add(profileSymb, profileSymb.Name)

                                Dim iDef As New ZalsaZo.importDef(lName, lType, "OK")
                                importStatusCollection.Add(iDef, lName)
                            End If
                        End If
                    End If

                ElseIf lType = "Point" Then
                    ' As in ETS_ProcessProject, every stored Point parameter is parsed before the
                    ' layer is looked up in the map, so a malformed value ends the load in the
                    ' Catch rather than skipping the layer.
                    Dim lyrDisplayType, lyrSurface, nameField As String
                    Dim lyrDisplay, lyrSrf As XmlNode
                    Dim xmlField As XmlNode

                    lyrDisplay = xNode.SelectSingleNode(cDisplayType)
                    lyrDisplayType = lyrDisplay.InnerText

                    lyrSrf = xNode.SelectSingleNode(cSurface)
                    lyrSurface = lyrSrf.InnerText

                    xmlField = xNode.SelectSingleNode(cNameField)
                    nameField = xmlField.InnerText

                    Dim buffV As Single

                    xmlField = xNode.SelectSingleNode(cBuffer)
                    buffV = CSng(ETS_ReadDecimal(xmlField.InnerText))

                    Dim eleType As String
                    xmlField = xNode.SelectSingleNode(cElevationType)
                    eleType = xmlField.InnerText

                    Dim stacked As Boolean
                    xmlField = xNode.SelectSingleNode(cStacked)
                    stacked = CBool(xmlField.InnerText)

                    Dim defListNode As XmlNode
                    Dim definitionList As List(Of ZalsaZo.graphDefinition)

                    defListNode = xNode.SelectSingleNode(cDefinitionList)
                    definitionList = ETS_GetGraphDefinitions(defListNode)

                    'validate the layer is present in the TOC
                    Dim pointLayer As IFeatureLayer
                    pointLayer = ETLayers.ET_getLayer(lName)
                    Dim iDataset As IDataset
                    Dim iFeatureClass As IFeatureClass

                    If Not pointLayer Is Nothing Then


                        iFeatureClass = pointLayer.FeatureClass
                        iDataset = iFeatureClass
                        Dim iWorkspace As IWorkspace
                        iWorkspace = iDataset.Workspace
                        Dim strSource As String
                        strSource = iWorkspace.PathName & "\" & iDataset.BrowseName
                        'validate Surface was find in the profile collection
                        If profileCollection.Contains(lyrSurface) Then
                            Dim pointSElevs As List(Of ZalsaZo.sPoint)
                            ' The point elevations are extracted with the stored buffer, display
                            ' type, elevation type, stacking flag and definitions, and a Nothing
                            ' result skips the layer.
                            pointSElevs = ETSProfiles.ETS_GetPointLayer(pPolyline, lName, lyrSurface, nameField, buffV, lyrDisplayType, eleType, stacked, definitionList)
                            If Not pointSElevs Is Nothing Then
                                Dim pPoint As ZalsaZo.pPoint
                                pPoint = New ZalsaZo.pPoint(lName)
                                pPoint.NameField = nameField
                                ' Unlike an Inter layer, a Point layer keeps the DisplayType text
                                ' from the file as its Type.
                                pPoint.Type = lyrDisplayType
                                pPoint.Source = strSource
                                pPoint.Surface = lyrSurface
                                ' Buffer, definitions, elevation type and stacking flag are kept
                                ' on the pPoint, so a later save can write them out again.
                                pPoint.Buffer = buffV
                                pPoint.definitionList = definitionList

                                pPoint.elevationType = eleType
                                pPoint.bStacked = stacked
                                pPoint.pointList = pointSElevs

                                '------------------------------
                                'populate MinHeight MAxHeight
                                Dim bValue, pValue, iValue, jValue As Double

                                ' Min and max start at sentinels beyond any expected height, so
                                ' the first valid pair replaces both. If a sentinel survives the
                                ' loop, no valid pair was found.
                                bValue = 999999999
                                pValue = -999999999
                                If pointSElevs.Count > 0 Then
                                    For Each elev As ZalsaZo.sPoint In pointSElevs
                                        ' A pair counts only when neither height is dNoData.
                                        ' Worked case: pairs (bHeight 10, pHeight 15) and (12, 8)
                                        ' give lower values 10 and 8 and upper values 15 and 12,
                                        ' so MinHeight becomes 8 and MaxHeight 15.
                                        If elev.pHeight <> dNoData And elev.bHeight <> dNoData Then
                                            jValue = Math.Min(elev.bHeight, elev.pHeight)
                                            iValue = Math.Max(elev.bHeight, elev.pHeight)
                                            If jValue < bValue Then
                                                bValue = jValue
                                            End If
                                            If iValue > pValue Then
                                                pValue = iValue
                                            End If
                                        End If
                                    Next

                                    ' A sentinel still in place means every pair held dNoData, and
                                    ' the bound is then set to dNoData.
                                    If bValue <> 999999999 Then
                                        pPoint.MinHeight = bValue
                                    Else
                                        pPoint.MinHeight = dNoData
                                    End If

                                    If pValue <> -999999999 Then
                                        pPoint.MaxHeight = pValue
                                    Else
                                        pPoint.MaxHeight = dNoData
                                    End If
                                Else
                                    pPoint.MinHeight = dNoData
                                    pPoint.MaxHeight = dNoData
                                End If
                                '-------------------------------

                                'add profile to collection
                                profileCollection.Add(pPoint, pPoint.Name)

                                'Create and populate the Symbology definition for this curve
                                Dim symbNode As XmlNode
                                symbNode = xNode.SelectSingleNode(cSymbology)

                                Dim profileSymb As ZalsaZo.profileSymbology
                                profileSymb = ETS_GetSymbology(symbNode, lName)

                                'Add symbology to collection
                                symbolCollection.Add(profileSymb, profileSymb.Name)

                                Dim iDef As New ZalsaZo.importDef(lName, lType, "OK")
                                importStatusCollection.Add(iDef, lName)
                            End If
                        End If
                    End If
                End If
            Next
            'End of second "For Each" loop

            ETS_UpdateControl(controlNode)
            ' These calls, like ETS_UpdateControl above, run after all layers are rebuilt. Each
            ' routine catches its own errors, so a broken section shows a message but neither
            ' stops the load nor changes its result.
            ETS_UpdateChart(chartNode)
            ETS_UpdateTitle(titleNode)
            ETS_UpdateXAxis(axisXNode)
            ETS_UpdateYAxis(axisYNode)

            ' Visibility projects apply the line of sight settings and draw the visibility view
            ' from the first surface. On this path cControl gets the new ColSymbology, while
            ' ColProfiles and colNames are not replaced.
            If projType = "Visibility" Then
                ETS_UpdateLos(losNode)

                'add Symbology collection to graph control object
                cControl.ColSymbology = symbolCollection

                Dim pObject As Object
                ' Collection indexes start at 1, so this is the first object added, the first
                ' rebuilt surface in file order. With no surface rebuilt, no Inter or Point layer
                ' can be rebuilt either, the collection is empty and Item(1) throws into the
                ' Catch.
                pObject = profileCollection.Item(1)
                If TypeOf pObject Is ZalsaZo.Profile Then
                    Dim pProf As ZalsaZo.Profile
                    pProf = CType(pObject, ZalsaZo.Profile)
                    ' The surface name is stored in sVisibilitySurface and shown in
                    ' formCombos.cmbLayer before chartForm.drawVisibility runs.
                    sVisibilitySurface = pProf.Name
                    formCombos.cmbLayer.Text = sVisibilitySurface
                    chartForm.drawVisibility()
                End If

            Else

                'add profile and Symbology collectios to grtaph control object
                cControl.ColProfiles = profileCollection
                cControl.ColSymbology = symbolCollection

                ' layerNames keeps every Layer of the file in order, skipped ones included. The
                ' Contains test keeps only rebuilt layers, so colNames ends up in file order with
                ' the failures left out.
                For Each lyr As String In layerNames
                    If profileCollection.Contains(lyr) Then
                        Dim pThumb As Bitmap
                        'create a thumbnail image for each profile and add the layerDef object to the list
                        pThumb = cControl.createProfileImage(lyr)
                        Dim iDef As ZalsaZo.importDef

                        ' The layerDef type comes from the status entry, i.e. the LayerType text
                        ' of the file. The entry exists because it was added together with the
                        ' profile.
                        iDef = importStatusCollection.Item(lyr)

                        Dim lDef As New ZalsaZo.layerDef(lyr, iDef.pType, pThumb)
                        layerCollection.Add(lDef)

                    End If

                Next

                'add layer collection
                cControl.colNames = layerCollection
                ' calculateExtent, configExtent and Refresh run only after colNames, ColProfiles
                ' and ColSymbology have all been replaced.
                cControl.calculateExtent()
                cControl.configExtent()

                cControl.Refresh()
            End If

            Return True

        Catch excp As Exception
            ' The user is told once here and the details go to the log with the version string. By
            ' this point My.Settings may already hold the values read from the file.
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = excp.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_LoadProject", False)
            Return False
        End Try
    End Function

    'Functions for SAVE PROJECT

    Private Function ETS_CreateControlNode(ByRef projDoc As XmlDocument) As XmlNode

        ' Builds the Control element from the Control* entries of My.Settings. On any exception it
        ' logs the error and returns Nothing instead of a node.
        Try
            Dim controlNode As XmlNode
            Dim fFillType, fFillColor, fFillColor2, fGradientStyle, fHatchStyle, fTransparency As XmlNode
            Dim fBorderColor, fBorderWidth, fBorderStyle As XmlNode

            'Instantiate control node
            controlNode = projDoc.CreateNode(XmlNodeType.Element, constControl, "")
            fFillType = projDoc.CreateNode(XmlNodeType.Element, cControlFillType, "")
            ' Fill type, gradient style, hatch style and border style are stored as the strings
            ' kept in My.Settings. Colors are stored as ARGB integers, and transparency and border
            ' width as integers that ETS_UpdateControl reads with CInt.
            fFillType.InnerText = My.Settings.ControlFillType
            controlNode.AppendChild(fFillType)

            fFillColor = projDoc.CreateNode(XmlNodeType.Element, cControlFillColor, "")
            fFillColor.InnerText = My.Settings.ControlFillColor.ToArgb().ToString()
            controlNode.AppendChild(fFillColor)

            fFillColor2 = projDoc.CreateNode(XmlNodeType.Element, cControlFillColor2, "")
            fFillColor2.InnerText = My.Settings.ControlFillColor2.ToArgb().ToString()
            controlNode.AppendChild(fFillColor2)

            fGradientStyle = projDoc.CreateNode(XmlNodeType.Element, cControlFillGradientStyle, "")
            fGradientStyle.InnerText = My.Settings.ControlFillGradientStyle
            controlNode.AppendChild(fGradientStyle)

            fHatchStyle = projDoc.CreateNode(XmlNodeType.Element, cControlFillHatchStyle, "")
            fHatchStyle.InnerText = My.Settings.ControlFillHatchStyle
            controlNode.AppendChild(fHatchStyle)

            fTransparency = projDoc.CreateNode(XmlNodeType.Element, cControlFillTransparency, "")
            fTransparency.InnerText = My.Settings.ControlFillTransparency.ToString()
            controlNode.AppendChild(fTransparency)

            fBorderColor = projDoc.CreateNode(XmlNodeType.Element, cControlBorderColor, "")
            fBorderColor.InnerText = My.Settings.ControlBorderColor.ToArgb().ToString()
            controlNode.AppendChild(fBorderColor)

            fBorderWidth = projDoc.CreateNode(XmlNodeType.Element, cControlBorderWidth, "")
            fBorderWidth.InnerText = My.Settings.ControlBorderWidth.ToString()
            controlNode.AppendChild(fBorderWidth)

            fBorderStyle = projDoc.CreateNode(XmlNodeType.Element, cControlBorderStyle, "")
            fBorderStyle.InnerText = My.Settings.ControlBorderStyle
            controlNode.AppendChild(fBorderStyle)

            Return controlNode
        Catch ex As Exception
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_CreateControlNode", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Builds the Chart element from the Chart* entries of My.Settings. Line style, fill type,
    ''' gradient and hatch stay strings, colors become ARGB integers and the line width an integer
    ''' for CInt.
    ''' </summary>
    Private Function ETS_CreateChartNode(ByRef projDoc As XmlDocument) As XmlNode
        Try
            Dim chartNode As XmlNode
            Dim chLineStyle, chLineColor, chLineWidth, chFillType, chFillColor, chFillColor2, chFillGradientStyle, chFillHatchStyle As XmlNode

            'Instantiate control node
            chartNode = projDoc.CreateNode(XmlNodeType.Element, cChart, "")
            chLineStyle = projDoc.CreateNode(XmlNodeType.Element, cChartLineStyle, "")
            chLineStyle.InnerText = My.Settings.ChartLineStyle
            chartNode.AppendChild(chLineStyle)

            chLineColor = projDoc.CreateNode(XmlNodeType.Element, cChartLineColor, "")
            chLineColor.InnerText = My.Settings.ChartLineColor.ToArgb().ToString()
            chartNode.AppendChild(chLineColor)

            chLineWidth = projDoc.CreateNode(XmlNodeType.Element, cChartLineWidth, "")
            chLineWidth.InnerText = My.Settings.ChartLineWidth.ToString()
            chartNode.AppendChild(chLineWidth)

            chFillType = projDoc.CreateNode(XmlNodeType.Element, cChartFillType, "")
            chFillType.InnerText = My.Settings.ChartFillType
            chartNode.AppendChild(chFillType)

            chFillColor = projDoc.CreateNode(XmlNodeType.Element, cChartFillColor, "")
            chFillColor.InnerText = My.Settings.ChartFillColor.ToArgb().ToString()
            chartNode.AppendChild(chFillColor)

            chFillColor2 = projDoc.CreateNode(XmlNodeType.Element, cChartFillColor2, "")
            chFillColor2.InnerText = My.Settings.ChartFillColor2.ToArgb().ToString()
            chartNode.AppendChild(chFillColor2)

            chFillGradientStyle = projDoc.CreateNode(XmlNodeType.Element, cChartFillGradientStyle, "")
            chFillGradientStyle.InnerText = My.Settings.ChartFillGradientStyle
            chartNode.AppendChild(chFillGradientStyle)

            chFillHatchStyle = projDoc.CreateNode(XmlNodeType.Element, cChartFillHatchStyle, "")
            chFillHatchStyle.InnerText = My.Settings.ChartFillHatchStyle
            chartNode.AppendChild(chFillHatchStyle)

            Return chartNode
        Catch ex As Exception
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_CreateChartNode", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds the Title element: text, font, colors, back fill type, display and visibility flags,
    ''' and the position given by TitleLeft and TitleTop.
    ''' </summary>
    Private Function ETS_CreateTitleNode(ByRef projDoc As XmlDocument) As XmlNode
        Try
            Dim titleNode, titleFontNode As XmlNode
            Dim titleText, titleBackFillType As XmlNode

            'Instantiate node objects
            titleNode = projDoc.CreateNode(XmlNodeType.Element, cTitle, "")
            titleText = projDoc.CreateNode(XmlNodeType.Element, cTitleText, "")

            'assign values
            titleText.InnerText = My.Settings.TitleText

            ' Setting InnerText escapes characters such as < and &, and reading InnerText on load
            ' returns the original title text.
            titleNode.AppendChild(titleText)

            'titleFont
            Dim fName As String
            Dim fSize As Single
            Dim fStyle As FontStyle
            Dim fUnit As GraphicsUnit

            ' The title Font is stored as its four parts, with the size in invariant form, under a
            ' TitleFont element whose children reuse the cSymbolFont* names.
            fName = My.Settings.TitleFont.FontFamily.Name
            fSize = My.Settings.TitleFont.Size
            fStyle = My.Settings.TitleFont.Style
            fUnit = My.Settings.TitleFont.Unit

            Dim titleFontFamily, titleFontSize, titleFontStyle, titleFontUnit As XmlNode
            titleFontNode = projDoc.CreateNode(XmlNodeType.Element, cTitleFont, "")

            titleFontFamily = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontFamily, "")
            titleFontFamily.InnerText = fName
            titleFontSize = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontSize, "")
            titleFontSize.InnerText = fSize.ToString(System.Globalization.CultureInfo.InvariantCulture)
            titleFontStyle = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontStyle, "")
            titleFontStyle.InnerText = fStyle.ToString()
            titleFontUnit = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontUnit, "")
            titleFontUnit.InnerText = fUnit.ToString()

            titleFontNode.AppendChild(titleFontFamily)
            titleFontNode.AppendChild(titleFontSize)
            titleFontNode.AppendChild(titleFontStyle)
            titleFontNode.AppendChild(titleFontUnit)
            titleNode.AppendChild(titleFontNode)

            'titleColor
            Dim titleColor, titleBackColor, titleBackLineColor, titleBackDisplay, titleVisible, titleLeft, titleTop As XmlNode
            titleColor = projDoc.CreateNode(XmlNodeType.Element, cTitleColor, "")
            titleColor.InnerText = My.Settings.TitleColor.ToArgb().ToString()
            titleNode.AppendChild(titleColor)

            'titleBackColor
            titleBackColor = projDoc.CreateNode(XmlNodeType.Element, cTitleBackColor, "")
            titleBackColor.InnerText = My.Settings.TitleBackColor.ToArgb().ToString()
            titleNode.AppendChild(titleBackColor)

            titleBackFillType = projDoc.CreateNode(XmlNodeType.Element, cTitleBackFillType, "")
            titleBackFillType.InnerText = My.Settings.TitleBackFillType
            titleNode.AppendChild(titleBackFillType)

            titleBackLineColor = projDoc.CreateNode(XmlNodeType.Element, cTitleBackLineColor, "")
            titleBackLineColor.InnerText = My.Settings.TitleBackLineColor.ToArgb().ToString()
            titleNode.AppendChild(titleBackLineColor)

            titleBackDisplay = projDoc.CreateNode(XmlNodeType.Element, cTitleBackDisplay, "")
            titleBackDisplay.InnerText = My.Settings.TitleBackDisplay.ToString()
            titleNode.AppendChild(titleBackDisplay)

            titleVisible = projDoc.CreateNode(XmlNodeType.Element, cTitleVisible, "")
            titleVisible.InnerText = My.Settings.TitleVisible.ToString()
            titleNode.AppendChild(titleVisible)

            titleLeft = projDoc.CreateNode(XmlNodeType.Element, cTitleLeft, "")
            ' TitleLeft and TitleTop are written as integers and read back with CInt.
            titleLeft.InnerText = My.Settings.TitleLeft.ToString()
            titleNode.AppendChild(titleLeft)


            titleTop = projDoc.CreateNode(XmlNodeType.Element, cTitleTop, "")
            titleTop.InnerText = My.Settings.TitleTop.ToString()
            titleNode.AppendChild(titleTop)

            Return titleNode
        Catch ex As Exception
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_CreateTitleNode", False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Builds the AxisX element from the X axis settings: font and font color, then major and minor
    ''' ticks, then major and minor grid lines, each with a color, a length or style, a width and
    ''' visibility.
    ''' </summary>
    Private Function ETS_CreateXAxisNode(ByRef projDoc As XmlDocument) As XmlNode
        Try
            Dim xAxisNode, xAxisFontNode As XmlNode
            Dim xAxisFontColor As XmlNode


            'Instantiate node objects
            xAxisNode = projDoc.CreateNode(XmlNodeType.Element, cAxisX, "")
            ' AxisXFont holds the same four font children as TitleFont and SymbolFont.
            xAxisFontNode = projDoc.CreateNode(XmlNodeType.Element, cAxisXFont, "")


            'axis font
            Dim fName As String
            Dim fSize As Single
            Dim fStyle As FontStyle
            Dim fUnit As GraphicsUnit

            fName = My.Settings.AxisXFont.FontFamily.Name
            fSize = My.Settings.AxisXFont.Size
            fStyle = My.Settings.AxisXFont.Style
            fUnit = My.Settings.AxisXFont.Unit

            Dim xAxisFontFamily, xAxisFontSize, xAxisFontStyle, xAxisFontUnit As XmlNode

            xAxisFontFamily = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontFamily, "")
            xAxisFontFamily.InnerText = fName
            xAxisFontSize = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontSize, "")
            xAxisFontSize.InnerText = fSize.ToString(System.Globalization.CultureInfo.InvariantCulture)
            xAxisFontStyle = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontStyle, "")
            xAxisFontStyle.InnerText = fStyle.ToString()
            xAxisFontUnit = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontUnit, "")
            xAxisFontUnit.InnerText = fUnit.ToString()

            xAxisFontNode.AppendChild(xAxisFontFamily)
            xAxisFontNode.AppendChild(xAxisFontSize)
            xAxisFontNode.AppendChild(xAxisFontStyle)
            xAxisFontNode.AppendChild(xAxisFontUnit)
            xAxisNode.AppendChild(xAxisFontNode)

            'xAxisFontColor
            xAxisFontColor = projDoc.CreateNode(XmlNodeType.Element, cAxisXFontColor, "")
            xAxisFontColor.InnerText = My.Settings.AxisXFontColor.ToArgb().ToString()
            xAxisNode.AppendChild(xAxisFontColor)

            'xmajorTickColor
            Dim xmajorTickColor, xmajorTickLength, xmajorTickWidth, xmajorTickVisible As XmlNode
            xmajorTickColor = projDoc.CreateNode(XmlNodeType.Element, cXmajorTickColor, "")
            xmajorTickColor.InnerText = My.Settings.XmajorTickColor.ToArgb().ToString()
            xAxisNode.AppendChild(xmajorTickColor)

            xmajorTickLength = projDoc.CreateNode(XmlNodeType.Element, cXmajorTickLength, "")
            ' Tick lengths and widths are read back with CInt, and tick visibility with CBool.
            xmajorTickLength.InnerText = My.Settings.XmajorTickLength.ToString()
            xAxisNode.AppendChild(xmajorTickLength)

            xmajorTickWidth = projDoc.CreateNode(XmlNodeType.Element, cXmajorTickWidth, "")
            xmajorTickWidth.InnerText = My.Settings.XmajorTickWidth.ToString()
            xAxisNode.AppendChild(xmajorTickWidth)

            xmajorTickVisible = projDoc.CreateNode(XmlNodeType.Element, cXmajorTickVisible, "")
            xmajorTickVisible.InnerText = My.Settings.XmajorTickVisible.ToString()
            xAxisNode.AppendChild(xmajorTickVisible)

            'xminorTickColor
            Dim xminorTickColor, xminorTickLength, xminorTickWidth, xminorTickVisible As XmlNode

            xminorTickColor = projDoc.CreateNode(XmlNodeType.Element, cXminorTickColor, "")
            xminorTickColor.InnerText = My.Settings.XminorTickColor.ToArgb().ToString()
            xAxisNode.AppendChild(xminorTickColor)

            xminorTickLength = projDoc.CreateNode(XmlNodeType.Element, cXminorTickLength, "")
            xminorTickLength.InnerText = My.Settings.XminorTickLength.ToString()
            xAxisNode.AppendChild(xminorTickLength)

            xminorTickWidth = projDoc.CreateNode(XmlNodeType.Element, cXminorTickWidth, "")
            xminorTickWidth.InnerText = My.Settings.XminorTickWidth.ToString()
            xAxisNode.AppendChild(xminorTickWidth)

            xminorTickVisible = projDoc.CreateNode(XmlNodeType.Element, cXminorTickVisible, "")
            xminorTickVisible.InnerText = My.Settings.XminorTickVisible.ToString()
            xAxisNode.AppendChild(xminorTickVisible)

            'xmajorGridColor
            Dim xmajorGridColor, xmajorGridStyle, xmajorGridWidth, xmajorGridVisible As XmlNode
            xmajorGridColor = projDoc.CreateNode(XmlNodeType.Element, cXmajorGridColor, "")
            xmajorGridColor.InnerText = My.Settings.XmajorGridColor.ToArgb().ToString()
            xAxisNode.AppendChild(xmajorGridColor)

            xmajorGridStyle = projDoc.CreateNode(XmlNodeType.Element, cXmajorGridStyle, "")
            ' Grid styles are kept as the raw strings of My.Settings and restored as they are.
            xmajorGridStyle.InnerText = My.Settings.XmajorGridStyle
            xAxisNode.AppendChild(xmajorGridStyle)

            xmajorGridWidth = projDoc.CreateNode(XmlNodeType.Element, cXmajorGridWidth, "")
            xmajorGridWidth.InnerText = My.Settings.XmajorGridWidth.ToString()
            xAxisNode.AppendChild(xmajorGridWidth)

            xmajorGridVisible = projDoc.CreateNode(XmlNodeType.Element, cXmajorGridVisible, "")
            xmajorGridVisible.InnerText = My.Settings.XmajorGridVisible.ToString()
            xAxisNode.AppendChild(xmajorGridVisible)

            'xminorGridColor
            Dim xminorGridColor, xminorGridStyle, xminorGridWidth, xminorGridVisible As XmlNode

            xminorGridColor = projDoc.CreateNode(XmlNodeType.Element, cXminorGridColor, "")
            xminorGridColor.InnerText = My.Settings.XminorGridColor.ToArgb().ToString()
            xAxisNode.AppendChild(xminorGridColor)

            xminorGridStyle = projDoc.CreateNode(XmlNodeType.Element, cXminorGridStyle, "")
            xminorGridStyle.InnerText = My.Settings.XminorGridStyle
            xAxisNode.AppendChild(xminorGridStyle)

            xminorGridWidth = projDoc.CreateNode(XmlNodeType.Element, cXminorGridWidth, "")
            xminorGridWidth.InnerText = My.Settings.XminorGridWidth.ToString()
            xAxisNode.AppendChild(xminorGridWidth)

            xminorGridVisible = projDoc.CreateNode(XmlNodeType.Element, cXminorGridVisible, "")
            xminorGridVisible.InnerText = My.Settings.XminorGridVisible.ToString()
            xAxisNode.AppendChild(xminorGridVisible)

            Return xAxisNode
        Catch ex As Exception
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_CreateXAxisNode", False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Builds the AxisY element with the same layout as AxisX, reading the Y axis settings instead.
    ''' </summary>
    Private Function ETS_CreateYAxisNode(ByRef projDoc As XmlDocument) As XmlNode
        Try
            Dim yAxisNode, yAxisFontNode As XmlNode
            Dim yAxisFontColor As XmlNode


            'Instantiate node objects
            yAxisNode = projDoc.CreateNode(XmlNodeType.Element, cAxisY, "")
            yAxisFontNode = projDoc.CreateNode(XmlNodeType.Element, cAxisYFont, "")


            'axis font
            Dim fName As String
            Dim fSize As Single
            Dim fStyle As FontStyle
            Dim fUnit As GraphicsUnit

            fName = My.Settings.AxisYFont.FontFamily.Name
            fSize = My.Settings.AxisYFont.Size
            fStyle = My.Settings.AxisYFont.Style
            fUnit = My.Settings.AxisYFont.Unit

            Dim yAxisFontFamily, yAxisFontSize, yAxisFontStyle, yAxisFontUnit As XmlNode

            yAxisFontFamily = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontFamily, "")
            yAxisFontFamily.InnerText = fName
            yAxisFontSize = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontSize, "")
            yAxisFontSize.InnerText = fSize.ToString(System.Globalization.CultureInfo.InvariantCulture)
            yAxisFontStyle = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontStyle, "")
            yAxisFontStyle.InnerText = fStyle.ToString()
            yAxisFontUnit = projDoc.CreateNode(XmlNodeType.Element, cSymbolFontUnit, "")
            yAxisFontUnit.InnerText = fUnit.ToString()

            yAxisFontNode.AppendChild(yAxisFontFamily)
            yAxisFontNode.AppendChild(yAxisFontSize)
            yAxisFontNode.AppendChild(yAxisFontStyle)
            yAxisFontNode.AppendChild(yAxisFontUnit)
            yAxisNode.AppendChild(yAxisFontNode)

            'yAxisFontColor
            yAxisFontColor = projDoc.CreateNode(XmlNodeType.Element, cAxisYFontColor, "")
            yAxisFontColor.InnerText = My.Settings.AxisYFontColor.ToArgb().ToString()
            yAxisNode.AppendChild(yAxisFontColor)

            'ymajorTickColor
            Dim ymajorTickColor, ymajorTickLength, ymajorTickWidth, ymajorTickVisible As XmlNode
            ymajorTickColor = projDoc.CreateNode(XmlNodeType.Element, cYmajorTickColor, "")
            ymajorTickColor.InnerText = My.Settings.YmajorTickColor.ToArgb().ToString()
            yAxisNode.AppendChild(ymajorTickColor)

            ymajorTickLength = projDoc.CreateNode(XmlNodeType.Element, cYmajorTickLength, "")
            ymajorTickLength.InnerText = My.Settings.YmajorTickLength.ToString()
            yAxisNode.AppendChild(ymajorTickLength)

            ymajorTickWidth = projDoc.CreateNode(XmlNodeType.Element, cYmajorTickWidth, "")
            ymajorTickWidth.InnerText = My.Settings.YmajorTickWidth.ToString()
            yAxisNode.AppendChild(ymajorTickWidth)

            ymajorTickVisible = projDoc.CreateNode(XmlNodeType.Element, cYmajorTickVisible, "")
            ymajorTickVisible.InnerText = My.Settings.YmajorTickVisible.ToString()
            yAxisNode.AppendChild(ymajorTickVisible)

            'yminorTickColor
            Dim yminorTickColor, yminorTickLength, yminorTickWidth, yminorTickVisible As XmlNode

            yminorTickColor = projDoc.CreateNode(XmlNodeType.Element, cYminorTickColor, "")
            yminorTickColor.InnerText = My.Settings.YminorTickColor.ToArgb().ToString()
            yAxisNode.AppendChild(yminorTickColor)

            yminorTickLength = projDoc.CreateNode(XmlNodeType.Element, cYminorTickLength, "")
            yminorTickLength.InnerText = My.Settings.YminorTickLength.ToString()
            yAxisNode.AppendChild(yminorTickLength)

            yminorTickWidth = projDoc.CreateNode(XmlNodeType.Element, cYminorTickWidth, "")
            yminorTickWidth.InnerText = My.Settings.YminorTickWidth.ToString()
            yAxisNode.AppendChild(yminorTickWidth)

            yminorTickVisible = projDoc.CreateNode(XmlNodeType.Element, cYminorTickVisible, "")
            yminorTickVisible.InnerText = My.Settings.YminorTickVisible.ToString()
            yAxisNode.AppendChild(yminorTickVisible)

            'ymajorGridColor
            Dim ymajorGridColor, ymajorGridStyle, ymajorGridWidth, ymajorGridVisible As XmlNode
            ymajorGridColor = projDoc.CreateNode(XmlNodeType.Element, cYmajorGridColor, "")
            ymajorGridColor.InnerText = My.Settings.YmajorGridColor.ToArgb().ToString()
            yAxisNode.AppendChild(ymajorGridColor)

            ymajorGridStyle = projDoc.CreateNode(XmlNodeType.Element, cYmajorGridStyle, "")
            ymajorGridStyle.InnerText = My.Settings.YmajorGridStyle
            yAxisNode.AppendChild(ymajorGridStyle)

            ymajorGridWidth = projDoc.CreateNode(XmlNodeType.Element, cYmajorGridWidth, "")
            ymajorGridWidth.InnerText = My.Settings.YmajorGridWidth.ToString()
            yAxisNode.AppendChild(ymajorGridWidth)

            ymajorGridVisible = projDoc.CreateNode(XmlNodeType.Element, cYmajorGridVisible, "")
            ymajorGridVisible.InnerText = My.Settings.YmajorGridVisible.ToString()
            yAxisNode.AppendChild(ymajorGridVisible)

            'yminorGridColor
            Dim yminorGridColor, yminorGridStyle, yminorGridWidth, yminorGridVisible As XmlNode

            yminorGridColor = projDoc.CreateNode(XmlNodeType.Element, cYminorGridColor, "")
            yminorGridColor.InnerText = My.Settings.YminorGridColor.ToArgb().ToString()
            yAxisNode.AppendChild(yminorGridColor)

            yminorGridStyle = projDoc.CreateNode(XmlNodeType.Element, cYminorGridStyle, "")
            yminorGridStyle.InnerText = My.Settings.YminorGridStyle
            yAxisNode.AppendChild(yminorGridStyle)

            yminorGridWidth = projDoc.CreateNode(XmlNodeType.Element, cYminorGridWidth, "")
            yminorGridWidth.InnerText = My.Settings.YminorGridWidth.ToString()
            yAxisNode.AppendChild(yminorGridWidth)

            yminorGridVisible = projDoc.CreateNode(XmlNodeType.Element, cYminorGridVisible, "")
            yminorGridVisible.InnerText = My.Settings.YminorGridVisible.ToString()
            yAxisNode.AppendChild(yminorGridVisible)

            Return yAxisNode
        Catch ex As Exception
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_CreateYAxisNode", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the LineOfSight element from the Vis* settings. Colors, line width and line style
    ''' follow the rules of the other sections, while the earth curvature, refraction, radio,
    ''' breaklines and delete-previous settings are Booleans.
    ''' </summary>
    Private Function ETS_CreateLosNode(ByRef projDoc As XmlDocument) As XmlNode
        Try
            Dim losNode As XmlNode
            Dim observerOffset, targetOffset As XmlNode
            Dim Colvisible, ColInvisible, LineWidth, LineStyle As XmlNode
            Dim EarthCurv, Refraction, Radio, RefractionValue, RadioValue As XmlNode
            Dim draw3D, RotationAngle, DeletePrev As XmlNode

            'instantiate node
            losNode = projDoc.CreateNode(XmlNodeType.Element, cLineOfSight, "")

            observerOffset = projDoc.CreateNode(XmlNodeType.Element, cVisObserverOffset, "")
            ' Offsets and the refraction, radio and rotation values are written with a point as
            ' the decimal sign. ETS_UpdateLos reads them back under the same rule.
            observerOffset.InnerText = My.Settings.VisObserverOffset.ToString(System.Globalization.CultureInfo.InvariantCulture)
            losNode.AppendChild(observerOffset)

            targetOffset = projDoc.CreateNode(XmlNodeType.Element, cVisTargetOffset, "")
            targetOffset.InnerText = My.Settings.VisTargetOffset.ToString(System.Globalization.CultureInfo.InvariantCulture)
            losNode.AppendChild(targetOffset)

            Colvisible = projDoc.CreateNode(XmlNodeType.Element, cVisColorVisible, "")
            Colvisible.InnerText = My.Settings.VisColorVisible.ToArgb().ToString()
            losNode.AppendChild(Colvisible)

            ColInvisible = projDoc.CreateNode(XmlNodeType.Element, cVisColorInvisible, "")
            ColInvisible.InnerText = My.Settings.VisColorInvisible.ToArgb().ToString()
            losNode.AppendChild(ColInvisible)

            LineWidth = projDoc.CreateNode(XmlNodeType.Element, cVisLineWidth, "")
            ' Line width is read back with CInt, and the line style stays a string.
            LineWidth.InnerText = My.Settings.VisLineWidth.ToString()
            losNode.AppendChild(LineWidth)

            LineStyle = projDoc.CreateNode(XmlNodeType.Element, cVisLineStyle, "")
            LineStyle.InnerText = My.Settings.VisLineStyle
            losNode.AppendChild(LineStyle)

            EarthCurv = projDoc.CreateNode(XmlNodeType.Element, cVisEarthCurv, "")
            ' The Boolean flags are written as "True" or "False" for CBool in ETS_UpdateLos.
            EarthCurv.InnerText = My.Settings.VisEarthCurv.ToString()
            losNode.AppendChild(EarthCurv)

            Refraction = projDoc.CreateNode(XmlNodeType.Element, cVisRefraction, "")
            Refraction.InnerText = My.Settings.VisRefraction.ToString()
            losNode.AppendChild(Refraction)

            Radio = projDoc.CreateNode(XmlNodeType.Element, cVisRadio, "")
            Radio.InnerText = My.Settings.VisRadio.ToString()
            losNode.AppendChild(Radio)

            RefractionValue = projDoc.CreateNode(XmlNodeType.Element, cVisRefractionValue, "")
            RefractionValue.InnerText = My.Settings.VisRefractionValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
            losNode.AppendChild(RefractionValue)

            RadioValue = projDoc.CreateNode(XmlNodeType.Element, cVisRadioValue, "")
            RadioValue.InnerText = My.Settings.VisRadioValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
            losNode.AppendChild(RadioValue)

            draw3D = projDoc.CreateNode(XmlNodeType.Element, cVisDrawBreaklines, "")
            ' The variable draw3D holds the VisDrawBreaklines element.
            draw3D.InnerText = My.Settings.VisDrawBreaklines.ToString()
            losNode.AppendChild(draw3D)

            RotationAngle = projDoc.CreateNode(XmlNodeType.Element, cVisRotationAngle, "")
            RotationAngle.InnerText = My.Settings.VisRotationAngle.ToString(System.Globalization.CultureInfo.InvariantCulture)
            losNode.AppendChild(RotationAngle)

            DeletePrev = projDoc.CreateNode(XmlNodeType.Element, cVisDeletePrev, "")
            DeletePrev.InnerText = My.Settings.VisDeletePrev.ToString()
            losNode.AppendChild(DeletePrev)
            Return losNode
        Catch ex As Exception
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_CreateLosNode", False)
            Return Nothing
        End Try

    End Function

    'Functions for LOAD PROJECT
    Private Function ETS_GetSymbology(ByVal symbologyNode As XmlNode, ByVal symName As String) As ZalsaZo.profileSymbology
        ' Turns a Symbology element back into a profileSymbology named symName. It reads the Line,
        ' Fill and Symbol groups in the order they were written and builds a BaseLine, a Fill and
        ' a Symbol from them, then reads the three trailing flags. Any missing child or bad value
        ' throws; a message box is shown, the error is logged and Nothing is returned.
        Try
            Dim lineBack, fillBack, fillBack2 As Color
            Dim lineVisible As Boolean
            Dim lineWidth As Single
            Dim lineStyle As DashStyle
            Dim fillStyle As ZalsaZo.fillType
            Dim gradientStyle As LinearGradientMode
            Dim fillHatch As HatchStyle
            Dim transparency As Integer

            Dim definitionType, pLine, pFill As XmlNode

            Dim symbologyType As String
            'Read symbology type
            definitionType = symbologyNode.SelectSingleNode(cSymbologyType)
            symbologyType = definitionType.InnerText

            'Read children from pLine node
            pLine = symbologyNode.SelectSingleNode(cLine)

            Dim pLineWidth, pLineColor, pLineStyle, pLineVisible As XmlNode

            pLineWidth = pLine.SelectSingleNode(cLineWidth)
            pLineColor = pLine.SelectSingleNode("LineColor")
            pLineStyle = pLine.SelectSingleNode(cLineStyle)
            pLineVisible = pLine.SelectSingleNode(cLineVisible)

            ' CSng parses under the current culture, the same culture whose ToString wrote this
            ' width on save.
            lineWidth = CSng(pLineWidth.InnerText)
            lineBack = Color.FromArgb(CInt(pLineColor.InnerText))
            ' Style names such as "Dash" are mapped back to DashStyle values by getDashStyle.
            lineStyle = ZalsaZo.profileHelper.getDashStyle(pLineStyle.InnerText)
            lineVisible = CBool(pLineVisible.InnerText)

            Dim sBaseLine As ZalsaZo.BaseLine
            ' BaseLine takes color, width and visibility, and the dash style is set afterwards.
            sBaseLine = New ZalsaZo.BaseLine(lineBack, lineWidth, lineVisible)
            sBaseLine.style = lineStyle

            'Read children from pFill node
            pFill = symbologyNode.SelectSingleNode(cFill)

            Dim pFillType, pFillColor, pFillColor2, pFillHatch, pFillGradient, pFillTransparency As XmlNode

            pFillType = pFill.SelectSingleNode(cFillType)
            pFillColor = pFill.SelectSingleNode("FillColor")
            pFillColor2 = pFill.SelectSingleNode(cFillColor2)
            pFillHatch = pFill.SelectSingleNode(cFillHatch)
            pFillGradient = pFill.SelectSingleNode(cFillGradient)
            pFillTransparency = pFill.SelectSingleNode(cFillTransparency)

            fillStyle = ZalsaZo.profileHelper.getFillStyle(pFillType.InnerText)
            fillBack = Color.FromArgb(CInt(pFillColor.InnerText))
            fillBack2 = Color.FromArgb(CInt(pFillColor2.InnerText))
            fillHatch = ZalsaZo.profileHelper.getHatchStyle(pFillHatch.InnerText)
            gradientStyle = ZalsaZo.profileHelper.getGradientStyle(pFillGradient.InnerText)
            transparency = CInt(pFillTransparency.InnerText)

            Dim sFill As ZalsaZo.Fill
            ' The Fill constructor takes the first color. The second color, type, hatch, gradient
            ' and transparency are then set one by one.
            sFill = New ZalsaZo.Fill(fillBack)
            sFill.pColor2 = fillBack2
            sFill.pType = fillStyle
            sFill.pHatch = fillHatch
            sFill.pGradientMode = gradientStyle
            sFill.pTransparency = transparency

            'symbol**********-----------
            'Read children from pSymbol node
            Dim pSymbol As XmlNode
            ' This is the Symbol group directly under Symbology, distinct from the Symbol text
            ' inside a GraphDefinition.
            pSymbol = symbologyNode.SelectSingleNode("Symbol")

            Dim pSymbolBorder, SymbolLineWidth, SymbolLineColor, SymbolLineStyle, SymbolLineVisible As XmlNode
            Dim pSymbolFill, SymbolFillType, SymbolFillColor, SymbolFillColor2, SymbolFillHatch, SymbolFillGradient, SymbolFillTransparency As XmlNode


            'Line Border (Symbol)
            pSymbolBorder = pSymbol.SelectSingleNode(cSymbolBorder)
            SymbolLineWidth = pSymbolBorder.SelectSingleNode(cSymbolLineWidth)
            SymbolLineColor = pSymbolBorder.SelectSingleNode(cSymbolLineColor)
            SymbolLineStyle = pSymbolBorder.SelectSingleNode(cSymbolLineStyle)
            SymbolLineVisible = pSymbolBorder.SelectSingleNode(cSymbolLineVisible)


            ' lineWidth, lineBack, lineStyle and lineVisible are reused for the border. The
            ' profile line's values are already held by sBaseLine, so overwriting the locals here
            ' loses nothing.
            lineWidth = CSng(SymbolLineWidth.InnerText)
            lineBack = Color.FromArgb(CInt(SymbolLineColor.InnerText))
            lineStyle = ZalsaZo.profileHelper.getDashStyle(SymbolLineStyle.InnerText)
            lineVisible = CBool(SymbolLineVisible.InnerText)

            Dim sSimbolLine As ZalsaZo.BaseLine
            sSimbolLine = New ZalsaZo.BaseLine(lineBack, lineWidth, lineVisible)
            sSimbolLine.style = lineStyle

            'Fill (Symbol)
            pSymbolFill = pSymbol.SelectSingleNode(cSymbolFill)
            SymbolFillType = pSymbolFill.SelectSingleNode(cSymbolFillType)
            SymbolFillColor = pSymbolFill.SelectSingleNode(cSymbolFillColor)
            SymbolFillColor2 = pSymbolFill.SelectSingleNode(cSymbolFillColor2)
            SymbolFillHatch = pSymbolFill.SelectSingleNode(cSymbolFillHatch)
            SymbolFillGradient = pSymbolFill.SelectSingleNode(cSymbolFillGradient)
            SymbolFillTransparency = pSymbolFill.SelectSingleNode(cSymbolFillTransparency)


            ' The fill locals are reused in the same way, since sFill already holds the profile
            ' fill.
            fillStyle = ZalsaZo.profileHelper.getFillStyle(SymbolFillType.InnerText)
            fillBack = Color.FromArgb(CInt(SymbolFillColor.InnerText))
            fillBack2 = Color.FromArgb(CInt(SymbolFillColor2.InnerText))
            fillHatch = ZalsaZo.profileHelper.getHatchStyle(SymbolFillHatch.InnerText)
            gradientStyle = ZalsaZo.profileHelper.getGradientStyle(SymbolFillGradient.InnerText)
            transparency = CInt(SymbolFillTransparency.InnerText)

            Dim sSymbolFill As ZalsaZo.Fill
            sSymbolFill = New ZalsaZo.Fill(fillBack)
            sSymbolFill.pColor2 = fillBack2
            sSymbolFill.pType = fillStyle
            sSymbolFill.pHatch = fillHatch
            sSymbolFill.pGradientMode = gradientStyle
            sSymbolFill.pTransparency = transparency

            'Size (Symbol)
            Dim pSymbolSize As XmlNode
            Dim sSymbolSize As Single

            pSymbolSize = pSymbol.SelectSingleNode(cSymbolSize)
            ' Marker size goes through ETS_ReadDecimal because it was written in invariant form.
            sSymbolSize = CSng(ETS_ReadDecimal(pSymbolSize.InnerText))

            'symbol 
            Dim sSymbolType As ZalsaZo.symbolType
            Dim pSymbolType As XmlNode

            pSymbolType = pSymbol.SelectSingleNode(cSymbolType)
            sSymbolType = ZalsaZo.profileHelper.getSymbolType(pSymbolType.InnerText)

            'pointVisible
            Dim pSymbolPointVisible As XmlNode
            Dim sSymbolPointVisible As Integer

            pSymbolPointVisible = pSymbol.SelectSingleNode(cSymbolPointVisible)
            ' pointVisible is parsed with CInt, matching the integer written on save.
            sSymbolPointVisible = CInt(pSymbolPointVisible.InnerText)

            'symbolFont
            Dim pSymbolLabelFont, pSymbolFontFamily, pSymbolFontSize, pSymbolFontStyle, pSymbolFontUnit As XmlNode
            Dim symbolLabelFont As Font

            pSymbolLabelFont = pSymbol.SelectSingleNode(cSymbolFont)

            pSymbolFontFamily = pSymbolLabelFont.SelectSingleNode(cSymbolFontFamily)
            pSymbolFontSize = pSymbolLabelFont.SelectSingleNode(cSymbolFontSize)
            pSymbolFontStyle = pSymbolLabelFont.SelectSingleNode(cSymbolFontStyle)
            pSymbolFontUnit = pSymbolLabelFont.SelectSingleNode(cSymbolFontUnit)

            Dim fName As String
            Dim fSize As Single
            Dim fStyle As FontStyle
            Dim fUnit As GraphicsUnit

            fName = pSymbolFontFamily.InnerText
            fSize = CSng(ETS_ReadDecimal(pSymbolFontSize.InnerText))
            fStyle = ZalsaZo.profileHelper.getFontStyle(pSymbolFontStyle.InnerText)
            fUnit = ZalsaZo.profileHelper.getGraphicsUnit(pSymbolFontUnit.InnerText)

            ' A new Font is built from the four stored parts, with the size read through
            ' ETS_ReadDecimal and the style and unit through profileHelper.
            symbolLabelFont = New Font(fName, fSize, fStyle, fUnit)

            'cSymbolLabelColor 
            Dim symbolLabelColor As Color
            Dim pSymbolLabelColor As XmlNode

            pSymbolLabelColor = pSymbol.SelectSingleNode(cSymbolLabelColor)
            symbolLabelColor = Color.FromArgb(CInt(pSymbolLabelColor.InnerText))

            'cSymbolLabelBackground
            Dim symbolLabelBackground As Color
            Dim pSymbolLabelBackground As XmlNode

            pSymbolLabelBackground = pSymbol.SelectSingleNode(cSymbolLabelBackground)
            symbolLabelBackground = Color.FromArgb(CInt(pSymbolLabelBackground.InnerText))

            'cSymbolLabelBorder
            Dim symbolLabelBorder As Color
            Dim pSymbolLabelBorder As XmlNode

            pSymbolLabelBorder = pSymbol.SelectSingleNode(cSymbolLabelBorder)
            symbolLabelBorder = Color.FromArgb(CInt(pSymbolLabelBorder.InnerText))

            'cSymbolPrecision 
            Dim symbolPrecision As Integer
            Dim pSymbolPrecision As XmlNode

            pSymbolPrecision = pSymbol.SelectSingleNode(cSymbolPrecision)
            symbolPrecision = CInt(pSymbolPrecision.InnerText)

            'cSymbolBackDisplay
            Dim symbolBackDisplay As Boolean
            Dim pSymbolBackDisplay As XmlNode

            pSymbolBackDisplay = pSymbol.SelectSingleNode(cSymbolBackDisplay)
            symbolBackDisplay = CBool(pSymbolBackDisplay.InnerText)

            'cSymbolLabelVisible 
            Dim symbolLabelVisible As Integer
            Dim pSymbolLabelVisible As XmlNode

            pSymbolLabelVisible = pSymbol.SelectSingleNode(cSymbolLabelVisible)
            symbolLabelVisible = CInt(pSymbolLabelVisible.InnerText)

            'cSymbolLabelFromName 
            Dim symbolLabelFromName As Boolean
            Dim pSymbolLabelFromName As XmlNode
            pSymbolLabelFromName = pSymbol.SelectSingleNode(cSymbolLabelFromName)
            symbolLabelFromName = CBool(pSymbolLabelFromName.InnerText)

            'cSymbolLabelPosition 
            Dim symbolLabelPosition As Integer
            Dim pSymbolLabelPosition As XmlNode

            pSymbolLabelPosition = pSymbol.SelectSingleNode(cSymbolLabelPosition)
            symbolLabelPosition = CInt(pSymbolLabelPosition.InnerText)

            'vertical line (symbol) 
            Dim pSymbolVertical, pVerticalWidth, pVerticalColor, pVerticalStyle, pVerticalVisible As XmlNode
            Dim sVerticalLine As ZalsaZo.BaseLine

            pSymbolVertical = pSymbol.SelectSingleNode(cSymbolVertical)
            pVerticalWidth = pSymbolVertical.SelectSingleNode(cVerticalWidth)
            pVerticalColor = pSymbolVertical.SelectSingleNode(cVerticalColor)
            pVerticalStyle = pSymbolVertical.SelectSingleNode(cVerticalStyle)
            pVerticalVisible = pSymbolVertical.SelectSingleNode(cVerticalVisible)

            lineWidth = CSng(pVerticalWidth.InnerText)
            lineBack = Color.FromArgb(CInt(pVerticalColor.InnerText))
            lineStyle = ZalsaZo.profileHelper.getDashStyle(pVerticalStyle.InnerText)
            lineVisible = CBool(pVerticalVisible.InnerText)

            ' The vertical line reuses the line locals once more, after sSimbolLine has already
            ' captured the border values.
            sVerticalLine = New ZalsaZo.BaseLine(lineBack, lineWidth, lineVisible)
            sVerticalLine.style = lineStyle

            'cSymbolVerticalVisible 
            Dim symbolVerticalVisible As Integer
            Dim pSymbolVerticalVisible As XmlNode

            pSymbolVerticalVisible = pSymbol.SelectSingleNode(cSymbolVerticalVisible)
            symbolVerticalVisible = CInt(pSymbolVerticalVisible.InnerText)

            'cSymbolVisible 
            Dim symbolVisible As Boolean
            Dim pSymbolVisible As XmlNode

            pSymbolVisible = pSymbol.SelectSingleNode(cSymbolVisible)
            symbolVisible = CBool(pSymbolVisible.InnerText)

            'Create **Symbol** Object
            Dim sSymbol As ZalsaZo.Symbol
            ' The Symbol object is filled property by property from the values read above; its
            ' Border, Fill and Vertical are the three objects built from the subgroups.
            sSymbol = New ZalsaZo.Symbol()
            sSymbol.Border = sSimbolLine
            sSymbol.Fill = sSymbolFill
            sSymbol.Size = sSymbolSize
            sSymbol.Type = sSymbolType


            sSymbol.pointVisible = sSymbolPointVisible

            sSymbol.labelFont = symbolLabelFont
            sSymbol.labelColor = symbolLabelColor
            sSymbol.labelBackground = symbolLabelBackground
            sSymbol.labelBorder = symbolLabelBorder
            sSymbol.labelPrecision = symbolPrecision
            sSymbol.labelBackDisplay = symbolBackDisplay
            sSymbol.labelVisible = symbolLabelVisible
            sSymbol.labelFromName = symbolLabelFromName
            sSymbol.labelPosition = symbolLabelPosition

            sSymbol.Vertical = sVerticalLine
            sSymbol.verticalVisible = symbolVerticalVisible
            sSymbol.visible = symbolVisible


            'Read remaining Symbology attributes (visible, labelPoints, layerSymbol)
            Dim pVisible, pLabelPoints, pLayerSymbol As Boolean
            Dim pProfileVisible, pLabelPointsNode, pLayerSymbolNode As XmlNode

            ' The three trailing flags are direct children of Symbology, not of Symbol.
            pProfileVisible = symbologyNode.SelectSingleNode(cProfileVisible)
            pVisible = CBool(pProfileVisible.InnerText)

            pLabelPointsNode = symbologyNode.SelectSingleNode(cLabelPoints)
            pLabelPoints = CBool(pLabelPointsNode.InnerText)

            pLayerSymbolNode = symbologyNode.SelectSingleNode(cLayerSymbol)
            pLayerSymbol = CBool(pLayerSymbolNode.InnerText)

            'Create **Profile Symbology** object
            Dim pSym As ZalsaZo.profileSymbology
            ' symName, the layer name supplied by the caller, becomes the Name under which the
            ' caller keys this object in symbolCollection.
            pSym = New ZalsaZo.profileSymbology(symName, sBaseLine, sFill)
            pSym.Type = symbologyType
            pSym.symbol = sSymbol
            pSym.visible = pVisible
            pSym.labelPoints = pLabelPoints
            pSym.layerSymbol = pLayerSymbol

            Return pSym
        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_GetSymbology", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads each GraphDefinition under defListNode into a graphDefinition, in document order. A
    ''' node without GraphDefinition children gives an empty list. A Nothing node or a bad value
    ''' shows a message box, is logged, and returns Nothing.
    ''' </summary>
    Private Function ETS_GetGraphDefinitions(ByVal defListNode As XmlNode) As List(Of ZalsaZo.graphDefinition)

        Try
            Dim definitionList As List(Of ZalsaZo.graphDefinition)
            Dim listNode As XmlNodeList
            definitionList = New List(Of ZalsaZo.graphDefinition)
            ' SelectNodes returns only direct GraphDefinition children, in the order the save
            ' appended them.
            listNode = defListNode.SelectNodes(cGraphDefinition)

            Dim defFieldNode As XmlNode
            Dim defField As String

            Dim defTypeNode As XmlNode
            Dim defType As String

            Dim defLabelNode As XmlNode
            Dim defLabel As String

            Dim defSymbolNode As XmlNode
            Dim defSymbol As String

            Dim defLineTypeNode As XmlNode
            Dim defLineType As String

            Dim defFillColorNode As XmlNode
            Dim defFillColor As Integer

            Dim defLineColorNode As XmlNode
            Dim defLineColor As Integer

            Dim defSizeNode As XmlNode
            Dim defSize As Integer

            For Each defNode As XmlNode In listNode

                defFieldNode = defNode.SelectSingleNode(cDefField)
                defField = defFieldNode.InnerText

                defTypeNode = defNode.SelectSingleNode(cDefType)
                defType = defTypeNode.InnerText

                defLabelNode = defNode.SelectSingleNode(cDefLabel)
                defLabel = defLabelNode.InnerText

                defSymbolNode = defNode.SelectSingleNode("Symbol")
                defSymbol = defSymbolNode.InnerText

                defLineTypeNode = defNode.SelectSingleNode(cDefLineType)
                defLineType = defLineTypeNode.InnerText

                defFillColorNode = defNode.SelectSingleNode("FillColor")
                ' Colors come back as ARGB integers and are passed on as integers; the constructor
                ' receives them in this form.
                defFillColor = CInt(defFillColorNode.InnerText)

                defLineColorNode = defNode.SelectSingleNode("LineColor")
                defLineColor = CInt(defLineColorNode.InnerText)

                defSizeNode = defNode.SelectSingleNode(cDefSize)
                defSize = CInt(defSizeNode.InnerText)

                Dim graphDef As ZalsaZo.graphDefinition
                ' The constructor gets the values in the order they are written on save: field,
                ' type, label, symbol, line type, fill color, line color, size.
                graphDef = New ZalsaZo.graphDefinition(defField, defType, defLabel, defSymbol, defLineType, defFillColor, defLineColor, defSize)

                definitionList.Add(graphDef)

            Next

            Return definitionList

        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_GetGraphDefinitions", False)
            Return Nothing
        End Try
    End Function

    'Functions to update properties from input xmlnode
    Private Sub ETS_UpdateControl(ByVal controlNode As XmlNode)

        ' Copies the Control element back into the Control* entries of My.Settings. A missing
        ' child only throws when its value is used, so settings assigned before that point keep
        ' their new values. The error is shown and logged without being passed to the caller.
        Try
            'read settings from "control" node
            Dim fFillType, fFillColor, fFillColor2, fGradientStyle, fHatchStyle, fTransparency As XmlNode
            Dim fBorderColor, fBorderWidth, fBorderStyle As XmlNode

            fFillType = controlNode.SelectSingleNode(cControlFillType)
            fFillColor = controlNode.SelectSingleNode(cControlFillColor)
            fFillColor2 = controlNode.SelectSingleNode(cControlFillColor2)
            fGradientStyle = controlNode.SelectSingleNode(cControlFillGradientStyle)
            fHatchStyle = controlNode.SelectSingleNode(cControlFillHatchStyle)
            fTransparency = controlNode.SelectSingleNode(cControlFillTransparency)

            fBorderColor = controlNode.SelectSingleNode(cControlBorderColor)
            fBorderWidth = controlNode.SelectSingleNode(cControlBorderWidth)
            fBorderStyle = controlNode.SelectSingleNode(cControlBorderStyle)

            'Assign read values to current settings

            My.Settings.ControlFillType = fFillType.InnerText
            ' Colors go through CInt and Color.FromArgb; "-65536", for example, gives opaque red.
            ' Styles and the fill type are stored as the raw text.
            My.Settings.ControlFillColor = Color.FromArgb(CInt(fFillColor.InnerText))
            My.Settings.ControlFillColor2 = Color.FromArgb(CInt(fFillColor2.InnerText))
            My.Settings.ControlFillGradientStyle = fGradientStyle.InnerText
            My.Settings.ControlFillHatchStyle = fHatchStyle.InnerText
            My.Settings.ControlFillTransparency = CInt(fTransparency.InnerText)

            My.Settings.ControlBorderColor = Color.FromArgb(CInt(fBorderColor.InnerText))
            My.Settings.ControlBorderWidth = CInt(fBorderWidth.InnerText)
            My.Settings.ControlBorderStyle = fBorderStyle.InnerText

        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_UpdateControl", False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the Chart element into the Chart* settings under the same rules as ETS_UpdateControl:
    ''' raw text for styles, ARGB integers for colors, CInt for the width. On failure, the settings
    ''' changed so far stay changed.
    ''' </summary>
    Private Sub ETS_UpdateChart(ByVal chartNode As XmlNode)
        Try
            'read settings from "chartNode" node
            Dim chLineStyle, chLineColor, chLineWidth, chFillType, chFillColor, chFillColor2, chFillGradientStyle, chFillHatchStyle As XmlNode

            chLineStyle = chartNode.SelectSingleNode(cChartLineStyle)
            chLineColor = chartNode.SelectSingleNode(cChartLineColor)
            chLineWidth = chartNode.SelectSingleNode(cChartLineWidth)

            chFillType = chartNode.SelectSingleNode(cChartFillType)
            chFillColor = chartNode.SelectSingleNode(cChartFillColor)
            chFillColor2 = chartNode.SelectSingleNode(cChartFillColor2)
            chFillGradientStyle = chartNode.SelectSingleNode(cChartFillGradientStyle)
            chFillHatchStyle = chartNode.SelectSingleNode(cChartFillHatchStyle)

            'Assign read values to current settings

            My.Settings.ChartLineStyle = chLineStyle.InnerText
            ' The line color and then the width follow the style, and a failure on either leaves
            ' ChartLineStyle already replaced.
            My.Settings.ChartLineColor = Color.FromArgb(CInt(chLineColor.InnerText))
            My.Settings.ChartLineWidth = CInt(chLineWidth.InnerText)

            My.Settings.ChartFillType = chFillType.InnerText
            My.Settings.ChartFillColor = Color.FromArgb(CInt(chFillColor.InnerText))
            My.Settings.ChartFillColor2 = Color.FromArgb(CInt(chFillColor2.InnerText))
            My.Settings.ChartFillGradientStyle = chFillGradientStyle.InnerText
            My.Settings.ChartFillHatchStyle = chFillHatchStyle.InnerText

        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_UpdateChart", False)

        End Try

    End Sub

    ''' <summary>
    ''' Copies the Title element into the Title* settings in the order text, font, colors, back fill
    ''' type, display and visibility flags, then position. A failure leaves the earlier settings
    ''' changed.
    ''' </summary>
    Private Sub ETS_UpdateTitle(ByVal titleNode As XmlNode)
        Try
            Dim titleText, titleFontNode, titleFontFamily, titleFontSize, titleFontStyle, titleFontUnit, titleColor, titleBackColor, titleBackFillType, _
                    titleBackLineColor, titleBackDisplay, titleVisible, titleLeft, titleTop As XmlNode

            'get values and assign to settings

            'titleText
            titleText = titleNode.SelectSingleNode(cTitleText)
            My.Settings.TitleText = titleText.InnerText

            'titleFont
            titleFontNode = titleNode.SelectSingleNode(cTitleFont)
            titleFontFamily = titleFontNode.SelectSingleNode(cSymbolFontFamily)
            titleFontSize = titleFontNode.SelectSingleNode(cSymbolFontSize)
            titleFontStyle = titleFontNode.SelectSingleNode(cSymbolFontStyle)
            titleFontUnit = titleFontNode.SelectSingleNode(cSymbolFontUnit)

            Dim fName As String
            Dim fSize As Single
            Dim fStyle As FontStyle
            Dim fUnit As GraphicsUnit

            fName = titleFontFamily.InnerText
            fSize = CSng(ETS_ReadDecimal(titleFontSize.InnerText))
            fStyle = ZalsaZo.profileHelper.getFontStyle(titleFontStyle.InnerText)
            fUnit = ZalsaZo.profileHelper.getGraphicsUnit(titleFontUnit.InnerText)
            ' TitleFont is replaced by a new Font built from family, size, style and unit.
            My.Settings.TitleFont = New Font(fName, fSize, fStyle, fUnit)

            'titleColor
            titleColor = titleNode.SelectSingleNode(cTitleColor)
            My.Settings.TitleColor = Color.FromArgb(CInt(titleColor.InnerText))

            'titleBackColor
            titleBackColor = titleNode.SelectSingleNode(cTitleBackColor)
            My.Settings.TitleBackColor = Color.FromArgb(CInt(titleBackColor.InnerText))

            titleBackFillType = titleNode.SelectSingleNode(cTitleBackFillType)
            My.Settings.TitleBackFillType = titleBackFillType.InnerText

            'titleBackLineColor
            titleBackLineColor = titleNode.SelectSingleNode(cTitleBackLineColor)
            My.Settings.TitleBackLineColor = Color.FromArgb(CInt(titleBackLineColor.InnerText))

            titleBackDisplay = titleNode.SelectSingleNode(cTitleBackDisplay)
            My.Settings.TitleBackDisplay = CBool(titleBackDisplay.InnerText)

            titleVisible = titleNode.SelectSingleNode(cTitleVisible)
            My.Settings.TitleVisible = CBool(titleVisible.InnerText)

            'titleLeft
            titleLeft = titleNode.SelectSingleNode(cTitleLeft)
            ' TitleLeft and TitleTop were written as integers and go back through CInt.
            My.Settings.TitleLeft = CInt(titleLeft.InnerText)

            'titleTop
            titleTop = titleNode.SelectSingleNode(cTitleTop)
            My.Settings.TitleTop = CInt(titleTop.InnerText)

        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_UpdateTitle", False)

        End Try
    End Sub

    ''' <summary>
    ''' Copies the AxisX element into the X axis settings, font first, then font color, ticks and
    ''' grid lines. Lengths and widths go through CInt, visibility through CBool, and grid styles
    ''' stay raw text.
    ''' </summary>
    Private Sub ETS_UpdateXAxis(ByVal xAxisNode As XmlNode)
        Try
            Dim xAxisFontNode, xAxisFontFamily As XmlNode
            Dim xAxisFontSize, xAxisFontStyle, xAxisFontUnit, xAxisFontColor As XmlNode

            'get values and assign to settings

            xAxisFontNode = xAxisNode.SelectSingleNode(cAxisXFont)
            xAxisFontFamily = xAxisFontNode.SelectSingleNode(cSymbolFontFamily)
            xAxisFontSize = xAxisFontNode.SelectSingleNode(cSymbolFontSize)
            xAxisFontStyle = xAxisFontNode.SelectSingleNode(cSymbolFontStyle)
            xAxisFontUnit = xAxisFontNode.SelectSingleNode(cSymbolFontUnit)

            Dim fName As String
            Dim fSize As Single
            Dim fStyle As FontStyle
            Dim fUnit As GraphicsUnit

            fName = xAxisFontFamily.InnerText
            fSize = CSng(ETS_ReadDecimal(xAxisFontSize.InnerText))
            fStyle = ZalsaZo.profileHelper.getFontStyle(xAxisFontStyle.InnerText)
            fUnit = ZalsaZo.profileHelper.getGraphicsUnit(xAxisFontUnit.InnerText)
            ' AxisXFont is replaced by a new Font built from the four stored parts.
            My.Settings.AxisXFont = New Font(fName, fSize, fStyle, fUnit)

            xAxisFontColor = xAxisNode.SelectSingleNode(cAxisXFontColor)
            My.Settings.AxisXFontColor = Color.FromArgb(CInt(xAxisFontColor.InnerText))

            Dim xmajorTickColor, xmajorTickLength, xmajorTickWidth, xmajorTickVisible As XmlNode

            xmajorTickColor = xAxisNode.SelectSingleNode(cXmajorTickColor)
            My.Settings.XmajorTickColor = Color.FromArgb(CInt(xmajorTickColor.InnerText))

            xmajorTickLength = xAxisNode.SelectSingleNode(cXmajorTickLength)
            My.Settings.XmajorTickLength = CInt(xmajorTickLength.InnerText)

            xmajorTickWidth = xAxisNode.SelectSingleNode(cXmajorTickWidth)
            My.Settings.XmajorTickWidth = CInt(xmajorTickWidth.InnerText)

            xmajorTickVisible = xAxisNode.SelectSingleNode(cXmajorTickVisible)
            My.Settings.XmajorTickVisible = CBool(xmajorTickVisible.InnerText)

            Dim xminorTickColor, xminorTickLength, xminorTickWidth, xminorTickVisible As XmlNode

            xminorTickColor = xAxisNode.SelectSingleNode(cXminorTickColor)
            My.Settings.XminorTickColor = Color.FromArgb(CInt(xminorTickColor.InnerText))

            xminorTickLength = xAxisNode.SelectSingleNode(cXminorTickLength)
            My.Settings.XminorTickLength = CInt(xminorTickLength.InnerText)

            xminorTickWidth = xAxisNode.SelectSingleNode(cXminorTickWidth)
            My.Settings.XminorTickWidth = CInt(xminorTickWidth.InnerText)

            xminorTickVisible = xAxisNode.SelectSingleNode(cXminorTickVisible)
            My.Settings.XminorTickVisible = CBool(xminorTickVisible.InnerText)

            'xmajorGridColor
            Dim xmajorGridColor, xmajorGridStyle, xmajorGridWidth, xmajorGridVisible As XmlNode

            xmajorGridColor = xAxisNode.SelectSingleNode(cXmajorGridColor)
            My.Settings.XmajorGridColor = Color.FromArgb(CInt(xmajorGridColor.InnerText))

            xmajorGridStyle = xAxisNode.SelectSingleNode(cXmajorGridStyle)
            My.Settings.XmajorGridStyle = xmajorGridStyle.InnerText

            xmajorGridWidth = xAxisNode.SelectSingleNode(cXmajorGridWidth)
            My.Settings.XmajorGridWidth = CInt(xmajorGridWidth.InnerText)

            xmajorGridVisible = xAxisNode.SelectSingleNode(cXmajorGridVisible)
            My.Settings.XmajorGridVisible = CBool(xmajorGridVisible.InnerText)

            'xminorGridColor
            Dim xminorGridColor, xminorGridStyle, xminorGridWidth, xminorGridVisible As XmlNode

            xminorGridColor = xAxisNode.SelectSingleNode(cXminorGridColor)
            My.Settings.XminorGridColor = Color.FromArgb(CInt(xminorGridColor.InnerText))

            xminorGridStyle = xAxisNode.SelectSingleNode(cXminorGridStyle)
            My.Settings.XminorGridStyle = xminorGridStyle.InnerText

            xminorGridWidth = xAxisNode.SelectSingleNode(cXminorGridWidth)
            My.Settings.XminorGridWidth = CInt(xminorGridWidth.InnerText)

            xminorGridVisible = xAxisNode.SelectSingleNode(cXminorGridVisible)
            My.Settings.XminorGridVisible = CBool(xminorGridVisible.InnerText)

        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_UpdateXAxis", False)

        End Try

    End Sub

    ''' <summary>
    ''' Mirror of ETS_UpdateXAxis that copies the AxisY element into the Y axis settings.
    ''' </summary>
    Private Sub ETS_UpdateYAxis(ByVal yAxisNode As XmlNode)
        Try
            Dim yAxisFontNode, yAxisFontFamily As XmlNode
            Dim yAxisFontSize, yAxisFontStyle, yAxisFontUnit, yAxisFontColor As XmlNode

            'get values and assign to settings

            yAxisFontNode = yAxisNode.SelectSingleNode(cAxisYFont)
            yAxisFontFamily = yAxisFontNode.SelectSingleNode(cSymbolFontFamily)
            yAxisFontSize = yAxisFontNode.SelectSingleNode(cSymbolFontSize)
            yAxisFontStyle = yAxisFontNode.SelectSingleNode(cSymbolFontStyle)
            yAxisFontUnit = yAxisFontNode.SelectSingleNode(cSymbolFontUnit)

            Dim fName As String
            Dim fSize As Single
            Dim fStyle As FontStyle
            Dim fUnit As GraphicsUnit

            fName = yAxisFontFamily.InnerText
            fSize = CSng(ETS_ReadDecimal(yAxisFontSize.InnerText))
            fStyle = ZalsaZo.profileHelper.getFontStyle(yAxisFontStyle.InnerText)
            fUnit = ZalsaZo.profileHelper.getGraphicsUnit(yAxisFontUnit.InnerText)
            My.Settings.AxisYFont = New Font(fName, fSize, fStyle, fUnit)

            yAxisFontColor = yAxisNode.SelectSingleNode(cAxisYFontColor)
            My.Settings.AxisYFontColor = Color.FromArgb(CInt(yAxisFontColor.InnerText))

            Dim ymajorTickColor, ymajorTickLength, ymajorTickWidth, ymajorTickVisible As XmlNode

            ymajorTickColor = yAxisNode.SelectSingleNode(cYmajorTickColor)
            My.Settings.YmajorTickColor = Color.FromArgb(CInt(ymajorTickColor.InnerText))

            ymajorTickLength = yAxisNode.SelectSingleNode(cYmajorTickLength)
            My.Settings.YmajorTickLength = CInt(ymajorTickLength.InnerText)

            ymajorTickWidth = yAxisNode.SelectSingleNode(cYmajorTickWidth)
            My.Settings.YmajorTickWidth = CInt(ymajorTickWidth.InnerText)

            ymajorTickVisible = yAxisNode.SelectSingleNode(cYmajorTickVisible)
            My.Settings.YmajorTickVisible = CBool(ymajorTickVisible.InnerText)

            Dim yminorTickColor, yminorTickLength, yminorTickWidth, yminorTickVisible As XmlNode

            yminorTickColor = yAxisNode.SelectSingleNode(cYminorTickColor)
            My.Settings.YminorTickColor = Color.FromArgb(CInt(yminorTickColor.InnerText))

            yminorTickLength = yAxisNode.SelectSingleNode(cYminorTickLength)
            My.Settings.YminorTickLength = CInt(yminorTickLength.InnerText)

            yminorTickWidth = yAxisNode.SelectSingleNode(cYminorTickWidth)
            My.Settings.YminorTickWidth = CInt(yminorTickWidth.InnerText)

            yminorTickVisible = yAxisNode.SelectSingleNode(cYminorTickVisible)
            My.Settings.YminorTickVisible = CBool(yminorTickVisible.InnerText)

            'ymajorGridColor
            Dim ymajorGridColor, ymajorGridStyle, ymajorGridWidth, ymajorGridVisible As XmlNode

            ymajorGridColor = yAxisNode.SelectSingleNode(cYmajorGridColor)
            My.Settings.YmajorGridColor = Color.FromArgb(CInt(ymajorGridColor.InnerText))

            ymajorGridStyle = yAxisNode.SelectSingleNode(cYmajorGridStyle)
            My.Settings.YmajorGridStyle = ymajorGridStyle.InnerText

            ymajorGridWidth = yAxisNode.SelectSingleNode(cYmajorGridWidth)
            My.Settings.YmajorGridWidth = CInt(ymajorGridWidth.InnerText)

            ymajorGridVisible = yAxisNode.SelectSingleNode(cYmajorGridVisible)
            My.Settings.YmajorGridVisible = CBool(ymajorGridVisible.InnerText)

            'yminorGridColor
            Dim yminorGridColor, yminorGridStyle, yminorGridWidth, yminorGridVisible As XmlNode

            yminorGridColor = yAxisNode.SelectSingleNode(cYminorGridColor)
            My.Settings.YminorGridColor = Color.FromArgb(CInt(yminorGridColor.InnerText))

            yminorGridStyle = yAxisNode.SelectSingleNode(cYminorGridStyle)
            My.Settings.YminorGridStyle = yminorGridStyle.InnerText

            yminorGridWidth = yAxisNode.SelectSingleNode(cYminorGridWidth)
            My.Settings.YminorGridWidth = CInt(yminorGridWidth.InnerText)

            yminorGridVisible = yAxisNode.SelectSingleNode(cYminorGridVisible)
            My.Settings.YminorGridVisible = CBool(yminorGridVisible.InnerText)

        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_UpdateYAxis", False)

        End Try

    End Sub


    ''' <summary>
    ''' Applies the LineOfSight node to My.Settings. It is called only for Visibility projects. A
    ''' file without this node fails on the first lookup and is reported through the message box and
    ''' the log.
    ''' </summary>
    ''' <summary>
    ''' Reads a number of the project file with a point as the decimal sign, as it is saved. A
    ''' comma, as in "2,5" from a file saved on a comma-decimal system, is taken as that sign too.
    ''' Text that is no number throws, as CSng and CDbl did.
    ''' </summary>
    Private Function ETS_ReadDecimal(ByVal sText As String) As Double
        ' Worked case: "12,5" becomes "12.5" and parses to 12.5. Text with a grouping comma such
        ' as "1,234.5" turns into "1.234.5", which has two decimal points and throws.
        Return Double.Parse(sText.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' losNode is Nothing when the file has no LineOfSight element; the first SelectSingleNode call
    ''' below then throws into the Catch.
    ''' </summary>
    Private Sub ETS_UpdateLos(ByVal losNode As XmlNode)

        Try
            Dim observerOffset, targetOffset As XmlNode
            Dim Colvisible, ColInvisible, LineWidth, LineStyle As XmlNode
            Dim EarthCurv, Refraction, Radio, RefractionValue, RadioValue As XmlNode
            Dim draw3D, RotationAngle, DeletePrev As XmlNode

            observerOffset = losNode.SelectSingleNode(cVisObserverOffset)
            ' Settings are assigned in file order, so a failure part way leaves the earlier ones
            ' already changed.
            My.Settings.VisObserverOffset = ETS_ReadDecimal(observerOffset.InnerText)

            targetOffset = losNode.SelectSingleNode(cVisTargetOffset)
            My.Settings.VisTargetOffset = ETS_ReadDecimal(targetOffset.InnerText)

            Colvisible = losNode.SelectSingleNode(cVisColorVisible)
            My.Settings.VisColorVisible = Color.FromArgb(CInt(Colvisible.InnerText))

            ColInvisible = losNode.SelectSingleNode(cVisColorInvisible)
            My.Settings.VisColorInvisible = Color.FromArgb(CInt(ColInvisible.InnerText))

            LineWidth = losNode.SelectSingleNode(cVisLineWidth)
            ' Line width is parsed with CInt, and the line style is kept as raw text, as in the
            ' other sections.
            My.Settings.VisLineWidth = CInt(LineWidth.InnerText)

            LineStyle = losNode.SelectSingleNode(cVisLineStyle)
            My.Settings.VisLineStyle = LineStyle.InnerText

            EarthCurv = losNode.SelectSingleNode(cVisEarthCurv)
            ' The Boolean flags accept the texts CBool understands, such as the "True" and "False"
            ' written by the save.
            My.Settings.VisEarthCurv = CBool(EarthCurv.InnerText)

            Refraction = losNode.SelectSingleNode(cVisRefraction)
            My.Settings.VisRefraction = CBool(Refraction.InnerText)

            Radio = losNode.SelectSingleNode(cVisRadio)
            My.Settings.VisRadio = CBool(Radio.InnerText)

            RefractionValue = losNode.SelectSingleNode(cVisRefractionValue)
            My.Settings.VisRefractionValue = ETS_ReadDecimal(RefractionValue.InnerText)

            RadioValue = losNode.SelectSingleNode(cVisRadioValue)
            My.Settings.VisRadioValue = ETS_ReadDecimal(RadioValue.InnerText)

            draw3D = losNode.SelectSingleNode(cVisDrawBreaklines)
            ' draw3D carries the VisDrawBreaklines element, so the variable name differs from the
            ' setting it fills.
            My.Settings.VisDrawBreaklines = CBool(draw3D.InnerText)

            RotationAngle = losNode.SelectSingleNode(cVisRotationAngle)
            ' The rotation angle is a decimal number like the offsets, not an integer, and is read
            ' through ETS_ReadDecimal.
            My.Settings.VisRotationAngle = ETS_ReadDecimal(RotationAngle.InnerText)

            DeletePrev = losNode.SelectSingleNode(cVisDeletePrev)
            My.Settings.VisDeletePrev = CBool(DeletePrev.InnerText)
        Catch ex As Exception
            MsgBox("Error ocurred while loading the project.  See Log file for details.")
            Dim msg As String
            msg = ex.Message & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(msg, "ETS_UpdateLos", False)

        End Try
    End Sub
End Module
