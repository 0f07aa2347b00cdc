' Helpers for moving feature data between formats: they copy a field collection with names fitted
' to dBASE (10 characters) or personal geodatabase rules, classify a datasource by workspace type
' or by path suffix, convert metric areas and lengths to named units, add a field, find a
' geographic coordinate system, and format latitude/longitude text. ET_PGDBDeleteAllTempFC clears
' a temporary Access geodatabase by calling ET_DeleteTempDataset for each feature class it finds.
' Most functions catch every error and return a fallback (Nothing, "Unknown", False or 1) rather
' than raising, so callers must test the result.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem

Module ETS_Utils

    ''' <summary>
    ''' Builds a new Fields collection with one clone per input field, in the same order, renamed
    ''' for a dBASE table: names are cut to 10 characters, dots become underscores, and a clash gets
    ''' a numbered 8-character name. The input collection is not modified. Any error returns
    ''' Nothing.
    ''' </summary>
    Friend Function ET_ConvertToDbfFields2(ByRef pFields As IFields) As IFields
        Dim lIdx As Integer
        Dim sInFieldName As String
        Dim sOutFieldName As String
        Dim dicoFields As New Dictionary(Of String, String)
        Dim lLen As Integer ' Length of input field
        Dim lNewLen As Integer
        Dim lCounter As Integer

        Try
            Dim pClone As IClone
            Dim pInField As IField
            Dim pOutField As IField
            Dim pFieldEdit2 As IFieldEdit

            Dim pDbfFields As IFields
            Dim pFldsEdit As IFieldsEdit

            pDbfFields = New Fields
            pFldsEdit = pDbfFields
            ' Sizing the collection first is what lets each clone be placed by index through
            ' Field(lIdx) below.
            pFldsEdit.FieldCount = pFields.FieldCount

            For lIdx = 0 To pFields.FieldCount - 1
                pInField = pFields.Field(lIdx)
                sInFieldName = pInField.Name
                ' Get a valid field name
                If Len(sInFieldName) > 10 Then
                    ' A qualified name such as OWNER.PARCELS_AREA becomes OWNER.PARC and then
                    ' OWNER_PARC, because a dot is not kept in the output name.
                    sOutFieldName = Left(sInFieldName, 10)
                    If InStr(sOutFieldName, ".") Then
                        sOutFieldName = Replace(sOutFieldName, ".", "_")
                    End If
                Else
                    sOutFieldName = sInFieldName
                    If InStr(sOutFieldName, ".") Then
                        sOutFieldName = Replace(sOutFieldName, ".", "_")
                    End If
                End If
                ' A clash, after truncation or not, falls back to the first 8 characters plus a
                ' counter. For example, ELEVATION_MAX becomes ELEVATION_, and ELEVATION_MIN
                ' then becomes ELEVATIO1.
                If dicoFields.ContainsKey(sOutFieldName) Then
                    lCounter = 1
                    While dicoFields.ContainsKey(sOutFieldName)
                        sOutFieldName = Left(sInFieldName, 8) & lCounter
                        If InStr(sOutFieldName, ".") Then
                            sOutFieldName = Replace(sOutFieldName, ".", "_")
                        End If
                        ' The counter runs from 1 to 98; once it passes 98 the loop stops and the
                        ' last candidate name is used as it is.
                        lCounter += 1
                        If lCounter > 98 Then
                            Exit While
                        End If
                    End While
                End If
                ' The guard keeps Add from raising on a key that is already present, which would
                ' otherwise send the whole conversion to the Catch and return Nothing.
                If (Not dicoFields.ContainsKey(sOutFieldName)) Then dicoFields.Add(sOutFieldName, "1")

                pClone = pInField
                ' The rename is applied to a clone, so the caller's field keeps its name, type and
                ' other properties.
                pOutField = pClone.Clone
                pFieldEdit2 = pOutField
                pFieldEdit2.Name = sOutFieldName
                pFldsEdit.Field(lIdx) = pOutField
            Next lIdx

            Dim pUID As New UID
            pUID.Generate()

            ET_ConvertToDbfFields2 = pDbfFields
        Catch
            ET_ConvertToDbfFields2 = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps the workspace type to a label: a file system workspace gives "Shapefile", any local
    ''' database workspace gives "FileGDB", and a remote database gives "SDE". Other types give
    ''' "Undefined"; an object that cannot be read as a dataset, or a failed Workspace call, gives
    ''' Nothing.
    ''' </summary>
    Friend Function ET_GetFCDatasourceType(ByRef pFeatureClass As IFeatureClass) As String
        Try
            Dim pDS As IDataset

            Dim sShapefile As String
            sShapefile = "Shapefile"
            Dim sFileGDB As String
            sFileGDB = "FileGDB"
            Dim sSDE As String
            sSDE = "SDE"
            Dim sUndefined As String
            sUndefined = "Undefined"

            pDS = pFeatureClass
            If pDS.Workspace.Type = esriWorkspaceType.esriFileSystemWorkspace Then
                ET_GetFCDatasourceType = sShapefile
            ElseIf pDS.Workspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                ET_GetFCDatasourceType = sFileGDB
            ElseIf pDS.Workspace.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                ET_GetFCDatasourceType = sSDE
            Else
                ET_GetFCDatasourceType = sUndefined
            End If
        Catch
            ET_GetFCDatasourceType = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the metres in one linear unit of a projected coordinate system, for example about
    ''' 0.3048 for a foot-based projection. Any other reference, including a geographic one, and any
    ''' error give 1, so a length multiplied by the result is left unchanged.
    ''' </summary>
    Friend Function ET_GetMetersPerUnit(ByRef pSref As ESRI.ArcGIS.Geometry.ISpatialReference) As Double
        Try
            If TypeOf pSref Is IProjectedCoordinateSystem Then
                Dim pPCS As IProjectedCoordinateSystem
                pPCS = pSref
                ET_GetMetersPerUnit = pPCS.CoordinateUnit.MetersPerUnit
            Else
                ' Geographic coordinate system -> use default entries
                ET_GetMetersPerUnit = 1.0#
            End If
        Catch
            ET_GetMetersPerUnit = 1.0#
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Multiplies square metres by the factor for the named unit; for example 10000 square metres
    ''' gives 1 with "Hectares" and about 2.471 with "Acres". A unit name not in the list gives
    ''' factor 1, so the metre value comes back unchanged.
    ''' </summary>
    Friend Function ET_ConvertArea(ByRef dAreaMeters As Double, ByRef sOutUnits As String) As Double
        Dim factor As Double

        Select Case sOutUnits
            Case "Acres" : factor = 0.00024710538
            Case "Square Kilometers" : factor = 0.000001
            Case "Square Meters" : factor = 1.0
            Case "Square Miles" : factor = 0.0000003861022
            Case "Square Yards" : factor = 1.19599
            Case "Square Feet" : factor = 10.76391
            Case "Hectares" : factor = 0.0001
            Case Else : factor = 1.0
        End Select

        ET_ConvertArea = dAreaMeters * factor
    End Function

    ''' <summary>
    ''' Same scheme for lengths: 1609.344 metres with "Miles" gives about 1.0, and "Meters" or any
    ''' unlisted name returns the input unchanged.
    ''' </summary>
    Friend Function ET_ConvertLength(ByRef dLengthMeters As Double, ByRef sOutUnits As String) As Double
        Dim factor As Double
        Select Case sOutUnits
            Case "Kilometers" : factor = 0.001
            Case "Centimeters" : factor = 100
            Case "Millimeters" : factor = 1000
            Case "Miles" : factor = 0.00062137119
            Case "Yards" : factor = 1.0936133
            Case "Feet" : factor = 3.2808399
            Case "Inches" : factor = 39.370079
            Case Else : factor = 1.0
        End Select

        ET_ConvertLength = dLengthMeters * factor
    End Function

    ''' <summary>
    ''' Adds one field built from short type codes: "str" becomes a string field with default dstr;
    ''' "dbl", "lng" and "small" become double, integer and small integer fields with default dnum.
    ''' fWidth is written to Precision for every type, and fDec is used as Scale only for doubles.
    ''' Errors are swallowed, so the caller cannot tell whether the field was added.
    ''' </summary>
    Friend Sub ET_AddField(ByRef pFeatureClass As IFeatureClass, ByRef fName As String, ByRef fType As String, ByRef fWidth As Integer, ByRef fDec As Integer, ByRef dstr As String, ByRef dnum As Integer)
        Try
            Dim pFieldSh As IField
            Dim pFieldSh_Edit As IFieldEdit

            pFieldSh = New Field
            pFieldSh_Edit = pFieldSh

            ' When a field of that name already exists, the sub returns without touching it, so
            ' the existing definition wins over the requested one.
            If pFeatureClass.FindField(fName) <> -1 Then
                Exit Sub
            End If

            With pFieldSh_Edit
                .Editable = True
                .Precision = fWidth
                .Name = fName
                If fType = "str" Then
                    .Type = esriFieldType.esriFieldTypeString
                    .DefaultValue = dstr
                ElseIf fType = "dbl" Then
                    .Type = esriFieldType.esriFieldTypeDouble
                    .Scale = fDec
                    .DefaultValue = dnum
                ElseIf fType = "lng" Then
                    .Type = esriFieldType.esriFieldTypeInteger
                    .DefaultValue = dnum
                ElseIf fType = "small" Then
                    .Type = esriFieldType.esriFieldTypeSmallInteger
                    .DefaultValue = dnum
                End If
            End With

            pFeatureClass.AddField(pFieldSh)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Works like ET_ConvertToDbfFields2 but also fills the caller's fieldDic with output name to
    ''' original name, so values can later be matched back. Here only names over 10 characters are
    ''' checked for clashes, and dots are kept.
    ''' </summary>
    Friend Function ET_ConvertToDbfFields3(ByRef pFields As IFields, ByRef fieldDic As Dictionary(Of String, String)) As IFields
        Dim lIdx As Integer
        Dim sInFieldName As String
        Dim sOutFieldName As String
        Dim dicoFields As New Dictionary(Of String, String)
        Dim lLen As Integer ' Length of input field
        Dim lNewLen As Integer
        Dim lCounter As Integer

        Try
            Dim pClone As IClone
            Dim pInField As IField
            Dim pOutField As IField
            Dim pFieldEdit2 As IFieldEdit
            Dim pDbfFields As IFields
            Dim pFldsEdit As IFieldsEdit

            pDbfFields = New Fields
            pFldsEdit = pDbfFields
            pFldsEdit.FieldCount = pFields.FieldCount

            For lIdx = 0 To pFields.FieldCount - 1
                pInField = pFields.Field(lIdx)
                sInFieldName = pInField.Name
                ' Get a valid field name
                If Len(sInFieldName) > 10 Then
                    sOutFieldName = Left(sInFieldName, 10)
                    If dicoFields.ContainsKey(sOutFieldName) Then
                        lCounter = 1
                        While dicoFields.ContainsKey(sOutFieldName)
                            ' Example: after ELEVATION_MAX becomes ELEVATION_ and ELEVATION_MIN
                            ' becomes ELEVATIO1, a third field ELEVATION_AVG tries ELEVATIO1,
                            ' finds it taken, and ends as ELEVATIO2.
                            sOutFieldName = Left(sInFieldName, 8) & lCounter
                            lCounter += 1
                            If lCounter > 98 Then
                                Exit While
                            End If
                        End While
                    End If
                Else
                    sOutFieldName = sInFieldName
                End If
                ' Unguarded, so a short name equal to an earlier output name raises here and the
                ' function returns Nothing.
                dicoFields.Add(sOutFieldName, "1")
                pClone = pInField
                pOutField = pClone.Clone
                pFieldEdit2 = pOutField
                pFieldEdit2.Name = sOutFieldName
                ' fieldDic belongs to the caller; an output name already in it raises, and entries
                ' added before a failure stay in the dictionary.
                fieldDic.Add(sOutFieldName, sInFieldName)
                pFldsEdit.Field(lIdx) = pOutField
            Next lIdx

            Dim pUID As New UID
            pUID.Generate()

            ET_ConvertToDbfFields3 = pDbfFields
        Catch
            ET_ConvertToDbfFields3 = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the geographic coordinate system behind the input: the underlying one for a
    ''' projected system with bSame False, the input itself for a geographic system with bSame True,
    ''' and Nothing with bSame True for Nothing or any other kind of reference.
    ''' </summary>
    Friend Function ET_GetGCS(ByRef pInSRef As ISpatialReference, ByRef bSame As Boolean) As ISpatialReference
        Try
            If pInSRef Is Nothing Then
                bSame = True
                ET_GetGCS = Nothing
                Exit Function
            End If

            If TypeOf pInSRef Is IProjectedCoordinateSystem Then
                Dim pPCoordSys As IProjectedCoordinateSystem
                Dim pGCoordSys As IGeographicCoordinateSystem

                pPCoordSys = pInSRef
                pGCoordSys = pPCoordSys.GeographicCoordinateSystem

                bSame = False
                ET_GetGCS = pGCoordSys
                Exit Function
            ElseIf TypeOf pInSRef Is IGeographicCoordinateSystem Then
                ' same as input
                bSame = True
                ET_GetGCS = pInSRef
                Exit Function
            Else
                bSame = True
                ET_GetGCS = Nothing
                Exit Function
            End If
        Catch
            ' On an error bSame is not set here, so the caller's variable keeps whatever value it
            ' held before the call.
            ET_GetGCS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the label point through the polygon's IArea view; a Nothing polygon or one that does
    ''' not expose IArea gives Nothing instead of an error.
    ''' </summary>
    Friend Function ET_GetStandardLabel(ByRef pPolygon As IPolygon) As IPoint
        Try
            Dim pArea As IArea

            pArea = pPolygon

            ET_GetStandardLabel = pArea.LabelPoint
        Catch
            ET_GetStandardLabel = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Formats a degree value as degree, minute and second text, with lPrec as the number of
    ''' decimals kept. There is no Try block, so formatting errors reach the caller.
    ''' </summary>
    Friend Function ET_GetLatLon(ByRef dNumber As Double, ByRef bLat As Boolean, ByRef bShowDirection As Boolean, ByRef lPrec As Integer) As String
        ' Export DegMinSecFormat in N/S W/E Format
        Dim pNF As INumberFormat
        Dim sText As String
        Dim pLLF As ILatLonFormat
        Dim pNumF As INumericFormat

        pLLF = New LatLonFormat
        With pLLF
            .IsLatitude = bLat          ' Lat or Long axis
            .ShowDirections = bShowDirection    ' Show N S E W
            .ShowZeroMinutes = True
            .ShowZeroSeconds = True
        End With

        pNumF = pLLF
        With pNumF
            .AlignmentOption = esriNumericAlignmentEnum.esriAlignRight
            .RoundingOption = esriRoundingOptionEnum.esriRoundNumberOfDecimals
            ' Right alignment with a width of 16 and zero padding give the strings a fixed width.
            .AlignmentWidth = 16
            .RoundingValue = lPrec
            .ShowPlusSign = False
            .UseSeparator = False
            .ZeroPad = True                         ' Pads zeros
        End With


        ' The LatLonFormat object is reached through three of its interfaces, so the options set
        ' through ILatLonFormat and INumericFormat above all apply to ValueToString.
        pNF = pLLF

        sText = pNF.ValueToString(dNumber)
        ET_GetLatLon = sText
    End Function

    ''' <summary>
    ''' Copies the fields for a personal geodatabase: full names are kept and only dots become
    ''' underscores. Two inputs that end up with the same name, such as A.B and A_B, make Add raise
    ''' and the function return Nothing.
    ''' </summary>
    Friend Function ET_ConvertToPGDBFields2(ByRef pFields As IFields) As IFields
        Dim lIdx As Integer
        Dim sInFieldName As String
        Dim sOutFieldName As String
        Dim dicoFields As New Dictionary(Of String, String)
        Dim pClone As IClone
        Dim pInField As IField
        Dim pOutField As IField
        Dim pFieldEdit2 As IFieldEdit
        Dim pDbfFields As IFields
        Dim pFldsEdit As IFieldsEdit

        Try
            pDbfFields = New Fields
            pFldsEdit = pDbfFields
            pFldsEdit.FieldCount = pFields.FieldCount

            For lIdx = 0 To pFields.FieldCount - 1
                pInField = pFields.Field(lIdx)
                sInFieldName = pInField.Name

                sOutFieldName = sInFieldName
                ' Replace "." by "_" for ShapeFile Wizard
                If InStr(sOutFieldName, ".") Then
                    sOutFieldName = Replace(sOutFieldName, ".", "_")
                End If
                dicoFields.Add(sOutFieldName, "1")

                pClone = pInField
                pOutField = pClone.Clone
                pFieldEdit2 = pOutField
                pFieldEdit2.Name = sOutFieldName
                pFldsEdit.Field(lIdx) = pOutField
            Next lIdx

            Dim pUID As New UID
            pUID.Generate()

            ET_ConvertToPGDBFields2 = pDbfFields
        Catch
            ET_ConvertToPGDBFields2 = Nothing
            ' The Finally block still runs after this Exit Function and releases the local
            ' references; the returned collection is unaffected because the return value was
            ' already assigned.
            Exit Function
        Finally
            pDbfFields = Nothing
            pOutField = Nothing
            pInField = Nothing
            pFieldEdit2 = Nothing
            pFldsEdit = Nothing
            pClone = Nothing
            dicoFields = Nothing
        End Try
    End Function

    Friend Function ET_PGDBDeleteAllTempFC() As Boolean
        ' --------------------------------------------------------------------------------
        ' Procedure:    The aim of this procedure is to remove all classes
        '               in the geodatabase before creating it with the Geodatabase
        '               Wizard
        '
        ' --------------------------------------------------------------------------------
        Dim pFWksFact As IWorkspaceFactory
        Dim pFWks As IWorkspace
        Dim pEnumDT As IEnumDataset
        Dim pDS As IDataset
        Dim pFC As IFeatureClass

        Try
            Dim sFGDBPath As String
            Dim sFGDBName As String

            sFGDBPath = ET_GetTempPath()
            sFGDBName = "et_tempGDB"

            ' Add the geodatabase
            sFGDBPath = sFGDBPath & "\" & sFGDBName & ".mdb"
            ' The Access workspace factory is created late-bound from its ProgID and then used
            ' through IWorkspaceFactory. The file et_tempGDB.mdb in the folder from ET_GetTempPath
            ' must already exist, or OpenFromFile raises and the result is False.
            Dim pFactoryObj As Object = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
            pFWksFact = pFactoryObj

            pFWks = pFWksFact.OpenFromFile(sFGDBPath, 0)
            pEnumDT = pFWks.Datasets(esriDatasetType.esriDTFeatureClass)

            pDS = pEnumDT.Next
            While Not pDS Is Nothing
                pFC = pDS
                ET_DeleteTempDataset(pFC)
                pDS = pEnumDT.Next
            End While

            ' True only means the enumeration finished; a feature class that could not be deleted
            ' is ignored inside ET_DeleteTempDataset and does not change this result.
            ET_PGDBDeleteAllTempFC = True
        Catch
            ET_PGDBDeleteAllTempFC = False
            Exit Function
        Finally
            pFWksFact = Nothing
            pFWks = Nothing
            pEnumDT = Nothing
            pDS = Nothing
            pFC = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Does nothing for Nothing, deletes only when the dataset reports CanDelete, and swallows any
    ''' error raised by the deletion.
    ''' </summary>
    Friend Sub ET_DeleteTempDataset(ByRef pDelFeatureClass As IFeatureClass)
        Dim pDS As IDataset
        Try
            If pDelFeatureClass Is Nothing Then Exit Sub
            ' Delete dataset
            pDS = pDelFeatureClass
            If pDS.CanDelete Then
                pDS.Delete()
            End If
        Catch
        Finally
            pDS = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Splits the path at its last backslash into parent path and name: a name ending in .shp gives
    ''' "Shapefile", and a parent ending in .mdb or .gdb gives "PGDB". For example
    ''' C:\data\city.gdb\roads gives "PGDB". A path with no backslash, or an empty one, reaches
    ''' index 0, where Mid raises, so the result is "Unknown".
    ''' </summary>
    Friend Function ET_DatasourceType(ByRef sFullName As String) As String
        Dim iIdx As Integer
        Dim iLen As Integer

        Dim sPath As String = String.Empty
        Dim sName As String = String.Empty
        Dim sSeparator As String

        Try
            iLen = Len(sFullName)
            sSeparator = "\"
            For iIdx = iLen To 0 Step -1

                If Mid(sFullName, iIdx, 1) = sSeparator Then ' Found first \
                    sPath = Mid(sFullName, 1, iIdx - 1)
                    sName = Right(sFullName, iLen - iIdx)
                    Exit For
                End If
            Next iIdx
            If UCase(Right(sName, 4)) = ".SHP" Then
                ET_DatasourceType = "Shapefile"
            ElseIf UCase(Right(sPath, 4)) = ".MDB" Or UCase(Right(sPath, 4)) = ".GDB" Then
                ET_DatasourceType = "PGDB"
            Else
                ET_DatasourceType = "Unknown"
            End If
        Catch
            ET_DatasourceType = "Unknown"
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same split as ET_DatasourceType, but it separates the parent suffixes:
    ''' C:\data\city.mdb\roads gives "PGDB" and C:\data\city.gdb\roads gives "FGDB".
    ''' </summary>
    Friend Function ET_DatasourceTypeDetail(ByRef sFullName As String) As String
        ' returns PGDB, FGDB, Shapefile or Unknown
        Dim iIdx As Integer
        Dim iLen As Integer

        Dim sPath As String = String.Empty
        Dim sName As String = String.Empty
        Dim sSeparator As String

        Try
            iLen = Len(sFullName)
            sSeparator = "\"
            For iIdx = iLen To 0 Step -1

                If Mid(sFullName, iIdx, 1) = sSeparator Then ' Found first \
                    sPath = Mid(sFullName, 1, iIdx - 1)
                    sName = Right(sFullName, iLen - iIdx)
                    Exit For
                End If
            Next iIdx
            If UCase(Right(sName, 4)) = ".SHP" Then
                ET_DatasourceTypeDetail = "Shapefile"
            ElseIf UCase(Right(sPath, 4)) = ".MDB" Then
                ET_DatasourceTypeDetail = "PGDB"
            ElseIf UCase(Right(sPath, 4)) = ".GDB" Then
                ET_DatasourceTypeDetail = "FGDB"
            Else
                ET_DatasourceTypeDetail = "Unknown"
            End If
        Catch
            ET_DatasourceTypeDetail = "Unknown"
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Classifies a workspace path by its own suffix rather than its parent's. A trailing backslash
    ''' is logged and rejected; .mdb, .gdb and .sde map to PGDB, FGDB and SDE, and anything else is
    ''' reported as "FOLDER" without checking that it exists.
    ''' </summary>
    Public Function ET_GetWSType(ByVal sPath As String) As String
        Dim sMsg As String
        Dim sShortSource As String
        Try
            If Right(sPath, 1) = "\" Then
                sMsg = "The path should not finish with '\'"
                ET_WriteLogEntry(sMsg, "ET_GetWSType", False)
                Return "UNKNOWN"
            End If
            ' In a single-line If, both statements after Then belong to the condition, so Exit
            ' Function runs only when the suffix matches.
            If UCase(Right(sPath, 4)) = ".MDB" Then ET_GetWSType = "PGDB" : Exit Function
            If UCase(Right(sPath, 4)) = ".GDB" Then ET_GetWSType = "FGDB" : Exit Function
            If UCase(Right(sPath, 4)) = ".SDE" Then ET_GetWSType = "SDE" : Exit Function
            'Now if we get here we should be dealing with something 
            'on the file system, like a folder (most likely)
            ET_GetWSType = "FOLDER"
        Catch ex As Exception
            ' The log entry joins the error description with the text from ET_GetVerString.
            sMsg = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sMsg, "ET_GetWSType", False)
            Return "UNKNOWN"
        End Try
    End Function

End Module
