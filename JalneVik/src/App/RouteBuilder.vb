Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Linear referencing: routes with measures from lines, calibration, points and polygons located along routes, event dissolve and overlay.</summary>
Friend Module RouteBuilder

    ''' <summary>Creates sOutFName (M-aware polylines with the fields sFields: "NAME:S" text, "NAME:I" integer, "NAME:D" double) and writes the rows: {shape, one value a field}.</summary>
    Private Function WriteRoutes(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal rows As IEnumerable(Of Object()), Optional ByVal sFields As String = "RID:S") As IFeatureClass
        Dim pFC As IFeatureClass = FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, pSR, sFields, New Object()() {})
        If pFC Is Nothing Then Return Nothing
        Dim pFields As IFields = pFC.Fields
        FieldHelper.DeleteFeatureClass(pFC)
        pFC = FieldHelper.CreateFCUsingSchema(sOutFName, "FID", esriGeometryType.esriGeometryPolyline, pSR, "Shape", False, True, pFields)
        If pFC Is Nothing Then Return Nothing
        Dim idx As Integer() = sFields.Split(","c).Select(Function(s) pFC.FindField(s.Split(":"c)(0))).ToArray()
        Dim pInsert As IFeatureCursor = pFC.Insert(True), pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        For Each row As Object() In rows
            pBuffer.Shape = CType(row(0), IGeometry)
            For k As Integer = 0 To idx.Length - 1
                pBuffer.Value(idx(k)) = row(k + 1)
            Next
            pInsert.InsertFeature(pBuffer)
        Next
        pInsert.Flush()
        Return pFC
    End Function

    ''' <summary>The lines merged into one polyline (parts in order), started at the end nearest corner k of its extent (0 upper left, 1 upper right, 2 lower left, 3 lower right; -1 as merged).</summary>
    Private Function Merged(ByVal lines As IEnumerable(Of IGeometry), Optional ByVal k As Integer = -1) As IGeometry
        Dim merger As New NetTopologySuite.Operation.Linemerge.LineMerger()
        merger.Add(lines.Select(AddressOf GeometryHelper.ToNts))
        Dim g As NetTopologySuite.Geometries.Geometry = New NetTopologySuite.Geometries.GeometryFactory().BuildGeometry(merger.GetMergedLineStrings())
        If k >= 0 Then
            Dim e As NetTopologySuite.Geometries.Envelope = g.EnvelopeInternal, c As New NetTopologySuite.Geometries.Coordinate(If(k Mod 2 = 0, e.MinX, e.MaxX), If(k < 2, e.MaxY, e.MinY))
            If g.Coordinates.Last().Distance(c) < g.Coordinates.First().Distance(c) Then g = g.Reverse()
        End If
        Return GeometryHelper.FromNts(g, esriGeometryType.esriGeometryPolyline)
    End Function

    ''' <summary>The lines of a group merged into one polyline (parts in order) with M from mAt(distance along the route).</summary>
    Private Function Measured(ByVal lines As IEnumerable(Of IGeometry), ByVal mAt As Func(Of Double, Double, Double)) As IGeometry
        Return Measured(Merged(lines), mAt)
    End Function

    ''' <summary>pLine with M from mAt(distance along it, its length) at every vertex.</summary>
    Private Function Measured(ByVal pLine As IGeometry, ByVal mAt As Func(Of Double, Double, Double)) As IGeometry
        Dim total As Double = CType(pLine, ICurve).Length, d As Double = 0
        Dim pColl As IPointCollection = CType(pLine, IPointCollection)
        CType(pLine, IMAware).MAware = True
        For i As Integer = 0 To pColl.PointCount - 1
            Dim p As IPoint = pColl.Point(i)
            If i > 0 Then d += Math.Sqrt((p.X - pColl.Point(i - 1).X) ^ 2 + (p.Y - pColl.Point(i - 1).Y) ^ 2)
            Dim q As IPoint = FeatureClassBuilder2.NewPoint(p.X, p.Y, p.Z)
            CType(q, IMAware).MAware = True
            q.M = mAt(d, total)
            pColl.UpdatePoint(i, q)
        Next
        Return pLine
    End Function

    ''' <summary>
    ''' The polyline g with M at every vertex as vMethod (the option of the event wizards) asks:
    ''' ResourceLoader.GetString(53518) the distance along g, GetString(130108) none, any other the
    ''' measure of the nearest of the routes there.
    ''' </summary>
    Private Function WithM(ByVal g As IGeometry, ByVal routes As IEnumerable(Of IGeometry), ByVal vMethod As Object) As IGeometry
        Dim s As String = CStr(If(vMethod, ""))
        If g Is Nothing OrElse g.IsEmpty OrElse s = ResourceLoader.GetString(130108) Then Return g
        If s = ResourceLoader.GetString(53518) Then Return Measured(g, Function(d, t) d)
        Dim pColl As IPointCollection = CType(g, IPointCollection)
        CType(g, IMAware).MAware = True
        For i As Integer = 0 To pColl.PointCount - 1
            Dim p As IPoint = pColl.Point(i), q As IPoint = FeatureClassBuilder2.NewPoint(p.X, p.Y, p.Z), dBest As Double = Double.MaxValue, off As Double
            CType(q, IMAware).MAware = True
            For Each r As IGeometry In routes
                Dim m As Double = MeasureAt(r, p, off)
                If off < dBest Then dBest = off : q.M = m
            Next
            pColl.UpdatePoint(i, q)
        Next
        Return g
    End Function

    ''' <summary>
    ''' Routes: the lines of each value of sIdField (only those selected on the map's layer of vIn when
    ''' bSelected) merged, started at the end nearest the corner vLoc of the route's extent (the start
    ''' options of the wizard), measured by the distance along when fSpan is Nothing; else fSpan gives
    ''' each line its measures at its first and last vertex (from the measure the route has reached where
    ''' it enters the line, and whether it enters at the first vertex), interpolated along the line.
    ''' With pSR (the wizard's chosen reference) the lines are measured and written in it.
    ''' </summary>
    Friend Function Routes(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal fSpan As Func(Of IFeature, Double, Boolean, Double()), Optional ByVal vLoc As Object = Nothing, Optional ByVal bSelected As Boolean = False, Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn)
        If pInFC Is Nothing OrElse pInFC.FindField(sIdField) < 0 Then Return Nothing
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC, pSR)
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer = If(bSelected, LayerLookup.MapLayers().OfType(Of ESRI.ArcGIS.Carto.IFeatureLayer)().FirstOrDefault(Function(l) l.FeatureClass Is pInFC), Nothing)
        If pLayer IsNot Nothing Then
            Dim ids As HashSet(Of Integer) = GeometryHelper.SelectedIds(CType(pLayer, ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet)
            feats = feats.Where(Function(f) ids.Contains(f.OID)).ToList()
        End If
        Dim k As Integer = Array.FindIndex({89029, 89034, 89019, 89024}, Function(n) CStr(If(vLoc, "")) = ResourceLoader.ane(n))
        Dim rows = feats.GroupBy(Function(f) GeometryHelper.Key(f, {sIdField})).Select(Function(grp)
            Dim pLine As IGeometry = Measured(Merged(grp.Select(Function(f) f.ShapeCopy), k), Function(d, t) d)
            If fSpan Is Nothing Then Return New Object() {pLine, grp.Key}
            ' Each line in route order: where the route reaches its first and last vertex, and its measures there.
            Dim reached As Double = 0, off As Double, spans As New List(Of Double())
            For Each x In grp.Select(Function(f) New With {.F = f, .A = {MeasureAt(pLine, FeatureClassBuilder2.Vertices(f.Shape).First(), off), MeasureAt(pLine, FeatureClassBuilder2.Vertices(f.Shape).Last(), off)}}).OrderBy(Function(y) y.A.Min())
                Dim m As Double() = fSpan(x.F, reached, x.A(0) <= x.A(1))
                reached = If(x.A(0) <= x.A(1), m(1), m(0))
                spans.Add(x.A.Concat(m).ToArray())
            Next
            Return New Object() {Measured(pLine, Function(d, t)
                                                     Dim sp As Double() = spans.OrderBy(Function(y) Math.Max(0, Math.Max(Math.Min(y(0), y(1)) - d, d - Math.Max(y(0), y(1))))).First()
                                                     Return sp(2) + (sp(3) - sp(2)) * If(sp(1) = sp(0), 0, (d - sp(0)) / (sp(1) - sp(0)))
                                                 End Function), grp.Key}
        End Function).ToList()
        Return WriteRoutes(sOutFName, If(pSR, CType(pInFC, IGeoDataset).SpatialReference), rows)
    End Function
    ''' <summary>Routes of the lines (the selected ones when bSelected) started at the corner vLoc; measured along, or each line as long as its value of the field vM when one is named.</summary>
    Public Function RoutesFromStartCorner(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal vLoc As Object, ByVal bSelected As Object, ByVal vM As Object, Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Dim sM As String = CStr(If(vM, ""))
        Return Routes(vIn, sOutFName, sIdField, If(sM = "", Nothing, New Func(Of IFeature, Double, Boolean, Double())(Function(f, m0, bFirst)
            Dim v As Double = FeatureClassBuilder2.NumberOr(f, sM, 0)
            Return If(bFirst, New Double() {m0, m0 + v}, New Double() {m0 + v, m0})
        End Function)), vLoc, CBool(If(bSelected, False)), pSR)
    End Function
    ''' <summary>Routes of the lines, each line measured from its sFromField value at its first vertex to its sToField value at its last.</summary>
    Public Function RoutesFromMeasureFields(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal sFromField As String, ByVal sToField As String, Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Return Routes(vIn, sOutFName, sIdField, Function(f, m0, bFirst) New Double() {FeatureClassBuilder2.NumberOr(f, sFromField, 0), FeatureClassBuilder2.NumberOr(f, sToField, 0)}, pSR:=pSR)
    End Function

    ''' <summary>The measure at the point of a route nearest p (interpolated between the M of its segment's ends, or the distance along the parts when they have none) and the distance to it.</summary>
    Friend Function MeasureAt(ByVal pRoute As IGeometry, ByVal p As IPoint, ByRef dOff As Double) As Double
        Dim m As Double = Double.NaN, run As Double = 0
        dOff = Double.MaxValue
        Dim pParts As IGeometryCollection = CType(pRoute, IGeometryCollection)
        For j As Integer = 0 To pParts.GeometryCount - 1
            Dim pts As List(Of IPoint) = FeatureClassBuilder2.Vertices(pParts.Geometry(j))
            For i As Integer = 1 To pts.Count - 1
                Dim a As IPoint = pts(i - 1), b As IPoint = pts(i)
                Dim s2 As Double = (b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2
                Dim t As Double = If(s2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * (b.X - a.X) + (p.Y - a.Y) * (b.Y - a.Y)) / s2)))
                Dim d As Double = Math.Sqrt((a.X + t * (b.X - a.X) - p.X) ^ 2 + (a.Y + t * (b.Y - a.Y) - p.Y) ^ 2)
                If d < dOff Then dOff = d : m = If(Double.IsNaN(a.M) OrElse Double.IsNaN(b.M), run + t * Math.Sqrt(s2), a.M + t * (b.M - a.M))
                run += Math.Sqrt(s2)
            Next
        Next
        Return m
    End Function

    ''' <summary>
    ''' Calibrates routes with points: each route (sIdField) is measured again through the points
    ''' of the same id (sEventId) within dBuffer, taking their sMeasureField values at their places
    ''' along it, linearly between them (o9 bit 1) and beyond the first (bit 2) and last (bit 4), as
    ''' the wizard's three check boxes add them; a vertex whose bit is not set keeps its length as its
    ''' measure; in pSR (the wizard's chosen reference) when given, else in the lines' reference.
    ''' </summary>
    Public Function CalibrateRoutesWithPoints(ByVal vLines As Object, ByVal vPoints As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal sEventId As String, ByVal o6 As Object, ByVal sMeasureField As String, ByVal o8 As Object, ByVal o9 As Object, ByVal o10 As Object, ByVal dBuffer As Object, Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Dim pts As List(Of IFeature) = GeometryHelper.FeatureList(GeometryHelper.AsClass(vPoints), If(CObj(pSR), GeometryHelper.AsClass(vLines)))
        Dim dTol As Double = GeometryHelper.Num(dBuffer, 0)
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vLines)
        If pInFC Is Nothing Then Return Nothing
        Dim rows = GeometryHelper.FeatureList(pInFC, pSR).GroupBy(Function(f) GeometryHelper.Key(f, {sIdField})).Select(Function(grp)
                                                                                                                       Dim pRoute As IGeometry = Measured(grp.Select(Function(f) f.ShapeCopy), Function(d, t) d)
                                                                                                                       Dim cal = pts.Where(Function(p) GeometryHelper.Key(p, {sEventId}) = grp.Key).Select(Function(p)
                                                                                                                                                                                                          Dim off As Double
                                                                                                                                                                                                          Dim a As Double = MeasureAt(pRoute, CType(p.Shape, IPoint), off)
                                                                                                                                                                                                          Return New With {.A = a, .M = FeatureClassBuilder2.NumberOr(p, sMeasureField, Double.NaN), .O = off}
                                                                                                                                                                                                      End Function).Where(Function(c) Not Double.IsNaN(c.M) AndAlso (dTol <= 0 OrElse c.O <= dTol)).OrderBy(Function(c) c.A).ToList()
                                                                                                                       If cal.Count >= 2 Then pRoute = Measured(grp.Select(Function(f) f.ShapeCopy), Function(d, t)
                                                                                                                                                                                                          Dim k As Integer = Math.Max(0, Math.Min(cal.Count - 2, cal.FindLastIndex(Function(c) c.A <= d)))
                                                                                                                                                                                                          Dim c0 = cal(k), c1 = cal(k + 1)
                                                                                                                                                                                                          If (CInt(o9) And If(d < cal(0).A, 2, If(d > cal(cal.Count - 1).A, 4, 1))) = 0 Then Return d
                                                                                                                                                                                                          Return c0.M + (c1.M - c0.M) * If(c1.A = c0.A, 0, (d - c0.A) / (c1.A - c0.A))
                                                                                                                                                                                                      End Function)
                                                                                                                       Return New Object() {pRoute, grp.Key}
                                                                                                                   End Function).ToList()
        Return WriteRoutes(sOutFName, If(pSR, CType(pInFC, IGeoDataset).SpatialReference), rows)
    End Function

    ''' <summary>
    ''' Locates points along routes: each point of vPoints within dTol of a route of vRoutes becomes a
    ''' point of sOutFName with the route's value of sIdField (RID), the measure there (MEAS) and the
    ''' distance (DISTANCE). The routes come first, as the wizard passes them; the points are taken
    ''' into the routes' reference, where the tolerance is given, and written in it.
    ''' </summary>
    Public Function LocatePoints(ByVal vRoutes As Object, ByVal vPoints As Object, ByVal sIdField As String, ByVal sOutFName As String, ByVal dTol As Double, ByVal sOper As Object, ByVal pMap As Object) As Boolean
        Dim pPtFC As IFeatureClass = GeometryHelper.AsClass(vPoints, pMap), pRouteFC As IFeatureClass = GeometryHelper.AsClass(vRoutes, pMap), routes As List(Of IFeature) = GeometryHelper.FeatureList(pRouteFC)
        If pPtFC Is Nothing OrElse routes.Count = 0 Then Return False
        Return GeometryHelper.EmitWith(pPtFC, sOutFName, pPtFC.ShapeType, "RID:S,MEAS:D,DISTANCE:D", GeometryHelper.FeatureList(pPtFC, pRouteFC).Select(Function(f)
                                                                                                                                                    Dim d As Double
                                                                                                                                                    Dim r As IFeature = GeometryHelper.Nearest(f.Shape, routes, dTol, d)
                                                                                                                                                    If r Is Nothing Then Return New Object() {Nothing}
                                                                                                                                                    Dim off As Double
                                                                                                                                                    Return New Object() {f.ShapeCopy, f, GeometryHelper.Key(r, {sIdField}), MeasureAt(r.Shape, FeatureClassBuilder2.Vertices(f.Shape)(0), off), d}
                                                                                                                                                End Function), CType(pRouteFC, IGeoDataset).SpatialReference) IsNot Nothing
    End Function

    ''' <summary>
    ''' Locates polygons along routes: the parts of each route (the routes of one value of sIdField) inside
    ''' each polygon of vPolygons, with the route's values and the polygon's id (POLY_FID), their M as
    ''' vMethod asks (WithM: by default the route's measures, interpolated at the cuts), written to sOutFName.
    ''' </summary>
    Public Function FindObjectLocatePolygons(ByVal vPolygons As Object, ByVal vRoutes As Object, ByVal sIdField As Object, ByVal sOutFName As String, ByVal vMethod As Object, ByVal pMap As Object, ByRef sMessage As String) As Boolean
        Dim pRouteFC As IFeatureClass = GeometryHelper.AsClass(vRoutes, pMap), polys As List(Of IFeature) = GeometryHelper.FeatureList(GeometryHelper.AsClass(vPolygons, pMap), pRouteFC)
        If pRouteFC Is Nothing OrElse polys.Count = 0 Then Return False
        Return GeometryHelper.EmitWith(pRouteFC, sOutFName, esriGeometryType.esriGeometryPolyline, "POLY_FID:I", GeometryHelper.FeatureList(pRouteFC).GroupBy(Function(r) GeometryHelper.Key(r, {CStr(sIdField)})).SelectMany(Function(grp)
            Dim shapes As List(Of IGeometry) = grp.Select(Function(r) r.ShapeCopy).ToList()
            Dim pRoute As IGeometry = If(shapes.Count = 1, shapes(0), GeometryHelper.UnionAll(shapes))
            Return polys.Select(Function(p) New Object() {WithM(CType(pRoute, ITopologicalOperator).Intersect(p.Shape, esriGeometryDimension.esriGeometry1Dimension), shapes, vMethod), grp.First(), p.OID})
        End Function)) IsNot Nothing
    End Function

    ''' <summary>
    ''' Dissolves line events: the events of every value of sIdField joined into one feature (bMulti), or
    ''' into one feature for each run of connected events, with sIdField and COUNT (the events in it), their
    ''' M as sStyle asks (WithM: by default the events' measures), written to sOutFName.
    ''' </summary>
    Public Function Dissolve_Lines(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal bMulti As Object, ByVal sStyle As Object, ByVal pMap As Object) As Boolean
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn, pMap)
        If pInFC Is Nothing OrElse pInFC.FindField(sIdField) < 0 Then Return False
        Dim t As esriFieldType = pInFC.Fields.Field(pInFC.FindField(sIdField)).Type
        Dim rows = GeometryHelper.FeatureList(pInFC).GroupBy(Function(f) GeometryHelper.Key(f, {sIdField})).SelectMany(Function(grp)
            Dim shapes As List(Of IGeometry) = grp.Select(Function(f) f.ShapeCopy).ToList()
            Dim pAll As IGeometry = Merged({GeometryHelper.UnionAll(shapes)})
            Dim pParts As IGeometryCollection = CType(pAll, IGeometryCollection)
            Dim parts As IEnumerable(Of IGeometry) = If(CBool(bMulti), {pAll}, Enumerable.Range(0, pParts.GeometryCount).Select(Function(j) CType(FeatureClassBuilder2.PolylineFrom(FeatureClassBuilder2.Vertices(pParts.Geometry(j))), IGeometry)).ToList())
            Return parts.Select(Function(g) New Object() {WithM(g, shapes, sStyle), grp.First().Value(pInFC.FindField(sIdField)), shapes.Where(Function(sh) Not CType(g, IRelationalOperator).Disjoint(sh)).Count()})
        End Function).ToList()
        Return WriteRoutes(sOutFName, CType(pInFC, IGeoDataset).SpatialReference, rows, sIdField & ":" & If(t = esriFieldType.esriFieldTypeString, "S", If(t = esriFieldType.esriFieldTypeInteger OrElse t = esriFieldType.esriFieldTypeSmallInteger, "I", "D")) & ",COUNT:I") IsNot Nothing
    End Function

    ''' <summary>
    ''' Overlays two line event layers along their routes: the parts the events of vIn share with those of
    ''' sTarget (intersect: bIntersect, the wizard's second mode, or the option "Intersect"), and else also
    ''' the parts of each layer the other leaves (union). Each part keeps the attributes of both events
    ''' (the target's fields, under NAME_1 where vIn has the name) and the M of the event it lies on, and
    ''' is written to sOutFName.
    ''' </summary>
    Public Function spatialDeformationEvents(ByVal vIn As Object, ByVal sTarget As String, ByVal sOutFName As String, ByVal bIntersect As Boolean, ByVal sOp As String, ByVal pMap As Object) As Boolean
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn, pMap), pOtherFC As IFeatureClass = GeometryHelper.AsClass(sTarget, pMap)
        If pInFC Is Nothing OrElse pOtherFC Is Nothing Then Return False
        ' A grid of 1e-7 degrees or 0.1 mm, so that events of a layer projected from another system meet those of the input.
        Dim pm As New NetTopologySuite.Geometries.PrecisionModel(If(TypeOf CType(pInFC, IGeoDataset).SpatialReference Is IGeographicCoordinateSystem, 10000000.0, 10000.0))
        Dim ov = Function(g As IGeometry, h As NetTopologySuite.Geometries.Geometry, op As NetTopologySuite.Operation.Overlay.SpatialFunction) WithM(GeometryHelper.FromNts(NetTopologySuite.Operation.OverlayNG.OverlayNG.Overlay(GeometryHelper.ToNts(g), h, op, pm), esriGeometryType.esriGeometryPolyline), {g}, Nothing)
        Dim evA As List(Of IFeature) = GeometryHelper.FeatureList(pInFC), evB As List(Of IFeature) = GeometryHelper.FeatureList(pOtherFC, pInFC)
        Dim fields As List(Of Integer) = Enumerable.Range(0, pOtherFC.Fields.FieldCount).Where(Function(i) pOtherFC.Fields.Field(i).Type <= esriFieldType.esriFieldTypeString).ToList()
        Dim sDefs As String = String.Join(",", fields.Select(Function(i)
                                                                  Dim pField As IField = pOtherFC.Fields.Field(i)
                                                                  Return If(pInFC.FindField(pField.Name) >= 0, Left(pField.Name, 8) & "_1", pField.Name) & ":" & If(pField.Type = esriFieldType.esriFieldTypeString, "S", If(pField.Type <= esriFieldType.esriFieldTypeInteger, "I", "D"))
                                                              End Function))
        Dim vals = Function(b As IFeature) fields.Select(Function(i) b.Value(i))
        Dim rows As IEnumerable(Of Object()) = evA.SelectMany(Function(a) evB.Select(Function(b) New Object() {ov(a.Shape, GeometryHelper.ToNts(b.Shape), NetTopologySuite.Operation.Overlay.SpatialFunction.Intersection), a}.Concat(vals(b)).ToArray()))
        If Not bIntersect AndAlso sOp <> "Intersect" Then
            Dim allA As NetTopologySuite.Geometries.Geometry = NetTopologySuite.Operation.Union.UnaryUnionOp.Union(evA.Select(Function(a) GeometryHelper.ToNts(a.Shape)).ToList())
            Dim allB As NetTopologySuite.Geometries.Geometry = NetTopologySuite.Operation.Union.UnaryUnionOp.Union(evB.Select(Function(b) GeometryHelper.ToNts(b.Shape)).ToList())
            rows = rows.Concat(evA.Select(Function(a) New Object() {ov(a.Shape, allB, NetTopologySuite.Operation.Overlay.SpatialFunction.Difference), a})).Concat(evB.Select(Function(b) New Object() {ov(b.Shape, allA, NetTopologySuite.Operation.Overlay.SpatialFunction.Difference), Nothing}.Concat(vals(b)).ToArray()))
        End If
        Return GeometryHelper.EmitWith(pInFC, sOutFName, esriGeometryType.esriGeometryPolyline, sDefs, rows) IsNot Nothing
    End Function
End Module
End Namespace
