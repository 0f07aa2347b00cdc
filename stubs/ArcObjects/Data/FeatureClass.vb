' Stand-in for the host's ESRI.ArcGIS.Geodatabase feature classes, written from this project's calls; not the real library.
' A feature class is a shapefile read and written through OGR (stubs/OSGeo): field 0 is the OID (the OGR FID),
' field 1 the shape, the rest the .dbf fields.
Imports System.IO
Imports G = ESRI.ArcGIS.Geometry
Imports NG = NetTopologySuite.Geometries
Imports OSGeo.GdalNative
Imports OSGeo.GdalNativeData

Namespace ESRI.ArcGIS.Geodatabase
    Public Class Field
        Implements IField, IFieldEdit, esriSystem.IClone
        Public Property Name As String Implements IField.Name, IFieldEdit.Name
        Public Property Type As esriFieldType Implements IField.Type, IFieldEdit.Type
        Public Property DefaultValue As Object Implements IField.DefaultValue, IFieldEdit.DefaultValue
        Public Property Editable As Boolean = True Implements IField.Editable, IFieldEdit.Editable
        Public Property GeometryDef As IGeometryDef Implements IField.GeometryDef, IFieldEdit.GeometryDef
        Public Property Length As Object Implements IField.Length, IFieldEdit.Length
        Public Property Precision As Integer Implements IField.Precision, IFieldEdit.Precision
        Public Property Scale As Integer Implements IFieldEdit.Scale
        Private ReadOnly Property ScaleValue As Object Implements IField.Scale
            Get
                Return Scale
            End Get
        End Property
        Public Function Clone() As Object Implements esriSystem.IClone.Clone
            Return MemberwiseClone()
        End Function
    End Class

    Public Class Fields
        Implements IFields, IFieldsEdit
        Friend ReadOnly List As New List(Of IField)
        Public Sub AddField(f As IField) Implements IFieldsEdit.AddField
            List.Add(f)
        End Sub
        Public Function GetField(i As Integer) As IField Implements IFields.Field
            Return List(i)
        End Function
        Public Property Field(i As Integer) As IField Implements IFieldsEdit.Field
            Get
                Return List(i)
            End Get
            Set(value As IField)
                List(i) = value
            End Set
        End Property
        ''' <summary>Setting it sizes the list (new places are empty until Field(i) is set).</summary>
        Public Property FieldCount As Integer Implements IFields.FieldCount, IFieldsEdit.FieldCount
            Get
                Return List.Count
            End Get
            Set(value As Integer)
                While List.Count < value : List.Add(Nothing) : End While
                If List.Count > value Then List.RemoveRange(value, List.Count - value)
            End Set
        End Property
        ''' <summary>-1 when no field has that name (letter case aside).</summary>
        Public Function FindField(name As String) As Integer Implements IFields.FindField
            Return List.FindIndex(Function(f) f IsNot Nothing AndAlso String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit
        Public Property AvgNumPoints As Object Implements IGeometryDef.AvgNumPoints, IGeometryDefEdit.AvgNumPoints
        Public Property GeometryType As G.esriGeometryType Implements IGeometryDef.GeometryType, IGeometryDefEdit.GeometryType
        Public Property GridCount As Integer Implements IGeometryDefEdit.GridCount
        Public Property HasM As Boolean Implements IGeometryDef.HasM, IGeometryDefEdit.HasM
        Public Property HasZ As Boolean Implements IGeometryDef.HasZ, IGeometryDefEdit.HasZ
        Public Property SpatialReference As G.ISpatialReference Implements IGeometryDefEdit.SpatialReference
    End Class

    Public Class Index
        Implements IIndex, IIndexEdit
        Public Property Fields As IFields Implements IIndexEdit.Fields
    End Class

    Public Class SpatialFilter
        Implements ISpatialFilter
        Public Property Geometry As G.IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String Implements ISpatialFilter.GeometryField
        Public Property SpatialRel As esriSpatialRelEnum Implements ISpatialFilter.SpatialRel
    End Class

    ''' <summary>Checks field names against the dBASE rule every workspace here stores fields by: at most 10 letters, digits or underscores.</summary>
    Public Class FieldChecker
        Implements IFieldChecker
        Public Property InputWorkspace As IWorkspace Implements IFieldChecker.InputWorkspace
        ''' <summary>
        ''' ValidateWorkspace and InputWorkspace are only stored: Validate applies the 10-character
        ''' dBASE rule whatever workspace is set, while ArcObjects checks names against the rules of
        ''' the validate workspace, which for a file geodatabase allow far longer names.
        ''' </summary>
        Public Property ValidateWorkspace As IWorkspace Implements IFieldChecker.ValidateWorkspace
        ''' <summary>validFields gets the fields with fixed names; errors lists the fields renamed, or stays Nothing when none was.</summary>
        Public Sub Validate(fields As IFields, ByRef errors As IEnumFieldError, ByRef validFields As IFields) Implements IFieldChecker.Validate
            Dim valid As New Fields, errs As New List(Of FieldError)
            For i = 0 To fields.FieldCount - 1
                Dim f = CType(CType(fields.Field(i), esriSystem.IClone).Clone(), Field)
                Dim n = Text.RegularExpressions.Regex.Replace(f.Name, "[^A-Za-z0-9_]", "_")
                If n.Length > 10 Then n = n.Substring(0, 10)
                If n <> f.Name Then f.Name = n : errs.Add(New FieldError With {.FieldIndex = i})
                valid.AddField(f)
            Next
            validFields = valid
            errors = If(errs.Count = 0, Nothing, New FieldErrors(errs))
        End Sub
    End Class
    Public Class FieldError
        Implements IFieldError
        Public Property FieldIndex As Integer Implements IFieldError.FieldIndex
    End Class
    Friend Class FieldErrors
        Implements IEnumFieldError
        Private ReadOnly m_items As List(Of FieldError)
        Private m_i As Integer
        Sub New(items As List(Of FieldError))
            m_items = items
        End Sub
        Public ReadOnly Property [Next] As IFieldError Implements IEnumFieldError.Next
            Get
                m_i += 1
                Return If(m_i <= m_items.Count, m_items(m_i - 1), Nothing)
            End Get
        End Property
        Public Sub Reset() Implements IEnumFieldError.Reset
            m_i = 0
        End Sub
    End Class

    ''' <summary>A record: a feature read from the file, or a buffer to insert (Value(1) is the shape).</summary>
    Public Class Feature
        Implements IFeature, IFeatureBuffer, IRow
        Private ReadOnly m_fc As FeatureClass
        Friend ReadOnly Values As Object()
        Friend Sub New(fc As FeatureClass)
            m_fc = fc
            Values = Enumerable.Repeat(CObj(DBNull.Value), fc.Fields.FieldCount).ToArray()
        End Sub
        Public ReadOnly Property Fields As IFields Implements IFeature.Fields, IFeatureBuffer.Fields
            Get
                Return m_fc.Fields
            End Get
        End Property
        Public ReadOnly Property HasOID As Boolean Implements IFeature.HasOID
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property OID As Object Implements IFeature.OID
            Get
                Return Values(0)
            End Get
        End Property
        Public Property Shape As G.IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                Return TryCast(Values(1), G.IGeometry)
            End Get
            Set(value As G.IGeometry)
                Values(1) = value
            End Set
        End Property
        Public ReadOnly Property ShapeCopy As G.IGeometry Implements IFeature.ShapeCopy
            Get
                Return If(Shape Is Nothing, Nothing, CType(CType(Shape, esriSystem.IClone).Clone(), G.IGeometry))
            End Get
        End Property
        Public Function Value(i As Integer) As Object Implements IFeature.Value
            Return Values(i)
        End Function
        Public Property BufferValue(i As Long) As Object Implements IFeatureBuffer.Value
            Get
                Return Values(CInt(i))
            End Get
            Set(v As Object)
                Values(CInt(i)) = v
            End Set
        End Property
    End Class

    ''' <summary>Walks the features a search found, or writes each inserted buffer to the file at once.</summary>
    Public Class FeatureCursor
        Implements IFeatureCursor, IRowCursor
        Private ReadOnly m_fc As FeatureClass, m_items As IEnumerator(Of Feature)
        Friend Sub New(fc As FeatureClass, items As IEnumerable(Of Feature))
            m_fc = fc : m_items = items?.GetEnumerator()
        End Sub
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return If(m_items IsNot Nothing AndAlso m_items.MoveNext(), m_items.Current, Nothing)
        End Function
        Public Sub InsertFeature(buffer As IFeatureBuffer) Implements IFeatureCursor.InsertFeature
            m_fc.Write(CType(buffer, Feature))
        End Sub
        ''' <summary>Each insert is written at once, so no buffered feature is left to write.</summary>
        Public Sub Flush() Implements IFeatureCursor.Flush
        End Sub
    End Class

    Public Class FeatureClass
        Implements IFeatureClass, IDataset, IGeoDataset, IClassSchemaEdit3
        Private ReadOnly m_ws As Workspace, m_path As String
        Private m_fields As Fields, m_def As GeometryDef, m_sr As G.ISpatialReference

        Friend Sub New(ws As Workspace, path As String)
            m_ws = ws : m_path = path
            LoadSchema()
        End Sub

        Private Shared Function OpenOgr(path As String, update As Boolean) As IntPtr
            Dim ds = GDALOpenEx(path, GDAL_OF_VECTOR Or If(update, GDAL_OF_UPDATE, 0), Nothing, Nothing, Nothing)
            If ds = IntPtr.Zero Then Throw New IOException("OGR cannot open " & path & ": " & OSGeo.GDAL.Gdal.GetLastErrorMsg())
            Return ds
        End Function

        ''' <summary>Fields, geometry definition and spatial reference from the shapefile (.shp/.dbf/.prj).</summary>
        Private Sub LoadSchema()
            Dim ds = OpenOgr(m_path, False)
            Try
                Dim lyr = GDALDatasetGetLayer(ds, 0), defn = OGR_L_GetLayerDefn(lyr)
                Dim t = OGR_L_GetGeomType(lyr), iso = (t And &H7FFFFFFF) \ 1000
                m_sr = G.SpatialReferenceBase.FromWkt(SrsWkt(OGR_L_GetSpatialRef(lyr)))
                m_def = New GeometryDef With {.HasZ = t < 0 OrElse iso = 1 OrElse iso = 3, .HasM = iso >= 2, .SpatialReference = m_sr,
                    .GeometryType = {G.esriGeometryType.esriGeometryNull, G.esriGeometryType.esriGeometryPoint, G.esriGeometryType.esriGeometryPolyline, G.esriGeometryType.esriGeometryPolygon,
                                     G.esriGeometryType.esriGeometryMultipoint, G.esriGeometryType.esriGeometryPolyline, G.esriGeometryType.esriGeometryPolygon}(Math.Min((t And &H7FFFFFFF) Mod 1000, 6))}
                m_fields = New Fields
                m_fields.AddField(New Field With {.Name = "FID", .Type = esriFieldType.esriFieldTypeOID, .Editable = False})
                m_fields.AddField(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry, .GeometryDef = m_def})
                For i = 0 To OGR_FD_GetFieldCount(defn) - 1
                    Dim fd = OGR_FD_GetFieldDefn(defn, i), ot = OGR_Fld_GetType(fd)
                    Dim ft = If(ot = OSGeo.OGR.FieldType.OFTInteger OrElse ot = OSGeo.OGR.FieldType.OFTInteger64, esriFieldType.esriFieldTypeInteger, If(ot = OSGeo.OGR.FieldType.OFTReal, esriFieldType.esriFieldTypeDouble, If(ot = OSGeo.OGR.FieldType.OFTDate OrElse ot = OSGeo.OGR.FieldType.OFTDateTime, esriFieldType.esriFieldTypeDate, esriFieldType.esriFieldTypeString)))
                    m_fields.AddField(New Field With {.Name = PtrStr(OGR_Fld_GetNameRef(fd)), .Type = ft, .Length = OGR_Fld_GetWidth(fd), .Precision = OGR_Fld_GetWidth(fd), .Scale = OGR_Fld_GetPrecision(fd)})
                Next
            Finally
                GDALClose(ds)
            End Try
        End Sub

        ''' <summary>A new shapefile with the shape field's geometry type, Z/M and spatial reference (.prj) and the other fields.</summary>
        Friend Shared Function Create(ws As Workspace, path As String, fields As IFields) As FeatureClass
            Dim gd As IGeometryDef = Nothing, sr As G.ISpatialReference = Nothing
            For i = 0 To fields.FieldCount - 1
                If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then gd = fields.Field(i).GeometryDef
            Next
            If gd IsNot Nothing Then sr = CType(gd, IGeometryDefEdit).SpatialReference
            Dim base = If(gd Is Nothing, 0, If(gd.GeometryType = G.esriGeometryType.esriGeometryPoint, 1, If(gd.GeometryType = G.esriGeometryType.esriGeometryPolyline, 2, If(gd.GeometryType = G.esriGeometryType.esriGeometryMultipoint, 4, 3))))
            ' OGR's shapefile driver takes Z alone as the 2.5D flag, Z with M or M alone as the ISO codes.
            If gd IsNot Nothing Then base = If(gd.HasZ AndAlso Not gd.HasM, base Or &H80000000, base + If(gd.HasM, If(gd.HasZ, 3000, 2000), 0))
            Dim ds = GDALCreate(GDALGetDriverByName("ESRI Shapefile"), path, 0, 0, 0, OSGeo.GDAL.DataType.GDT_Unknown, Nothing)
            If ds = IntPtr.Zero Then Throw New IOException("OGR cannot create " & path & ": " & OSGeo.GDAL.Gdal.GetLastErrorMsg())
            Dim wkt = TryCast(sr, G.SpatialReferenceBase)?.Wkt
            Dim srs = If(String.IsNullOrEmpty(wkt), IntPtr.Zero, OSRNewSpatialReference(wkt))
            Try
                Dim lyr = GDALDatasetCreateLayer(ds, IO.Path.GetFileNameWithoutExtension(path), srs, base, Nothing)
                If lyr = IntPtr.Zero Then Throw New IOException("OGR cannot create " & path & ": " & OSGeo.GDAL.Gdal.GetLastErrorMsg())
                For i = 0 To fields.FieldCount - 1
                    AddOgrField(lyr, fields.Field(i))
                Next
            Finally
                If srs <> IntPtr.Zero Then OSRRelease(srs)
                GDALClose(ds)
            End Try
            Return New FeatureClass(ws, path)
        End Function

        Private Shared Sub AddOgrField(lyr As IntPtr, f As IField)
            Dim ot As Integer, width As Integer, prec As Integer
            Select Case f.Type
                Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger : ot = OSGeo.OGR.FieldType.OFTInteger : width = f.Precision
                Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble : ot = OSGeo.OGR.FieldType.OFTReal : width = f.Precision : prec = CType(f, IFieldEdit).Scale
                Case esriFieldType.esriFieldTypeString : ot = OSGeo.OGR.FieldType.OFTString : width = If(f.Length Is Nothing OrElse CInt(f.Length) = 0, If(f.Precision > 0, f.Precision, 254), CInt(f.Length))
                Case esriFieldType.esriFieldTypeDate : ot = OSGeo.OGR.FieldType.OFTDate
                Case esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeGlobalID : ot = OSGeo.OGR.FieldType.OFTString : width = 38
                Case Else : Return
            End Select
            Dim fd = OGR_Fld_Create(f.Name, ot)
            If width > 0 Then OGR_Fld_SetWidth(fd, width)
            If prec > 0 Then OGR_Fld_SetPrecision(fd, prec)
            Dim err = OGR_L_CreateField(lyr, fd, 1)
            OGR_Fld_Destroy(fd)
            If err <> 0 Then Throw New IOException("OGR cannot add field " & f.Name & ": " & OSGeo.GDAL.Gdal.GetLastErrorMsg())
        End Sub

        Public ReadOnly Property Fields As IFields Implements IFeatureClass.Fields
            Get
                Return m_fields
            End Get
        End Property
        Public Function FindField(name As String) As Long Implements IFeatureClass.FindField
            Return m_fields.FindField(name)
        End Function
        Public Function ShapeFieldName() As String Implements IFeatureClass.ShapeFieldName
            Return m_fields.GetField(1).Name
        End Function
        Public ReadOnly Property ShapeType As G.esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return m_def.GeometryType
            End Get
        End Property
        Public ReadOnly Property FeatureType As esriFeatureType Implements IFeatureClass.FeatureType
            Get
                Return esriFeatureType.esriFTSimple
            End Get
        End Property
        Public ReadOnly Property AliasName As String Implements IFeatureClass.AliasName
            Get
                Return Name
            End Get
        End Property

        ''' <summary>Adds the field to the .dbf (existing records get it empty).</summary>
        Public Sub AddField(f As IField) Implements IFeatureClass.AddField
            Dim ds = OpenOgr(m_path, True)
            Try
                AddOgrField(GDALDatasetGetLayer(ds, 0), f)
            Finally
                GDALClose(ds)
            End Try
            LoadSchema()
        End Sub
        Public Sub AddGlobalID(name As String) Implements IClassSchemaEdit3.AddGlobalID
            ' The new field is plain 38-character text that no insert fills, unlike ArcObjects,
            ' which gives every new row its GlobalID value by itself.
            AddField(New Field With {.Name = name, .Type = esriFieldType.esriFieldTypeGlobalID})
        End Sub
        ''' <summary>Searches read every record, so an index changes no result here.</summary>
        Public Sub AddIndex(index As IIndex) Implements IFeatureClass.AddIndex
        End Sub

        ''' <summary>All records, or those whose shape meets the filter geometry: Intersects, IndexIntersects (envelopes meet) or Contains (the filter geometry contains the shape).</summary>
        Private Iterator Function Read(filter As ISpatialFilter) As IEnumerable(Of Feature)
            Dim fg = If(filter Is Nothing OrElse filter.Geometry Is Nothing, Nothing, G.Nts.ToNts(filter.Geometry))
            Dim rd As New NetTopologySuite.IO.WKBReader
            Dim ds = OpenOgr(m_path, False)
            Try
                Dim lyr = GDALDatasetGetLayer(ds, 0)
                OGR_L_ResetReading(lyr)
                Do
                    Dim f = OGR_L_GetNextFeature(lyr)
                    If f = IntPtr.Zero Then Exit Do
                    Dim r As New Feature(Me), wkb = GeometryWkb(OGR_F_GetGeometryRef(f))
                    Dim ng = If(wkb Is Nothing, Nothing, rd.Read(wkb))
                    r.Values(0) = CInt(OGR_F_GetFID(f))
                    If ng IsNot Nothing Then r.Values(1) = ToShape(ng)
                    For i = 2 To m_fields.FieldCount - 1
                        If OGR_F_IsFieldSetAndNotNull(f, i - 2) = 0 Then Continue For
                        Select Case m_fields.GetField(i).Type
                            Case esriFieldType.esriFieldTypeInteger
                                Dim v = OGR_F_GetFieldAsInteger64(f, i - 2)
                                r.Values(i) = If(v >= Integer.MinValue AndAlso v <= Integer.MaxValue, CObj(CInt(v)), v)
                            Case esriFieldType.esriFieldTypeDouble : r.Values(i) = OGR_F_GetFieldAsDouble(f, i - 2)
                            Case esriFieldType.esriFieldTypeDate
                                Dim y, mo, d, h, mi, s, tz As Integer
                                OGR_F_GetFieldAsDateTime(f, i - 2, y, mo, d, h, mi, s, tz)
                                r.Values(i) = If(y > 0, CObj(New Date(y, mo, d, h, mi, s)), DBNull.Value)
                            Case Else : r.Values(i) = PtrStr(OGR_F_GetFieldAsString(f, i - 2))
                        End Select
                    Next
                    OGR_F_Destroy(f)
                    If fg Is Nothing OrElse (ng IsNot Nothing AndAlso If(filter.SpatialRel = esriSpatialRelEnum.esriSpatialRelContains, fg.Contains(ng),
                        If(filter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIndexIntersects, fg.EnvelopeInternal.Intersects(ng.EnvelopeInternal), fg.Intersects(ng)))) Then Yield r
                Loop
            Finally
                GDALClose(ds)
            End Try
        End Function
        Private Function ToShape(ng As NG.Geometry) As G.IGeometry
            Dim r As G.GeometryBase
            If TypeOf ng Is NG.Point Then
                r = New G.Point With {.X = ng.Coordinate.X, .Y = ng.Coordinate.Y, .Z = ng.Coordinate.Z, .SpatialReference = m_sr}
            Else
                r = G.Nts.FromNts(ng, m_sr, If(ng.Dimension = NG.Dimension.Point, 0, If(ng.Dimension = NG.Dimension.Curve, 1, 2)))
            End If
            r.ZAware = m_def.HasZ : r.MAware = m_def.HasM
            Return r
        End Function

        ''' <summary>
        ''' recycling is ignored: each NextFeature gives its own Feature object from a list read up
        ''' front, while ArcObjects with recycling set reuses one object for every row.
        ''' </summary>
        Public Function Search(filter As ISpatialFilter, recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New FeatureCursor(Me, Read(filter).ToList())
        End Function
        Public Function FeatureCount(filter As ISpatialFilter) As Integer Implements IFeatureClass.FeatureCount
            Return Read(filter).Count()
        End Function
        ''' <summary>
        ''' useBuffering is ignored and every InsertFeature writes at once, while ArcObjects with
        ''' buffering on may hold inserts until Flush.
        ''' </summary>
        Public Function Insert(useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New FeatureCursor(Me, Nothing)
        End Function
        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return New Feature(Me)
        End Function

        ''' <summary>Appends the buffer as a new record of the shapefile; the buffer's OID becomes the new FID.</summary>
        Friend Sub Write(b As Feature)
            Dim ds = OpenOgr(m_path, True), geom = IntPtr.Zero
            Try
                Dim lyr = GDALDatasetGetLayer(ds, 0), f = OGR_F_Create(OGR_L_GetLayerDefn(lyr))
                Try
                    For i = 2 To Math.Min(m_fields.FieldCount, b.Values.Length) - 1
                        Dim v = b.Values(i)
                        If v Is Nothing OrElse IsDBNull(v) Then Continue For
                        Select Case m_fields.GetField(i).Type
                            Case esriFieldType.esriFieldTypeInteger : OGR_F_SetFieldInteger64(f, i - 2, CLng(v))
                            Case esriFieldType.esriFieldTypeDouble : OGR_F_SetFieldDouble(f, i - 2, CDbl(v))
                            Case esriFieldType.esriFieldTypeDate
                                Dim d = CDate(v)
                                OGR_F_SetFieldDateTime(f, i - 2, d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second, 0)
                            Case Else : OGR_F_SetFieldString(f, i - 2, CStr(v))
                        End Select
                    Next
                    If b.Shape IsNot Nothing AndAlso Not b.Shape.IsEmpty Then
                        ' The WKB is written without M (the last argument), so M values of an
                        ' M-aware shape are not stored here, unlike ArcObjects, which keeps them
                        ' in an M-aware class.
                        Dim wkb = New NetTopologySuite.IO.WKBWriter(NetTopologySuite.IO.ByteOrder.LittleEndian, False, m_def.HasZ, False).Write(G.Nts.ToNts(b.Shape))
                        If OGR_G_CreateFromWkb(wkb, IntPtr.Zero, geom, wkb.Length) <> 0 Then Throw New IOException("OGR cannot read the shape")
                        OGR_F_SetGeometry(f, geom)
                    End If
                    If OGR_L_CreateFeature(lyr, f) <> 0 Then Throw New IOException("OGR cannot write to " & m_path & ": " & OSGeo.GDAL.Gdal.GetLastErrorMsg())
                    b.Values(0) = CInt(OGR_F_GetFID(f))
                Finally
                    OGR_F_Destroy(f)
                End Try
            Finally
                If geom <> IntPtr.Zero Then OGR_G_DestroyGeometry(geom)
                GDALClose(ds)
            End Try
        End Sub

        Public ReadOnly Property Extent As G.IEnvelope Implements IGeoDataset.Extent
            Get
                Dim ds = OpenOgr(m_path, False), e(3) As Double
                Try
                    Dim ok = OGR_L_GetExtent(GDALDatasetGetLayer(ds, 0), e, 1) = 0
                    Return If(ok, New G.Envelope With {.XMin = e(0), .XMax = e(1), .YMin = e(2), .YMax = e(3), .SpatialReference = m_sr}, New G.Envelope With {.SpatialReference = m_sr})
                Finally
                    GDALClose(ds)
                End Try
            End Get
        End Property
        Public ReadOnly Property SpatialReference As G.ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return m_sr
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IDataset.Name, IDataset.BrowseName
            Get
                Return IO.Path.GetFileNameWithoutExtension(m_path)
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return m_ws
            End Get
        End Property
        Public ReadOnly Property CanDelete As Boolean Implements IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        ''' <summary>Deletes the shapefile with all its side files.</summary>
        Public Sub Delete() Implements IDataset.Delete
            If GDALDeleteDataset(GDALGetDriverByName("ESRI Shapefile"), m_path) <> 0 Then Throw New IOException("Cannot delete " & m_path)
        End Sub
    End Class
End Namespace
