Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.Operation.Buffer

Namespace App
''' <summary>
''' Builders over one or two feature classes: buffers, station lines, move/rotate/scale, sorting,
''' nearest and closest features, spatial joins, spider diagrams, convex hulls, selections and
''' splits, and the generate (ungenerate) text format.
''' </summary>
Friend Module BufferBuilder

#Region "Buffers and station lines"
    ''' <summary>
    ''' Buffers every polyline by dDist (or, with bUseField, by the value of field sField) on both
    ''' sides ("Both" / 55840), the left ("Left" / 55820) or the right; round ends when bRound,
    ''' flat otherwise. With bDissolve the buffers are merged into one polygon. The tool passes its
    ''' unit (METROS, KILOMETROS or PIES, applied to the distance, taken in the layer's unit of a
    ''' projected reference, on the ground on a geographic one, see LengthCalculator.OnGround) as
    ''' sSide, its side flag (True for the left side only, False for both) as bRound and its flat
    ''' ends as bDissolve, and never dissolves.
    ''' </summary>
    Public Function BufferPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sSide As String, ByVal bRound As Boolean, ByVal bDissolve As Boolean, ByVal bUseField As Boolean, ByVal dDist As Double, ByVal sField As String, ByRef sError As String) As IFeatureClass
        Try
            Dim pSR As ISpatialReference = CType(pInFC, IGeoDataset).SpatialReference, bTool As Boolean = {"METROS", "KILOMETROS", "PIES"}.Contains(sSide)
            Dim dUnit As Double = If(sSide = "KILOMETROS", 1000, If(sSide = "PIES", 0.3048, 1)) / If(bTool, LengthCalculator.MapUnit(pSR), 1)
            If bTool Then sSide = If(bRound, "Left", "Both") : bRound = Not bDissolve : bDissolve = False
            Dim iSide As Integer = If(sSide = "Both" OrElse sSide = ResourceLoader.GetString(55840), 0, If(sSide = "Left" OrElse sSide = ResourceLoader.GetString(55820), 1, -1))
            Dim pars As New BufferParameters() With {.EndCapStyle = If(bRound, NetTopologySuite.Operation.Buffer.EndCapStyle.Round, NetTopologySuite.Operation.Buffer.EndCapStyle.Flat), .IsSingleSided = iSide <> 0}
            Dim buf = Function(f As IFeature, g As IGeometry) As IGeometry
                          Dim d As Double = If(bUseField, FeatureClassBuilder2.NumberOr(f, sField, 0), dDist) * dUnit
                          If d <= 0 Then Return Nothing
                          Return GeometryHelper.FromNts(BufferOp.Buffer(GeometryHelper.ToNts(g), If(iSide < 0, -d, d), pars), esriGeometryType.esriGeometryPolygon, g.SpatialReference)
                      End Function
            If bDissolve Then
                Dim pAll As IGeometry = GeometryHelper.UnionAll(GeometryHelper.FeatureList(pInFC).Select(Function(f) buf(f, f.ShapeCopy)))
                Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolygon, CType(pInFC, IGeoDataset).SpatialReference, "ID:I", {New Object() {pAll, 1}})
            End If
            Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(f As IFeature, g As IGeometry) LengthCalculator.OnGround(g, bTool, Function(x) New IGeometry() {buf(f, x)}), 0)
        Catch ex As Exception
            sError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Station lines: a line square to each polyline every dInterval along it, dLength long on
    ''' the left ("Left" in any case / 55820), the right ("Right" in any case / 55829) or centred
    ''' on the line (any other side). The length mode vFrom "START" (56027, the tool's 55207) makes
    ''' each line as long as its station's distance from the line's start, "END" (56044, the tool's
    ''' 55210) as its distance to the line's end; any other mode (94100 / 56010) takes dLength.
    ''' </summary>
    Friend Function Stations(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dInterval As Double, ByVal sSide As Object, ByVal dLength As Double, Optional ByVal vFrom As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing OrElse dInterval <= 0 Then Return Nothing
        If dLength <= 0 Then dLength = dInterval
        Dim s As String = CStr(If(sSide, "")), m As String = CStr(If(vFrom, ""))
        Dim a As Double = If(UCase(s) = "LEFT" OrElse s = ResourceLoader.GetString(55820), 0, If(UCase(s) = "RIGHT" OrElse s = ResourceLoader.GetString(55829), -1, -0.5))
        Dim iFrom As Integer = If(m = "START" OrElse m = ResourceLoader.GetString(56027) OrElse m = ResourceLoader.GetString(55207), 1, If(m = "END" OrElse m = ResourceLoader.GetString(56044) OrElse m = ResourceLoader.GetString(55210), 2, 0))
        Dim rows As New List(Of Object())
        For Each f As IFeature In GeometryHelper.FeatureList(pInFC)
            Dim pCurve As ICurve = CType(f.Shape, ICurve)
            Dim d As Double = 0
            Do While d <= pCurve.Length + 0.0000001
                Dim p As IPoint = New Point, q As IPoint = New Point
                pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, Math.Max(0, d - dInterval / 1000), False, p)
                pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, Math.Min(pCurve.Length, d + dInterval / 1000), False, q)
                Dim len As Double = Math.Sqrt((q.X - p.X) ^ 2 + (q.Y - p.Y) ^ 2)
                Dim c As IPoint = New Point
                pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, Math.Min(d, pCurve.Length), False, c)
                Dim l As Double = If(iFrom = 1, Math.Min(d, pCurve.Length), If(iFrom = 2, pCurve.Length - Math.Min(d, pCurve.Length), dLength))
                If len > 0 AndAlso l > 0 Then
                    Dim nx As Double = -(q.Y - p.Y) / len, ny As Double = (q.X - p.X) / len
                    rows.Add(New Object() {FeatureClassBuilder2.PolylineFrom({FeatureClassBuilder2.NewPoint(c.X + nx * a * l, c.Y + ny * a * l), FeatureClassBuilder2.NewPoint(c.X + nx * (a + 1) * l, c.Y + ny * (a + 1) * l)}), f, d})
                End If
                d += dInterval
            Loop
        Next
        Return GeometryHelper.EmitWith(pInFC, sOutFName, esriGeometryType.esriGeometryPolyline, "STATION:D", rows)
    End Function

    Public Function StationLines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dInterval As Double, ByVal sSide As Object, ByVal vFrom As Object, ByVal vLength As Object) As IFeatureClass
        Return Stations(pInFC, sOutFName, dInterval, sSide, GeometryHelper.Num(vLength, dInterval), vFrom)
    End Function
    ''' <summary>The tool's form: the station distance, the side, the length mode, then the line length (0 when left empty).</summary>
    Public Function ETStationLines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dInterval As Double, ByVal sSide As Object, ByVal sSort As Object, ByVal dLength As Double) As IFeatureClass
        Return Stations(pInFC, sOutFName, dInterval, sSide, dLength, sSort)
    End Function
#End Region

#Region "Move, rotate, scale, sort"
    ''' <summary>
    ''' Moves, rotates or scales every shape: sKind 54878 scales by (a, b) around the origin, any
    ''' other kind rotates by a degrees (counter-clockwise) around it. A reference point class
    ''' (pRef) gives the origin by its first point.
    ''' </summary>
    Public Function ScaleShapes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sRefKind As Object, ByVal ox As Double, ByVal oy As Double, ByVal a As Double, ByVal b As Double, ByVal sKind As Object, ByVal pRef As Object) As IFeatureClass
        Dim pRefFC As IFeatureClass = GeometryHelper.AsClass(pRef)
        If pRefFC IsNot Nothing Then
            Dim pFirst As IFeature = GeometryHelper.FeatureList(pRefFC, pInFC).FirstOrDefault()
            If pFirst IsNot Nothing Then ox = pFirst.Shape.Envelope.XMin : oy = pFirst.Shape.Envelope.YMin
        End If
        Dim bScale As Boolean = CStr(If(sKind, "")) = ResourceLoader.GetString(54878)
        Dim r As Double = a * Math.PI / 180
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g) New IGeometry() {GeometryHelper.MovePoints(g, Function(x, y) If(bScale, New Double() {ox + (x - ox) * a, oy + (y - oy) * b}, New Double() {ox + (x - ox) * Math.Cos(r) - (y - oy) * Math.Sin(r), oy + (x - ox) * Math.Sin(r) + (y - oy) * Math.Cos(r)}))})
    End Function
    Public Function TransformShapes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sRefKind As Object, ByVal ox As Double, ByVal oy As Double, ByVal a As Double, ByVal b As Double, ByVal sKind As Object, ByVal pRef As Object) As IFeatureClass
        Return ScaleShapes(pInFC, sOutFName, sRefKind, ox, oy, a, b, sKind, pRef)
    End Function

    ''' <summary>Moves every shape by (dx, dy), its Z values by dz and its M values by dm; with a point class pTo, by the offset from the input's extent centre to its first point.</summary>
    Public Function ShapeMove(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sMethod As Object, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double, ByVal dm As Double, ByVal pTo As Object) As IFeatureClass
        Dim pToFC As IFeatureClass = GeometryHelper.AsClass(pTo)
        If pToFC IsNot Nothing Then
            Dim pFirst As IFeature = GeometryHelper.FeatureList(pToFC, pInFC).FirstOrDefault()
            Dim pExt As IEnvelope = CType(pInFC, IGeoDataset).Extent
            If pFirst IsNot Nothing Then dx = pFirst.Shape.Envelope.XMin - (pExt.XMin + pExt.XMax) / 2 : dy = pFirst.Shape.Envelope.YMin - (pExt.YMin + pExt.YMax) / 2
        End If
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                             Dim pOut As IGeometry = GeometryHelper.MovePoints(g, Function(x, y) New Double() {x + dx, y + dy})
                                                                                             Dim pColl As IPointCollection = TryCast(pOut, IPointCollection)
                                                                                             For i As Integer = 0 To If(pColl Is Nothing, 0, pColl.PointCount - 1)
                                                                                                 Dim p As IPoint = If(pColl Is Nothing, CType(pOut, IPoint), pColl.Point(i))
                                                                                                 p.Z += dz : p.M += dm
                                                                                                 If pColl IsNot Nothing Then pColl.UpdatePoint(i, p)
                                                                                             Next
                                                                                             Return New IGeometry() {pOut}
                                                                                         End Function)
    End Function
    Public Function MoveFeatures(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sMethod As Object, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double, ByVal dm As Double, ByVal pTo As Object) As IFeatureClass
        Return ShapeMove(pInFC, sOutFName, sMethod, dx, dy, dz, dm, pTo)
    End Function

    ''' <summary>A copy of the class in the order of the fields given (field name to order; the tool's 159975 or an order starting with "D" is descending).</summary>
    Public Function SortShapes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sortFields As Dictionary(Of String, String)) As IFeatureClass
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        feats.Sort(Function(f1, f2)
                       For Each kv In sortFields
                           Dim i As Integer = f1.Fields.FindField(kv.Key)
                           If i < 0 Then Continue For
                           Dim v1 As Object = f1.Value(i), v2 As Object = f2.Value(i)
                           Dim c As Integer = If(TypeOf v1 Is Date AndAlso TypeOf v2 Is Date, CDate(v1).CompareTo(CDate(v2)), If(IsNumeric(v1) AndAlso IsNumeric(v2), CDbl(v1).CompareTo(CDbl(v2)), String.Compare(CStr(If(IsDBNull(v1), "", v1)), CStr(If(IsDBNull(v2), "", v2)), StringComparison.Ordinal)))
                           If c <> 0 Then Return If(CStr(kv.Value).Trim().ToUpperInvariant().StartsWith("D") OrElse CStr(kv.Value) = ResourceLoader.GetString(159975), -c, c)
                       Next
                       Return f1.OID.CompareTo(f2.OID)
                   End Function)
        Return GeometryHelper.Emit(pInFC, sOutFName, pInFC.ShapeType, feats.Select(Function(f) New Object() {f.ShapeCopy, f}))
    End Function
#End Region

#Region "Nearest, closest, join, spider diagrams"
    ''' <summary>
    ''' The input's features with the id (NEAR_FID) and distance (NEAR_DIST) of the nearest feature
    ''' of pNearFC within dTol (-1 and 0 when none). With the input class itself as pNearFC each
    ''' feature's closest other feature is found.
    ''' </summary>
    Public Function NearFeature(ByVal pInFC As IFeatureClass, ByVal pNearFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        If pInFC Is Nothing OrElse pNearFC Is Nothing Then Return Nothing
        Dim others As List(Of IFeature) = GeometryHelper.FeatureList(pNearFC, pInFC)
        Dim bSelf As Boolean = pInFC Is pNearFC
        Return GeometryHelper.EmitWith(pInFC, sOutFName, pInFC.ShapeType, "NEAR_FID:I,NEAR_DIST:D", GeometryHelper.FeatureList(pInFC).Select(Function(f)
                                                                                                                                                  Dim d As Double
                                                                                                                                                  Dim n As IFeature = GeometryHelper.Nearest(f.Shape, others, dTol, d, If(bSelf, f.OID, -1))
                                                                                                                                                  Return New Object() {f.ShapeCopy, f, If(n Is Nothing, -1, n.OID), If(n Is Nothing, 0, d)}
                                                                                                                                              End Function))
    End Function
    Public Function ClosestFeatureDistance(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return NearFeature(pInFC, pInFC, sOutFName, dTol)
    End Function
    Public Function ETClosestFeatureDistanceToFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return NearFeature(pInFC, pInFC, sOutFName, dTol)
    End Function

    ''' <summary>Lines between every two features of the class closer than dDist (FID_1, FID_2, DISTANCE), from centre to centre.</summary>
    Public Function SearchFeaturesInDistanceBuffer(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDist As Double) As IFeatureClass
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        Dim rows As New List(Of Object())
        For i As Integer = 0 To feats.Count - 1
            For j As Integer = i + 1 To feats.Count - 1
                Dim d As Double = CType(feats(i).Shape, IProximityOperator).ReturnDistance(feats(j).Shape)
                If d <= dDist Then rows.Add(New Object() {FeatureClassBuilder2.PolylineFrom({Centre(feats(i).Shape), Centre(feats(j).Shape)}), feats(i).OID, feats(j).OID, d})
            Next
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, CType(pInFC, IGeoDataset).SpatialReference, "FID_1:I,FID_2:I,DISTANCE:D", rows)
    End Function

    Private Function Centre(ByVal g As IGeometry) As IPoint
        If TypeOf g Is IPoint Then Return CType(g, IPoint)
        Return FeatureClassBuilder2.NewPoint((g.Envelope.XMin + g.Envelope.XMax) / 2, (g.Envelope.YMin + g.Envelope.YMax) / 2)
    End Function

    ''' <summary>
    ''' Spatial join: the input's features with the attributes (J_ + name) of the first join
    ''' feature that intersects them, or, with a search distance, of the nearest one within it;
    ''' unmatched features are kept only when bKeepAll.
    ''' </summary>
    Public Function GenerateJoinedLayer(ByVal pInFC As IFeatureClass, ByVal pJoinFC As IFeatureClass, ByVal sOutFName As String, ByVal sJoinType As Object, ByVal bKeepAll As Boolean, ByVal dTol As Double, ByVal sClosest As Object) As IFeatureClass
        If pInFC Is Nothing OrElse pJoinFC Is Nothing Then Return Nothing
        Dim joins As List(Of IFeature) = GeometryHelper.FeatureList(pJoinFC, pInFC)
        Dim fields As New List(Of IField)
        For i As Integer = 0 To pJoinFC.Fields.FieldCount - 1
            Dim t As esriFieldType = pJoinFC.Fields.Field(i).Type
            If t <> esriFieldType.esriFieldTypeGeometry AndAlso t <> esriFieldType.esriFieldTypeOID Then fields.Add(pJoinFC.Fields.Field(i))
        Next
        Dim sDefs As String = String.Join(",", {"J_FID:I"}.Concat(fields.Select(Function(f) Left("J_" & f.Name, 10) & ":" & If(f.Type = esriFieldType.esriFieldTypeString, "S", If(f.Type = esriFieldType.esriFieldTypeInteger OrElse f.Type = esriFieldType.esriFieldTypeSmallInteger, "I", "D")))))
        Dim rows As New List(Of Object())
        For Each f As IFeature In GeometryHelper.FeatureList(pInFC)
            Dim d As Double
            Dim m As IFeature = GeometryHelper.Nearest(f.Shape, joins, If(dTol > 0, dTol, 0.000000001), d)
            If m Is Nothing AndAlso Not bKeepAll Then Continue For
            rows.Add(New Object() {f.ShapeCopy, f, If(m Is Nothing, -1, m.OID)}.Concat(fields.Select(Function(x) If(m Is Nothing, Nothing, m.Value(m.Fields.FindField(x.Name))))).ToArray())
        Next
        Return GeometryHelper.EmitWith(pInFC, sOutFName, pInFC.ShapeType, sDefs, rows)
    End Function
    Public Function SpatialJoin(ByVal pInFC As IFeatureClass, ByVal pJoinFC As IFeatureClass, ByVal sOutFName As String, ByVal sJoinType As Object, ByVal bKeepAll As Boolean, ByVal dTol As Double, ByVal sClosest As Object) As IFeatureClass
        Return GenerateJoinedLayer(pInFC, pJoinFC, sOutFName, sJoinType, bKeepAll, dTol, sClosest)
    End Function

    ''' <summary>Spider diagram: a line from the nearest centre (within dCutOff when positive) to every destination, with the destination's attributes, CENTER_FID and DISTANCE; in pSR when it is a spatial reference, else in the centres' reference (both classes projected into it and measured there).</summary>
    Public Function SpiderDiagram(ByVal pDestFC As IFeatureClass, ByVal pCentersFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double, ByVal pSR As Object) As IFeatureClass
        If pDestFC Is Nothing OrElse pCentersFC Is Nothing Then Return Nothing
        Dim pTo As ISpatialReference = If(TryCast(pSR, ISpatialReference), CType(pCentersFC, IGeoDataset).SpatialReference)
        Dim centres As List(Of IFeature) = GeometryHelper.FeatureList(pCentersFC, pTo)
        Return GeometryHelper.EmitWith(pDestFC, sOutFName, esriGeometryType.esriGeometryPolyline, "CENTER_FID:I,DISTANCE:D", GeometryHelper.FeatureList(pDestFC, pTo).Select(Function(f)
                                                                                                                                                                      Dim d As Double
                                                                                                                                                                      Dim c As IFeature = GeometryHelper.Nearest(f.Shape, centres, dCutOff, d)
                                                                                                                                                                      If c Is Nothing Then Return New Object() {Nothing}
                                                                                                                                                                      Return New Object() {FeatureClassBuilder2.PolylineFrom({Centre(c.Shape), Centre(f.Shape)}), f, c.OID, d}
                                                                                                                                                                  End Function), pTo)
    End Function
    Public Function Generate(ByVal pDestFC As IFeatureClass, ByVal pCentersFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double, ByVal pSR As Object) As IFeatureClass
        Return SpiderDiagram(pDestFC, pCentersFC, sOutFName, dCutOff, pSR)
    End Function
    Public Function ETSpiderDiagramGP(ByVal pDestFC As IFeatureClass, ByVal pCentersFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double, ByVal pSR As Object) As IFeatureClass
        Return SpiderDiagram(pDestFC, pCentersFC, sOutFName, dCutOff, pSR)
    End Function

    ''' <summary>
    ''' Spider diagram by attribute: a line from each centre to every destination whose link value
    ''' equals the centre's (only the closest one when bClosestOnly), within dCutOff.
    ''' </summary>
    Public Function SpiderDiagramAttributeLink(ByVal pCentersFC As IFeatureClass, ByVal sCentersLink As String, ByVal pDestFC As IFeatureClass, ByVal sDestLink As String, ByVal sOutFName As String, ByVal bClosestOnly As Boolean, ByVal bMiddle As Boolean, ByVal dCutOff As Double) As IFeatureClass
        If pCentersFC Is Nothing OrElse pDestFC Is Nothing Then Return Nothing
        Dim dests As List(Of IFeature) = GeometryHelper.FeatureList(pDestFC, pCentersFC)
        Dim rows As New List(Of Object())
        For Each c As IFeature In GeometryHelper.FeatureList(pCentersFC)
            Dim k As String = GeometryHelper.Key(c, {sCentersLink})
            Dim hits = dests.Where(Function(d) GeometryHelper.Key(d, {sDestLink}) = k).Select(Function(d) New With {.F = d, .D = CType(c.Shape, IProximityOperator).ReturnDistance(d.Shape)}).Where(Function(x) dCutOff <= 0 OrElse x.D <= dCutOff).OrderBy(Function(x) x.D).ToList()
            For Each h In If(bClosestOnly, hits.Take(1), hits)
                rows.Add(New Object() {FeatureClassBuilder2.PolylineFrom({Centre(c.Shape), Centre(h.F.Shape)}), c, h.F.OID, h.D})
            Next
        Next
        Return GeometryHelper.EmitWith(pCentersFC, sOutFName, esriGeometryType.esriGeometryPolyline, "DEST_FID:I,DISTANCE:D", rows)
    End Function
    Public Function SpiderAttributes(ByVal pCentersFC As IFeatureClass, ByVal sCentersLink As String, ByVal pDestFC As IFeatureClass, ByVal sDestLink As String, ByVal sOutFName As String, ByVal bClosestOnly As Boolean, ByVal bMiddle As Boolean, ByVal dCutOff As Double) As IFeatureClass
        Return SpiderDiagramAttributeLink(pCentersFC, sCentersLink, pDestFC, sDestLink, sOutFName, bClosestOnly, bMiddle, dCutOff)
    End Function
    Public Function WriteSpiderDiagram(ByVal pCentersFC As IFeatureClass, ByVal sCentersLink As String, ByVal pDestFC As IFeatureClass, ByVal sDestLink As String, ByVal sOutFName As String, ByVal bClosestOnly As Object, ByVal vType As Object, ByVal dCutOff As Double) As IFeatureClass
        Return SpiderDiagramAttributeLink(pCentersFC, sCentersLink, pDestFC, sDestLink, sOutFName, CBool(bClosestOnly), False, dCutOff)
    End Function
#End Region

#Region "Convex hull, selections, splits"
    ''' <summary>The convex hull of all features as one polygon, buffered by dBuffer when positive.</summary>
    Public Function ConvexHull(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dBuffer As Double) As IFeatureClass
        Dim pts As New Multipoint
        For Each f As IFeature In GeometryHelper.FeatureList(pInFC)
            For Each p As IPoint In FeatureClassBuilder2.Vertices(f.Shape) : CType(pts, IPointCollection).AddPoint(FeatureClassBuilder2.NewPoint(p.X, p.Y)) : Next
        Next
        If pts.IsEmpty Then Return Nothing
        Dim pHull As IGeometry = CType(pts, ITopologicalOperator).ConvexHull()
        If dBuffer > 0 Then pHull = CType(pHull, ITopologicalOperator).Buffer(dBuffer)
        If pHull.GeometryType <> esriGeometryType.esriGeometryPolygon Then Return Nothing
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolygon, CType(pInFC, IGeoDataset).SpatialReference, "COUNT:I", {New Object() {pHull, pInFC.FeatureCount(Nothing)}})
    End Function
    Public Function getConvexHull(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dBuffer As Double) As IFeatureClass
        Return ConvexHull(pInFC, sOutFName, dBuffer)
    End Function
    Public Function sCreateConvexHullTempFClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dBuffer As Double) As IFeatureClass
        Return ConvexHull(pInFC, sOutFName, dBuffer)
    End Function

    ''' <summary>The features that meet the where clause, copied to a new class.</summary>
    Public Function ExportSelectFeature(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal sWhere As String) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim pFilter As IQueryFilter = New QueryFilter
        pFilter.WhereClause = sWhere
        Dim feats As New List(Of IFeature)
        Dim pCursor As IFeatureCursor = pInFC.Search(pFilter, False)
        Dim f As IFeature = pCursor.NextFeature
        Do While f IsNot Nothing
            feats.Add(f) : f = pCursor.NextFeature
        Loop
        Return GeometryHelper.Emit(pInFC, sOutFName, pInFC.ShapeType, feats.Select(Function(x) New Object() {x.ShapeCopy, x}))
    End Function
    Public Function GPSelectByAttributes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal sWhere As String) As IFeatureClass
        Return ExportSelectFeature(pInFC, sOutFName, sLabel, sWhere)
    End Function

    ''' <summary>One new class in sWs (named sPrefix + value) for every value of field sField; True when all were written.</summary>
    Public Function SplitByAttributes(ByVal vIn As Object, ByVal sWs As String, ByVal sPrefix As String, ByVal sField As String, ByVal bLoad As Boolean, ByVal pMap As Object) As Boolean
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn, pMap)
        If pInFC Is Nothing OrElse pInFC.FindField(sField) < 0 Then Return False
        Dim ok As Boolean = True
        For Each grp In GeometryHelper.FeatureList(pInFC).GroupBy(Function(f) GeometryHelper.Key(f, {sField}))
            ok = ok And GeometryHelper.Emit(pInFC, GeometryHelper.OutPath(sWs, sPrefix & grp.Key), pInFC.ShapeType, grp.Select(Function(f) New Object() {f.ShapeCopy, f})) IsNot Nothing
        Next
        Return ok
    End Function
    Public Function SplitByAttribute(ByVal vIn As Object, ByVal sWs As String, ByVal sPrefix As String, ByVal sField As String, ByVal bLoad As Boolean, ByVal pMap As Object) As Boolean
        Return SplitByAttributes(vIn, sWs, sPrefix, sField, bLoad, pMap)
    End Function

    ''' <summary>
    ''' One new class in sWs for every feature of the split class: the input's features within
    ''' dTol of it, named sPrefix + the split feature's value of sField (its id without one).
    ''' </summary>
    Public Function splitByLocation(ByVal vIn As Object, ByVal vSplit As Object, ByVal sWs As String, ByVal dTol As Double, ByVal sPrefix As String, ByVal sField As String, ByVal bLoad As Boolean, ByVal pMap As Object) As Boolean
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn, pMap), pSplitFC As IFeatureClass = GeometryHelper.AsClass(vSplit, pMap)
        If pInFC Is Nothing OrElse pSplitFC Is Nothing Then Return False
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        Dim ok As Boolean = True
        For Each s As IFeature In GeometryHelper.FeatureList(pSplitFC, pInFC)
            Dim sName As String = If(pSplitFC.FindField(If(sField, "")) >= 0, GeometryHelper.Key(s, {sField}), CStr(s.OID))
            Dim hits = feats.Where(Function(f) CType(s.Shape, IProximityOperator).ReturnDistance(f.Shape) <= Math.Max(dTol, 0)).ToList()
            If hits.Count = 0 Then Continue For
            ok = ok And GeometryHelper.Emit(pInFC, GeometryHelper.OutPath(sWs, sPrefix & sName), pInFC.ShapeType, hits.Select(Function(f) New Object() {f.ShapeCopy, f})) IsNot Nothing
        Next
        Return ok
    End Function
    Public Function GPTOOLS_UTILS_FeatureToLocate(ByVal vIn As Object, ByVal vSplit As Object, ByVal sWs As String, ByVal dTol As Double, ByVal sPrefix As String, ByVal sField As String, ByVal bLoad As Boolean, ByVal pMap As Object) As Boolean
        Return splitByLocation(vIn, vSplit, sWs, dTol, sPrefix, sField, bLoad, pMap)
    End Function
#End Region

#Region "Generate (ungenerate) text"
    ''' <summary>
    ''' Writes the class as generate text: per feature its id (and, with bEnvelope, its extent),
    ''' then per part "x,y" lines and END; a last END closes the file. With sSep the attributes go
    ''' first as one line a feature, separated by sSep. bHeader starts the file with a line naming
    ''' the columns of those head lines; bMeasured adds each vertex's M after its x and y.
    ''' </summary>
    Public Function CoverageToExcel(ByVal vIn As Object, ByVal sFile As String, ByVal bEnvelope As Boolean, ByVal bAttributes As Boolean, ByVal bFromLayer As Boolean, ByVal sSep As String, ByVal pMap As Object, Optional ByVal bHeader As Boolean = False, Optional ByVal bMeasured As Boolean = False) As Boolean
        Try
            Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn, pMap)
            If pInFC Is Nothing Then Return False
            Dim sb As New Text.StringBuilder
            Dim sp As String = If(String.IsNullOrEmpty(sSep), ",", sSep)
            Dim fmt = Function(d As Double) d.ToString("R", Globalization.CultureInfo.InvariantCulture)
            Dim xy = Function(p As IPoint) fmt(p.X) & sp & fmt(p.Y) & If(bMeasured, sp & fmt(p.M), "")
            Dim attrs As List(Of IField) = Enumerable.Range(0, pInFC.Fields.FieldCount).Select(Function(i) pInFC.Fields.Field(i)).Where(Function(fl) fl.Type <> esriFieldType.esriFieldTypeGeometry AndAlso fl.Type <> esriFieldType.esriFieldTypeOID).ToList()
            If bHeader Then sb.AppendLine(String.Join(sp, {"ID"}.Concat(If(bEnvelope, {"XMIN", "YMIN", "XMAX", "YMAX"}, {})).Concat(If(bAttributes, attrs.Select(Function(fl) fl.Name), {})).Concat(If(pInFC.ShapeType = esriGeometryType.esriGeometryPoint, If(bMeasured, {"X", "Y", "M"}, {"X", "Y"}), {}))))
            For Each f As IFeature In GeometryHelper.FeatureList(pInFC)
                Dim sHead As String = CStr(f.OID)
                If bEnvelope Then sHead &= sp & String.Join(sp, {f.Shape.Envelope.XMin, f.Shape.Envelope.YMin, f.Shape.Envelope.XMax, f.Shape.Envelope.YMax}.Select(fmt))
                If bAttributes Then
                    For i As Integer = 0 To f.Fields.FieldCount - 1
                        If f.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry AndAlso f.Fields.Field(i).Type <> esriFieldType.esriFieldTypeOID Then sHead &= sp & CStr(If(IsDBNull(f.Value(i)), "", f.Value(i)))
                    Next
                End If
                If TypeOf f.Shape Is IPoint Then
                    Dim p As IPoint = CType(f.Shape, IPoint)
                    sb.AppendLine(sHead & sp & xy(p))
                    Continue For
                End If
                sb.AppendLine(sHead)
                Dim pColl As IGeometryCollection = CType(f.Shape, IGeometryCollection)
                For k As Integer = 0 To pColl.GeometryCount - 1
                    If k > 0 Then sb.AppendLine("END") : sb.AppendLine(sHead)
                    For Each p As IPoint In FeatureClassBuilder2.Vertices(pColl.Geometry(k))
                        sb.AppendLine(xy(p))
                    Next
                Next
                sb.AppendLine("END")
            Next
            sb.AppendLine("END")
            IO.File.WriteAllText(sFile, sb.ToString)
            Return True
        Catch
            Return False
        End Try
    End Function
    Public Function Ungeneralize(ByVal vIn As Object, ByVal sFile As String, ByVal bEnvelope As Boolean, ByVal bMeasured As Object, ByVal bHeader As Object, ByVal sType As Object, ByVal pMap As Object) As Boolean
        Return CoverageToExcel(vIn, sFile, bEnvelope, False, True, CStr(sType), pMap, CBool(If(bHeader, False)), CBool(If(bMeasured, False)))
    End Function

    ''' <summary>
    ''' Reads a generate text file (as CoverageToExcel writes it) into a new class of type vType: one
    ''' feature an id, its id in field ID. With bRename (the attribute option) the first line names the
    ''' columns and pFields gives each column's field and type (the wizard's "type, length, scale"
    ''' joined by 66455): each head line's values fill those fields instead. With bMulti the parts that
    ''' share an id make one multipart feature. Values are split at commas, spaces, tabs and the
    ''' delimiter of the table type vTable.
    ''' </summary>
    Public Function GenerateTable(ByVal sSource As String, ByVal sOutFName As String, ByVal vType As Object, ByVal bMulti As Object, ByVal bRename As Object, ByVal pFields As Object, ByVal vTable As Object, ByVal pSR As ISpatialReference) As IFeatureClass
        Try
            Dim eType As esriGeometryType = FieldHelper.ParseGeometryType(vType)
            Dim rows As New List(Of Object()), byId As New Dictionary(Of String, Object())
            Dim pts As New List(Of IPoint), head As String() = Nothing
            Dim num = Function(s As String) Double.Parse(s.Trim(), Globalization.CultureInfo.InvariantCulture)
            Dim bAttr As Boolean = CBool(If(bRename, False)) AndAlso TypeOf pFields Is IDictionary(Of String, String)
            Dim sDelim As String = ResourceLoader.GetString(If(CStr(If(vTable, "")) = ResourceLoader.GetString(99569), 66455, If(CStr(If(vTable, "")) = ResourceLoader.GetString(99580), 67119, 75205)))
            Dim codes As String() = If(bAttr, CType(pFields, IDictionary(Of String, String)).Values.Select(Function(v) Split(v, ResourceLoader.GetString(66455))(0)).Select(Function(t) If(t = ResourceLoader.GetString(68433), "D", If(t = ResourceLoader.GetString(68446) OrElse t = ResourceLoader.GetString(68455), "I", "S"))).ToArray(), {"I"})
            Dim values = Function(parts As String()) codes.Select(Function(c, i) If(i >= parts.Length, Nothing, If(c = "S", CObj(parts(i)), If(c = "I", CObj(CInt(num(parts(i)))), num(parts(i)))))).ToArray()
            Dim add = Sub(g As IGeometry, parts As String())
                          If CBool(If(bMulti, False)) AndAlso byId.ContainsKey(parts(0)) Then
                              CType(byId(parts(0))(0), IGeometryCollection).AddGeometry(CType(g, IGeometryCollection).Geometry(0))
                          Else
                              rows.Add(New Object() {g}.Concat(values(parts)).ToArray()) : byId(parts(0)) = rows.Last()
                          End If
                      End Sub
            For Each sLine As String In IO.File.ReadAllLines(sSource).Select(Function(l) l.Trim()).Where(Function(l) l <> "").Skip(If(bAttr, 1, 0))
                Dim parts As String() = sLine.Split({",", " ", ControlChars.Tab, sDelim}, StringSplitOptions.RemoveEmptyEntries)
                If sLine.ToUpperInvariant() = "END" Then
                    If head IsNot Nothing AndAlso pts.Count > 0 Then add(FeatureClassBuilder2.Rebuild(pts, eType), head)
                    pts = New List(Of IPoint) : head = Nothing
                ElseIf eType = esriGeometryType.esriGeometryPoint AndAlso parts.Length >= 3 Then
                    rows.Add(New Object() {FeatureClassBuilder2.NewPoint(num(parts(parts.Length - 2)), num(parts(parts.Length - 1)))}.Concat(values(parts)).ToArray())
                ElseIf head Is Nothing Then
                    head = parts
                Else
                    pts.Add(FeatureClassBuilder2.NewPoint(num(parts(0)), num(parts(1))))
                End If
            Next
            Return FeatureClassBuilder2.WriteShapes(sOutFName, eType, pSR, If(bAttr, String.Join(",", CType(pFields, IDictionary(Of String, String)).Keys.Select(Function(k, i) k & ":" & codes(i))), "ID:I"), rows)
        Catch
            Return Nothing
        End Try
    End Function
#End Region
End Module
End Namespace
