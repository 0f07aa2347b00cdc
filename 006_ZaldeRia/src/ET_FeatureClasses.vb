Imports System.Collections.Generic
Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The module keeps no state of its own; each call builds its own workspace factory from a ProgID,
''' so the functions can be called in any order.
''' </summary>
Module ET_FeatureClasses

	''' <summary>
	''' Returns FC object from full file path (i.e. C:\Test\Test.shp)
	''' </summary>
	''' <param name="sOutFName">Full path name</param>
	''' <returns>FC Object</returns>
	''' <remarks></remarks>
	Friend Function ET_FCFromString(ByVal sOutFName As String) As IFeatureClass
		Dim nFC As IFeatureClass
		Dim pFWS As IFeatureWorkspace
		Dim pWorkspaceFactory As IWorkspaceFactory
		Dim sFile = ""
		Dim sName = ""
		Try
			Dim sType = ETS_Utils.ET_DatasourceTypeDetail(sOutFName)
			' sFile receives the folder part and sName the dataset name, e.g. C:\Test\Test.shp
			' gives sFile = C:\Test and sName = Test.shp.
			Dim strFilePath = ET_PathAndNameFromString(sOutFName, sFile, sName)
			Dim retIFile As String
			Dim t As Type
			Dim obj As Object
			' Only these three type strings are handled; any other result from
			' ET_DatasourceTypeDetail returns Nothing without a log entry.
			If sType = "Shapefile" Then
				obj = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			ElseIf sType = "PGDB" Then
				obj = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			ElseIf sType = "FGDB" Then
				obj = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			Else
				Return Nothing
			End If
			' The folder (shapefiles) or the .mdb/.gdb path (geodatabases) is opened as a
			' workspace, and OpenFeatureClass then looks the class up by name inside it.
			pFWS = CType(pWorkspaceFactory.OpenFromFile(sFile, 0), IFeatureWorkspace)
			nFC = pFWS.OpenFeatureClass(sName)
			If nFC Is Nothing Then
				retIFile = "Could not open the feature class"
				ETLogs.ET_WriteLogEntry(retIFile, "ET_FCFromString")
				Return Nothing
			End If
			Return nFC

		Catch ex As Exception
			Dim retIFile As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retIFile, "ET_FCFromString")
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Creates a new, empty simple feature class that holds only an OID field and a geometry field
	''' named strShf. With sStatus = "Temp" the requested path only supplies the data source type
	''' and the reserved name for ET_GetFullTempName, which hands back a free etx_Temp name instead.
	''' strGType should be Polygon, Polyline, Point or Multipoint; any other value leaves the
	''' geometry type unset. A Nothing sRef becomes an UnknownCoordinateSystem. Any failure,
	''' including an unrecognised data source type, is logged and yields Nothing.
	''' </summary>
	Friend Function ET_CreateFCFromPath(sOutFName As String, ByVal strShf As String, ByVal strGType As String, _
	ByVal sRef As ISpatialReference, ByVal sStatus As String, ByVal bZ As Boolean, ByVal bM As Boolean) As IFeatureClass

		Try
			Dim sFullName As String
			Dim sName = String.Empty
			Dim sFile = String.Empty
			Dim sFileType = ETS_Utils.ET_DatasourceTypeDetail(sOutFName)
			If (sStatus = "Temp") Then
				sFullName = ET_GetFullTempName(sFileType, sOutFName)
			Else
				sFullName = sOutFName
			End If

			' sName receives the workspace path (folder, .mdb or .gdb) and sFile the new class
			' name; OpenFromFile and CreateFeatureClass below use them in that sense.
			Dim sPath = ET_PathAndNameFromString(sFullName, sName, sFile)
			Dim t As Type
			Dim obj As Object
			Dim pWorkspaceFactory As IWorkspaceFactory = Nothing
			If sFileType = "Shapefile" Then
				obj = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			ElseIf sFileType = "PGDB" Then
				obj = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			ElseIf sFileType = "FGDB" Then
				obj = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			End If

			Dim nFWS As IFeatureWorkspace
			Dim nFields As IFields
			Dim nField As IField
			Dim nFieldEdit As IFieldEdit
			Dim nFC As IFeatureClass
			Dim nGeoDef As IGeometryDef
			Dim nGeoDefEdit As IGeometryDefEdit

			' The parent folder or geodatabase is opened, not created, so it has to exist before
			' this call.
			nFWS = pWorkspaceFactory.OpenFromFile(sName, 0)

			' gets a FieldsObject and a FieldsEdit
			nFields = New Fields()
			Dim nFieldsEdit = CType(nFields, IFieldsEdit)

			' gets a GeometryDefObject and a GeometryDefEdit
			nGeoDef = New GeometryDef()
			nGeoDefEdit = CType(nGeoDef, IGeometryDefEdit)

			''define general geometry properties & spatial reference

			With nGeoDefEdit
				' Each accepted geometry string maps to one esriGeometryType; the comparison is
				' case-sensitive, so "polygon" would leave the type unset.
				If strGType = "Polygon" Then
					.GeometryType = esriGeometryType.esriGeometryPolygon
				ElseIf strGType = "Polyline" Then
					.GeometryType = esriGeometryType.esriGeometryPolyline
				ElseIf strGType = "Point" Then
					.GeometryType = esriGeometryType.esriGeometryPoint
				ElseIf strGType = "Multipoint" Then
					.GeometryType = esriGeometryType.esriGeometryMultipoint
				End If

				' A missing spatial reference is replaced with an UnknownCoordinateSystem so the
				' geometry definition always carries one.
				If sRef Is Nothing Then
					.SpatialReference = New UnknownCoordinateSystem
				Else
					.SpatialReference = sRef
				End If
				.HasM = bM
				.HasZ = bZ
			End With

			''insert general fields
			nField = New Field
			nFieldEdit = CType(nField, IFieldEdit)
			' Shapefiles get an OID field named OID, geodatabases OBJECTID; the esriFieldTypeOID
			' type lets the workspace number the rows itself.
			If sFileType = "Shapefile" Then
				nFieldEdit.Name = "OID"
			Else
				nFieldEdit.Name = "OBJECTID"
			End If
			nFieldEdit.Type = esriFieldType.esriFieldTypeOID
			nFieldsEdit.AddField(nField)

			nField = New Field
			nFieldEdit = CType(nField, IFieldEdit)
			nFieldEdit.Name = strShf
			nFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
			nFieldEdit.GeometryDef = nGeoDef
			' strShf names the geometry field and is also passed to CreateFeatureClass as the
			' shape field name, so the two always agree.
			nFieldsEdit.AddField(nField)
			''create the featureclass
			nFC = nFWS.CreateFeatureClass(sFile, nFields, Nothing, Nothing, esriFeatureType.esriFTSimple, strShf, "")
			Return nFC
		Catch ex As Exception
			Dim retIFile As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retIFile, "ET_CreateFCFromPath")
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Geodatabase counterpart of ET_CreateFCFromPath: only PGDB and FGDB paths get a factory, the
	''' OID field is always OBJECTID, "MPatch" adds the multipatch type, and a non-Nothing idField
	''' is appended as a third field after the geometry field. The idField object is added as it is
	''' passed in.
	''' </summary>
	Friend Function ET_CreatePGDBFCFromPath(sOutFName As String, ByVal strShf As String, ByVal strGType As String, _
	ByVal sRef As ISpatialReference, ByVal sStatus As String, ByVal bZ As Boolean, ByVal bM As Boolean, ByVal idField As IField) As IFeatureClass

		Try
			Dim sFullName As String
			Dim sName = String.Empty
			Dim sFile = String.Empty
			Dim sFileType = ETS_Utils.ET_DatasourceTypeDetail(sOutFName)
			If (sStatus = "Temp") Then
				sFullName = ET_GetFullTempName(sFileType, sOutFName)
			Else
				sFullName = sOutFName
			End If

			Dim sPath = ET_PathAndNameFromString(sFullName, sName, sFile)
			Dim t As Type
			Dim obj As Object
			Dim pWorkspaceFactory As IWorkspaceFactory = Nothing
			' A Shapefile path leaves the factory Nothing here, so OpenFromFile raises and the
			' caught error returns Nothing.
			If sFileType = "PGDB" Then
				obj = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			ElseIf sFileType = "FGDB" Then
				obj = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			End If

			Dim nFWS As IFeatureWorkspace
			Dim nFields As IFields
			Dim nField As IField
			Dim nFieldEdit As IFieldEdit
			Dim nFC As IFeatureClass
			Dim nGeoDef As IGeometryDef
			Dim nGeoDefEdit As IGeometryDefEdit

			nFWS = pWorkspaceFactory.OpenFromFile(sName, 0)

			' gets a FieldsObject and a FieldsEdit
			nFields = New Fields()
			Dim nFieldsEdit = CType(nFields, IFieldsEdit)

			' gets a GeometryDefObject and a GeometryDefEdit
			nGeoDef = New GeometryDef()
			nGeoDefEdit = CType(nGeoDef, IGeometryDefEdit)

			''define general geometry properties & spatial reference
			With nGeoDefEdit
				If strGType = "Polygon" Then
					.GeometryType = esriGeometryType.esriGeometryPolygon
				ElseIf strGType = "Polyline" Then
					.GeometryType = esriGeometryType.esriGeometryPolyline
				ElseIf strGType = "Point" Then
					.GeometryType = esriGeometryType.esriGeometryPoint
				ElseIf strGType = "Multipoint" Then
					.GeometryType = esriGeometryType.esriGeometryMultipoint
				ElseIf strGType = "MPatch" Then
					.GeometryType = esriGeometryType.esriGeometryMultiPatch
				End If

				If sRef Is Nothing Then
					.SpatialReference = New UnknownCoordinateSystem
				Else
					.SpatialReference = sRef
				End If
				.HasM = bM
				.HasZ = bZ
			End With

			''insert general fields
			nField = New Field
			nFieldEdit = CType(nField, IFieldEdit)
			nFieldEdit.Name = "OBJECTID"
			nFieldEdit.Type = esriFieldType.esriFieldTypeOID
			nFieldsEdit.AddField(nField)

			nField = New Field
			nFieldEdit = CType(nField, IFieldEdit)
			nFieldEdit.Name = strShf
			nFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
			nFieldEdit.GeometryDef = nGeoDef
			nFieldsEdit.AddField(nField)
			' The optional extra field goes after OID and Shape, so it takes the third position in
			' the field list handed to CreateFeatureClass.
			If Not idField Is Nothing Then
				nFieldsEdit.AddField(idField)
			End If

			''create the featureclass
			nFC = nFWS.CreateFeatureClass(sFile, nFields, Nothing, Nothing, esriFeatureType.esriFTSimple, strShf, "")

			Return nFC

		Catch ex As Exception
			Dim retIFile As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retIFile, "ET_CreatePGDBFCFromPath")
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Shapefile-only variant: the type is fixed instead of detected, an existing .shp, .dbf or
	''' .shx with the target base name makes it log "File exists" and return Nothing, and the
	''' optional idField follows the OID and geometry fields.
	''' </summary>
	Friend Function ET_CreateShapefileFromPath(sOutFName As String, ByVal strShf As String, ByVal strGType As String, _
	ByVal sRef As ISpatialReference, ByVal sStatus As String, ByVal bZ As Boolean, ByVal bM As Boolean, ByVal idField As IField) As IFeatureClass

		Try
			Dim sFullName As String
			Dim sName = String.Empty
			Dim sFile = String.Empty
			Dim sFileType = "Shapefile"
			If (sStatus = "Temp") Then
				sFullName = ET_GetFullTempName(sFileType, sOutFName)
			Else
				sFullName = sOutFName
			End If

			Dim sPath = ET_PathAndNameFromString(sFullName, sName, sFile)
			'Check if a shapefile with the same name exists in the output folder
			sFullName = sName & "\" & sFile
			If ET_DoesShapeFileExist(sFullName) Then
				Dim retShf As String = "File exists"
				ETLogs.ET_WriteLogEntry(retShf, "ET_CreateShapefileFromPath")
				Return Nothing
			End If

			' The shapefile is created under the name part alone, inside the folder workspace
			' opened below.
			Dim sShpName = sFile
			Dim obj As Object = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory")
			Dim pWorkspaceFactory = CType(obj, IWorkspaceFactory)

			Dim nFWS As IFeatureWorkspace
			Dim nFields As IFields
			Dim nField As IField
			Dim nFieldEdit As IFieldEdit
			Dim nFC As IFeatureClass
			Dim nGeoDef As IGeometryDef
			Dim nGeoDefEdit As IGeometryDefEdit

			nFWS = pWorkspaceFactory.OpenFromFile(sName, 0)

			' gets a FieldsObject and a FieldsEdit
			nFields = New Fields()
			Dim nFieldsEdit = CType(nFields, IFieldsEdit)

			' gets a GeometryDefObject and a GeometryDefEdit
			nGeoDef = New GeometryDef()
			nGeoDefEdit = CType(nGeoDef, IGeometryDefEdit)

			''define general geometry properties & spatial reference
			With nGeoDefEdit
				If strGType = "Polygon" Then
					.GeometryType = esriGeometryType.esriGeometryPolygon
				ElseIf strGType = "Polyline" Then
					.GeometryType = esriGeometryType.esriGeometryPolyline
				ElseIf strGType = "Point" Then
					.GeometryType = esriGeometryType.esriGeometryPoint
				ElseIf strGType = "Multipoint" Then
					.GeometryType = esriGeometryType.esriGeometryMultipoint
				ElseIf strGType = "MPatch" Then
					.GeometryType = esriGeometryType.esriGeometryMultiPatch
				End If

				If sRef Is Nothing Then
					.SpatialReference = New UnknownCoordinateSystem
				Else
					.SpatialReference = sRef
				End If
				.HasM = bM
				.HasZ = bZ
			End With

			''insert general fields
			nField = New Field
			nFieldEdit = CType(nField, IFieldEdit)
			nFieldEdit.Name = "OID"
			nFieldEdit.Type = esriFieldType.esriFieldTypeOID
			nFieldsEdit.AddField(nField)

			nField = New Field
			nFieldEdit = CType(nField, IFieldEdit)
			nFieldEdit.Name = strShf
			nFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
			nFieldEdit.GeometryDef = nGeoDef
			nFieldsEdit.AddField(nField)
			If Not idField Is Nothing Then
				nFieldsEdit.AddField(idField)
			End If
			''create the featureclass
			nFC = nFWS.CreateFeatureClass(sShpName, nFields, Nothing, Nothing, esriFeatureType.esriFTSimple, strShf, "")
			Return nFC

		Catch ex As Exception
			Dim retShf As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retShf, "ET_CreateShapefileFromPath")
			Return Nothing
		Finally
		End Try

	End Function

	''' <summary>
	''' Creates full temp name based on copy input file type
	''' </summary>
	''' <param name="sOutputType">(Shapefile, PGDB, FGDB)</param>
	''' <returns>Path to temp file depending on output type</returns>
	''' <remarks></remarks>
	Friend Function ET_GetFullTempName(sOutputType As String, sReserved As String) As String
		Dim bPGDBCanReplace As Boolean
		Dim bFGDBCanReplace As Boolean
		Dim Counter As Long
		Dim bExists As Boolean
		Dim sFolder As String
		Dim sFCName As String
		Dim sTempName As String = String.Empty

		' sReserved is a path that must not be handed out even if nothing exists there yet; it is
		' compared case-insensitively against every candidate.
		Try
			''Shapefiles
			If sOutputType = "Shapefile" Then
				sFolder = ETFiles.ET_GetTempPath()
				sFCName = "etx_Temp"
				Dim sjustFCname As String = String.Empty
				Dim sFile As String = String.Empty
				Dim sFullName As String = String.Empty
				' Counts up from 1: the first candidate is <temp folder>\etx_Temp1.shp; if any of
				' its .shp/.dbf/.shx parts exists or it equals sReserved, etx_Temp2.shp is tried,
				' and so on until a free name is found.
				bExists = True
				Counter = 0
				While bExists
					Counter = Counter + 1
					sjustFCname = sFCName & Counter & ".shp"
					sFullName = sFolder & "\" & sjustFCname
					If UCase(sFullName) = UCase(sReserved) Then
						bExists = True
					Else
						bExists = ET_DoesShapeFileExist(sFullName)
					End If
				End While
				Return sFullName
			End If

			''GEODATABASES
			''Personal Geodatabases
			sFCName = "etx_Temp"
			Dim sPGDBFullName As String
			If sOutputType = "PGDB" Then
				' The temp PGDB path has the form <temp folder>\et_tempGDB.mdb\etx_Temp, and
				' ET_GetTempPGDBFCPath also tries to create that database; when the workspace
				' still cannot be opened, an empty string signals failure.
				sPGDBFullName = ET_GetTempPGDBFCPath(sFCName)
				If ET_GetWorkspaceFromString(sPGDBFullName) Is Nothing Then Return String.Empty
				Dim sName As String = String.Empty
				' Splits that path so sFolder becomes the .mdb path and sFCName stays etx_Temp,
				' the base for the numbered candidates.
				Dim sPath = ET_PathAndNameFromString(sPGDBFullName, sFolder, sFCName)
				Dim sFCFullName As String = String.Empty
				sFCFullName = sFolder & "\" & sName
				bExists = True
				Counter = 0
				' Candidates etx_Temp1, etx_Temp2, ... are tried. A name is rejected when it
				' equals sReserved, when a feature class of that name exists (exists = True), or
				' when another dataset type holds it (bPGDBCanReplace = False); only a name with
				' no dataset at all ends the loop.
				While bExists
					Counter = Counter + 1
					sName = sFCName & Counter
					sFCFullName = sFolder & "\" & sName
					If UCase(sFCFullName) = UCase(sReserved) Then
						bExists = True
					Else
						bExists = ET_DoesPGDBFeatureClassExist(sFCFullName, bPGDBCanReplace)
						If Not bPGDBCanReplace Then bExists = True
					End If
				End While
				Return sFCFullName
				''File geodatabases
			ElseIf sOutputType = "FGDB" Then
				' Same search for file geodatabases, inside <temp folder>\et_tempFGDB.gdb.
				sPGDBFullName = ET_GetTempFGDBFCPath(sFCName)
				If ET_GetWorkspaceFromString(sPGDBFullName) Is Nothing Then Return String.Empty
				Dim sName As String = String.Empty
				Dim sPath = ET_PathAndNameFromString(sPGDBFullName, sFolder, sFCName)
				Dim sFCFullName As String = String.Empty
				sFCFullName = sFolder & "\" & sName
				bExists = True
				Counter = 0
				While bExists
					Counter = Counter + 1
					sName = sFCName & Counter
					sFCFullName = sFolder & "\" & sName
					If UCase(sFCFullName) = UCase(sReserved) Then
						bExists = True
					Else
						bExists = ET_DoesPGDBFeatureClassExist(sFCFullName, bFGDBCanReplace)
						If Not bFGDBCanReplace Then bExists = True
					End If
				End While
				Return sFCFullName
			Else
				' Any other type string yields an empty string, as does any caught error below.
				Return String.Empty
			End If

		Catch ex As Exception
			Dim retIFile As String = "Could not get temp name"
			ETLogs.ET_WriteLogEntry(retIFile, "ET_GetFullTempName")
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Splits a full path at its last backslash, writing the part before it to sPath and the part
	''' after it to sNam, and returns both joined by "|". Example: C:\Test\Test.shp has 16
	''' characters with its last backslash at position 8, so sPath = Mid(s, 1, 7) = C:\Test, sNam =
	''' Right(s, 16 - 8) = Test.shp and the result is C:\Test|Test.shp. Callers in this module rely
	''' on the ByRef outputs.
	''' </summary>
	Friend Function ET_PathAndNameFromString(ByVal sFullName As String, ByRef sPath As String, ByRef sNam As String) As String
		''Separate path and name from the string

		Try
			Dim w As Long
			Dim nchar As Integer
			Dim nBack As Integer
			nchar = Len(sFullName)
			Dim nslash As String = "\"
			w = 1
			''Separate path and name from the string
			For nBack = nchar To 0 Step -1
				If Mid(sFullName, nBack, 1) = nslash Then
					w = 2
					sPath = Mid(sFullName, 1, nBack - 1)
					w = 3
					sNam = Right(sFullName, nchar - nBack)
					w = 4
					Exit For
				End If
			Next nBack
			Return sPath & "|" & sNam
		Catch ex As Exception
			Dim retStr As String = ex.Message & ET_GetVerString() & "=" & sFullName
			ETLogs.ET_WriteLogEntry(retStr, "ET_PathAndNameFromString")
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Gets full path based on the temporary DB and feature class name
	''' Creates the DB if it doesn't exist
	''' </summary>
	''' <param name="sFCName">Temporary feature class name</param>
	''' <returns>Full path to the temp feature class</returns>
	''' <remarks></remarks>
	Friend Function ET_GetTempPGDBFCPath(sFCName As String) As String
		Try
			Dim sFolder = ETFiles.ET_GetTempPath()
			Dim sDB = "et_tempGDB"
			' The result has the form <temp folder>\et_tempGDB.mdb\<sFCName>: a class inside a
			' fixed personal geodatabase in the folder given by ETFiles.ET_GetTempPath.
			Dim sFullName As String = sFolder + "\" + sDB + ".mdb\" + sFCName
			Dim strFile As String

			'Check if the tempdatabase exists, if not create, return full path
			strFile = sFolder + "\" + sDB + ".mdb"
			Dim obj As Object = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
			Dim pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			' ET_CreatePGDB catches its own errors and returns Nothing, and that result is not
			' checked, so the path is returned whether or not the database was created by this
			' call; ET_GetFullTempName confirms it by opening the workspace.
			Dim pWSName As IWorkspaceName = ET_CreatePGDB(sFolder, sDB)

			Return sFullName
		Catch ex As Exception
			Dim retIFile As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retIFile, "ET_GetTempPGDBFCPath")
			Return String.Empty
		End Try

	End Function

	''' <summary>
	''' File geodatabase twin of ET_GetTempPGDBFCPath: returns &lt;temp
	''' folder&gt;\et_tempFGDB.gdb\&lt;sFCName&gt; after asking ET_CreateFGDB to create the
	''' database, without checking its result; an empty string comes back only when an exception
	''' escapes the steps here.
	''' </summary>
	Friend Function ET_GetTempFGDBFCPath(sFCName As String) As String
		Try
			Dim sFolder = ETFiles.ET_GetTempPath()
			Dim sDB = "et_tempFGDB"
			Dim sFullName As String = sFolder + "\" + sDB + ".gdb\" + sFCName
			Dim strFile As String

			strFile = sFolder + "\" + sDB + ".gdb"
			Dim obj As Object = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
			Dim pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			Dim pWSName As IWorkspaceName = ET_CreateFGDB(sFolder, sDB)

			Return sFullName
		Catch ex As Exception
			Dim retIFile As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retIFile, "ET_GetTempFGDBFCPath")
			Return String.Empty
		End Try

	End Function

	''' <summary>
	''' Answers whether the name in sFullName is taken inside its PGDB or FGDB. It returns True with
	''' bCanReplace True when a feature class of that name exists, True with bCanReplace False when
	''' a table, raster, toolbox, feature dataset, network, catalog, terrain or topology holds the
	''' name, and False with bCanReplace True when the name is free. Any error, including a path of
	''' another type (the factory stays Nothing), returns True and leaves bCanReplace untouched, so
	''' callers treat failure as "do not create".
	''' </summary>
	Friend Function ET_DoesPGDBFeatureClassExist(sFullName As String, Optional ByRef bCanReplace As Boolean = True) As Boolean
		''Check if a feature class with the same name exist
		''Check if an object with that name exists
		Dim w As Integer
		Try

			Dim pDSName As IDatasetName
			Dim pWSN As IWorkspaceName
			Dim pWSF As IWorkspaceFactory = Nothing
			Dim pWS As IWorkspace2
			Dim strFilName As String = String.Empty
			Dim sFolder As String = String.Empty
			Dim sName As String = String.Empty
			Dim sDSType As String = String.Empty
			w = 1
			sDSType = ETS_Utils.ET_DatasourceTypeDetail(sFullName)
			w = 11
			strFilName = ET_PathAndNameFromString(sFullName, sFolder, sName)
			w = 12
			Dim t As Type
			Dim obj As Object
			If sDSType = "PGDB" Then
				obj = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
				pWSF = CType(obj, IWorkspaceFactory)
			ElseIf sDSType = "FGDB" Then
				obj = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
				pWSF = CType(obj, IWorkspaceFactory)
			End If

			w = 13
			' sFolder is the .mdb or .gdb path and sName the class name; the IWorkspace2 cast is
			' what provides NameExists.
			pWS = CType(pWSF.OpenFromFile(sFolder, 0), IWorkspace2)
			w = 4

			''Test if a featureclass with that name exist
			If pWS.NameExists(esriDatasetType.esriDTFeatureClass, sName) Then
				bCanReplace = True
				Return True
			End If

			''No feature class with that name
			''Check if an object with that name exists
			bCanReplace = True
			' Every test runs even after a hit, so bCanReplace ends False if any one of these
			' dataset types uses the name.
			If pWS.NameExists(esriDatasetType.esriDTTable, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTRasterDataset, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTToolbox, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTFeatureDataset, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTGeometricNetwork, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTNetworkDataset, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTRasterCatalog, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTTerrain, sName) Then
				bCanReplace = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTTopology, sName) Then
				bCanReplace = False
			End If

			''No feature class with that name, proceed also the name is unique
			If bCanReplace Then
				Return False
			Else
				Return True
			End If

		Catch ex As Exception
			Dim retStr As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retStr, "ET_DoesPGDBFeatureClassExist w=" & w.ToString)
			Return True '' if any error, do not proceed
		End Try

	End Function


	''' <summary>
	''' Runs the same tests as ET_DoesPGDBFeatureClassExist but reports differently: it returns True
	''' only for an existing feature class or on error, and returns False whenever no feature class
	''' exists, leaving bValidName False when another dataset type already uses the name. Its log
	''' entries carry the source name ET_DoesPGDBFeatureClassExist.
	''' </summary>
	Friend Function ET_DoesPGDBFeatureClassExist_old(sFullName As String, ByRef bValidName As Boolean) As Boolean
		''Check if a feature class with the same name exist
		''Check if an object with that name exists
		Dim w As Integer
		Try

			Dim pDSName As IDatasetName
			Dim pWSN As IWorkspaceName
			Dim pWSF As IWorkspaceFactory = Nothing
			Dim pWS As IWorkspace2
			Dim strFilName As String = String.Empty
			Dim sFolder As String = String.Empty
			Dim sName As String = String.Empty
			Dim sDSType As String = String.Empty
			w = 1
			sDSType = ETS_Utils.ET_DatasourceTypeDetail(sFullName)
			w = 11
			strFilName = ET_PathAndNameFromString(sFullName, sFolder, sName)
			w = 12
			Dim t As Type
			Dim obj As Object
			If sDSType = "PGDB" Then
				obj = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
				pWSF = CType(obj, IWorkspaceFactory)
			ElseIf sDSType = "FGDB" Then
				obj = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
				pWSF = CType(obj, IWorkspaceFactory)
			End If

			w = 13
			pWS = CType(pWSF.OpenFromFile(sFolder, 0), IWorkspace2)
			w = 4

			''Test if a featureclass with that name exist
			If pWS.NameExists(esriDatasetType.esriDTFeatureClass, sName) Then
				bValidName = True
				Return True
			End If

			''No feature class with that name
			''Check if an object with that name exists
			bValidName = True
			If pWS.NameExists(esriDatasetType.esriDTTable, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTRasterDataset, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTToolbox, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTFeatureDataset, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTGeometricNetwork, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTNetworkDataset, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTRasterCatalog, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTTerrain, sName) Then
				bValidName = False
			End If
			If pWS.NameExists(esriDatasetType.esriDTTopology, sName) Then
				bValidName = False
			End If

			''No feature class with that name, proceed also the name is unique
			Return False

		Catch ex As Exception
			Dim retStr As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retStr, "ET_DoesPGDBFeatureClassExist w=" & w.ToString)
			Return True '' if any error, do not proceed
		End Try

	End Function
	''' <summary>
	''' Creates a file geodatabase
	''' </summary>
	''' <param name="sPath">Parent path for the new database</param>
	''' <param name="sName">Folder/database name</param>
	''' <returns>IWorkspaceName</returns>
	''' <remarks></remarks>
	Friend Function ET_CreateFGDB(sPath As String, sName As String) As IWorkspaceName
		Try

			''First create the geodatabase 
			Dim obj As Object = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
			Dim pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			' Any error from CreateObject or Create is swallowed and Nothing returned, with no log
			' entry.
			Return pWorkspaceFactory.Create(sPath, sName, Nothing, 0)

		Catch
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Creates a personal geodatabase
	''' </summary>
	''' <param name="sPath">Parent path for the new database</param>
	''' <param name="sName">Folder/database name</param>
	''' <returns>IWorkspaceName</returns>
	''' <remarks></remarks>
	Friend Function ET_CreatePGDB(sPath As String, sName As String) As IWorkspaceName
		Try

			''First create the geodatabase 
			Dim obj As Object = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
			Dim pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			' Any error from CreateObject or Create is swallowed and Nothing returned, with no log
			' entry.
			Return pWorkspaceFactory.Create(sPath, sName, Nothing, 0)

		Catch
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Builds &lt;sOutDir&gt;\&lt;name&gt;&lt;suffix&gt; for a PGDB or FGDB target. If that name is
	''' held by another dataset type, it appends 2, 3, ... and keeps going while
	''' ET_DoesPGDBFeatureClassExist reports the candidate as taken in any way. An existing feature
	''' class with the first name is accepted as is, since it may be replaced. Example:
	''' C:\Data\w.gdb, "my roads", " _c" gives C:\Data\w.gdb\my roads_c with spaces turned to
	''' underscores; if a table uses it, my_roads_c2 is tried next. A directory not ending in .mdb
	''' or .gdb (any case) yields an empty string.
	''' </summary>
	Friend Function ET_GetUniquePGDBFCName(sOutDir As String, sName As String, sSuffix As String) As String
		''Check if the output directory is a personal or a file geodatabase
		''The File and Personal Geodatabase feature class names can be 160 characters
		Dim bCanReplace As Boolean
		Try
			Dim sExt As String = UCase(Right(sOutDir, 4))
			If sExt <> UCase(".mdb") And sExt <> UCase(".gdb") Then Return String.Empty

			' An empty name falls back to "NoName" so the result always has a class name.
			If Len(sName) = 0 Then sName = "NoName"
			Dim sShortName As String
			If InStr(sName, " ") <> -1 Then
				' Spaces become underscores, e.g. "my roads" → "my_roads".
				sShortName = Replace(sName, " ", "_")
			Else
				sShortName = sName
			End If
			Dim sFullName As String = sOutDir & "\" & sShortName & Trim(sSuffix)
			Dim bExist As Boolean = ET_DoesPGDBFeatureClassExist(sFullName, bCanReplace)
			''Do not replace
			If bExist And Not bCanReplace Then
				Dim i As Long = 1
				While bExist
					i = i + 1
					sFullName = sOutDir & "\" & sShortName & Trim(sSuffix) & i
					bExist = ET_DoesPGDBFeatureClassExist(sFullName, bCanReplace)
				End While
				Return sFullName
			End If

			''Does not exist or can replace
			Return sFullName

		Catch
			Return String.Empty
		End Try

	End Function

	''' <summary>
	''' Reports a shapefile as present when any one of its .shp, .dbf or .shx parts exists, so a
	''' partly deleted shapefile still blocks the name. The base is everything before the first
	''' ".shp" (case-insensitive), or the whole path when there is none, so C:\T\a.SHP and C:\T\a
	''' both test C:\T\a.shp/.dbf/.shx. pPath is ByRef but not changed. A caught exception is logged
	''' and the function then returns False, the Boolean default.
	''' </summary>
	Friend Function ET_DoesShapeFileExist(ByRef pPath As String) As Boolean
		Dim pFullPath As String
		Try

			If InStr(1, pPath, ".shp", CompareMethod.Text) > 0 Then
				pFullPath = Left(pPath, InStr(1, pPath, ".shp", CompareMethod.Text) - 1)
			Else
				pFullPath = pPath
			End If
			If My.Computer.FileSystem.FileExists(pFullPath & ".shp") _
			 Or My.Computer.FileSystem.FileExists(pFullPath & ".dbf") _
			 Or My.Computer.FileSystem.FileExists(pFullPath & ".shx") Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Dim retIFile As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retIFile, "ET_DoesShapeFileExist")
		End Try
	End Function

	''' <summary>
	''' Returns a shapefile path in sOutDir that no .shp/.dbf/.shx part uses yet. The name (or
	''' "NoName") gets .shp if missing, the trimmed suffix goes before the extension, and 1, 2, ...
	''' follows the suffix until a free name turns up. Example: sName roads, sSuffix _c gives
	''' roads.shp, first candidate &lt;dir&gt;\roads_c.shp, then roads_c1.shp, roads_c2.shp. Errors
	''' give an empty string.
	''' </summary>
	Friend Function ET_GetUniqueShapeFileName(sOutDir As String, sName As String, sSuffix As String) As String
		Try

			If Len(sName) = 0 Then sName = "NoName"
			If UCase(Right(sName, 4)) = UCase(".shp") Then
				sName = sName
			Else
				sName = sName & ".shp"
			End If
			' The last dot-separated part is the extension; dropping it and its dot keeps inner
			' dots, e.g. Left("roads.shp", 9 - 3 - 1) = roads and a.b.shp → a.b.
			Dim sTempName As String = Left(sName, Len(sName) - Len(Split(sName, ".")(UBound(Split(sName, ".")))) - 1)
			Dim sFullName As String = sOutDir & "\" & sTempName & Trim(sSuffix) & "." & Split(sName, ".")(UBound(Split(sName, ".")))
			Dim bExist = ET_DoesShapeFileExist(sFullName)
			If bExist Then
				Dim i As Long = 0
				While bExist
					i = i + 1
					sFullName = sOutDir & "\" & sTempName & Trim(sSuffix) & i & "." & Split(sName, ".")(UBound(Split(sName, ".")))
					bExist = ET_DoesShapeFileExist(sFullName)
				End While
			End If
			Return sFullName
		Catch
			Return String.Empty
		End Try
	End Function


	''' <summary>
	''' Returns a clone of pInSref whose Z and M domains are widened by 100 units at each end, after
	''' first taking the union with pRefSref's domains when one is given, so values from both
	''' references fit. Example: input Z 0..500 and reference Z -50..300 give -150..600. pInSref
	''' itself is only read; if any step fails the error is logged and pInSref is returned
	''' unchanged.
	''' </summary>
	Friend Function ET_SetZMDomainSRef(pInSref As ESRI.ArcGIS.Geometry.ISpatialReference, Optional pRefSref As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing) As ISpatialReference
		Try

			' The starting values are replaced by GetZDomain, which returns the domain through its
			' ByRef arguments.
			Dim zMin As Double = -999999999
			Dim zMax As Double = 999999999
			pInSref.GetZDomain(zMin, zMax)

			Dim mMin As Double = -999999999
			Dim mMax As Double = 999999999
			pInSref.GetMDomain(mMin, mMax)

			Dim newZmin As Double
			Dim newZmax As Double
			Dim newMmin As Double
			Dim newMmax As Double
			If Not pRefSref Is Nothing Then
				Dim rzMin As Double = -999999999
				Dim rzMax As Double = 999999999
				pRefSref.GetZDomain(rzMin, rzMax)
				Dim rmMin As Double = -999999999
				Dim rmMax As Double = 999999999
				pRefSref.GetMDomain(rmMin, rmMax)
				newZmin = Math.Min(zMin, rzMin) - 100
				newZmax = Math.Max(zMax, rzMax) + 100
				newMmin = Math.Min(mMin, rmMin) - 100
				newMmax = Math.Max(mMax, rmMax) + 100
			Else
				newZmin = zMin - 100
				newZmax = zMax + 100
				newMmin = mMin - 100
				newMmax = mMax + 100
			End If

			' Cloning before SetZDomain/SetMDomain keeps the new domains off the caller's pInSref
			' object.
			Dim pClone As IClone = pInSref
			Dim pSrefOut As ISpatialReference = pClone.Clone
			pSrefOut.SetZDomain(newZmin, newZmax)
			pSrefOut.SetMDomain(newMmin, newMmax)

			Return pSrefOut

		Catch ex As Exception
			Dim retS As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retS, "ET_SetZMDomainSRef")
			Return pInSref
		End Try
	End Function

	''' <summary>
	''' Creates an empty copy of pInFeatureClass's schema at sOutFName (or at a temp name when
	''' sStatus is "Temp") with geometry type strGType, the given Z/M flags and pOutSref, and ends
	''' with an extra long ET_ID field. Field names are translated for the target by
	''' ET_ConvertToDbfFieldsChangeType or ET_ConvertToPGDBFieldsChangeType, which also fill
	''' fieldDic with source → target names for the insert routines. The class is created with OID
	''' and Shape only; the other fields are added one at a time afterwards. The target must be
	''' free; otherwise, or when any step fails, it logs and returns Nothing.
	''' </summary>
	Friend Function ET_ExportAnyEmpty(pInFeatureClass As IFeatureClass, ByVal sOutFName As String, strGType As String, _
	sStatus As String, ByRef fieldDic As Dictionary(Of String, String), pOutSref As ISpatialReference, bZ As Boolean, bM As Boolean) As IFeatureClass
		Dim w As Long
		Try

			Dim sFullName As String
			Dim sName = ""
			Dim sFile = ""

			' The type comes from ETS_Utils.ET_DatasourceType here, while ET_ExportAny uses
			' ET_DatasourceTypeDetail; the branches below compare it with "Shapefile".
			Dim sOutDS = ETS_Utils.ET_DatasourceType(sOutFName)
			' w marks the step reached; the catch writes it into the log source, e.g.
			' "ET_ExportAnyEmpty w=4" for a failure while opening the workspace or creating the
			' class.
			w = 1
			''If the output is temporary, the shapefile is etx_Temp.shp, the PGDB is etx_Temp, the Schema is etx_Temp
			If sStatus = "Temp" Then
				sFullName = ET_GetFullTempName(sOutDS, sOutFName)
			Else
				sFullName = sOutFName
			End If

			' sName receives the workspace path and sFile the class name later passed to
			' CreateFeatureClass.
			Dim sPath = ET_PathAndNameFromString(sFullName, sName, sFile)
			w = 15
			Dim idxShp As Integer
			Dim pFromFields As IFields
			Dim idxOid As Integer
			Dim i As Integer
			Dim pGDEf As IGeometryDef
			Dim pField As IField
			Dim fi As Integer

			' The source geometry definition is read for its AvgNumPoints, which geodatabase
			' targets copy.
			Dim shapeFieldName As String = pInFeatureClass.ShapeFieldName
			idxShp = pInFeatureClass.FindField(shapeFieldName)
			Dim nInField = pInFeatureClass.Fields.Field(idxShp)
			pGDEf = nInField.GeometryDef
			''**- Checks
			w = 2
			pFromFields = pInFeatureClass.Fields
			If sOutDS = "Shapefile" Then
				Dim bshExist = ET_DoesShapeFileExist(sFullName)
				If bshExist Then
					Dim Msg As String = "Could not create a feature class"
					Dim sCaption As String = "ET_ExportAnyEmpty"
					ETLogs.ET_WriteLogEntry(Msg, sCaption)
					Return Nothing
				End If
			Else
				Dim bgdbExist As Boolean
				' Any True here blocks creation: an existing feature class, another dataset with
				' the name, or an error inside the check.
				If ET_DoesPGDBFeatureClassExist(sFullName, bgdbExist) Then
					Dim Msg As String = "Could not create a feature class"
					Dim sCaption As String = "ET_ExportAnyEmpty"
					ETLogs.ET_WriteLogEntry(Msg, sCaption)
					Return Nothing
				End If
			End If

			''Convert to PGDB geometry and fields
			w = 11

			Dim nToFields As IFields

			' Shapefile targets get names cut to 10 characters and lose raster, blob, GUID and
			' GlobalID fields; geodatabase targets keep all field types. Both drop Shape_Area
			' unless strGType is Polygon and Shape_Length unless it is Polygon or Polyline.
			If sOutDS = "Shapefile" Then
				nToFields = ET_ConvertToDbfFieldsChangeType(pFromFields, fieldDic, strGType, sFullName)
			Else
				nToFields = ET_ConvertToPGDBFieldsChangeType(pFromFields, fieldDic, strGType, sFullName)
			End If
			If nToFields Is Nothing Then
				Dim Msg As String = "Could not create new feature class"
				Dim sCaption As String = "ET_ExportAnyEmpty"
				ETLogs.ET_WriteLogEntry(Msg, sCaption)
				Return Nothing
			End If

			''get spatialreference (spatial grid) from input FC   
			Dim FCGeoDataset As IGeoDataset
			Dim pInSref As ISpatialReference

			FCGeoDataset = pInFeatureClass
			pInSref = FCGeoDataset.SpatialReference

			''- Create New File
			''Create shapefile based on geometry.

			Dim sGeometryDef As GeometryDef
			Dim sFieldsEdit As IFieldsEdit
			Dim fields As Fields = New Fields()
			Dim sFields As IFields
			Dim geometryDefEdit As IGeometryDefEdit
			Dim sGeometryDefEdit As IGeometryDefEdit
			Dim outSref As ISpatialReference

			w = 3

			sFields = fields
			sFieldsEdit = fields
			''Define general geometry properties & spatial reference
			sGeometryDef = New GeometryDef()
			sGeometryDefEdit = sGeometryDef
			outSref = pOutSref
			With sGeometryDefEdit
				If strGType = "Polygon" Then
					.GeometryType = esriGeometryType.esriGeometryPolygon
				ElseIf strGType = "Polyline" Then
					.GeometryType = esriGeometryType.esriGeometryPolyline
				ElseIf strGType = "Point" Then
					.GeometryType = esriGeometryType.esriGeometryPoint
				ElseIf strGType = "Multipoint" Then
					.GeometryType = esriGeometryType.esriGeometryMultipoint
				End If
				' The test is on the input's reference: an input without one gets an
				' UnknownCoordinateSystem even when pOutSref is given; otherwise pOutSref is used
				' as is.
				If pInSref Is Nothing Then
					.SpatialReference = New UnknownCoordinateSystem
				Else
					.SpatialReference = outSref
				End If
				.HasM = bM
				.HasZ = bZ

				' Geodatabase targets copy the source AvgNumPoints and set GridCount to 0; for
				' shapefiles these properties are left at their defaults.
				If sOutDS <> "Shapefile" Then
					.AvgNumPoints = pGDEf.AvgNumPoints
					.GridCount = 0
				End If
			End With

			''Add OID and Shape fields
			sFieldsEdit.FieldCount = 2
			' IFieldsEdit needs FieldCount set before fields are placed by index, so the count of
			' 2 above gives exactly the slots for OID at 0 and Shape at 1.
			pField = New Field
			Dim sFieldEdit As IFieldEdit = pField
			If sOutDS = "Shapefile" Then
				sFieldEdit.Name = "OID"
			Else
				sFieldEdit.Name = "OBJECTID"
			End If
			sFieldEdit.Type = esriFieldType.esriFieldTypeOID
			sFieldsEdit.Field(0) = pField

			''Insert Shape field
			pField = New Field
			sFieldEdit = pField
			' The new Shape field takes the source's shape field name, which is also passed to
			' CreateFeatureClass as the shape field name.
			sFieldEdit.Name = (pInFeatureClass.ShapeFieldName)
			sFieldEdit.Type = (esriFieldType.esriFieldTypeGeometry)
			sFieldEdit.GeometryDef = (sGeometryDef)
			sFieldsEdit.Field(1) = pField
			w = 4
			' The workspace is opened from the folder or geodatabase part of sFullName; a Nothing
			' result returns Nothing with no further log entry here.
			Dim pWSF As IFeatureWorkspace = ET_GetWorkspaceFromString(sFullName)
			If pWSF Is Nothing Then Return Nothing
			Dim newFc As IFeatureClass = pWSF.CreateFeatureClass(sFile, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, pInFeatureClass.ShapeFieldName, "")
			If newFc Is Nothing Then
				Dim Msg As String = "Could not create a feature class"
				Dim sCaption As String = "ET_ExportAnyEmpty"
				ETLogs.ET_WriteLogEntry(Msg, sCaption)
				Return Nothing
			End If

			''add other fields
			w = 6
			' Fields are added after creation, skipping geometry, OID, GUID and GlobalID types and
			' any name the new class already has, so a translated name that equals the OID or
			' shape field name is not added twice.
			For i = 0 To nToFields.FieldCount - 1
				pField = nToFields.Field(i)
				If (Not (pField.Type = esriFieldType.esriFieldTypeGeometry) And _
				 Not (pField.Type = esriFieldType.esriFieldTypeOID) And _
				  Not (pField.Type = esriFieldType.esriFieldTypeGUID) And _
				   Not (pField.Type = esriFieldType.esriFieldTypeGlobalID)) Then

					If newFc.FindField(pField.Name) = -1 Then
						Dim oFieldClone As ESRI.ArcGIS.esriSystem.IClone
						Dim clonef As IField
						oFieldClone = pField
						oFieldClone.Clone()
						clonef = oFieldClone
						newFc.AddField(clonef)
					End If
				End If
			Next i
			''Add globalID
			If sOutDS <> "Shapefile" Then
				ET_CheckAddGlobalID(pInFeatureClass, newFc)
			End If
			''Add ET_ID column
			Dim fNewName = "ET_ID"
			Dim sFieldType = "lng"
			Dim iFieldWidth = 8
			Dim iFieldDecimals = 0
			Dim sDefault = "t"
			Dim fDefVal = 0
			ETS_Utils.ET_AddField(newFc, fNewName, sFieldType, iFieldWidth, iFieldDecimals, sDefault, fDefVal)
			w = 7

			Return newFc
		Catch ex As Exception
			Dim retStr As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retStr, "ET_ExportAnyEmpty w=" & w.ToString)
			Return Nothing
		End Try
	End Function

	''Fields functions
	Friend Function ET_ConvertToDbfFieldsChangeType(pFields As IFields, ByRef fieldDic As Dictionary(Of String, String), _
	sOutType As String, sOutFName As String) As IFields


		' Builds a new IFields for a shapefile target from pFields: raster, blob, GUID and
		' GlobalID fields are dropped, Shape_Area/Shape.Area is kept only for Polygon output and
		' Shape_Length/Shape.Length only for Polygon or Polyline, and each kept field is a clone
		' given a dBASE-style name. Each source name → new name pair is added to fieldDic, which
		' must not already hold that source name, because Dictionary.Add raises on a duplicate and
		' the method then logs and returns Nothing.
		Dim i As Integer
		Dim j As Integer
		Dim newF As Integer
		Dim addField As Boolean
		Dim nFields As ESRI.ArcGIS.Geodatabase.IFields
		Dim pNewFields As IFields
		Dim newFieldNames As New List(Of String)
		Dim newName As String
		Dim pField As IField
		Dim pClone As IClone
		Dim pCloneField As IField
		Dim pFieldEdit As IFieldEdit
		Dim pNewFieldsEdit As IFieldsEdit
		Dim bError As Boolean
		Try
			' dFields maps field index → name proposed by the workspace's field checker. It is
			' read only when bError is True, which ET_FixFieldNames sets only after building the
			' dictionary, so a Nothing result is never indexed.
			Dim dFields = ET_FixFieldNames(sOutFName, pFields, bError)
			pNewFields = New Fields
			pNewFieldsEdit = pNewFields
			newF = 0
			''Counting the fields to export
			For i = 0 To pFields.FieldCount - 1
				pField = pFields.Field(i)
				If (Not (pField.Type = esriFieldType.esriFieldTypeRaster) And _
				 Not (pField.Type = esriFieldType.esriFieldTypeBlob) And _
				  Not (pField.Type = esriFieldType.esriFieldTypeGUID) And _
				   Not (pField.Type = esriFieldType.esriFieldTypeGlobalID)) Then
					If UCase(pField.Name) = "SHAPE_AREA" Or UCase(pField.Name) = "SHAPE.AREA" Then
						If sOutType = "Polygon" Then
							newF = newF + 1
						End If
					ElseIf UCase(pField.Name) = "SHAPE_LENGTH" Or UCase(pField.Name) = "SHAPE.LENGTH" Then
						If sOutType = "Polygon" Or sOutType = "Polyline" Then
							newF = newF + 1
						End If
					Else
						newF = newF + 1
					End If
				End If
			Next i
			pNewFieldsEdit.FieldCount = newF
			''End Counting
			newF = 0
			For i = 0 To pFields.FieldCount - 1
				pField = pFields.Field(i)
				If (Not (pField.Type = esriFieldType.esriFieldTypeRaster) And _
				 Not (pField.Type = esriFieldType.esriFieldTypeBlob) And _
				  Not (pField.Type = esriFieldType.esriFieldTypeGUID) And _
				   Not (pField.Type = esriFieldType.esriFieldTypeGlobalID)) Then
					addField = False
					If UCase(pField.Name) = "SHAPE_AREA" Or UCase(pField.Name) = "SHAPE.AREA" Then
						If sOutType = "Polygon" Then
							addField = True
						End If
					ElseIf UCase(pField.Name) = "SHAPE_LENGTH" Or UCase(pField.Name) = "SHAPE.LENGTH" Then
						If sOutType = "Polygon" Or sOutType = "Polyline" Then
							addField = True
						End If
					Else
						addField = True
					End If

					If addField Then
						Dim nNewName = pField.Name
						Dim sNew As String
						If bError Then
							If dFields.ContainsKey(i) Then
								sNew = dFields(i)
							Else
								sNew = nNewName
							End If
						Else
							sNew = nNewName
						End If
						' Names over 10 characters are cut to 10, the dBASE limit, e.g.
						' POPULATION_2010 → POPULATION, and dots become underscores. A clash with
						' an earlier name is resolved with the first 8 characters plus a counter,
						' POPULATI1, POPULATI2, ..., which stops after 98 and keeps the last
						' candidate.
						If Len(sNew) > 10 Then
							'Check if the name is unique
							newName = Left(sNew, 10)
							If InStr(newName, ".") <> 0 Then
								newName = Replace(newName, ".", "_")
							End If
							If newFieldNames.Contains(newName) Then
								j = 1
								While newFieldNames.Contains(newName)
									newName = Left(sNew, 8) & j
									j = j + 1
									If j > 98 Then Exit While
								End While
							End If
						Else
							' Short names keep their length but go through the same dot
							' replacement and clash resolution.
							newName = sNew
							If InStr(newName, ".") <> 0 Then
								newName = Replace(newName, ".", "_")
							End If
							If newFieldNames.Contains(newName) Then
								j = 1
								While newFieldNames.Contains(newName)
									newName = Left(sNew, 8) & j
									j = j + 1
									If j > 98 Then Exit While
								End While
							End If
						End If
						newFieldNames.Add(newName)
						' fieldDic is keyed by the original source name, not the checker's
						' proposal, because the insert routines look values up by the source
						' feature's field names.
						fieldDic.Add(nNewName, newName)
						pClone = pField
						pCloneField = pClone.Clone
						pFieldEdit = pCloneField
						pFieldEdit.Name = newName
						pNewFieldsEdit.Field(newF) = pCloneField
						newF = newF + 1
					End If
				End If
			Next
			Dim uid = New ESRI.ArcGIS.esriSystem.UIDClass
			uid.Generate()
			Return pNewFields
		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_ConvertToDbfFieldsChangeType")
			Return Nothing
		End Try
	End Function
	''' <summary>
	''' Geodatabase version of ET_ConvertToDbfFieldsChangeType: no field types are dropped and no
	''' length limit applies; only the Shape_Area and Shape_Length rules for sOutType, the checker's
	''' proposed names and dot-to-underscore replacement are applied. Clashing names are not
	''' renumbered, and fieldDic keeps any mapping it already has for a source name instead of
	''' raising. Errors return Nothing without a log entry.
	''' </summary>
	Friend Function ET_ConvertToPGDBFieldsChangeType(pFields As IFields, ByRef fieldDic As Dictionary(Of String, String), _
	sOutType As String, sOutFName As String) As IFields

		Dim i As Integer
		Dim j As Integer
		Dim newF As Integer
		Dim addField As Boolean
		Dim pNewFields As IFields
		Dim newFieldNames As New List(Of String)
		Dim newName As String
		Dim pField As IField
		Dim pClone As IClone
		Dim pCloneField As IField
		Dim pFieldEdit As IFieldEdit
		Dim pNewFieldsEdit As IFieldsEdit
		Dim bError As Boolean
		Dim w As Long
		Try
			Dim dFields = ET_FixFieldNames(sOutFName, pFields, bError)
			newF = 0
			''Counting the fields to export
			For i = 0 To pFields.FieldCount - 1
				pField = pFields.Field(i)
				If UCase(pField.Name) = "SHAPE_AREA" Or UCase(pField.Name) = "SHAPE.AREA" Then
					If sOutType = "Polygon" Then
						newF = newF + 1
					End If
				ElseIf UCase(pField.Name) = "SHAPE_LENGTH" Or UCase(pField.Name) = "SHAPE.LENGTH" Then
					If sOutType = "Polygon" Or sOutType = "Polyline" Then
						newF = newF + 1
					End If
				Else
					newF = newF + 1
				End If
			Next i
			w = 1
			pNewFields = New Fields
			pNewFieldsEdit = pNewFields
			pNewFieldsEdit.FieldCount = newF
			''End Counting
			w = 11
			newF = 0
			For i = 0 To pFields.FieldCount - 1
				pField = pFields.Field(i)
				addField = False
				w = 12
				If UCase(pField.Name) = "SHAPE_AREA" Or UCase(pField.Name) = "SHAPE.AREA" Then
					If sOutType = "Polygon" Then
						addField = True
					End If
				ElseIf UCase(pField.Name) = "SHAPE_LENGTH" Or UCase(pField.Name) = "SHAPE.LENGTH" Then
					If sOutType = "Polygon" Or sOutType = "Polyline" Then
						addField = True
					End If
				Else
					addField = True
				End If
				w = 13
				If addField Then
					Dim nNewName = pField.Name
					Dim sNew As String
					If bError Then
						If dFields.ContainsKey(i) Then
							sNew = dFields(i)
						Else
							sNew = nNewName
						End If
					Else
						sNew = nNewName
					End If
					Dim outst As String = sNew

					w = 2
					If InStr(outst, ".") <> 0 Then
						outst = Replace(outst, ".", "_")
					End If
					w = 21
					If Not newFieldNames.Contains(outst) Then
						newFieldNames.Add(outst)
					End If
					w = 22
					' ContainsKey guards the Add, so a dictionary reused across calls keeps its
					' first mapping for each source name.
					If Not fieldDic.ContainsKey(nNewName) Then
						fieldDic.Add(nNewName, outst)
					End If
					w = 23
					pClone = pField
					pCloneField = pClone.Clone
					pFieldEdit = pCloneField
					pFieldEdit.Name = outst
					w = 24
					pNewFieldsEdit.Field(newF) = pCloneField
					newF = newF + 1
					w = 3
				End If
			Next
			w = 4
			Dim uid = New ESRI.ArcGIS.esriSystem.UIDClass
			uid.Generate()
			Return pNewFields
		Catch ex As Exception
			Return Nothing
		End Try
	End Function


	''' <summary>
	''' Change the field names for a shapefile determined by sOutFName
	''' </summary>
	''' <param name="sOutFName">string: Full name of the shapefile as output name</param>
	''' <param name="pFields">Feature class fields as IFields</param>
	''' <param name="bError">ByRef. Returns True if additional error with the field names (not only length)</param>
	''' <returns>Dictionary (Integer Index Field, String New Field Name)</returns>
	''' <remarks>Output name: C:\TinTest\tin_export.shp New field names for the features in tin_export.dbf</remarks>
	Friend Function ET_FixFieldNames(ByVal sOutFName As String, pFields As IFields, ByRef bError As Boolean) As Dictionary(Of Integer, String)
		Dim oWS As IFeatureWorkspace
		Dim pFieldChecker As IFieldChecker
		Dim pErrors As IEnumFieldError = Nothing
		Dim pFieldError As IFieldError
		Dim pValidFields As IFields = Nothing
		Dim dFieldNames As New Dictionary(Of Integer, String)
		Try
			Dim pWS As IWorkspace
			' The workspace is opened from the path's parent (folder, .mdb or .gdb), so that
			' parent has to exist; otherwise the method returns Nothing with bError False and
			' callers keep the original names.
			pWS = ET_GetWorkspaceFromString(sOutFName)
			If pWS Is Nothing Then
				bError = False
				Return Nothing
			End If
			' FieldChecker validates pFields against the rules of the target workspace and hands
			' back an error enumerator plus a corrected set of fields; each error's FieldIndex is
			' used as the position of the corrected name in pValidFields.
			pFieldChecker = New FieldChecker
			pFieldChecker.InputWorkspace = pWS
			pFieldChecker.ValidateWorkspace = pWS
			pFieldChecker.Validate(pFields, pErrors, pValidFields)
			bError = False
			If Not pErrors Is Nothing Then
				pErrors.Reset()
				pFieldError = pErrors.Next
				While Not pFieldError Is Nothing
					' A field with several errors is recorded once, with its corrected name.
					If Not dFieldNames.ContainsKey(pFieldError.FieldIndex) Then
						dFieldNames.Add(pFieldError.FieldIndex, pValidFields.Field(pFieldError.FieldIndex).Name)
					End If
					pFieldError = pErrors.Next
				End While
				' bError turns True whenever an enumerator comes back, even one with no entries;
				' callers then fall back to the original name for any index not in the dictionary.
				bError = True
			End If
			Return dFieldNames
		Catch ex As Exception
			Dim retS As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retS, "ET_FixFieldNames")
			bError = False
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Opens the workspace that would contain sOutFName, the part before the last backslash: a
	''' folder for shapefiles, the .mdb or .gdb path for geodatabases. The class itself need not
	''' exist, which is why the export routines use this to reach the place where they create one.
	''' Unknown types return Nothing without logging; exceptions are logged and return Nothing.
	''' </summary>
	Friend Function ET_GetWorkspaceFromString(ByVal sOutFName As String) As IFeatureWorkspace
		Dim nFWS As IFeatureWorkspace
		Dim pWorkspaceFactory As IWorkspaceFactory
		Dim sFile = ""
		Dim sName = ""
		Try
			Dim sType = ETS_Utils.ET_DatasourceTypeDetail(sOutFName)
			' Here sFile receives the workspace path and sName the dataset name.
			Dim strFilePath = ET_PathAndNameFromString(sOutFName, sFile, sName)
			Dim retIFile As String
			Dim t As Type
			Dim obj As Object
			If sType = "Shapefile" Then
				obj = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
				nFWS = CType(pWorkspaceFactory.OpenFromFile(sFile, 0), IFeatureWorkspace)
				Return nFWS
			ElseIf sType = "PGDB" Then
				obj = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			ElseIf sType = "FGDB" Then
				obj = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
				pWorkspaceFactory = CType(obj, IWorkspaceFactory)
			Else
				Return Nothing
			End If
			nFWS = CType(pWorkspaceFactory.OpenFromFile(sFile, 0), IFeatureWorkspace)
			Return nFWS

		Catch ex As Exception
			Dim retIFile As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retIFile, "ET_GetWorkspaceFromString")
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Checks if the input feature class has a global ID field
	''' Checks if the output feature class has a Global ID field
	''' If it doesn't exists, adds a global ID field (preserve edit info)
	''' </summary>
	''' <param name="pInFC">Input feature class</param>
	''' <param name="pOutFC">Output Feature Class</param>
	''' <remarks></remarks>
	Friend Sub ET_CheckAddGlobalID(ByVal pInFC As IFeatureClass, pOutFC As IFeatureClass)
		Try
			Dim pInFields As IFields = pInFC.Fields
			Dim pField As IField
			Dim bHasGlobal As Boolean = False
			For i = 0 To pInFields.FieldCount - 1
				pField = pInFields.Field(i)
				If pField.Type = esriFieldType.esriFieldTypeGlobalID Then
					bHasGlobal = True
				End If
			Next i

			' Only the input is inspected: when any of its fields has the GlobalID type, a field
			' named Globalid is added to pOutFC through IClassSchemaEdit3, and errors are logged,
			' not passed on.
			If Not (bHasGlobal) Then Return

			Dim pCschemaEdit3 As IClassSchemaEdit3
			pCschemaEdit3 = pOutFC
			pCschemaEdit3.AddGlobalID("Globalid")

		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_CheckAddGlobalID")
		End Try
	End Sub

	''' <summary>
	''' Writes one feature to pInsertFeatureCursor: pGeometry becomes the buffer's shape and each
	''' source attribute is copied to the output field fieldDic maps it to. It differs from
	''' ET_InsertFeature by testing Editable on the source field instead of the target and by having
	''' no skip list; an error on any field abandons the insert for this feature after logging the
	''' field name.
	''' </summary>
	Friend Sub ET_InsertFeature_old(ByVal pInsertFeatureCursor As IFeatureCursor, ByVal pInsertFeatureBuffer As IFeatureBuffer, ByVal pOrigFeature As IFeature, _
	ByVal pGeometry As IGeometry, etIdi As Integer, fieldDic As Dictionary(Of String, String), sOutputType As String)
		Dim i As Integer
		Dim pF As IField = Nothing

		Try

			''3. Insert Feature
			pInsertFeatureBuffer.Shape = pGeometry
			Dim pTheFields As IFields
			pTheFields = pOrigFeature.Fields
			Dim pFt As IFeature
			For i = 0 To pTheFields.FieldCount - 1
				pF = pTheFields.Field(i)
				If pF.Type = esriFieldType.esriFieldTypeOID Then
					If pOrigFeature.HasOID Then
						' The source OID goes into the ET_ID slot at index etIdi; -1 means there
						' is no such slot.
						If etIdi <> -1 Then
							pInsertFeatureBuffer.Value(etIdi) = pOrigFeature.OID
						End If
					End If
				Else
					If fieldDic.ContainsKey(pF.Name) Then
						Dim idField As Integer = pInsertFeatureBuffer.Fields.FindField(fieldDic(pF.Name))
						If idField <> -1 Then
							If (Not pF.Type = esriFieldType.esriFieldTypeGeometry) And _
							 pF.Editable = True _
							 AndAlso Not pF.Name = "ET_ID" Then
								' For shapefile targets, nulls are replaced by type: 0 for
								' esriFieldType values below 4 (SmallInteger, Integer, Single,
								' Double), an empty string for strings and the current date/time
								' for dates; nulls of other types are not written.
								If sOutputType = "Shapefile" Then
									If IsDBNull(pOrigFeature.Value(i)) Then
										If CInt(pOrigFeature.Fields.Field(i).Type) < 4 Then
											pInsertFeatureBuffer.Value(idField) = 0
										ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then
											pInsertFeatureBuffer.Value(idField) = String.Empty
										ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeDate Then
											pInsertFeatureBuffer.Value(idField) = Date.Now
										End If
									Else
										pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
									End If
								Else
									pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
								End If
							End If
						End If
					End If
				End If
			Next i
			pInsertFeatureCursor.InsertFeature(pInsertFeatureBuffer)

		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_InsertFeature " & pF.Name)
		End Try
	End Sub

	''' <summary>
	''' Copies one source feature into an insert cursor: the buffer gets pGeometry as its shape, the
	''' source OID goes to field etIdi unless that is -1, and each other source field listed in
	''' fieldDic is written to the output field it maps to, provided that field exists and is
	''' editable, the source is not a geometry field and is not itself named ET_ID. A target field
	''' not assigned in a call keeps whatever the buffer already held, which matters when one buffer
	''' is reused, as ET_ExportAny does. A caught error is logged with the current field name and
	''' the insert is abandoned.
	''' </summary>
	Friend Sub ET_InsertFeature(ByRef pInsertFeatureCursor As IFeatureCursor, ByRef pInsertFeatureBuffer As IFeatureBuffer, ByRef pOrigFeature As IFeature,
	ByVal pGeometry As IGeometry, etIdi As Integer, ByRef fieldDic As Dictionary(Of String, String), sOutputType As String,
	Optional ByRef scipList As List(Of String) = Nothing)
		Dim i As Integer
		Dim pF As IField = Nothing

		Try
			' A Nothing scipList is replaced with an empty list; because the parameter is ByRef,
			' the caller's variable receives that list too.
			If scipList Is Nothing Then scipList = New List(Of String)
			''3. Insert Feature
			pInsertFeatureBuffer.Shape = pGeometry
			Dim pTheFields As IFields
			pTheFields = pOrigFeature.Fields
			For i = 0 To pTheFields.FieldCount - 1
				pF = pTheFields.Field(i)
				If pF.Type = esriFieldType.esriFieldTypeOID Then
					If pOrigFeature.HasOID Then
						If etIdi <> -1 Then
							pInsertFeatureBuffer.Value(etIdi) = pOrigFeature.OID
						End If
					End If
				Else
					' The source name is upper-cased before the lookup, so scipList entries have
					' to be upper case to match.
					If scipList.Contains(UCase(pF.Name)) Then Continue For
					If fieldDic.ContainsKey(pF.Name) Then
						Dim idField As Integer = pInsertFeatureBuffer.Fields.FindField(fieldDic(pF.Name))
						If idField <> -1 Then
							' Editability is checked on the target field, so target fields the
							' workspace maintains itself are not written.
							Dim newF = pInsertFeatureBuffer.Fields.Field(idField)
							If (Not pF.Type = esriFieldType.esriFieldTypeGeometry) And
							   newF.Editable = True _
							 And Not pF.Name = "ET_ID" Then
								If sOutputType = "Shapefile" Then
									If IsDBNull(pOrigFeature.Value(i)) Then
										' esriFieldType values below 4 are SmallInteger, Integer,
										' Single and Double; for shapefile targets a null in one
										' of them becomes 0, a null string becomes empty and a
										' null date becomes Date.Now, while nulls of other types
										' are not written.
										If CInt(pOrigFeature.Fields.Field(i).Type) < 4 Then
											pInsertFeatureBuffer.Value(idField) = 0
										ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then
											pInsertFeatureBuffer.Value(idField) = String.Empty
										ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeDate Then
											pInsertFeatureBuffer.Value(idField) = Date.Now
										End If
									Else
										pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
									End If
								Else
									' Geodatabase targets receive the value as is, nulls included.
									pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
								End If
							End If
						End If
					End If
				End If
			Next i

			pInsertFeatureCursor.InsertFeature(pInsertFeatureBuffer)

		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_InsertFeature " & If(pF Is Nothing, "", pF.Name))
		End Try
	End Sub

	''' <summary>
	''' Input insert feature cursor and buffer and features to insert
	''' Original feature is the one that will be cloned and inserted into the new feature class
	''' </summary>
	''' <param name="pInsertFeatureCursor">Output insert feature cursor</param>
	''' <param name="pInsertFeatureBuffer">Output feature buffer</param>
	''' <param name="pOrigFeature">Feature from source feature class</param>
	''' <param name="pGeometry">Clipped/Split geometry</param>
	''' <param name="etIdi">Field index for ET_ID</param>
	''' <remarks></remarks>
	Friend Sub ET_InsertFeatureSplitAtt(ByVal pInsertFeatureCursor As IFeatureCursor, ByVal pInsertFeatureBuffer As IFeatureBuffer, _
			ByVal pOrigFeature As IFeature, ByVal pGeometry As IGeometry, etIdi As Integer, _
			fieldDic As Dictionary(Of String, String), fDic As Dictionary(Of String, String), sOutputType As String)
		' Like ET_InsertFeature, but a value can be scaled or blanked per field: fDic maps source
		' field names to "Proportion" or "Empty", and any other entry, or a field not in fDic,
		' copies the value unchanged. There is no skip list, and Editable is checked on the target
		' field.
		Dim i As Integer
		Dim pF As IField = Nothing
		''Calculate proportion
		Dim prop As Double = 1
		Try
			'' get the proportion of the new geometry in the old geometry
			If fDic Is Nothing Then
				prop = 1
			Else
				' prop is the share of the original geometry that pGeometry keeps, by length for
				' polylines and by area for polygons, e.g. a 50 m² piece of a 200 m² polygon gives
				' 0.25. A zero original size, a change of geometry type, points, multipoints or a
				' Nothing fDic all leave prop at 1.
				If pGeometry.GeometryType = pOrigFeature.Shape.GeometryType Then
					If pGeometry.GeometryType = esriGeometryType.esriGeometryPolyline Then
						Dim pOrigLine As IPolyline = pOrigFeature.Shape
						Dim pNewLine As IPolyline = pGeometry
						If pOrigLine.Length = 0 Then
							prop = 1
						Else
							prop = pNewLine.Length / pOrigLine.Length
						End If

					ElseIf pGeometry.GeometryType = esriGeometryType.esriGeometryPolygon Then
						Dim pOrigArea As IArea = pOrigFeature.Shape
						Dim pNewArea As IArea = pGeometry
						If pOrigArea.Area = 0 Then
							prop = 1
						Else
							prop = pNewArea.Area / pOrigArea.Area
						End If

					ElseIf pOrigFeature.Shape.GeometryType = esriGeometryType.esriGeometryMultipoint Then
						prop = 1
					End If
				Else
					prop = 1
				End If
			End If

			pInsertFeatureBuffer.Shape = pGeometry
			Dim pTheFields As IFields
			Dim pFt As IFeature
			pTheFields = pOrigFeature.Fields
			Dim idField As Integer
			For i = 0 To pTheFields.FieldCount - 1
				pF = pTheFields.Field(i)
				If pF.Type = esriFieldType.esriFieldTypeOID Then
					If pOrigFeature.HasOID Then
						If etIdi <> -1 Then
							pInsertFeatureBuffer.Value(etIdi) = pOrigFeature.OID
						End If
					End If
				Else
					If fieldDic.ContainsKey(pF.Name) Then
						idField = pInsertFeatureBuffer.Fields.FindField(fieldDic(pF.Name))
						If idField <> -1 Then
							Dim newF = pInsertFeatureBuffer.Fields.Field(idField)
							If (Not pF.Type = esriFieldType.esriFieldTypeGeometry) And
								newF.Editable = True AndAlso Not pF.Name = "ET_ID" Then
								' Shapefile targets replace nulls first (0, empty string or
								' Date.Now by type), before any fDic rule is looked at; only
								' non-null values go on to the fDic rules.
								If sOutputType = "Shapefile" Then
									''SPLIT FIELDS
									If IsDBNull(pOrigFeature.Value(i)) Then
										If CInt(pOrigFeature.Fields.Field(i).Type) < 4 Then
											pInsertFeatureBuffer.Value(idField) = 0
										ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then
											pInsertFeatureBuffer.Value(idField) = String.Empty
										ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeDate Then
											pInsertFeatureBuffer.Value(idField) = Date.Now
										End If
									Else
										'' Multiply by prop if chosen
										If Not fDic Is Nothing AndAlso fDic.ContainsKey(pF.Name) Then
											' Proportion scales only Double fields, e.g. 80 × 0.25
											' = 20; integers and other types are copied unchanged.
											If fDic(pF.Name) = "Proportion" Then
												If pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeDouble Then
													pInsertFeatureBuffer.Value(idField) = CDbl(pOrigFeature.Value(i)) * prop
												Else
													pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
												End If
											ElseIf fDic(pF.Name) = "Empty" Then
												' Empty writes the same type-based blanks as the
												' null case: 0, an empty string or the current
												' date/time, and nothing for other types.
												If CInt(pOrigFeature.Fields.Field(i).Type) < 4 Then
													pInsertFeatureBuffer.Value(idField) = 0
												ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then
													pInsertFeatureBuffer.Value(idField) = String.Empty
												ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeDate Then
													pInsertFeatureBuffer.Value(idField) = Date.Now
												End If
											Else
												pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
											End If
										Else
											pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
										End If
									End If
								Else
									''SPLIT FIELDS not Shapefile
									If Not fDic Is Nothing AndAlso fDic.ContainsKey(pF.Name) Then
										' For geodatabase targets a null Double under Proportion
										' is copied as null instead of scaled, and nulls under the
										' other rules pass through unchanged.
										If fDic(pF.Name) = "Proportion" Then
											If pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeDouble Then
												If IsDBNull(pOrigFeature.Value(i)) Then
													pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
												Else
													pInsertFeatureBuffer.Value(idField) = CDbl(pOrigFeature.Value(i)) * prop
												End If
											Else
												pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
											End If
										ElseIf fDic(pF.Name) = "Empty" Then
											If CInt(pOrigFeature.Fields.Field(i).Type) < 4 Then
												pInsertFeatureBuffer.Value(idField) = 0
											ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then
												pInsertFeatureBuffer.Value(idField) = String.Empty
											ElseIf pOrigFeature.Fields.Field(i).Type = esriFieldType.esriFieldTypeDate Then
												pInsertFeatureBuffer.Value(idField) = Date.Now
											End If
										Else
											pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
										End If
									Else
										pInsertFeatureBuffer.Value(idField) = pOrigFeature.Value(i)
									End If
								End If
							End If
						End If
					End If
				End If
			Next i

			pInsertFeatureCursor.InsertFeature(pInsertFeatureBuffer)

		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_InsertFeatureSplitAtt " & If(pF Is Nothing, "", pF.Name))
		End Try
	End Sub

	''' <summary>
	''' Get string with feature class workspace connection string
	''' </summary>
	''' <param name="pFC">Feature class object</param>
	''' <returns>String or Empty String</returns>
	''' <remarks></remarks>
	Public Function ET_WSNameAsString(pFC As IFeatureClass) As String
		Try
			Dim pDS As IDataset = pFC
			Dim pWS As IWorkspace = pDS.Workspace
			' PathName is the workspace's file-system path, e.g. the folder of a shapefile or the
			' .gdb/.mdb path; any error returns an empty string.
			Return pWS.PathName
		Catch
			Return ""
		End Try
	End Function


	''' <summary>
	''' Copies every field of pFields, geometry and OID included, into a new IFields of the same
	''' size and order, renaming each to the checker's proposal when ET_FixFieldNames reported
	''' errors and replacing dots with underscores, e.g. parcels.owner becomes parcels_owner.
	''' fieldDic receives source name → new name, keeping any mapping already present. Clashing
	''' names are left as they are.
	''' </summary>
	Public Function ET_ConvertToPGDBFields(pFields As IFields, ByRef fieldDic As Dictionary(Of String, String), sOutFName As String) As IFields
		Dim i As Integer
		Dim pNewFields As IFields
		Dim newName As String
		Dim pField As IField
		Dim pClone As IClone
		Dim pCloneField As IField
		Dim pFieldEdit As IFieldEdit
		Dim bError As Boolean
		Try
			Dim dFields = ET_FixFieldNames(sOutFName, pFields, bError)
			pNewFields = New Fields
			Dim pFieldsEdit = CType(pNewFields, IFieldsEdit)
			' Same count as the source, so slot i always holds the clone of source field i.
			pFieldsEdit.FieldCount = pFields.FieldCount
			Dim newFieldNames As New List(Of String)
			For i = 0 To pFields.FieldCount - 1
				pField = pFields.Field(i)
				newName = pField.Name
				Dim sNew As String
				If bError Then
					If dFields.ContainsKey(i) Then
						sNew = dFields(i)
					Else
						sNew = newName
					End If
				Else
					sNew = newName
				End If
				newName = sNew
				If InStr(newName, ".") <> 0 Then newName = Replace(newName, ".", "_")
				If Not newFieldNames.Contains(newName) Then
					newFieldNames.Add(newName)
				End If
				If Not fieldDic.ContainsKey(pField.Name) Then
					fieldDic.Add(pField.Name, newName)
				End If
				pClone = pField
				pCloneField = pClone.Clone
				pFieldEdit = pCloneField
				pFieldEdit.Name = newName
				pFieldsEdit.Field(i) = pCloneField
			Next i
			Dim uid = New ESRI.ArcGIS.esriSystem.UIDClass
			uid.Generate()
			Return pNewFields
		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_ConvertToPGDBFields")
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Change field names to valid dBASE field names
	''' </summary>
	''' <param name="pFields"></param>
	''' <remarks></remarks>
	Public Function ET_ConvertToDbfFields(pFields As IFields, ByRef fieldDic As Dictionary(Of String, String), sOutFName As String) As IFields

		Dim i As Integer
		Dim j As Integer
		Dim newF As Integer
		Dim pNewFields As IFields
		Dim newName As String
		Dim pField As IField
		Dim pClone As IClone
		Dim pCloneField As IField
		Dim pFieldEdit As IFieldEdit
		Dim bError As Boolean
		Try
			Dim dFields = ET_FixFieldNames(sOutFName, pFields, bError)
			Dim fieldCount As Integer
			Dim newFieldNames As New List(Of String)
			pNewFields = New Fields
			Dim pFieldsEdit = CType(pNewFields, IFieldsEdit)
			''Counting the fields to export
			fieldCount = 0
			' Only raster, blob, GUID and GlobalID fields are dropped here; unlike
			' ET_ConvertToDbfFieldsChangeType, Shape_Area and Shape_Length are kept for every
			' geometry type. The count pass and the fill pass must keep the same filter because
			' FieldCount fixes the number of slots.
			For i = 0 To pFields.FieldCount - 1
				pField = pFields.Field(i)
				If (Not (pField.Type = esriFieldType.esriFieldTypeRaster) And _
				 Not (pField.Type = esriFieldType.esriFieldTypeBlob) And _
				  Not (pField.Type = esriFieldType.esriFieldTypeGUID) And _
				   Not (pField.Type = esriFieldType.esriFieldTypeGlobalID)) Then
					fieldCount = fieldCount + 1
				End If
			Next i
			pFieldsEdit.FieldCount = fieldCount

			''End Counting
			newF = 0

			''CHANGE NAMES
			Dim newFldName As String = String.Empty
			For i = 0 To pFields.FieldCount - 1
				pField = pFields.Field(i)
				If (Not (pField.Type = esriFieldType.esriFieldTypeRaster) And _
				   Not (pField.Type = esriFieldType.esriFieldTypeBlob) And _
					Not (pField.Type = esriFieldType.esriFieldTypeGUID) And _
					 Not (pField.Type = esriFieldType.esriFieldTypeGlobalID)) Then
					newName = pField.Name
					Dim sNew As String
					If bError Then
						If dFields.ContainsKey(i) Then
							sNew = dFields(i)
						Else
							sNew = newName
						End If
					Else
						sNew = newName
					End If
					' Same 10-character cut, dot replacement and 8-characters-plus-counter clash
					' resolution as in ET_ConvertToDbfFieldsChangeType.
					If Len(sNew) > 10 Then
						'Check if the name is unique
						newFldName = Left(sNew, 10)
						If InStr(newFldName, ".") <> 0 Then
							newFldName = Replace(newFldName, ".", "_")
						End If
						If newFieldNames.Contains(newFldName) Then
							j = 1
							While newFieldNames.Contains(newFldName)
								newFldName = Left(sNew, 8) & j
								j = j + 1
								If j > 98 Then Exit While
							End While
						End If
					Else
						newFldName = sNew
						If InStr(newFldName, ".") <> 0 Then
							newFldName = Replace(newFldName, ".", "_")
						End If
						If newFieldNames.Contains(newFldName) Then
							j = 1
							While newFieldNames.Contains(newFldName)
								newFldName = Left(sNew, 8) & j
								j = j + 1
								If j > 98 Then Exit While
							End While
						End If
					End If
					newFieldNames.Add(newFldName)
					' Add raises if fieldDic already holds this source name, which makes the whole
					' conversion log and return Nothing, so callers pass a dictionary without
					' these names.
					fieldDic.Add(newName, newFldName)
					pClone = pField
					pCloneField = pClone.Clone
					pFieldEdit = pCloneField
					pFieldEdit.Name = newFldName
					pFieldsEdit.Field(newF) = pCloneField
					newF = newF + 1
				End If
			Next

			Dim uid = New ESRI.ArcGIS.esriSystem.UIDClass
			uid.Generate()

			Return pNewFields
		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_ConvertToDbfFields")
			Return Nothing
		End Try
	End Function


	''' <summary>
	''' Copies pInFC and its features to sOutFName (or a temp name when sStatus is "Temp"): the
	''' target must be free, fields are translated by ET_ConvertToDbfFields or
	''' ET_ConvertToPGDBFields (filling fieldDic), the class is created with OID and Shape, the
	''' other fields are added, and each non-empty source geometry is projected to pOutSref and
	''' inserted with its attributes through ET_InsertFeature. The geometry type follows the source,
	''' while Z and M awareness follow bZ and bM. Returns the new class, or Nothing on failure or
	''' cancel; Finally releases cursors and progress dialog in every case.
	''' </summary>
	Friend Function ET_ExportAny(pInFC As IFeatureClass, ByVal sOutFName As String, sStatus As String,
	pOutSref As ISpatialReference, ByRef fieldDic As Dictionary(Of String, String), Optional bZ As Boolean = False, Optional bM As Boolean = False) As IFeatureClass
		Dim w As Long
		Dim pWaitOper As ESRI.ArcGIS.Framework.IProgressDialog2 = Nothing
		Dim pStepProgressor As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
		Dim pTrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
		Dim pInsertCursor As IFeatureCursor = Nothing
		Dim pFeatureBuffer As IFeatureBuffer = Nothing
		Dim pSearchCursor As IFeatureCursor = Nothing

		Dim bContinue As Boolean
		Try
			' bHasZ tells whether the source has Z values; when bZ asks for Z and the source has
			' none, each geometry gets a constant Z of 0 below.
			Dim bHasZ = ETCommon.ET_FCHasZ(pInFC)
			Dim sFullName As String
			Dim sName = ""
			Dim sFile = ""

			Dim sOutDS = ETS_Utils.ET_DatasourceTypeDetail(sOutFName)
			w = 1
			''If the output is temporary, the shapefile is etx_Temp.shp, the PGDB is etx_Temp, the Schema is etx_Temp
			If sStatus = "Temp" Then
				sFullName = ET_GetFullTempName(sOutDS, sOutFName)
			Else
				sFullName = sOutFName
			End If

			Dim sPath = ET_PathAndNameFromString(sFullName, sName, sFile)
			w = 15
			Dim idxShp As Integer
			Dim pFromFields As IFields
			Dim n As Integer
			Dim idxOid As Integer
			Dim pField As IField
			Dim i As Integer

			Dim shapeFieldName As String = pInFC.ShapeFieldName
			idxShp = pInFC.FindField(shapeFieldName)
			Dim nInField As IField = pInFC.Fields.Field(idxShp)
			Dim pGDEf = nInField.GeometryDef
			''**- Checks
			w = 2
			pFromFields = pInFC.Fields
			' Each target type has its own existence test; for geodatabases any True from
			' ET_DoesPGDBFeatureClassExist, including a clash with another dataset or an error in
			' the check, stops the export.
			If sOutDS = "Shapefile" Then
				Dim bshExist = ET_DoesShapeFileExist(sFullName)
				If bshExist Then
					Dim Msg As String = "Could not create a feature class " & sFullName
					Dim sCaption As String = "ET_ExportAny"
					ETLogs.ET_WriteLogEntry(Msg, sCaption)
					Return Nothing
				End If
			ElseIf sOutDS = "FGDB" Then
				Dim bgdbExist As Boolean
				If ET_DoesPGDBFeatureClassExist(sFullName, bgdbExist) Then
					Dim Msg As String = "Could not create a feature class " & sFullName
					Dim sCaption As String = "ET_ExportAny"
					ETLogs.ET_WriteLogEntry(Msg, sCaption)
					Return Nothing
				End If
			Else 'PGDB
				Dim bgdbExist As Boolean
				If ET_DoesPGDBFeatureClassExist(sFullName, bgdbExist) Then
					Dim Msg As String = "Could not create a feature class " & sFullName
					Dim sCaption As String = "ET_ExportAny"
					ETLogs.ET_WriteLogEntry(Msg, sCaption)
					Return Nothing
				End If
			End If

			''Convert to PGDB geometry and fields
			w = 11

			Dim nToFields As IFields

			If sOutDS = "Shapefile" Then
				nToFields = ET_ConvertToDbfFields(pFromFields, fieldDic, sFullName)
			Else
				nToFields = ET_ConvertToPGDBFields(pFromFields, fieldDic, sFullName)
			End If
			If nToFields Is Nothing Then
				Dim Msg As String = "Could not create new feature class"
				Dim sCaption As String = "ET_ExportAny"
				ETLogs.ET_WriteLogEntry(Msg, sCaption)
				Return Nothing
			End If

			''get spatialreference (spatial grid) from input FC   
			Dim FCGeoDataset As IGeoDataset
			Dim pInSref As ISpatialReference

			FCGeoDataset = pInFC
			pInSref = FCGeoDataset.SpatialReference

			''- Create New File
			''Create shapefile based on geometry.

			Dim sGeometryDef As GeometryDef
			Dim sFields As IFields
			Dim sFieldsEdit As IFieldsEdit
			Dim sGeometryDefEdit As IGeometryDefEdit
			Dim outSref As ISpatialReference

			w = 3
			sFields = New Fields
			sFieldsEdit = sFields

			''Define general geometry properties & spatial reference
			sGeometryDef = New GeometryDef()
			sGeometryDefEdit = sGeometryDef
			outSref = pOutSref
			With sGeometryDefEdit
				.GeometryType = pGDEf.GeometryType
				.HasM = bM
				.HasZ = bZ
				' With bZ, the Z domain -1000000..1000000 is set on pOutSref itself (outSref
				' refers to the same object) before it is assigned to the geometry definition and
				' used to project the geometries.
				If bZ Then
					outSref.SetZDomain(-1000000, 1000000)
				End If
				' As in ET_ExportAnyEmpty, an input without a spatial reference gets an
				' UnknownCoordinateSystem even when pOutSref is given.
				If pInSref Is Nothing Then
					.SpatialReference = New UnknownCoordinateSystem
				Else
					.SpatialReference = outSref
				End If
				If sOutDS <> "Shapefile" Then
					.AvgNumPoints = pGDEf.AvgNumPoints
					.GridCount = 0
				End If
			End With

			''Add OID and Shape fields
			sFieldsEdit.FieldCount = 2
			pField = New Field
			Dim sFieldEdit As IFieldEdit = pField
			If sOutDS = "Shapefile" Then
				sFieldEdit.Name = "OID"
			Else
				sFieldEdit.Name = "OBJECTID"
			End If
			sFieldEdit.Type = esriFieldType.esriFieldTypeOID
			sFieldsEdit.Field(0) = pField

			''Insert Shape field
			pField = New Field
			sFieldEdit = pField
			sFieldEdit.Name = (pInFC.ShapeFieldName)
			sFieldEdit.Type = (esriFieldType.esriFieldTypeGeometry)
			sFieldEdit.GeometryDef = (sGeometryDef)
			sFieldsEdit.Field(1) = pField

			w = 4
			Dim pWSF As IFeatureWorkspace = ET_GetWorkspaceFromString(sFullName)
			If pWSF Is Nothing Then Return Nothing
			Dim newFc As IFeatureClass = pWSF.CreateFeatureClass(sFile, sFields, Nothing, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")
			If newFc Is Nothing Then
				Dim Msg As String = "Could not create a feature class"
				Dim sCaption As String = "ET_ExportAny"
				ETLogs.ET_WriteLogEntry(Msg, sCaption)
				Return Nothing
			End If

			w = 6
			For i = 0 To nToFields.FieldCount - 1
				pField = nToFields.Field(i)
				If (Not (pField.Type = esriFieldType.esriFieldTypeGeometry) And _
				   Not (pField.Type = esriFieldType.esriFieldTypeOID) And _
					Not (pField.Type = esriFieldType.esriFieldTypeGUID) And _
					 Not (pField.Type = esriFieldType.esriFieldTypeGlobalID)) Then

					If newFc.FindField(pField.Name) = -1 Then
						Dim oFieldClone As ESRI.ArcGIS.esriSystem.IClone
						Dim clonef As IField
						' esriFieldType values above 5 that reach here, such as Blob, Raster or
						' XML, are cloned through IClone; the basic types SmallInteger to Date are
						' rebuilt by ET_CloneField, which fills in default precision and scale. A
						' field ET_CloneField cannot build is skipped.
						If pField.Type > 5 Then
							oFieldClone = pField
							clonef = oFieldClone.Clone
						Else
							clonef = ET_CloneField(pField)
						End If
						If Not clonef Is Nothing Then
							newFc.AddField(clonef)
						End If

					End If
				End If
			Next i
			''Add globalID
			If sOutDS <> "Shapefile" Then
				ET_CheckAddGlobalID(pInFC, newFc)
			End If
			w = 7
			' etIdx stays -1, so ET_InsertFeature copies no source OID into an ET_ID slot.
			Dim etIdx As Integer = -1
			Dim featCount As Integer = pInFC.FeatureCount(Nothing)
			Dim sTit As String = "ET Surface ==> Export"
			Dim sDesc As String = "Exporting ..."
			' nStep is how many features pass between progress updates; the update also reads the
			' cancel state, so a cancel is only noticed on those features.
			Dim nStep As Integer = ETCommon.ET_GetStep(featCount)
			''Start Progressor
			bContinue = ETCommon.ET_GetProgressor(pWaitOper, pStepProgressor, pTrackCancel, featCount, nStep, sTit, sDesc, True)
			''Get search cursor 
			pSearchCursor = pInFC.Search(Nothing, False)
			Dim pSearchFeature As IFeature
			' Searching with recycling set to False gives a separate feature object for each row,
			' which ET_InsertFeature then reads field by field.
			pSearchFeature = pSearchCursor.NextFeature()
			''get insert cursors/buffers
			pInsertCursor = newFc.Insert(True)
			' The insert cursor is opened with buffering (Insert(True)) and one feature buffer is
			' reused for every feature.
			pFeatureBuffer = newFc.CreateFeatureBuffer()
			Dim c As Integer = 0
			w = 8
			While Not (pSearchFeature Is Nothing)

				''Step progressor, get out on cancel
				If c Mod nStep = 0 Then
					pStepProgressor.Message = c.ToString & " of " & featCount.ToString & " Features processed"
					bContinue = pTrackCancel.Continue
					pStepProgressor.Step()
					If Not bContinue Then Exit While
				End If

				Dim outGeom = pSearchFeature.Shape
				w = 83
				''Test if input is empty
				If Not outGeom.IsEmpty Then
					' The source reference is assigned first so that Project converts the geometry
					' from pInSref into outSref.
					outGeom.SpatialReference = pInSref
					outGeom.Project(outSref)
					w = 81
					Dim pMAware As IMAware = outGeom
					pMAware.MAware = bM
					w = 82
					Dim pZaware As IZAware = outGeom
					pZaware.ZAware = bZ
					' A geometry made Z-aware from a source without Z gets Z = 0 at every vertex
					' through SetConstantZ.
					If bZ Then
						If Not bHasZ Then
							Dim zax = CType(outGeom, IZ)
							zax.SetConstantZ(0)
						End If
					End If
					ET_InsertFeature(pInsertCursor, pFeatureBuffer, pSearchFeature, outGeom, etIdx, fieldDic, sOutDS)
				End If
				w = 84
				c = c + 1
				pSearchFeature = pSearchCursor.NextFeature
			End While
			If Not bContinue Then
				Dim Msg As String = "User interrupt"
				Dim sCaption As String = "ET_ExportAny"
				ETLogs.ET_WriteLogEntry(Msg, sCaption)
				Return Nothing
			End If

			w = 9
			Return newFc
		Catch ex As Exception
			Dim retStr As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retStr, "ET_ExportAny w=" & w.ToString)
			Return Nothing
		Finally
			' The cursors and buffer are released and the progress dialog closed here on success,
			' failure and cancel alike.
			ETCommon.ET_ReleaseObject(pInsertCursor)
			ETCommon.ET_ReleaseObject(pFeatureBuffer)
			ETCommon.ET_ReleaseObject(pSearchCursor)
			bContinue = ETCommon.ET_CleanProgressor(pWaitOper, pStepProgressor, pTrackCancel)
		End Try

	End Function

	''' <summary>
	''' Exports only geometry and a link back to the source: the new class has OID, Shape and an
	''' integer field sIDFieldName that receives each source OID, with no other attributes. selList,
	''' when given, limits the export to those OIDs. gDic and fDic, when given, collect each
	''' exported OID's projected geometry and source feature; Dictionary.Add raises on a duplicate
	''' key, so they must not already hold those OIDs or the export fails and returns Nothing. sTit
	''' and sDesc caption the progress dialog.
	''' </summary>
	Friend Function ET_ExportAnyWithID(pInFC As IFeatureClass, ByVal sOutFName As String, sStatus As String, _
	pOutSref As ISpatialReference, sIDFieldName As String, selList As List(Of Integer), gDic As Dictionary(Of Integer, IGeometry), _
	fDic As Dictionary(Of Integer, IFeature), sTit As String, sDesc As String, Optional bZ As Boolean = False, Optional bM As Boolean = False) As IFeatureClass
		Dim w As Long
		Dim pWaitOper As ESRI.ArcGIS.Framework.IProgressDialog2 = Nothing
		Dim pStepProgressor As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
		Dim pTrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
		Dim pInsertCursor As IFeatureCursor = Nothing
		Dim pFeatureBuffer As IFeatureBuffer = Nothing
		Dim pSearchCursor As IFeatureCursor = Nothing
		Dim bContinue As Boolean
		Try
			Dim bHasZ = ETCommon.ET_FCHasZ(pInFC)
			Dim sFullName As String
			Dim sName = ""
			Dim sFile = ""

			' The type comes from ET_DatasourceType here, as in ET_ExportAnyEmpty, and decides the
			' existence test, the OID name and the geometry definition settings.
			Dim sOutDS = ETS_Utils.ET_DatasourceType(sOutFName)
			w = 1
			''If the output is temporary, the shapefile is etx_Temp.shp, the PGDB is etx_Temp, the Schema is etx_Temp
			If sStatus = "Temp" Then
				sFullName = ET_GetFullTempName(sOutDS, sOutFName)
			Else
				sFullName = sOutFName
			End If

			Dim sPath = ET_PathAndNameFromString(sFullName, sName, sFile)
			w = 15
			Dim idxOid As Integer
			Dim pField As IField
			Dim lngOid As Long
			Dim i As Integer
			Dim idField As Integer

			Dim shapeFieldName As String = pInFC.ShapeFieldName
			Dim idxShp As Integer = pInFC.FindField(shapeFieldName)
			Dim nInField As IField = pInFC.Fields.Field(idxShp)
			Dim pGDEf = nInField.GeometryDef
			''**- Checks
			w = 2
			If sOutDS = "Shapefile" Then
				Dim bshExist = ET_DoesShapeFileExist(sFullName)
				If bshExist Then
					Dim Msg As String = "Could not create a feature class"
					Dim sCaption As String = "ET_ExportAnyWithID"
					ETLogs.ET_WriteLogEntry(Msg, sCaption)
					Return Nothing
				End If
			Else
				Dim bgdbExist As Boolean
				If ET_DoesPGDBFeatureClassExist(sFullName, bgdbExist) Then
					Dim Msg As String = "Could not create a feature class"
					Dim sCaption As String = "ET_ExportAnyWithID"
					ETLogs.ET_WriteLogEntry(Msg, sCaption)
					Return Nothing
				End If
			End If

			''get spatialreference (spatial grid) from input FC   
			Dim FCGeoDataset = CType(pInFC, ESRI.ArcGIS.Geodatabase.IGeoDataset)
			Dim pInSref = FCGeoDataset.SpatialReference

			''- Create New File
			''Create shapefile based on geometry.

			Dim sGeometryDef As ESRI.ArcGIS.Geodatabase.GeometryDef
			Dim fields As ESRI.ArcGIS.Geodatabase.Fields = New ESRI.ArcGIS.Geodatabase.Fields()
			Dim sFields As ESRI.ArcGIS.Geodatabase.IFields
			Dim sGeometryDefEdit As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit

			w = 3

			sFields = fields
			Dim sFieldsEdit = CType(fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
			''Define general geometry properties & spatial reference
			sGeometryDef = New ESRI.ArcGIS.Geodatabase.GeometryDef()
			sGeometryDefEdit = sGeometryDef
			With sGeometryDefEdit
				.GeometryType = pGDEf.GeometryType
				If pInSref Is Nothing Then
					.SpatialReference = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem
				Else
					.SpatialReference = pOutSref
				End If
				.HasM = bM
				.HasZ = bZ

				If sOutDS <> "Shapefile" Then
					.AvgNumPoints = pGDEf.AvgNumPoints
					.GridCount = 0
				End If
			End With
			''insert general fields: OID, Shape and the ID field
			sFieldsEdit.FieldCount = 3
			' Three slots are filled: OID at 0, Shape at 1 and the integer ID field at 2.
			pField = New Field
			Dim sFieldEdit As IFieldEdit = pField
			If sOutDS = "Shapefile" Then
				sFieldEdit.Name = "OID"
			Else
				sFieldEdit.Name = "OBJECTID"
			End If
			sFieldEdit.Type = esriFieldType.esriFieldTypeOID
			sFieldsEdit.Field(0) = pField

			''Insert Shape field
			pField = New Field
			sFieldEdit = pField
			sFieldEdit.Name = (pInFC.ShapeFieldName)
			sFieldEdit.Type = (esriFieldType.esriFieldTypeGeometry)
			sFieldEdit.GeometryDef = (sGeometryDef)
			sFieldsEdit.Field(1) = pField
			pField = New Field
			sFieldEdit = pField
			sFieldEdit.Name = sIDFieldName
			sFieldEdit.Type = esriFieldType.esriFieldTypeInteger
			sFieldsEdit.Field(2) = pField
			w = 4
			Dim pWSF As IFeatureWorkspace = ET_GetWorkspaceFromString(sFullName)
			If pWSF Is Nothing Then Return Nothing
			Dim newFc As IFeatureClass = pWSF.CreateFeatureClass(sFile, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")
			If newFc Is Nothing Then
				Dim Msg As String = "Could not create a feature class"
				Dim sCaption As String = "ET_ExportAnyWithID"
				ETLogs.ET_WriteLogEntry(Msg, sCaption)
				Return Nothing
			End If

			w = 6
			If sOutDS <> "Shapefile" Then
				ET_CheckAddGlobalID(pInFC, newFc)
			End If
			w = 7

			' The ID field's index is read from the created class before inserting, and every
			' feature writes its source OID there.
			Dim idFld = newFc.FindField(sIDFieldName)
			Dim featCount As Integer = pInFC.FeatureCount(Nothing)
			Dim nStep As Integer = ETCommon.ET_GetStep(featCount)
			''Start Progressor
			bContinue = ETCommon.ET_GetProgressor(pWaitOper, pStepProgressor, pTrackCancel, featCount, nStep, sTit, sDesc, True)
			Dim bFeatureOk As Boolean = True
			''Get search cursor 
			pSearchCursor = pInFC.Search(Nothing, False)
			Dim pSearchFeature As IFeature
			pSearchFeature = pSearchCursor.NextFeature()
			''get insert cursors/buffers
			pInsertCursor = newFc.Insert(True)
			pFeatureBuffer = newFc.CreateFeatureBuffer()
			Dim c As Integer = 0
			w = 8
			While Not (pSearchFeature Is Nothing)

				''Step progressor, get out on cancel
				If c Mod nStep = 0 Then
					pStepProgressor.Message = c.ToString & " of " & featCount.ToString & " Features processed"
					bContinue = pTrackCancel.Continue
					pStepProgressor.Step()
					If Not bContinue Then Exit While
				End If

				' With selList Nothing, bFeatureOk stays True and every feature is exported; with
				' a list, only features whose OID it contains are.
				If Not selList Is Nothing Then
					If selList.Contains(pSearchFeature.OID) Then
						bFeatureOk = True
					Else
						bFeatureOk = False
					End If
				End If
				If bFeatureOk Then
					Dim outGeom = pSearchFeature.Shape
					w = 80
					''Test if input is empty
					If Not outGeom.IsEmpty Then
						outGeom.SpatialReference = pInSref
						outGeom.Project(pOutSref)

						w = 81
						Dim pMAware As ESRI.ArcGIS.Geometry.IMAware = outGeom
						pMAware.MAware = bM
						w = 82
						Dim pZaware As ESRI.ArcGIS.Geometry.IZAware = outGeom
						pZaware.ZAware = bZ
						w = 83
						If bZ Then
							If Not bHasZ Then
								Dim zax = CType(outGeom, ESRI.ArcGIS.Geometry.IZ)
								zax.SetConstantZ(0)
							End If
						End If
						w = 84
						' The search cursor does not recycle, so each feature stored in fDic is
						' its own object and keeps its values after the cursor moves on.
						If Not fDic Is Nothing Then
							fDic.Add(pSearchFeature.OID, pSearchFeature)
						End If
						w = 85
						If Not gDic Is Nothing Then
							gDic.Add(pSearchFeature.OID, outGeom)
						End If
						w = 86
						' Only the shape and the ID value are set, so both fields of the reused
						' buffer are rewritten for each feature.
						pFeatureBuffer.Shape = outGeom
						pFeatureBuffer.Value(idFld) = pSearchFeature.OID
						w = 87
						pInsertCursor.InsertFeature(pFeatureBuffer)
						w = 88
					End If
				End If
				w = 89
				c = c + 1
				pSearchFeature = pSearchCursor.NextFeature
			End While
			If Not bContinue Then
				Dim Msg As String = "User interrupt"
				Dim sCaption As String = "ET_ExportAnyWithID"
				ETLogs.ET_WriteLogEntry(Msg, sCaption)
				Return Nothing
			End If


			w = 9
			Return newFc
		Catch ex As Exception
			Dim retStr As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retStr, "ET_ExportAnyWithID w=" & w.ToString)
			Return Nothing
		Finally
			ETCommon.ET_ReleaseObject(pInsertCursor)
			ETCommon.ET_ReleaseObject(pFeatureBuffer)
			ETCommon.ET_ReleaseObject(pSearchCursor)
			bContinue = ETCommon.ET_CleanProgressor(pWaitOper, pStepProgressor, pTrackCancel)
		End Try
	End Function

	''' <summary>
	''' Classifies a field of the named map layer as "Num" (small integer, integer, single, double),
	''' "Str", "Dat" or "Unknown" for any other type. An error anywhere, for example when the
	''' lookups fail, is logged and returns an empty string, which callers must tell apart from the
	''' four codes.
	''' </summary>
	Friend Function ET_GetFieldType(ByRef sInLayerName As String, ByRef sFieldName As String) As String
		Try
			Dim pFLay As IFeatureLayer = ETLayers.ET_getLayer(sInLayerName)
			Dim pFClass As IFeatureClass = pFLay.FeatureClass
			Dim idx As Integer = pFClass.FindField(sFieldName)
			Dim pFields As IFields = pFClass.Fields
			Dim pField As IField = pFields.Field(idx)
			Dim iFieldType As Integer = pField.Type
			Select Case iFieldType
				Case esriFieldType.esriFieldTypeSmallInteger,
				esriFieldType.esriFieldTypeInteger,
				esriFieldType.esriFieldTypeSingle,
				esriFieldType.esriFieldTypeDouble
					Return "Num"
				Case esriFieldType.esriFieldTypeString
					Return "Str"
				Case esriFieldType.esriFieldTypeDate
					Return "Dat"
				Case Else
					Return "Unknown"
			End Select
		Catch ex As Exception
			Dim sMessage As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(sMessage, "ET_GetFieldType")
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Builds a new field with the name, type, default value, length, precision and scale of
	''' pInField instead of cloning the COM object, with Editable taken from bEditable. A zero
	''' precision becomes 5 for small integers and 9 for integers; a Single or Double with precision
	''' below 1 gets precision 13 and scale 6. Returns Nothing on any error, which ET_ExportAny
	''' treats as "skip this field".
	''' </summary>
	Friend Function ET_CloneField(ByVal pInField As IField, Optional bEditable As Boolean = True) As IField
		Try

			Dim nOutField As IField = New Field
			Dim outFieldEdit As IFieldEdit = nOutField

			Dim prec As Integer = pInField.Precision
			Dim scale = pInField.Scale
			''Define new field
			If pInField.Type = esriFieldType.esriFieldTypeSmallInteger Then
				If prec = 0 Then prec = 5
			ElseIf pInField.Type = esriFieldType.esriFieldTypeInteger Then
				If prec = 0 Then prec = 9
			ElseIf pInField.Type = esriFieldType.esriFieldTypeDouble Or pInField.Type = esriFieldType.esriFieldTypeSingle Then
				' In a single-line If both statements after Then are conditional, so scale becomes
				' 6 only when the precision was below 1.
				If prec < 1 Then prec = 13 : scale = 6
			Else
				prec = pInField.Precision
				scale = pInField.Scale
			End If
			With outFieldEdit
				.Editable = bEditable
				.Name = (pInField.Name)
				.Type = (pInField.Type)
				.Precision = (prec)
				.DefaultValue = (pInField.DefaultValue)
				.Scale = (scale)
				.Length = (pInField.Length)
			End With
			Return nOutField
		Catch
			Return Nothing
		End Try
	End Function
	''' <summary>
	''' Gets source dataset name from the FC
	''' </summary>
	''' <param name="pFC">Feature Class</param>
	''' <returns>Full path for the input FC</returns>
	''' <remarks></remarks>
	Friend Function ET_DatasetNameFromFC(pFC As IFeatureClass) As String
		Try
			Dim sType As String = ETS_Utils.ET_GetFCDatasourceType(pFC)
			Dim pDataset As IDataset = CType(pFC, IDataset)
			Dim pWorkspace As IWorkspace = pDataset.Workspace
			' Shapefile paths get .shp appended to the browse name, e.g. C:\Data and roads give
			' C:\Data\roads.shp; geodatabase classes become <.gdb or .mdb path>\<name>.
			If sType = "Shapefile" Then
				Return pWorkspace.PathName & "\" & pDataset.BrowseName & ".shp"
			Else
				Return pWorkspace.PathName & "\" & pDataset.BrowseName
			End If
		Catch ex As Exception
			Dim retS As String = Err.Description & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retS, "ET_DatasetNameFromFC")
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Adds an index on the shape field of a shapefile class and returns True; other data source
	''' types, a shape field not found or an error return False. sMessage is passed ByVal, so the
	''' texts set here are not seen by the caller, which learns only the Boolean.
	''' </summary>
	Friend Function ET_AddSpatialIndex(pFeatureClass As IFeatureClass, Optional sMessage As String = "") As Boolean
		Try
			If ETS_Utils.ET_GetFCDatasourceType(pFeatureClass) <> "Shapefile" Then
				sMessage = "The target dataset is not a Shapefile"
				Return False
			End If
			Dim sShapeFieldName = pFeatureClass.ShapeFieldName
			Dim pFields As IFields
			Dim pFieldsEdit As IFieldsEdit
			pFields = New Fields
			pFieldsEdit = pFields
			pFieldsEdit.FieldCount = 1

			Dim idxOID As Integer = pFeatureClass.FindField(sShapeFieldName)
			If idxOID = -1 Then
				sMessage = "Field not found"
				Return False
			End If

			Dim nField As IField
			nField = pFeatureClass.Fields.Field(idxOID)
			pFieldsEdit.Field(0) = nField

			Dim pIndexX As IIndex
			Dim pIndexXEdit As IIndexEdit
			pIndexX = New Index
			pIndexXEdit = pIndexX
			With pIndexXEdit
				.Fields = pFields
			End With
			pFeatureClass.AddIndex(pIndexX)
			Return True
		Catch ex As Exception
			Dim retStr As String = ex.Message & ET_GetVerString()
			ETLogs.ET_WriteLogEntry(retStr, "ET_AddSpatialIndex")
			Return False
		End Try
	End Function

	''' <summary>
	''' Answers True when the path is taken: for shapefiles when any .shp/.dbf/.shx part exists,
	''' otherwise through ET_DoesPGDBFeatureClassExist, which also answers True when another dataset
	''' uses the name or when its own check fails. Types other than Shapefile and FGDB go down the
	''' last branch. Falling through gives False; an exception gives True, so doubt counts as
	''' existing.
	''' </summary>
	Friend Function ET_FCExists(ByVal sFullName As String) As Boolean
		Try
			Dim vType = ETS_Utils.ET_DatasourceTypeDetail(sFullName)
			If vType = "Shapefile" Then
				If ET_DoesShapeFileExist(sFullName) Then
					Return True
				End If

			ElseIf vType = "FGDB" Then
				' The literal True is passed to a ByRef parameter, so the bCanReplace result of
				' the check is discarded.
				If ET_DoesPGDBFeatureClassExist(sFullName, True) Then
					Return True
				End If
			Else
				If ET_DoesPGDBFeatureClassExist(sFullName) Then Return True
			End If
		Catch ex As Exception
			Return True
		End Try

	End Function

	''' <summary>
	''' Treats the path as a directory: True when a directory exists there, and also True when the
	''' check raises, so an unreadable path blocks reuse of the name.
	''' </summary>
	Friend Function ET_TinExists(sFullName As String) As Boolean
		Try
			If My.Computer.FileSystem.DirectoryExists(sFullName) Then Return True
			Return False
		Catch ex As Exception
			Return True
		End Try
	End Function

	''' <summary>
	''' Opens a raster dataset from its full file path (folder and name split at the last "\").
	''' </summary>
	Friend Function ET_RasterFromString(ByVal sPath As String) As IRasterDataset2
		Try
			' InStrRev gives the 1-based position of the last backslash, e.g. C:\R\dem.tif gives
			' 5, splitting into folder C:\R and dataset dem.tif; a path without a backslash
			' returns Nothing.
			Dim i As Integer = InStrRev(sPath, "\")
			If i <= 0 Then Return Nothing
			Dim pWSFactory As IWorkspaceFactory = CreateObject("esriDataSourcesRaster.RasterWorkspaceFactory")
			Dim pRasterWS As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace = pWSFactory.OpenFromFile(Left(sPath, i - 1), 0)
			Return pRasterWS.OpenRasterDataset(Mid(sPath, i + 1))
		Catch ex As Exception
			ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ET_RasterFromString", False)
			Return Nothing
		End Try
	End Function
End Module
