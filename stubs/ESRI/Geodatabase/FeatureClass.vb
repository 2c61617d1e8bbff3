' Stand-in for the host's feature classes (ESRI.ArcGIS.Geodatabase IFeatureClass, ITable, IDataset, IGeoDataset): a shapefile read and written with NetTopologySuite.IO.Esri.Shapefile.
Imports System.IO
Imports Path = System.IO.Path
Imports System.Runtime.CompilerServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Readers
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' A feature class held in memory and kept on disk as a shapefile. One object stands for one file
    ''' (opened again, the same object comes back). Field 0 is the object id (FID; OBJECTID in a *.gdb
    ''' folder), field 1 the shape. Changes go to disk on Flush, when a cursor has run to its end, on
    ''' Store outside a running cursor, on schema changes, and when the process ends.
    ''' </summary>
    Friend Class ShapefileFeatureClass
        Implements IFeatureClass, ITable, IDataset, IGeoDataset

        Friend Class Record
            Friend Values As Object()
            Friend Geometry As Nts.Geometry
        End Class

        Friend Const ShapeIndex As Integer = 1
        Private Const Wgs84Prj As String = "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]"
        Private Shared ReadOnly Cache As New Dictionary(Of String, ShapefileFeatureClass)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly PrjText As New ConditionalWeakTable(Of ISpatialReference, String)
        Private Shared ReadOnly Extensions As String() = {".shp", ".shx", ".dbf", ".prj", ".cpg", ".sbn", ".sbx", ".qix", ".shp.xml", ".idx"}

        Friend ReadOnly Records As New SortedDictionary(Of Integer, Record)
        Private ReadOnly _fields As New Fields
        Private ReadOnly _indexes As New Indexes
        Private _path As String
        Private _shapeType As esriGeometryType
        Private _hasZ, _hasM As Boolean
        Private _sr As ISpatialReference
        Private _prj As String
        Private _nextOid As Integer
        Private _stamp As DateTime
        Friend Dirty As Boolean

        Shared Sub New()
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(s, e) SaveAll()
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub(s, e) SaveAll()
        End Sub

        Private Sub New(shpPath As String)
            _path = shpPath
        End Sub

        ''' <summary>Writes every feature class with unsaved changes to disk.</summary>
        Friend Shared Sub SaveAll()
            SyncLock Cache
                For Each fc In Cache.Values.ToList()
                    If fc.Dirty Then fc.Save()
                Next
            End SyncLock
        End Sub

#Region "Opening, creating, saving"
        ''' <summary>The full path of the shapefile for a dataset name in a folder (".shp" added when missing).</summary>
        Friend Shared Function ShapePath(folder As String, name As String) As String
            If name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then name = name.Remove(name.Length - 4)
            Return FindPath(Path.Combine(folder, name & ".shp"))
        End Function

        ''' <summary>
        ''' The full path as the host's file system, which ignores case, finds it: each existing folder
        ''' and file whatever the case it is given in, the rest as given. Of folders that differ in case
        ''' only, the fullest comes first (one a caller made empty under another case stands for it).
        ''' </summary>
        Friend Shared Function FindPath(given As String) As String
            Dim full = Path.GetFullPath(given), found = Path.GetPathRoot(full)
            If File.Exists(full) OrElse (Directory.Exists(full) AndAlso Directory.EnumerateFileSystemEntries(full).Any()) Then Return full
            For Each part In full.Substring(found.Length).Split({Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
                Dim matches = If(Directory.Exists(found), Directory.GetFileSystemEntries(found).Where(Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase)), New String() {})
                found = If(matches.OrderByDescending(Function(e) If(File.Exists(e), 1, Directory.EnumerateFileSystemEntries(e).Count())).FirstOrDefault(), Path.Combine(found, part))
            Next
            Return found
        End Function

        ''' <summary>The feature class of a shapefile; the one in memory unless the file changed on disk.</summary>
        Friend Shared Function Open(shpPath As String) As ShapefileFeatureClass
            SyncLock Cache
                Dim fc As ShapefileFeatureClass = Nothing
                If Cache.TryGetValue(shpPath, fc) Then
                    If Not File.Exists(shpPath) Then
                        Cache.Remove(shpPath) : fc = Nothing
                    ElseIf Not fc.Dirty AndAlso File.GetLastWriteTimeUtc(shpPath) <> fc._stamp Then
                        fc.Load()
                    End If
                End If
                If fc Is Nothing Then
                    If Not File.Exists(shpPath) Then Throw New FileNotFoundException("Cannot open feature class " & shpPath, shpPath)
                    fc = New ShapefileFeatureClass(shpPath)
                    fc.Load()
                    Cache(shpPath) = fc
                End If
                Return fc
            End SyncLock
        End Function

        ''' <summary>Creates the shapefile with the geometry of the fields' shape field and their other fields.</summary>
        Friend Shared Function Create(shpPath As String, fields As IFields) As ShapefileFeatureClass
            If File.Exists(shpPath) Then Throw New IOException("The feature class already exists: " & shpPath)
            Dim geoField As IField = Nothing
            For i = 0 To fields.FieldCount - 1
                If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then geoField = fields.Field(i) : Exit For
            Next
            If geoField Is Nothing OrElse geoField.GeometryDef Is Nothing Then Throw New ArgumentException("The fields have no geometry field with a geometry definition.")
            Dim fc As New ShapefileFeatureClass(shpPath)
            Dim gd = geoField.GeometryDef
            fc.SetShape(gd.GeometryType, gd.HasZ, gd.HasM, gd.SpatialReference)
            If fc._sr IsNot Nothing AndAlso Not PrjText.TryGetValue(fc._sr, fc._prj) AndAlso TypeOf fc._sr Is IGeographicCoordinateSystem AndAlso fc._sr.FactoryCode = 4326 Then fc._prj = Wgs84Prj
            For i = 0 To fields.FieldCount - 1
                Dim f = fields.Field(i)
                If f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry Then fc.AddFieldCore(f)
            Next
            ' A shapefile always holds one attribute at least: the host adds "Id".
            If fc._fields.FieldCount = 2 Then fc.AddFieldCore(New Field With {.Name = "Id", .Type = esriFieldType.esriFieldTypeInteger, .Precision = 6})
            fc._nextOid = fc.OidBase
            Directory.CreateDirectory(Path.GetDirectoryName(shpPath))
            fc.Save()
            SyncLock Cache
                Cache(shpPath) = fc
            End SyncLock
            Return fc
        End Function

        Friend ReadOnly Property HasZ As Boolean
            Get
                Return _hasZ
            End Get
        End Property
        Friend ReadOnly Property HasM As Boolean
            Get
                Return _hasM
            End Get
        End Property

        Private ReadOnly Property InGdb As Boolean
            Get
                Return Path.GetDirectoryName(_path).EndsWith(".gdb", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Private ReadOnly Property OidBase As Integer
            Get
                Return If(InGdb, 1, 0)
            End Get
        End Property

        Private Sub SetShape(type As esriGeometryType, hasZ As Boolean, hasM As Boolean, sr As ISpatialReference)
            _shapeType = type : _hasZ = hasZ : _hasM = hasM : _sr = If(sr, New UnknownCoordinateSystem)
            _fields.Items.Clear()
            _fields.AddField(New Field With {.Name = If(InGdb, "OBJECTID", "FID"), .Type = esriFieldType.esriFieldTypeOID, .Editable = False, .IsNullable = False, .Length = 4})
            _fields.AddField(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry, .IsNullable = True,
                             .GeometryDef = New GeometryDef With {.GeometryType = type, .HasZ = hasZ, .HasM = hasM, .SpatialReference = _sr}})
        End Sub

        ''' <summary>
        ''' Whether a shapefile of a Z type holds no measures: its first record has no room for them
        ''' (other writers leave them out), or the header's M range is "no data".
        ''' </summary>
        Private Function ZWithoutM() As Boolean
            Dim b(151) As Byte
            Using s = File.OpenRead(_path)
                s.Read(b, 0, b.Length)
            End Using
            Dim type = BitConverter.ToInt32(b, 108), words = (CInt(b(104)) << 24) Or (CInt(b(105)) << 16) Or (CInt(b(106)) << 8) Or b(107)
            If Not {11, 13, 15, 18}.Contains(BitConverter.ToInt32(b, 32)) Then Return False
            Dim xyz = If(type = 11, 28, If(type = 18, 40, 44 + 4 * BitConverter.ToInt32(b, 144)) + 24 * BitConverter.ToInt32(b, If(type = 18, 144, 148)) + 16)
            Return 2 * words <= xyz OrElse BitConverter.ToDouble(b, 84) < -1.0E+38
        End Function

        ''' <summary>
        ''' The reference a .prj's text defines (unknown when empty, WGS 1984 for a GEOGCS, else the PROJCS
        ''' as ProjNET reads it), the text kept for it (without the blank lines around it) so that a class written
        ''' in it gets the same .prj.
        ''' </summary>
        Friend Shared Function ReadPrj(prj As String) As ISpatialReference
            Dim sr As ISpatialReference
            prj = prj?.Trim()
            If String.IsNullOrEmpty(prj) Then
                sr = New UnknownCoordinateSystem
            ElseIf prj.StartsWith("GEOGCS", StringComparison.OrdinalIgnoreCase) Then
                ' Any GEOGCS text becomes WGS 1984 here, whatever datum, prime meridian or unit it
                ' names, whereas the host builds the geographic system the .prj actually
                ' describes. The text itself still goes to PrjText below. Load also keeps it in
                ' _prj, and Save writes it back, so the .prj on disk is unchanged while
                ' SpatialReference reports WGS 1984.
                sr = New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            Else
                sr = ProjectedCoordinateSystem.FromWkt(prj)
                If sr Is Nothing Then sr = New UnknownCoordinateSystem With {.Name = prj.Split(""""c).ElementAtOrDefault(1)}
            End If
            If Not String.IsNullOrEmpty(prj) Then PrjText.Add(sr, prj)
            Return sr
        End Function

        Private Sub Load()
            Records.Clear()
            ' Shapes are read as they are, invalid ones too; Z shapes without measures get none.
            Dim zOnly = ZWithoutM()
            Dim options As New ShapefileReaderOptions With {.GeometryBuilderMode = GeometryBuilderMode.IgnoreInvalidShapes}
            If zOnly Then options.Factory = New Nts.GeometryFactory(New Nts.PrecisionModel(), 0, New Nts.Implementation.DotSpatialAffineCoordinateSequenceFactory(Nts.Ordinates.XYZ))
            Using reader = Shapefile.OpenRead(_path, options)
                Dim st = reader.ShapeType.ToString()
                Dim type = If(st.StartsWith("Point"), esriGeometryType.esriGeometryPoint, If(st.StartsWith("MultiPoint"), esriGeometryType.esriGeometryMultipoint,
                           If(st.StartsWith("PolyLine"), esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon)))
                _prj = reader.Projection
                Dim sr = ReadPrj(_prj)
                SetShape(type, st.EndsWith("ZM"), st.EndsWith("M") AndAlso Not zOnly, sr)
                For i = 0 To reader.Fields.Count - 1
                    _fields.AddField(FromDbf(reader.Fields(i)))
                Next
                _nextOid = OidBase
                Dim deleted As Boolean
                Do While reader.Read(deleted)
                    If deleted Then Continue Do
                    Dim rec As New Record With {.Values = New Object(_fields.FieldCount - 1) {}, .Geometry = reader.Geometry}
                    For i = 0 To reader.Fields.Count - 1
                        Dim f = _fields.Field(i + 2)
                        Dim v = reader.Fields(i).Value
                        If v Is Nothing Then v = If(f.Type = esriFieldType.esriFieldTypeString, CObj(""), If(f.Type = esriFieldType.esriFieldTypeDate, Nothing, CObj(0)))
                        rec.Values(i + 2) = Coerce(f.Type, v)
                    Next
                    Records.Add(_nextOid, rec)
                    _nextOid += 1
                Loop
            End Using
            ' The indexes, a line each in the .idx file beside it: name, fields, unique, ascending.
            _indexes.Items.Clear()
            If File.Exists(IndexPath) Then
                For Each line In File.ReadAllLines(IndexPath).Select(Function(l) l.Split(ControlChars.Tab))
                    Dim indexFields As New Fields
                    indexFields.Items.AddRange(line(1).Split(","c).Where(Function(n) _fields.FindField(n) >= 0).Select(Function(n) _fields.Field(_fields.FindField(n))))
                    _indexes.Items.Add(New Index With {.Name = line(0), .Fields = indexFields, .IsUnique = CBool(line(2)), .IsAscending = CBool(line(3))})
                Next
            End If
            _stamp = File.GetLastWriteTimeUtc(_path)
            Dirty = False
        End Sub

        Private ReadOnly Property IndexPath As String
            Get
                Return Path.ChangeExtension(_path, ".idx")
            End Get
        End Property

        Private Shared Function FromDbf(d As DbfField) As Field
            Dim f As New Field With {.Name = d.Name, .Length = d.Length, .Precision = d.Length, .Scale = d.NumericScale}
            Select Case d.FieldType
                Case DbfType.Character, DbfType.Logical : f.Type = esriFieldType.esriFieldTypeString : f.Precision = 0
                Case DbfType.Date : f.Type = esriFieldType.esriFieldTypeDate : f.Precision = 0
                Case Else
                    If d.NumericScale = 0 Then
                        f.Type = If(d.Length <= 5, esriFieldType.esriFieldTypeSmallInteger, If(d.Length <= 10, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble))
                    Else
                        f.Type = If(d.Length <= 13, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble)
                    End If
            End Select
            Return f
        End Function

        ''' <summary>The dBASE column of a field, or Nothing for types a shapefile cannot hold.</summary>
        Private Shared Function ToDbf(f As IField) As DbfField
            Dim p = f.Precision, s = f.Scale
            Select Case f.Type
                Case esriFieldType.esriFieldTypeSmallInteger : Return New DbfNumericInt32Field(f.Name, If(p > 0, Math.Min(p, 5), 5))
                Case esriFieldType.esriFieldTypeInteger : Return New DbfNumericInt32Field(f.Name, If(p > 0, Math.Min(p, 10), 10))
                Case esriFieldType.esriFieldTypeSingle : Return New DbfNumericDoubleField(f.Name, If(p > 0, p, 13), If(p > 0, s, If(s > 0, s, 6)))
                Case esriFieldType.esriFieldTypeDouble : Return New DbfNumericDoubleField(f.Name, If(p > 0, Math.Min(p, 19), 19), If(p > 0, s, If(s > 0, s, 8)))
                Case esriFieldType.esriFieldTypeDate : Return New DbfDateField(f.Name)
                Case esriFieldType.esriFieldTypeString : Return New DbfCharacterField(f.Name, If(f.Length > 0, Math.Min(f.Length, 254), 50))
                Case esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeGlobalID : Return New DbfCharacterField(f.Name, 38)
                Case esriFieldType.esriFieldTypeXML : Return New DbfCharacterField(f.Name, 254)
            End Select
            Return Nothing
        End Function

        ''' <summary>A value in the .NET type of a field type: Short, Integer, Single, Double, Date or String; DBNull for none.</summary>
        Friend Shared Function Coerce(type As esriFieldType, v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            If TypeOf v Is String AndAlso CStr(v).Trim() = "" AndAlso type <> esriFieldType.esriFieldTypeString Then Return DBNull.Value
            Select Case type
                Case esriFieldType.esriFieldTypeSmallInteger : Return CShort(v)
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID : Return CInt(v)
                Case esriFieldType.esriFieldTypeSingle : Return CSng(v)
                Case esriFieldType.esriFieldTypeDouble : Return CDbl(v)
                Case esriFieldType.esriFieldTypeDate : Return CDate(v)
                Case esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeGlobalID, esriFieldType.esriFieldTypeXML : Return CStr(v)
            End Select
            Return v
        End Function

        ''' <summary>Writes the shapefile (.shp, .shx, .dbf, .prj) from memory.</summary>
        Friend Sub Save()
            SyncLock Me
                ' A class whose file was deleted behind its back stays deleted.
                If _stamp <> Nothing AndAlso Not File.Exists(_path) Then Dirty = False : Return
                Dim columns As New List(Of KeyValuePair(Of Integer, DbfField))
                For i = 2 To _fields.FieldCount - 1
                    Dim d = ToDbf(_fields.Field(i))
                    If d IsNot Nothing Then columns.Add(New KeyValuePair(Of Integer, DbfField)(i, d))
                Next
                Dim st = If(_shapeType = esriGeometryType.esriGeometryPoint, "Point", If(_shapeType = esriGeometryType.esriGeometryMultipoint, "MultiPoint",
                         If(_shapeType = esriGeometryType.esriGeometryPolyline, "PolyLine", "Polygon"))) & If(_hasZ, "ZM", If(_hasM, "M", ""))
                Dim options As New ShapefileWriterOptions(CType([Enum].Parse(GetType(ShapeType), st), ShapeType), columns.Select(Function(c) c.Value).ToArray())
                options.Projection = _prj
                Using writer = Shapefile.OpenWrite(_path, options)
                    Dim gf = Nts.GeometryFactory.Default
                    Dim none As Nts.Geometry = If(_shapeType = esriGeometryType.esriGeometryPoint, gf.CreatePoint(), If(_shapeType = esriGeometryType.esriGeometryMultipoint, gf.CreateMultiPoint(),
                                               If(_shapeType = esriGeometryType.esriGeometryPolyline, CType(gf.CreateMultiLineString(), Nts.Geometry), gf.CreateMultiPolygon())))
                    For Each rec In Records.Values
                        writer.Geometry = If(rec.Geometry Is Nothing OrElse rec.Geometry.IsEmpty, none, rec.Geometry)
                        For Each c In columns
                            Dim v = If(c.Key < rec.Values.Length, rec.Values(c.Key), Nothing)
                            If TypeOf v Is DBNull Then v = Nothing
                            ' The host writes no nulls into a shapefile: numbers become 0, text "".
                            Select Case True
                                Case v Is Nothing : c.Value.Value = If(TypeOf c.Value Is DbfDateField, Nothing, If(TypeOf c.Value Is DbfCharacterField, CObj(""), If(TypeOf c.Value Is DbfNumericInt32Field, CObj(0), CObj(0.0))))
                                Case TypeOf c.Value Is DbfCharacterField
                                    Dim s = CStr(v)
                                    c.Value.Value = If(s.Length > c.Value.Length, s.Substring(0, c.Value.Length), s)
                                Case TypeOf c.Value Is DbfDateField : c.Value.Value = CDate(v)
                                Case TypeOf c.Value Is DbfNumericInt32Field : c.Value.Value = CInt(v)
                                Case Else : c.Value.Value = CDbl(v)
                            End Select
                        Next
                        writer.Write()
                    Next
                End Using
                ' The writer gives a class with no features a file length of 0; an empty shapefile's is its header, 50 words.
                If Records.Count = 0 Then
                    For Each f In {_path, Path.ChangeExtension(_path, ".shx")}
                        Using stream = File.OpenWrite(f)
                            stream.Position = 24 : stream.Write(New Byte() {0, 0, 0, 50}, 0, 4)
                        End Using
                    Next
                End If
                _stamp = File.GetLastWriteTimeUtc(_path)
                Dirty = False
            End SyncLock
        End Sub
#End Region

#Region "Rows"
        ''' <summary>The ids of the rows a filter keeps (where clause and spatial relation), in id order.</summary>
        Friend Function Query(filter As IQueryFilter) As List(Of Integer)
            Dim test = If(filter Is Nothing, Nothing, WhereClause.Compile(filter.WhereClause))
            Dim sf = TryCast(filter, ISpatialFilter)
            Dim relate As Func(Of Nts.Geometry, Boolean) = Nothing
            If sf IsNot Nothing AndAlso sf.Geometry IsNot Nothing AndAlso Not sf.Geometry.IsEmpty Then
                Dim g = NtsBridge.ToNts(sf.Geometry)
                Dim pg = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(g)
                Select Case sf.SpatialRel
                    Case esriSpatialRelEnum.esriSpatialRelEnvelopeIntersects, esriSpatialRelEnum.esriSpatialRelIndexIntersects
                        relate = Function(x) g.EnvelopeInternal.Intersects(x.EnvelopeInternal)
                    Case esriSpatialRelEnum.esriSpatialRelTouches : relate = Function(x) pg.Touches(x)
                    Case esriSpatialRelEnum.esriSpatialRelOverlaps : relate = Function(x) pg.Overlaps(x)
                    Case esriSpatialRelEnum.esriSpatialRelCrosses : relate = Function(x) pg.Crosses(x)
                    Case esriSpatialRelEnum.esriSpatialRelWithin : relate = Function(x) pg.Within(x)
                    Case esriSpatialRelEnum.esriSpatialRelContains : relate = Function(x) pg.Contains(x)
                    ' Every relation not listed above falls back to a plain intersects test here.
                    ' That includes esriSpatialRelRelation, which in the host is evaluated with
                    ' the filter's SpatialRelDescription string; no description is consulted in
                    ' this stub.
                    Case Else : relate = Function(x) pg.Intersects(x)
                End Select
            End If
            Dim ids As New List(Of Integer)
            For Each kv In Records
                If test IsNot Nothing AndAlso Not test(Function(name) FieldValue(kv.Key, kv.Value, name)) Then Continue For
                If relate IsNot Nothing AndAlso (kv.Value.Geometry Is Nothing OrElse kv.Value.Geometry.IsEmpty OrElse Not relate(kv.Value.Geometry)) Then Continue For
                ids.Add(kv.Key)
            Next
            Return ids
        End Function

        Private Function FieldValue(oid As Integer, rec As Record, name As String) As Object
            Dim i = _fields.FindField(name)
            ' An unknown field name in a where clause raises a .NET ArgumentException here, while
            ' the host reports the invalid SQL as a COMException. Code that catches by exception
            ' type sees different types in the two cases.
            If i < 0 Then Throw New ArgumentException("An invalid SQL statement was used: no field " & name)
            If i = 0 Then Return oid
            Return If(i < rec.Values.Length, rec.Values(i), DBNull.Value)
        End Function

        ''' <summary>A row object holding a copy of the stored row.</summary>
        Friend Function MakeRow(oid As Integer, cursor As ShapefileCursor) As ShapefileRow
            Dim rec = Records(oid)
            Return New ShapefileRow(Me, oid, CType(rec.Values.Clone(), Object()), rec.Geometry, cursor)
        End Function

        ''' <summary>Writes a row's values and shape into the stored row with that id (a new one for id -1); returns the id.</summary>
        Friend Function StoreRow(buffer As IRowBuffer, oid As Integer, deferSave As Boolean) As Integer
            Dim row = TryCast(buffer, ShapefileRow)
            Dim geometry As Nts.Geometry
            If row IsNot Nothing Then
                geometry = row.GeometryForStore()
            Else
                Dim shape = If(TypeOf buffer Is IFeature, CType(buffer, IFeature).Shape, TryCast(buffer, IFeatureBuffer)?.Shape)
                geometry = If(shape Is Nothing OrElse shape.IsEmpty, Nothing, NtsBridge.ToNts(shape))
            End If
            If geometry IsNot Nothing AndAlso Not geometry.IsEmpty AndAlso ShapeOf(geometry) <> _shapeType Then
                Throw New ArgumentException("The geometry does not match the feature class's shape type.")
            End If
            Dim rec As New Record With {.Values = New Object(_fields.FieldCount - 1) {}, .Geometry = geometry}
            For i = 2 To _fields.FieldCount - 1
                rec.Values(i) = Coerce(_fields.Field(i).Type, buffer.Value(i))
            Next
            If oid < 0 Then oid = _nextOid : _nextOid += 1
            Records(oid) = rec
            Dirty = True
            If Not deferSave Then Save()
            Return oid
        End Function

        Private Shared Function ShapeOf(g As Nts.Geometry) As esriGeometryType
            Select Case True
                Case TypeOf g Is Nts.Point : Return esriGeometryType.esriGeometryPoint
                Case TypeOf g Is Nts.MultiPoint : Return esriGeometryType.esriGeometryMultipoint
                Case g.Dimension = Nts.Dimension.Curve : Return esriGeometryType.esriGeometryPolyline
                Case Else : Return esriGeometryType.esriGeometryPolygon
            End Select
        End Function

        Friend Sub DeleteRow(oid As Integer, deferSave As Boolean)
            If Records.Remove(oid) Then
                Dirty = True
                If Not deferSave Then Save()
            End If
        End Sub

        Friend Function NewCursor(ids As List(Of Integer)) As ShapefileCursor
            Return New ShapefileCursor(Me, ids)
        End Function

        Friend Function NewSelection(ids As IEnumerable(Of Integer)) As ISelectionSet
            Return New ShapefileSelectionSet(Me, ids)
        End Function
#End Region

#Region "IClass, IObjectClass, IFeatureClass"
        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Return _fields
            End Get
        End Property
        Public ReadOnly Property OIDFieldName As String Implements IClass.OIDFieldName
            Get
                Return _fields.Field(0).Name
            End Get
        End Property
        Public Function FindField(name As String) As Integer Implements IClass.FindField
            Return _fields.FindField(name)
        End Function

        Private Sub AddFieldCore(field As IField)
            ' A dBASE column name has at most 10 characters; the host truncates and numbers clashes.
            Dim name = If(field.Name.Length > 10, field.Name.Substring(0, 10), field.Name)
            Dim n = 0
            Do While _fields.FindField(name) >= 0
                n += 1
                name = field.Name.Substring(0, Math.Min(field.Name.Length, 10 - CStr(n).Length - 1)) & "_" & n
            Loop
            Dim f = CType(CType(field, IClone).Clone(), Field)
            f.Name = name
            _fields.AddField(f)
            For Each rec In Records.Values
                ReDim Preserve rec.Values(_fields.FieldCount - 1)
                rec.Values(_fields.FieldCount - 1) = DBNull.Value
            Next
        End Sub

        Public Sub AddField(field As IField) Implements IClass.AddField
            ' Adding a field whose name already exists raises ArgumentException in this stub,
            ' whereas the host raises a COMException. Names that only collide after truncation to
            ' 10 characters do not throw; AddFieldCore renames them with a numbered suffix
            ' instead.
            If _fields.FindField(field.Name) >= 0 Then Throw New ArgumentException("The field already exists: " & field.Name)
            AddFieldCore(field)
            Save()
        End Sub

        Public Sub DeleteField(field As IField) Implements IClass.DeleteField
            Dim i = _fields.FindField(field.Name)
            If i < 2 Then Throw New ArgumentException("Cannot delete field " & field.Name)
            _fields.Items.RemoveAt(i)
            For Each rec In Records.Values
                Dim l = rec.Values.ToList()
                If i < l.Count Then l.RemoveAt(i)
                rec.Values = l.ToArray()
            Next
            Save()
        End Sub

        Public ReadOnly Property Indexes As IIndexes Implements IClass.Indexes
            Get
                Return _indexes
            End Get
        End Property

        ''' <summary>Adds the index (in place of one of the same name) and keeps the list in the .idx file.</summary>
        Public Sub AddIndex(index As IIndex) Implements IClass.AddIndex
            ' The index is only recorded in the list and in the .idx file. Query scans every
            ' record regardless of indexes, and StoreRow never checks IsUnique, so duplicate
            ' values are accepted. In the host, adding an index builds an attribute index and a
            ' unique one rejects duplicates.
            _indexes.Items.RemoveAll(Function(x) String.Equals(x.Name, index.Name, StringComparison.OrdinalIgnoreCase))
            _indexes.Items.Add(index)
            File.WriteAllLines(IndexPath, _indexes.Items.Select(Function(x) String.Join(ControlChars.Tab, x.Name, String.Join(",", Enumerable.Range(0, x.Fields.FieldCount).Select(Function(k) x.Fields.Field(k).Name)), x.IsUnique, x.IsAscending)))
        End Sub

        Public ReadOnly Property AliasName As String Implements IObjectClass.AliasName
            Get
                Return Name
            End Get
        End Property
        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return _shapeType
            End Get
        End Property
        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return _fields.Field(ShapeIndex).Name
            End Get
        End Property
        Public Function FeatureCount(queryFilter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return If(queryFilter Is Nothing, Records.Count, Query(queryFilter).Count)
        End Function
        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Dim values(_fields.FieldCount - 1) As Object
            For i = 2 To values.Length - 1
                values(i) = Coerce(_fields.Field(i).Type, _fields.Field(i).DefaultValue)
            Next
            Return New ShapefileRow(Me, -1, values, Nothing, Nothing)
        End Function
        ''' <summary>
        ''' The recycling flag is ignored here, whereas in the host a recycling cursor hands back
        ''' the same row object on each fetch. The same method also serves IFeatureClass.Update, so
        ''' an update cursor is just a search cursor over the ids Query returns, in id order.
        ''' </summary>
        Public Function Search(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search, IFeatureClass.Update
            Return NewCursor(Query(filter))
        End Function
        ''' <summary>
        ''' The useBuffering flag is ignored, whereas in the host it chooses whether inserted rows
        ''' are buffered before they are written. The cursor starts with no ids, so it only adds
        ''' rows and reads none back.
        ''' </summary>
        Public Function Insert(useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return NewCursor(New List(Of Integer))
        End Function
        ''' <summary>
        ''' The selType and selectionContainer arguments are ignored here. In the host, selType
        ''' picks how the selection is held (for example, as an id set or a snapshot), and the
        ''' container names the workspace for it. Every result here is a ShapefileSelectionSet over
        ''' the matching ids.
        ''' </summary>
        Public Function [Select](queryFilter As IQueryFilter, selType As esriSelectionType, selOption As esriSelectionOption, selectionContainer As IWorkspace) As ISelectionSet Implements IFeatureClass.Select
            If selOption = esriSelectionOption.esriSelectionOptionEmpty Then Return NewSelection({})
            Dim ids = Query(queryFilter)
            Return NewSelection(If(selOption = esriSelectionOption.esriSelectionOptionOnlyOne, ids.Take(1), ids))
        End Function
#End Region

#Region "IDataset, IGeoDataset"
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return Path.GetFileNameWithoutExtension(_path)
            End Get
        End Property
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return New FolderWorkspace(Path.GetDirectoryName(_path))
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return True
        End Function
        Private Function Siblings() As IEnumerable(Of String)
            Dim basePath = Path.Combine(Path.GetDirectoryName(_path), Name)
            Return Extensions.Select(Function(e) basePath & e).Where(AddressOf File.Exists)
        End Function

        ''' <summary>Deletes the shapefile's files.</summary>
        Public Sub Delete() Implements IDataset.Delete
            SyncLock Cache
                Cache.Remove(_path)
            End SyncLock
            For Each f In Siblings().ToList()
                File.Delete(f)
            Next
            Records.Clear()
            Dirty = False
        End Sub

        ''' <summary>Renames the shapefile's files.</summary>
        Public Sub Rename(newName As String) Implements IDataset.Rename
            If Dirty Then Save()
            Dim target = ShapePath(Path.GetDirectoryName(_path), newName)
            If File.Exists(target) Then Throw New IOException("The dataset already exists: " & target)
            Dim newBase = target.Substring(0, target.Length - 4)
            For Each f In Siblings().ToList()
                File.Move(f, newBase & f.Substring(Path.Combine(Path.GetDirectoryName(_path), Name).Length))
            Next
            SyncLock Cache
                Cache.Remove(_path)
                _path = target
                Cache(_path) = Me
            End SyncLock
        End Sub

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return _sr
            End Get
        End Property

        ''' <summary>The envelope of all shapes (empty when there is none).</summary>
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim e As New Nts.Envelope()
                For Each rec In Records.Values
                    If rec.Geometry IsNot Nothing Then e.ExpandToInclude(rec.Geometry.EnvelopeInternal)
                Next
                Dim env As New Envelope
                If Not e.IsNull Then env.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
                env.SpatialReference = _sr
                Return env
            End Get
        End Property
#End Region

    End Class

End Namespace
