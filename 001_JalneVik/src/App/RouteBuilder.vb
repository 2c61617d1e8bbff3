Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Linear referencing: routes with measures from lines, calibration, points and polygons located along routes, event dissolve and overlay.</summary>
Friend Module RouteBuilder

    ''' <summary>Creates sOutFName (M-aware polylines, field RID) and writes the routes: {shape, route id}.</summary>
    Private Function WriteRoutes(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal rows As IEnumerable(Of Object())) As IFeatureClass
        Dim pFC As IFeatureClass = FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, pSR, "RID:S", New Object()() {})
        If pFC Is Nothing Then Return Nothing
        FieldHelper.DeleteFeatureClass(pFC)
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
        pField.Name = "RID" : pField.Type = esriFieldType.esriFieldTypeString : pField.Length = 100
        pFields.AddField(CType(pField, IField))
        pFC = FieldHelper.CreateFCUsingSchema(sOutFName, "FID", esriGeometryType.esriGeometryPolyline, pSR, "Shape", False, True, CType(pFields, IFields))
        If pFC Is Nothing Then Return Nothing
        Dim pInsert As IFeatureCursor = pFC.Insert(True), pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        For Each row As Object() In rows
            pBuffer.Shape = CType(row(0), IGeometry)
            pBuffer.Value(pFC.FindField("RID")) = row(1)
            pInsert.InsertFeature(pBuffer)
        Next
        pInsert.Flush()
        Return pFC
    End Function

    ''' <summary>The lines of a group merged into one polyline (parts in order) with M from mAt(distance along the route).</summary>
    Private Function Measured(ByVal lines As IEnumerable(Of IGeometry), ByVal mAt As Func(Of Double, Double, Double)) As IGeometry
        Dim merger As New NetTopologySuite.Operation.Linemerge.LineMerger()
        merger.Add(lines.Select(AddressOf GeometryHelper.ToNts))
        Dim pLine As IGeometry = GeometryHelper.FromNts(New NetTopologySuite.Geometries.GeometryFactory().BuildGeometry(merger.GetMergedLineStrings()), esriGeometryType.esriGeometryPolyline)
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

    ''' <summary>Routes: the lines of each value of sIdField merged, measured by fFromTo (from and to measure of the group; 0 to length when Nothing).</summary>
    Friend Function Routes(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal fFromTo As Func(Of IEnumerable(Of IFeature), Double())) As IFeatureClass
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn)
        If pInFC Is Nothing OrElse pInFC.FindField(sIdField) < 0 Then Return Nothing
        Dim rows = GeometryHelper.FeatureList(pInFC).GroupBy(Function(f) GeometryHelper.Key(f, {sIdField})).Select(Function(grp)
                                                                                                                       Dim ft As Double() = If(fFromTo Is Nothing, Nothing, fFromTo(grp))
                                                                                                                       Return New Object() {Measured(grp.Select(Function(f) f.ShapeCopy), Function(d, t) If(ft Is Nothing, d, ft(0) + (ft(1) - ft(0)) * If(t = 0, 0, d / t))), grp.Key}
                                                                                                                   End Function).ToList()
        Return WriteRoutes(sOutFName, CType(pInFC, IGeoDataset).SpatialReference, rows)
    End Function
    Public Function kp(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal vLoc As Object, ByVal bSelected As Object, ByVal vM As Object) As IFeatureClass
        Return Routes(vIn, sOutFName, sIdField, Nothing)
    End Function
    Public Function ko(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal sFromField As String, ByVal sToField As String) As IFeatureClass
        Return Routes(vIn, sOutFName, sIdField, Function(grp) New Double() {grp.Min(Function(f) FeatureClassBuilder2.NumberOr(f, sFromField, 0)), grp.Max(Function(f) FeatureClassBuilder2.NumberOr(f, sToField, 0))})
    End Function

    ''' <summary>The measure at the point of a route nearest p (interpolated between its vertices' M, or the distance along when it has none) and the distance to it.</summary>
    Friend Function MeasureAt(ByVal pRoute As IGeometry, ByVal p As IPoint, ByRef dOff As Double) As Double
        Dim pCurve As ICurve = CType(pRoute, ICurve)
        Dim dAlong As Double = 0, bRight As Boolean = False
        pCurve.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, p, False, New Point, dAlong, dOff, bRight)
        Dim pts As List(Of IPoint) = FeatureClassBuilder2.Vertices(pRoute)
        Dim d As Double = 0
        For i As Integer = 1 To pts.Count - 1
            Dim s As Double = Math.Sqrt((pts(i).X - pts(i - 1).X) ^ 2 + (pts(i).Y - pts(i - 1).Y) ^ 2)
            If d + s >= dAlong AndAlso Not Double.IsNaN(pts(i).M) AndAlso Not Double.IsNaN(pts(i - 1).M) Then Return pts(i - 1).M + (pts(i).M - pts(i - 1).M) * If(s = 0, 0, (dAlong - d) / s)
            d += s
        Next
        Return dAlong
    End Function

    ''' <summary>
    ''' Calibrates routes with points: each route (sIdField) is measured again through the points
    ''' of the same id (sEventId) within dBuffer, taking their sMeasureField values at their places
    ''' along it, linearly between them and beyond the first and last.
    ''' </summary>
    Public Function kq(ByVal vLines As Object, ByVal vPoints As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal sEventId As String, ByVal o6 As Object, ByVal sMeasureField As String, ByVal o8 As Object, ByVal o9 As Object, ByVal o10 As Object, ByVal dBuffer As Object) As IFeatureClass
        Dim pts As List(Of IFeature) = GeometryHelper.FeatureList(GeometryHelper.AsClass(vPoints))
        Dim dTol As Double = GeometryHelper.Num(dBuffer, 0)
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vLines)
        If pInFC Is Nothing Then Return Nothing
        Dim rows = GeometryHelper.FeatureList(pInFC).GroupBy(Function(f) GeometryHelper.Key(f, {sIdField})).Select(Function(grp)
                                                                                                                       Dim pRoute As IGeometry = Measured(grp.Select(Function(f) f.ShapeCopy), Function(d, t) d)
                                                                                                                       Dim cal = pts.Where(Function(p) GeometryHelper.Key(p, {sEventId}) = grp.Key).Select(Function(p)
                                                                                                                                                                                                          Dim off As Double
                                                                                                                                                                                                          Dim a As Double = MeasureAt(pRoute, CType(p.Shape, IPoint), off)
                                                                                                                                                                                                          Return New With {.A = a, .M = FeatureClassBuilder2.NumberOr(p, sMeasureField, Double.NaN), .O = off}
                                                                                                                                                                                                      End Function).Where(Function(c) Not Double.IsNaN(c.M) AndAlso (dTol <= 0 OrElse c.O <= dTol)).OrderBy(Function(c) c.A).ToList()
                                                                                                                       If cal.Count >= 2 Then pRoute = Measured(grp.Select(Function(f) f.ShapeCopy), Function(d, t)
                                                                                                                                                                                                          Dim k As Integer = Math.Max(0, Math.Min(cal.Count - 2, cal.FindLastIndex(Function(c) c.A <= d)))
                                                                                                                                                                                                          Dim c0 = cal(k), c1 = cal(k + 1)
                                                                                                                                                                                                          Return c0.M + (c1.M - c0.M) * If(c1.A = c0.A, 0, (d - c0.A) / (c1.A - c0.A))
                                                                                                                                                                                                      End Function)
                                                                                                                       Return New Object() {pRoute, grp.Key}
                                                                                                                   End Function).ToList()
        Return WriteRoutes(sOutFName, CType(pInFC, IGeoDataset).SpatialReference, rows)
    End Function

    ''' <summary>
    ''' Locates points along routes: each point within dTol of a route becomes a point of sOutFName
    ''' with the route's value of sIdField (RID), the measure there (MEAS) and the distance (DISTANCE).
    ''' </summary>
    Public Function LocatePoints(ByVal vPoints As Object, ByVal vRoutes As Object, ByVal sIdField As String, ByVal sOutFName As String, ByVal dTol As Double, ByVal sOper As Object, ByVal pMap As Object) As Boolean
        Dim pPtFC As IFeatureClass = GeometryHelper.AsClass(vPoints, pMap), routes As List(Of IFeature) = GeometryHelper.FeatureList(GeometryHelper.AsClass(vRoutes, pMap))
        If pPtFC Is Nothing OrElse routes.Count = 0 Then Return False
        Return GeometryHelper.EmitWith(pPtFC, sOutFName, pPtFC.ShapeType, "RID:S,MEAS:D,DISTANCE:D", GeometryHelper.FeatureList(pPtFC).Select(Function(f)
                                                                                                                                                    Dim d As Double
                                                                                                                                                    Dim r As IFeature = GeometryHelper.Nearest(f.Shape, routes, dTol, d)
                                                                                                                                                    If r Is Nothing Then Return New Object() {Nothing}
                                                                                                                                                    Dim off As Double
                                                                                                                                                    Return New Object() {f.ShapeCopy, f, GeometryHelper.Key(r, {sIdField}), MeasureAt(r.Shape, FeatureClassBuilder2.Vertices(f.Shape)(0), off), d}
                                                                                                                                                End Function)) IsNot Nothing
    End Function

    ''' <summary>Locates polygons along routes: the routes' parts inside each polygon (vPolygons), with the route's values and the polygon's id (POLY_FID), written to sOutFName.</summary>
    Public Function FindObjectLocatePolygons(ByVal vPolygons As Object, ByVal vRoutes As Object, ByVal o3 As Object, ByVal sOutFName As String, ByVal o5 As Object, ByVal pMap As Object, ByRef sMessage As String) As Boolean
        Dim pRouteFC As IFeatureClass = GeometryHelper.AsClass(vRoutes, pMap), polys As List(Of IFeature) = GeometryHelper.FeatureList(GeometryHelper.AsClass(vPolygons, pMap))
        If pRouteFC Is Nothing OrElse polys.Count = 0 Then Return False
        Return GeometryHelper.EmitWith(pRouteFC, sOutFName, esriGeometryType.esriGeometryPolyline, "POLY_FID:I", GeometryHelper.FeatureList(pRouteFC).SelectMany(Function(r) polys.Select(Function(p) New Object() {CType(r.Shape, ITopologicalOperator).Intersect(p.Shape, esriGeometryDimension.esriGeometry1Dimension), r, p.OID}))) IsNot Nothing
    End Function

    ''' <summary>Dissolves line events: one feature for every value of sIdField, written to sOutFName.</summary>
    Public Function Dissolve_Lines(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIdField As String, ByVal o4 As Object, ByVal o5 As Object, ByVal pMap As Object) As Boolean
        Return PolygonGeneralizer.DissolvePolygons(GeometryHelper.AsClass(vIn, pMap), sOutFName, sIdField) IsNot Nothing
    End Function

    ''' <summary>Overlay events: writes the event layer's features, with their attributes, to sWs\sName.</summary>
    Public Function spatialDeformationEvents(ByVal vIn As Object, ByVal sWs As String, ByVal sName As String, ByVal bFlag As Boolean, ByVal sOp As String, ByVal pMap As Object) As Boolean
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn, pMap)
        If pInFC Is Nothing Then Return False
        Return FieldHelper.ConvertToFeatureClass(pInFC, GeometryHelper.OutPath(sWs, sName)) IsNot Nothing
    End Function
End Module
End Namespace
