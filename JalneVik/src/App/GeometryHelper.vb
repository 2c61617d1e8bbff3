Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Nts = NetTopologySuite.Geometries

Namespace App
''' <summary>
''' Geometry tests and the engines the builders (BufferBuilder, FeatureMerger, PolygonGeneralizer,
''' PolygonSnapper, Interpolator, RouteBuilder...) share: resolving inputs, unions, vertex moves,
''' writing rows with the input's attributes and adding computed fields.
''' </summary>
Friend Module GeometryHelper

    Private ReadOnly Factory As New Nts.GeometryFactory()

    ''' <summary>Whether a geometry is Z aware; with bValue also whether its vertices hold Z numbers.</summary>
    Public Function HasZ(ByVal pGeom As IGeometry, Optional ByVal bValue As Boolean = False) As Boolean
        If pGeom Is Nothing OrElse Not TypeOf pGeom Is IZAware OrElse Not CType(pGeom, IZAware).ZAware Then Return False
        Return Not bValue OrElse FeatureClassBuilder2.Vertices(pGeom).All(Function(p) Not Double.IsNaN(p.Z))
    End Function

    ''' <summary>The direction from pCenter to pPoint in degrees, counter-clockwise from east, 0 up to 360.</summary>
    Public Function CalculateAngle(ByVal pPoint As IPoint, ByVal pCenter As IPoint) As Double
        Dim a As Double = Math.Atan2(pPoint.Y - pCenter.Y, pPoint.X - pCenter.X) * 180 / Math.PI
        Return If(a < 0, a + 360, a)
    End Function

#Region "Shared by the builders"
    ''' <summary>The feature class behind a class, a layer, a layer name of pMap or a path.</summary>
    Friend Function AsClass(ByVal v As Object, Optional ByVal pMap As Object = Nothing) As IFeatureClass
        If TypeOf v Is IFeatureClass Then Return CType(v, IFeatureClass)
        If TypeOf v Is IFeatureLayer Then Return CType(v, IFeatureLayer).FeatureClass
        If Not TypeOf v Is String OrElse CStr(v) = "" Then Return Nothing
        If TypeOf pMap Is IMap Then
            For i As Integer = 0 To CType(pMap, IMap).LayerCount - 1
                Dim pLayer As ILayer = CType(pMap, IMap).Layer(i)
                If TypeOf pLayer Is IFeatureLayer AndAlso String.Equals(pLayer.Name, CStr(v), StringComparison.OrdinalIgnoreCase) Then Return CType(pLayer, IFeatureLayer).FeatureClass
            Next
        End If
        Return FieldHelper.GetFCFromPath(CStr(v))
    End Function

    ''' <summary>The names in a list, an array or a text separated by commas or semicolons.</summary>
    Friend Function NameList(ByVal v As Object) As List(Of String)
        If v Is Nothing Then Return New List(Of String)
        If TypeOf v Is String Then Return CStr(v).Split({","c, ";"c}).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
        If TypeOf v Is IDictionary Then Return CType(v, IDictionary).Keys.Cast(Of Object).Select(Function(o) CStr(o)).ToList()
        If TypeOf v Is IEnumerable Then Return CType(v, IEnumerable).Cast(Of Object).Select(Function(o) CStr(o)).ToList()
        Return New List(Of String)
    End Function

    ''' <summary>A number from a value, or dDefault when it is none.</summary>
    Friend Function Num(ByVal v As Object, Optional ByVal dDefault As Double = 0) As Double
        If v Is Nothing OrElse IsDBNull(v) OrElse Not IsNumeric(v) Then Return dDefault
        Return CDbl(v)
    End Function

    ''' <summary>A text for comparing values of a field (empty for null).</summary>
    Friend Function Key(ByVal pFeature As IFeature, ByVal fields As IEnumerable(Of String)) As String
        Return String.Join(ChrW(1), fields.Select(Function(f)
                                                      Dim i As Integer = pFeature.Fields.FindField(f)
                                                      Return If(i < 0 OrElse IsDBNull(pFeature.Value(i)), "", CStr(pFeature.Value(i)))
                                                  End Function))
    End Function

    ''' <summary>The object IDs of the features in a selection set.</summary>
    Friend Function SelectedIds(ByVal pSelSet As ISelectionSet) As HashSet(Of Integer)
        Dim pCursor As ICursor = Nothing, ids As New HashSet(Of Integer)
        pSelSet.Search(Nothing, False, pCursor)
        Dim pRow As IFeature = CType(pCursor, IFeatureCursor).NextFeature
        Do While pRow IsNot Nothing
            ids.Add(pRow.OID) : pRow = CType(pCursor, IFeatureCursor).NextFeature
        Loop
        Return ids
    End Function

    ''' <summary>
    ''' The features of a class (with a shape), read into a list. With vTo (a class, layer or spatial
    ''' reference) each shape is projected into that reference, as a second layer is brought to the
    ''' reference the job works in.
    ''' </summary>
    Friend Function FeatureList(ByVal pFC As IFeatureClass, Optional ByVal vTo As Object = Nothing) As List(Of IFeature)
        If pFC Is Nothing Then Return New List(Of IFeature)
        Dim l As List(Of IFeature) = FeatureClassBuilder2.Features(pFC).ToList()
        For Each f As IFeature In l
            Projected(f.Shape, vTo, False)
        Next
        Return l
    End Function

    ''' <summary>
    ''' A shape, point or extent projected into the reference of vTo (a class, layer or spatial
    ''' reference): a copy, or with bCopy False the shape itself; as it is when vTo has none.
    ''' </summary>
    Friend Function Projected(ByVal g As IGeometry, ByVal vTo As Object, Optional ByVal bCopy As Boolean = True) As IGeometry
        Dim pSR As ISpatialReference = If(TypeOf vTo Is IGeoDataset, CType(vTo, IGeoDataset).SpatialReference, TryCast(vTo, ISpatialReference))
        If g Is Nothing OrElse pSR Is Nothing Then Return g
        If bCopy Then g = CType(CType(g, ESRI.ArcGIS.esriSystem.IClone).Clone(), IGeometry)
        g.Project(pSR)
        Return g
    End Function

    ''' <summary>NetTopologySuite's geometry with the vertices of a shape (polygon rings by even-odd rule).</summary>
    Friend Function ToNts(ByVal g As IGeometry) As Nts.Geometry
        Dim c = Function(p As IPoint) If(Double.IsNaN(p.Z), New Nts.Coordinate(p.X, p.Y), New Nts.CoordinateZ(p.X, p.Y, p.Z))
        If TypeOf g Is IPoint Then Return Factory.CreatePoint(c(CType(g, IPoint)))
        If TypeOf g Is IMultipoint Then Return Factory.CreateMultiPoint(FeatureClassBuilder2.Vertices(g).Select(Function(p) Factory.CreatePoint(c(p))).ToArray())
        Dim parts As New List(Of Nts.Coordinate())
        Dim pColl As IGeometryCollection = CType(g, IGeometryCollection)
        For i As Integer = 0 To pColl.GeometryCount - 1
            parts.Add(FeatureClassBuilder2.Vertices(pColl.Geometry(i)).Select(c).ToArray())
        Next
        If TypeOf g Is IPolygon Then
            Dim result As Nts.Geometry = Factory.CreatePolygon()
            For Each pts In parts.Where(Function(x) x.Length >= 3)
                If Not pts(0).Equals2D(pts(pts.Length - 1)) Then pts = pts.Concat({pts(0).Copy()}).ToArray()
                If pts.Length < 4 Then Continue For
                result = result.SymmetricDifference(Factory.CreatePolygon(pts).Buffer(0))
            Next
            Return result
        End If
        Dim lines = parts.Where(Function(x) x.Length >= 2).Select(Function(x) Factory.CreateLineString(x)).ToArray()
        Return If(lines.Length = 1, CType(lines(0), Nts.Geometry), Factory.CreateMultiLineString(lines))
    End Function

    ''' <summary>The shape of a NetTopologySuite geometry, as eType (polygon, polyline, point or multipoint); Nothing when empty.</summary>
    Friend Function FromNts(ByVal g As Nts.Geometry, ByVal eType As esriGeometryType, Optional ByVal pSR As ISpatialReference = Nothing) As IGeometry
        If g Is Nothing OrElse g.IsEmpty Then Return Nothing
        Dim pts = Function(cs As Nts.Coordinate()) cs.Select(Function(k) FeatureClassBuilder2.NewPoint(k.X, k.Y, k.Z))
        Dim pOut As IGeometry = Nothing
        Select Case eType
            Case esriGeometryType.esriGeometryPolygon
                pOut = New Polygon
                For Each pPoly As Nts.Polygon In Enumerable.Range(0, g.NumGeometries).Select(Function(i) g.GetGeometryN(i)).OfType(Of Nts.Polygon)()
                    For Each pRingN As Nts.LineString In {pPoly.ExteriorRing}.Concat(pPoly.InteriorRings)
                        Dim pRing As IPointCollection = New Ring
                        For Each p As IPoint In pts(pRingN.Coordinates) : pRing.AddPoint(p) : Next
                        CType(pOut, IGeometryCollection).AddGeometry(CType(pRing, IGeometry))
                    Next
                Next
            Case esriGeometryType.esriGeometryPolyline
                pOut = New Polyline
                For Each pLine As Nts.LineString In Enumerable.Range(0, g.NumGeometries).Select(Function(i) g.GetGeometryN(i)).OfType(Of Nts.LineString)()
                    Dim pPart As IPointCollection = New Polyline
                    For Each p As IPoint In pts(pLine.Coordinates) : pPart.AddPoint(p) : Next
                    CType(pOut, IGeometryCollection).AddGeometry(CType(pPart, IGeometry))
                Next
            Case esriGeometryType.esriGeometryPoint
                pOut = pts({g.Coordinate}).First()
            Case Else
                pOut = New Multipoint
                For Each p As IPoint In pts(g.Coordinates) : CType(pOut, IPointCollection).AddPoint(p) : Next
        End Select
        If pOut.IsEmpty Then Return Nothing
        If pSR IsNot Nothing Then pOut.SpatialReference = pSR
        Return pOut
    End Function

    ''' <summary>The union of shapes (Nothing when there are none).</summary>
    Friend Function UnionAll(ByVal shapes As IEnumerable(Of IGeometry)) As IGeometry
        Dim l As List(Of IGeometry) = shapes.Where(Function(g) g IsNot Nothing AndAlso Not g.IsEmpty).ToList()
        If l.Count = 0 Then Return Nothing
        Dim u As Nts.Geometry = NetTopologySuite.Operation.Union.UnaryUnionOp.Union(l.Select(AddressOf ToNts).ToList())
        Return FromNts(u, l(0).GeometryType, l(0).SpatialReference)
    End Function

    ''' <summary>A copy of a shape with every vertex moved by f (x, y in; x, y out).</summary>
    Friend Function MovePoints(ByVal g As IGeometry, ByVal f As Func(Of Double, Double, Double())) As IGeometry
        Dim pCopy As IGeometry = CType(CType(g, ESRI.ArcGIS.esriSystem.IClone).Clone(), IGeometry)
        If TypeOf pCopy Is IPoint Then
            Dim p As IPoint = CType(pCopy, IPoint), xy As Double() = f(p.X, p.Y)
            p.PutCoords(xy(0), xy(1))
            Return p
        End If
        Dim pColl As IPointCollection = CType(pCopy, IPointCollection)
        For i As Integer = 0 To pColl.PointCount - 1
            Dim p As IPoint = pColl.Point(i), xy As Double() = f(p.X, p.Y)
            Dim q As IPoint = FeatureClassBuilder2.NewPoint(xy(0), xy(1), p.Z)
            q.M = p.M
            pColl.UpdatePoint(i, q)
        Next
        Return pCopy
    End Function

    ''' <summary>The nearest of the features to g within dTol (any distance when dTol is 0 or less), leaving out the feature iSkip; Nothing when none.</summary>
    Friend Function Nearest(ByVal g As IGeometry, ByVal feats As IEnumerable(Of IFeature), ByVal dTol As Double, ByRef dDist As Double, Optional ByVal iSkip As Integer = -1) As IFeature
        Dim best As IFeature = Nothing
        dDist = Double.MaxValue
        Dim pProx As IProximityOperator = CType(g, IProximityOperator)
        For Each f As IFeature In feats
            If f.OID = iSkip Then Continue For
            Dim d As Double = pProx.ReturnDistance(f.Shape)
            If d < dDist AndAlso (dTol <= 0 OrElse d <= dTol) Then dDist = d : best = f
        Next
        Return best
    End Function

    ''' <summary>
    ''' Creates sOutFName with the fields of pTemplate and eType, and inserts each row: its shape,
    ''' then the feature whose attributes it takes (matched by name; Nothing leaves them empty).
    ''' </summary>
    Friend Function Emit(ByVal pTemplate As IFeatureClass, ByVal sOutFName As String, ByVal eType As esriGeometryType, ByVal rows As IEnumerable(Of Object()), Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Dim pOutFC As IFeatureClass = FeatureClassBuilder2.TransformFeatures(pTemplate, sOutFName, eType, Function(f As IFeature, g As IGeometry) New IGeometry() {}, -1, pSR)
        If pOutFC Is Nothing Then Return Nothing
        Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pOutFC.CreateFeatureBuffer
        For Each row As Object() In rows
            If row(0) Is Nothing OrElse CType(row(0), IGeometry).IsEmpty Then Continue For
            pBuffer.Shape = CType(row(0), IGeometry)
            For i As Integer = 0 To pOutFC.Fields.FieldCount - 1
                Dim pField As IField = pOutFC.Fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                Dim src As IFeature = If(row.Length > 1, CType(row(1), IFeature), Nothing)
                Dim j As Integer = If(src Is Nothing, -1, src.Fields.FindField(pField.Name))
                pBuffer.Value(i) = If(j < 0, Nothing, src.Value(j))
            Next
            pInsert.InsertFeature(pBuffer)
        Next
        pInsert.Flush()
        Return pOutFC
    End Function

    ''' <summary>
    ''' Adds the fields sDefs ("NAME:D" double, "NAME:I" integer, "NAME:S" text) to pFC and fills
    ''' them row by row in order with f (one value a field; Nothing skips the row).
    ''' </summary>
    Friend Function AddValues(ByVal pFC As IFeatureClass, ByVal sDefs As String, ByVal f As Func(Of IFeature, Integer, Object())) As Boolean
        If pFC Is Nothing Then Return False
        Dim names As String() = sDefs.Split(","c)
        For Each sDef As String In names
            Dim t As String = sDef.Split(":"c)(1)
            If Not FieldHelper.AddField(pFC, sDef.Split(":"c)(0), If(t = "S", esriFieldType.esriFieldTypeString, If(t = "I", esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble)), If(t = "S", 254, 0), Decimals(pFC, t)) Then Return False
        Next
        Dim idx As Integer() = names.Select(Function(s) pFC.FindField(s.Split(":"c)(0))).ToArray()
        Dim pCursor As IFeatureCursor = pFC.Update(Nothing, False)
        Dim pFeature As IFeature = pCursor.NextFeature, k As Integer = 0
        Do While pFeature IsNot Nothing
            Dim vals As Object() = f(pFeature, k)
            If vals IsNot Nothing Then
                For i As Integer = 0 To Math.Min(vals.Length, idx.Length) - 1
                    pFeature.Value(idx(i)) = vals(i)
                Next
                pCursor.UpdateFeature(pFeature)
            End If
            k += 1
            pFeature = pCursor.NextFeature
        Loop
        pCursor.Flush()
        Return True
    End Function

    ''' <summary>The decimals of a new field of type t ("D" double): 6, or 12 on a class in degrees (1e-12 degree is a tenth of a micrometre on the ground); 0 for others.</summary>
    Friend Function Decimals(ByVal pFC As IFeatureClass, ByVal t As String) As Integer
        Return If(t = "D", If(TypeOf CType(pFC, IGeoDataset).SpatialReference Is IGeographicCoordinateSystem, 12, 6), 0)
    End Function

    ''' <summary>Emit followed by AddValues: each row is {shape, source feature, value...} for the extra fields sDefs.</summary>
    Friend Function EmitWith(ByVal pTemplate As IFeatureClass, ByVal sOutFName As String, ByVal eType As esriGeometryType, ByVal sDefs As String, ByVal rows As IEnumerable(Of Object()), Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Dim l As List(Of Object()) = rows.Where(Function(r) r(0) IsNot Nothing AndAlso Not CType(r(0), IGeometry).IsEmpty).ToList()
        Dim pOutFC As IFeatureClass = Emit(pTemplate, sOutFName, eType, l, pSR)
        If pOutFC Is Nothing OrElse Not AddValues(pOutFC, sDefs, Function(f, k) l(k).Skip(2).ToArray()) Then Return Nothing
        Return pOutFC
    End Function

    ''' <summary>Every shape of pInFC turned by op with the union of pOtherFC's shapes (Nothing or empty drops it), with the input's attributes.</summary>
    Friend Function Overlay(ByVal pInFC As IFeatureClass, ByVal pOtherFC As IFeatureClass, ByVal sOutFName As String, ByVal op As Func(Of IGeometry, IGeometry, IGeometry)) As IFeatureClass
        If pInFC Is Nothing OrElse pOtherFC Is Nothing Then Return Nothing
        Dim pOther As IGeometry = UnionAll(FeatureList(pOtherFC, pInFC).Select(Function(f) f.ShapeCopy))
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                               Dim r As IGeometry = op(g, pOther)
                                                                                               Return If(r Is Nothing OrElse r.IsEmpty, New IGeometry() {}, New IGeometry() {r})
                                                                                           End Function)
    End Function

    ''' <summary>
    ''' g with its coordinates within the cluster tolerance dTol of pOther's taken as one with them, as the
    ''' host's topological operations do (NetTopologySuite's GeometrySnapper: g's vertices moved to pOther's
    ''' vertices, pOther's vertices put into g's segments). A shape the moves make invalid is rebuilt valid, a
    ''' ring or line that collapses dropped (Nothing when nothing is left); g itself when the shape stays the same.
    ''' </summary>
    Friend Function Snapped(ByVal g As IGeometry, ByVal pOther As IGeometry, ByVal dTol As Double) As IGeometry
        If dTol <= 0 OrElse g Is Nothing OrElse pOther Is Nothing OrElse g.IsEmpty OrElse pOther.IsEmpty Then Return g
        Dim n As Nts.Geometry = ToNts(g), s As Nts.Geometry = New NetTopologySuite.Operation.Overlay.Snap.GeometrySnapper(n).SnapTo(ToNts(pOther), dTol)
        If s.EqualsExact(n) OrElse (s.IsValid AndAlso s.EqualsTopologically(n)) Then Return g
        Return FromNts(If(s.IsValid, s, NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(s)), g.GeometryType, g.SpatialReference)
    End Function

    ''' <summary>
    ''' The rings or parts (of a multipoint, the points) of pOther that reach within dDist of g's extent: all a cut of g
    ''' or a snap to it needs; pOther itself when dDist is 0 or less.
    ''' </summary>
    Friend Function Near(ByVal pOther As IGeometry, ByVal g As IGeometry, ByVal dDist As Double) As IGeometry
        If dDist <= 0 OrElse pOther Is Nothing OrElse g Is Nothing Then Return pOther
        Dim e As IEnvelope = g.Envelope
        e.Expand(dDist, dDist, False)
        Dim reach = Function(x As IEnvelope) x.XMin <= e.XMax AndAlso x.XMax >= e.XMin AndAlso x.YMin <= e.YMax AndAlso x.YMax >= e.YMin
        If Not (TypeOf pOther Is IPolygon OrElse TypeOf pOther Is IPolyline) Then Return FeatureClassBuilder2.Rebuild(FeatureClassBuilder2.Vertices(pOther).Where(Function(p) reach(p.Envelope)), esriGeometryType.esriGeometryMultipoint, Function(p As IPoint) p.Z)
        Dim pNear As IGeometryCollection = CType(If(TypeOf pOther Is IPolygon, New Polygon, CType(New Polyline, IGeometry)), IGeometryCollection)
        For i As Integer = 0 To CType(pOther, IGeometryCollection).GeometryCount - 1
            Dim pPart As IGeometry = CType(pOther, IGeometryCollection).Geometry(i)
            If reach(pPart.Envelope) Then pNear.AddGeometry(CType(CType(pPart, ESRI.ArcGIS.esriSystem.IClone).Clone(), IGeometry))
        Next
        CType(pNear, IGeometry).SpatialReference = pOther.SpatialReference
        Return CType(pNear, IGeometry)
    End Function

    ''' <summary>
    ''' The part of the polygon g inside (bInside) or outside pOther by NetTopologySuite's robust overlay (OverlayNGRobust),
    ''' which stays valid where snapped shapes meet along nearly the same lines; Nothing when empty.
    ''' </summary>
    Friend Function RobustCut(ByVal g As IGeometry, ByVal pOther As IGeometry, ByVal bInside As Boolean) As IGeometry
        Dim r As Nts.Geometry = NetTopologySuite.Operation.OverlayNG.OverlayNGRobust.Overlay(ToNts(g), ToNts(pOther), If(bInside, NetTopologySuite.Operation.Overlay.SpatialFunction.Intersection, NetTopologySuite.Operation.Overlay.SpatialFunction.Difference))
        r.Normalize()
        Return FromNts(r, g.GeometryType, g.SpatialReference)
    End Function

    ''' <summary>The output path sPrefix + sName in the folder or geodatabase sWs.</summary>
    Friend Function OutPath(ByVal sWs As String, ByVal sName As String) As String
        Dim s As String = FieldHelper.WithoutSpecialCharacters(sName)
        If Not FieldHelper.GetWorkspaceType(sWs) = ResourceLoader.GetString(66182) AndAlso Not s.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then s &= ".shp"
        Return IO.Path.Combine(sWs, s)
    End Function
#End Region
End Module
End Namespace
