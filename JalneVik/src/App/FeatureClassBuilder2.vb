Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>
''' Builds output feature classes feature by feature from an input class: each input shape is
''' turned into output shapes that take the input's attributes. The FeaturesTo* jobs (circles,
''' convex polygons, envelopes, rectangles, equal-area circles) share CreateFeatureClass.
''' </summary>
Friend Module FeatureClassBuilder2

    ''' <summary>
    ''' Creates sOutFName with the input's attributes (mended for the output format) and the output
    ''' geometry type, and inserts for every input feature the shapes fTransform makes of it.
    ''' </summary>
    Friend Function TransformFeatures(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal eOutType As esriGeometryType, ByVal fTransform As Func(Of IGeometry, IEnumerable(Of IGeometry))) As IFeatureClass
        Return TransformFeatures(pInFC, sOutFName, eOutType, Function(f As IFeature, g As IGeometry) fTransform(g))
    End Function

    ''' <summary>
    ''' TransformFeatures whose fTransform also reads the input feature; the output has Z (M) when
    ''' iZM bit 1 (2) is set, or as the input when iZM is -1, and the reference pSR, or the input's.
    ''' </summary>
    Friend Function TransformFeatures(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal eOutType As esriGeometryType, ByVal fTransform As Func(Of IFeature, IGeometry, IEnumerable(Of IGeometry)), Optional ByVal iZM As Integer = -1, Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Try
            Dim pMap As New Dictionary(Of String, String)
            Dim pFields As IFields = FieldHelper.ConvertFieldsTo(pInFC.Fields, FieldHelper.GetWorkspaceType(sOutFName) <> ResourceLoader.GetString(66182), pMap)
            Dim pInDef As IGeometryDef = pInFC.Fields.Field(pInFC.FindField(pInFC.ShapeFieldName)).GeometryDef
            Dim pOutFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(sOutFName, "FID", eOutType, If(pSR, CType(pInFC, IGeoDataset).SpatialReference), "Shape", If(iZM < 0, pInDef.HasZ, (iZM And 1) = 1), If(iZM < 0, pInDef.HasM, (iZM And 2) = 2), pFields)
            If pOutFC Is Nothing Then Return Nothing
            Dim pairs As New List(Of Integer())
            For i As Integer = 0 To pOutFC.Fields.FieldCount - 1
                Dim pField As IField = pOutFC.Fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                Dim j As Integer = pInFC.FindField(If(pMap.ContainsKey(pField.Name), pMap(pField.Name), pField.Name))
                If j >= 0 Then pairs.Add(New Integer() {j, i})
            Next
            Dim pSearch As IFeatureCursor = pInFC.Search(Nothing, False)
            Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
            Dim pBuffer As IFeatureBuffer = pOutFC.CreateFeatureBuffer
            Dim pFeature As IFeature = pSearch.NextFeature
            Do While pFeature IsNot Nothing
                Dim pShape As IGeometry = pFeature.ShapeCopy
                If pShape IsNot Nothing AndAlso Not pShape.IsEmpty Then
                    For Each pOut As IGeometry In fTransform(pFeature, pShape)
                        If pOut Is Nothing Then Continue For
                        pBuffer.Shape = pOut
                        For Each p As Integer() In pairs
                            pBuffer.Value(p(1)) = pFeature.Value(p(0))
                        Next
                        pInsert.InsertFeature(pBuffer)
                    Next
                End If
                pFeature = pSearch.NextFeature
            Loop
            pInsert.Flush()
            Return pOutFC
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates sOutFName (eType, pSR, Z when bZ, M when bM) with the fields listed in sFields
    ''' ("NAME:D" a double, "NAME:I" an integer, "NAME:S" a text) and inserts each row: its shape,
    ''' then one value a field. Rows without a shape are skipped.
    ''' </summary>
    Friend Function WriteShapes(ByVal sOutFName As String, ByVal eType As esriGeometryType, ByVal pSR As ISpatialReference, ByVal sFields As String, ByVal rows As IEnumerable(Of Object()), Optional ByVal bZ As Boolean = False, Optional ByVal bM As Boolean = False) As IFeatureClass
        Try
            Dim names As String() = sFields.Split(","c).Where(Function(x) x <> "").ToArray()
            Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
            For Each sDef As String In names
                Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
                pField.Name = sDef.Split(":"c)(0)
                Select Case sDef.Split(":"c)(1)
                    Case "S" : pField.Type = esriFieldType.esriFieldTypeString : pField.Length = 100
                    Case "I" : pField.Type = esriFieldType.esriFieldTypeInteger
                    Case Else : pField.Type = esriFieldType.esriFieldTypeDouble
                End Select
                pFields.AddField(CType(pField, IField))
            Next
            Dim pOutFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(sOutFName, "FID", eType, pSR, "Shape", bZ, bM, CType(pFields, IFields))
            If pOutFC Is Nothing Then Return Nothing
            Dim idx As Integer() = names.Select(Function(x) pOutFC.FindField(x.Split(":"c)(0))).ToArray()
            Dim pInsert As IFeatureCursor = pOutFC.Insert(True)
            Dim pBuffer As IFeatureBuffer = pOutFC.CreateFeatureBuffer
            For Each row As Object() In rows
                If row Is Nothing OrElse row(0) Is Nothing Then Continue For
                CType(row(0), IGeometry).SpatialReference = pSR
                pBuffer.Shape = CType(row(0), IGeometry)
                For k As Integer = 0 To idx.Length - 1
                    pBuffer.Value(idx(k)) = If(k + 1 < row.Length, row(k + 1), Nothing)
                Next
                pInsert.InsertFeature(pBuffer)
            Next
            pInsert.Flush()
            Return pOutFC
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>A point at x, y (and z when given).</summary>
    Friend Function NewPoint(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = Double.NaN) As IPoint
        Dim pt As IPoint = New Point
        pt.PutCoords(x, y)
        If Not Double.IsNaN(z) Then
            CType(pt, IZAware).ZAware = True
            pt.Z = z
        End If
        Return pt
    End Function

    ''' <summary>
    ''' The point at the fraction f of the length of the path through pts (the length counting Z when
    ''' b3D), with Z between its neighbours'; iSeg gets the index of the segment it lies on.
    ''' </summary>
    Friend Function PointAlong(ByVal pts As List(Of IPoint), ByVal f As Double, Optional ByVal b3D As Boolean = False, Optional ByRef iSeg As Integer = 0) As IPoint
        If pts.Count < 2 Then Return pts.FirstOrDefault()
        Dim len = Function(i As Integer) Math.Sqrt((pts(i + 1).X - pts(i).X) ^ 2 + (pts(i + 1).Y - pts(i).Y) ^ 2 + If(b3D AndAlso Not Double.IsNaN(pts(i).Z + pts(i + 1).Z), (pts(i + 1).Z - pts(i).Z) ^ 2, 0))
        Dim dLeft As Double = f * Enumerable.Range(0, pts.Count - 1).Sum(len)
        iSeg = 0
        Do While iSeg < pts.Count - 2 AndAlso len(iSeg) < dLeft
            dLeft -= len(iSeg)
            iSeg += 1
        Loop
        Dim a As IPoint = pts(iSeg), b As IPoint = pts(iSeg + 1), t As Double = If(len(iSeg) = 0, 0, Math.Min(dLeft / len(iSeg), 1))
        Return NewPoint(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), a.Z + t * (b.Z - a.Z))
    End Function

    ''' <summary>A polyline through the points, in order (keeping their Z).</summary>
    Friend Function PolylineFrom(ByVal pts As IEnumerable(Of IPoint)) As IPolyline
        Dim pLine As IPolyline = New Polyline
        For Each pt As IPoint In pts
            CType(pLine, IPointCollection).AddPoint(NewPoint(pt.X, pt.Y, pt.Z))
        Next
        Return pLine
    End Function

    ''' <summary>The features of a class that have a shape, in order.</summary>
    Friend Iterator Function Features(ByVal pFC As IFeatureClass) As IEnumerable(Of IFeature)
        Dim pCursor As IFeatureCursor = pFC.Search(Nothing, False)
        Dim pFeature As IFeature = pCursor.NextFeature
        Do While pFeature IsNot Nothing
            If pFeature.Shape IsNot Nothing AndAlso Not pFeature.Shape.IsEmpty Then Yield pFeature
            pFeature = pCursor.NextFeature
        Loop
    End Function

    ''' <summary>The value of field sField of a feature as a number, or dDefault when the field is missing or empty.</summary>
    Friend Function NumberOr(ByVal pFeature As IFeature, ByVal sField As Object, ByVal dDefault As Double) As Double
        Dim i As Integer = If(TypeOf sField Is String AndAlso CStr(sField) <> "", pFeature.Fields.FindField(CStr(sField)), -1)
        If i < 0 OrElse IsDBNull(pFeature.Value(i)) OrElse Not IsNumeric(pFeature.Value(i)) Then Return dDefault
        Return CDbl(pFeature.Value(i))
    End Function

    ''' <summary>The value of field sField of a feature, or sField itself when the feature has no such field.</summary>
    Friend Function FieldOr(ByVal pFeature As IFeature, ByVal sField As Object) As Object
        Dim i As Integer = If(TypeOf sField Is String AndAlso CStr(sField) <> "", pFeature.Fields.FindField(CStr(sField)), -1)
        Return If(i < 0, sField, pFeature.Value(i))
    End Function

    ''' <summary>The vertices of a shape (a point is its own vertex).</summary>
    Friend Function Vertices(ByVal pShape As IGeometry) As List(Of IPoint)
        Dim pts As New List(Of IPoint)
        If TypeOf pShape Is IPoint Then
            pts.Add(CType(pShape, IPoint))
        Else
            Dim pColl As IPointCollection = CType(pShape, IPointCollection)
            For i As Integer = 0 To pColl.PointCount - 1
                pts.Add(pColl.Point(i))
            Next
        End If
        Return pts
    End Function

    ''' <summary>A closed polygon through the given corners.</summary>
    Friend Function PolygonFrom(ByVal corners As IEnumerable(Of Double()), ByVal pSR As ISpatialReference) As IPolygon
        Dim pPolygon As IPolygon = New Polygon
        Dim pColl As IPointCollection = CType(pPolygon, IPointCollection)
        For Each c As Double() In corners
            Dim pt As IPoint = New Point
            pt.PutCoords(c(0), c(1))
            pColl.AddPoint(pt)
        Next
        pPolygon.Close()
        pPolygon.SpatialReference = pSR
        Return pPolygon
    End Function

    Private Function Circle(ByVal cx As Double, ByVal cy As Double, ByVal r As Double, ByVal pSR As ISpatialReference) As IPolygon
        Return PolygonFrom(Enumerable.Range(0, 72).Select(Function(k) New Double() {cx + r * Math.Cos(k * Math.PI / 36), cy + r * Math.Sin(k * Math.PI / 36)}), pSR)
    End Function

    ''' <summary>
    ''' The shape of one kind around a feature: circles (ResourceLoader 55537) enclose all vertices
    ''' around the centre of the extent, convex polygons (55559; none when the hull is no polygon, as
    ''' for a point or a straight line), envelopes (55572, expanded by dDist),
    ''' rectangles (55801: the smallest-area rectangle of any orientation) and equal-area circles
    ''' (55993: a circle of the polygon's area around its centroid).
    ''' </summary>
    Friend Function ShapeOfKind(ByVal pShape As IGeometry, ByVal sKind As String, ByVal dDist As Double) As IGeometry
        Dim pSR As ISpatialReference = pShape.SpatialReference
        Dim pEnv As IEnvelope = pShape.Envelope
        If sKind = ResourceLoader.GetString(55572) Then
            Return PolygonFrom({New Double() {pEnv.XMin - dDist, pEnv.YMin - dDist}, New Double() {pEnv.XMin - dDist, pEnv.YMax + dDist}, New Double() {pEnv.XMax + dDist, pEnv.YMax + dDist}, New Double() {pEnv.XMax + dDist, pEnv.YMin - dDist}}, pSR)
        ElseIf sKind = ResourceLoader.GetString(55559) Then
            Dim pHull As IGeometry = CType(pShape, ITopologicalOperator).ConvexHull()
            Return If(TypeOf pHull Is IPolygon, pHull, Nothing)
        ElseIf sKind = ResourceLoader.GetString(55537) Then
            Dim cx As Double = (pEnv.XMin + pEnv.XMax) / 2, cy As Double = (pEnv.YMin + pEnv.YMax) / 2
            Dim r As Double = Vertices(pShape).Max(Function(p) Math.Sqrt((p.X - cx) ^ 2 + (p.Y - cy) ^ 2))
            Return Circle(cx, cy, r, pSR)
        ElseIf sKind = ResourceLoader.GetString(55993) Then
            Dim pArea As IArea = CType(pShape, IArea)
            Return Circle(pArea.Centroid.X, pArea.Centroid.Y, Math.Sqrt(Math.Abs(pArea.Area) / Math.PI), pSR)
        ElseIf sKind = ResourceLoader.GetString(55801) Then
            Return MinimumAreaRectangle(Vertices(CType(pShape, ITopologicalOperator).ConvexHull()), pSR)
        End If
        Return Nothing
    End Function

    ''' <summary>The smallest-area rectangle holding the points, one side along a convex hull edge.</summary>
    Friend Function MinimumAreaRectangle(ByVal pts As List(Of IPoint), ByVal pSR As ISpatialReference) As IPolygon
        Dim best As Double() = Nothing, bestArea As Double = Double.MaxValue
        For i As Integer = 0 To pts.Count - 1
            Dim a As IPoint = pts(i), b As IPoint = pts((i + 1) Mod pts.Count)
            Dim len As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
            If len = 0 Then Continue For
            Dim ux As Double = (b.X - a.X) / len, uy As Double = (b.Y - a.Y) / len
            Dim u As Double() = pts.Select(Function(p) p.X * ux + p.Y * uy).ToArray()
            Dim v As Double() = pts.Select(Function(p) -p.X * uy + p.Y * ux).ToArray()
            Dim area As Double = (u.Max - u.Min) * (v.Max - v.Min)
            If area < bestArea Then bestArea = area : best = New Double() {ux, uy, u.Min, u.Max, v.Min, v.Max}
        Next
        If best Is Nothing Then Return Nothing
        Dim corner = Function(s As Double, t As Double) New Double() {s * best(0) - t * best(1), s * best(1) + t * best(0)}
        Return PolygonFrom({corner(best(2), best(4)), corner(best(2), best(5)), corner(best(3), best(5)), corner(best(3), best(4))}, pSR)
    End Function

    ''' <summary>
    ''' The FeaturesTo* jobs: a polygon of shape kind sKind (see ShapeOfKind) for every input
    ''' feature, with its attributes. Without a known kind the features are copied as they are.
    ''' The multipoints to points tool passes its keep-Z/M flag as sKind: a point a vertex, as
    ''' MultipointToPointsExec makes them.
    ''' </summary>
    Public Function CreateFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String, Optional ByVal sKind As Object = "", Optional ByVal sShapeField As String = "", Optional ByVal dDist As Double = 0) As IFeatureClass
        If TypeOf sKind Is Boolean Then Return MultipointToPointsExec(pInFC, sOutFName, sOIDName, CBool(sKind))
        Dim sK As String = If(TypeOf sKind Is String, CStr(sKind), "")
        If ShapeKinds.Contains(sK) Then
            Return TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(g) New IGeometry() {ShapeOfKind(g, sK, dDist)})
        End If
        Return FieldHelper.ConvertToFeatureClass(pInFC, sOutFName)
    End Function

    Private ReadOnly Property ShapeKinds As String()
        Get
            Return {ResourceLoader.GetString(55537), ResourceLoader.GetString(55559), ResourceLoader.GetString(55572), ResourceLoader.GetString(55801), ResourceLoader.GetString(55993)}
        End Get
    End Property

    Public Function FeaturesToEnvelopes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String, ByVal sKind As String, ByVal sShapeField As String, ByVal dDist As Double) As IFeatureClass
        Return CreateFeatureClass(pInFC, sOutFName, sOIDName, sKind, sShapeField, dDist)
    End Function
    Public Function CopyFeatures(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String, ByVal sKind As String, ByVal sShapeField As String, ByVal dDist As Double) As IFeatureClass
        Return CreateFeatureClass(pInFC, sOutFName, sOIDName, sKind, sShapeField, dDist)
    End Function
    Public Function CreateEqualAreaCircles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String, ByVal sKind As String, ByVal sShapeField As String, ByVal dDist As Double) As IFeatureClass
        Return CreateFeatureClass(pInFC, sOutFName, sOIDName, sKind, sShapeField, dDist)
    End Function
    Public Function FeaturesToShapesOfKind(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String, ByVal sKind As String, ByVal sShapeField As Object, ByVal dDist As Double) As IFeatureClass
        Return CreateFeatureClass(pInFC, sOutFName, sOIDName, sKind, "", dDist)
    End Function
    Public Function AddFeatureClassWithSpatialIndex(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As String, ByVal s1 As String, ByVal s2 As String, ByVal dDist As Double) As IFeatureClass
        Return CreateFeatureClass(pInFC, sOutFName, "", ResourceLoader.GetString(55559), "", dDist)
    End Function

    ''' <summary>Polygon to polyline: the boundary of every polygon, with its attributes.</summary>
    Public Function ConvertPolygonToPolyline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal sOIDName As String = "", Optional ByVal sOption As Object = Nothing) As IFeatureClass
        Return TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolyline, Function(g) New IGeometry() {CType(g, ITopologicalOperator).Boundary})
    End Function
    Public Function PolygonToPolyline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String) As IFeatureClass
        Return ConvertPolygonToPolyline(pInFC, sOutFName, sOIDName)
    End Function
    ''' <summary>The polygon to polyline wizard's multipoint mode: every multipoint as a polyline through its points.</summary>
    Public Function PolygonToPolylineAlt(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String) As IFeatureClass
        Return MultipointToPolylineExec(pInFC, sOutFName, sOIDName)
    End Function
    ''' <summary>The polygon to polyline wizard's polyline mode: every polyline as a multipoint of its vertices.</summary>
    Public Function PolygonToPolylineEx(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOIDName As String, ByVal sOption As Object) As IFeatureClass
        Return ConvertPolylineToMultipoint(pInFC, sOutFName, sOIDName, sOption)
    End Function
#Region "Conversions"
    ''' <summary>A copy of a shape rebuilt from its vertices as eType (point, multipoint, polyline or polygon), with z values from fZ and m values from fM when given.</summary>
    Friend Function Rebuild(ByVal pts As IEnumerable(Of IPoint), ByVal eType As esriGeometryType, Optional ByVal fZ As Func(Of IPoint, Double) = Nothing, Optional ByVal fM As Func(Of IPoint, Double) = Nothing) As IGeometry
        Dim pGeom As IGeometry
        Select Case eType
            Case esriGeometryType.esriGeometryPolygon : pGeom = New Polygon
            Case esriGeometryType.esriGeometryPolyline : pGeom = New Polyline
            Case esriGeometryType.esriGeometryMultipoint : pGeom = New Multipoint
            Case Else : pGeom = Nothing
        End Select
        Dim result As New List(Of IPoint)
        For Each p As IPoint In pts
            Dim q As IPoint = NewPoint(p.X, p.Y, If(fZ Is Nothing, Double.NaN, fZ(p)))
            If fM IsNot Nothing Then
                CType(q, IMAware).MAware = True
                q.M = fM(p)
            End If
            If pGeom Is Nothing Then Return q
            result.Add(q)
        Next
        If pGeom Is Nothing OrElse result.Count = 0 Then Return Nothing
        For Each q As IPoint In result
            CType(pGeom, IPointCollection).AddPoint(q)
        Next
        If eType = esriGeometryType.esriGeometryPolygon Then
            If result.Count < 3 Then Return Nothing
            CType(pGeom, IPolygon).Close()
        End If
        Return pGeom
    End Function

    ''' <summary>
    ''' Every shape rebuilt as eType from its vertices: z from field sZField (or the number
    ''' vZ) when one is given, m from field sMField, Z and M dropped otherwise.
    ''' </summary>
    Friend Function RebuildFeatures(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal eType As esriGeometryType, Optional ByVal sZField As Object = Nothing, Optional ByVal sMField As Object = Nothing, Optional ByVal vZ As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim bZ As Boolean = (TypeOf sZField Is String AndAlso pInFC.FindField(CStr(sZField)) >= 0) OrElse IsNumeric(vZ)
        Dim bM As Boolean = TypeOf sMField Is String AndAlso pInFC.FindField(CStr(sMField)) >= 0
        Return TransformFeatures(pInFC, sOutFName, eType, Function(f As IFeature, g As IGeometry)
                                                              Dim z As Double = NumberOr(f, sZField, If(IsNumeric(vZ), CDbl(vZ), 0))
                                                              Dim m As Double = NumberOr(f, sMField, 0)
                                                              Return New IGeometry() {Rebuild(Vertices(g), eType, If(bZ, Function(p As IPoint) z, Nothing), If(bM, Function(p As IPoint) m, Nothing))}
                                                          End Function, If(bZ, 1, 0) + If(bM, 2, 0))
    End Function

    ''' <summary>
    ''' Every vertex of every shape as a point with its feature's attributes; the closing vertex of
    ''' a ring is left out, and repeated vertices too unless bDuplicates. Z is kept when bKeepZM.
    ''' sOption picks other points: the two end nodes (54558, or "Nodes" from the wizard) or the midpoint (54545) of every line
    ''' part; or one point a feature: its centroid (9158, or "centr", "center"), its label point
    ''' (9147, or "label"), or a point in the shape (54369: the centroid when it lies inside, else the
    ''' label point). With sAng 54567 (54576) field ANGLE holds the direction of the line at each
    ''' point taken from its start (end), in degrees counterclockwise from east; with bPos field POS
    ''' holds each point's number within its feature, from 1.
    ''' </summary>
    Friend Function VerticesToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal sOption As Object = "", Optional ByVal bDuplicates As Boolean = False, Optional ByVal bKeepZM As Boolean = False, Optional ByVal sAng As Object = Nothing, Optional ByVal bPos As Boolean = False) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim o As String = CStr(If(sOption, "")), s As String = o.ToLowerInvariant(), a As String = CStr(If(sAng, ""))
        Dim bLabel As Boolean = s.Contains("label") OrElse o = ResourceLoader.GetString(9147)
        Dim bInside As Boolean = o = ResourceLoader.GetString(54369)
        Dim bCentre As Boolean = bLabel OrElse bInside OrElse s.Contains("centr") OrElse s.Contains("center") OrElse o = ResourceLoader.GetString(9158)
        Dim bNodes As Boolean = o = ResourceLoader.GetString(54558) OrElse o = "Nodes", bMid As Boolean = o = ResourceLoader.GetString(54545)
        Dim bFromEnd As Boolean = a = ResourceLoader.GetString(54576), bAngle As Boolean = bFromEnd OrElse a = ResourceLoader.GetString(54567)
        Dim extras As New List(Of Object())
        Dim pOutFC As IFeatureClass = TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f As IFeature, g As IGeometry)
                                                                                                                   Dim found As New List(Of Tuple(Of IPoint, Double))
                                                                                                                   If bCentre Then
                                                                                                                       Dim e As IEnvelope = g.Envelope
                                                                                                                       Dim c As IPoint = If(TypeOf g Is IArea, If(bLabel, CType(g, IArea).LabelPoint, CType(g, IArea).Centroid), NewPoint((e.XMin + e.XMax) / 2, (e.YMin + e.YMax) / 2))
                                                                                                                       If bInside AndAlso TypeOf g Is IArea AndAlso Not CType(g, IRelationalOperator).Contains(c) Then c = CType(g, IArea).LabelPoint
                                                                                                                       found.Add(Tuple.Create(c, Double.NaN))
                                                                                                                   Else
                                                                                                                       For Each pts As List(Of IPoint) In If(TypeOf g Is IPolyline OrElse TypeOf g Is IPolygon, FeatureClassBuilder.PartsOf(g), New List(Of List(Of IPoint)) From {Vertices(g)})
                                                                                                                           If TypeOf g Is IPolygon AndAlso pts.Count > 1 AndAlso pts(0).X = pts(pts.Count - 1).X AndAlso pts(0).Y = pts(pts.Count - 1).Y Then pts.RemoveAt(pts.Count - 1)
                                                                                                                           Dim q As List(Of IPoint) = pts
                                                                                                                           Dim dir = Function(i As Integer) If(q.Count < 2 OrElse TypeOf g Is IMultipoint, Double.NaN, Math.Atan2(q(Math.Min(i, q.Count - 2) + 1).Y - q(Math.Min(i, q.Count - 2)).Y, q(Math.Min(i, q.Count - 2) + 1).X - q(Math.Min(i, q.Count - 2)).X) * 180 / Math.PI)
                                                                                                                           If bNodes AndAlso q.Count > 1 Then
                                                                                                                               found.Add(Tuple.Create(q(0), dir(0)))
                                                                                                                               found.Add(Tuple.Create(q(q.Count - 1), dir(q.Count - 1)))
                                                                                                                           ElseIf bMid AndAlso q.Count > 1 Then
                                                                                                                               Dim iSeg As Integer
                                                                                                                               Dim pMid As IPoint = PointAlong(q, 0.5, False, iSeg)
                                                                                                                               found.Add(Tuple.Create(pMid, dir(iSeg)))
                                                                                                                           Else
                                                                                                                               For i As Integer = 0 To q.Count - 1
                                                                                                                                   found.Add(Tuple.Create(q(i), dir(i)))
                                                                                                                               Next
                                                                                                                           End If
                                                                                                                       Next
                                                                                                                   End If
                                                                                                                   Dim seen As New HashSet(Of String), result As New List(Of IGeometry)
                                                                                                                   For Each x As Tuple(Of IPoint, Double) In found
                                                                                                                       If x.Item1 Is Nothing OrElse x.Item1.IsEmpty OrElse Not (bDuplicates OrElse seen.Add(x.Item1.X & " " & x.Item1.Y)) Then Continue For
                                                                                                                       result.Add(If(bKeepZM, NewPoint(x.Item1.X, x.Item1.Y, x.Item1.Z), NewPoint(x.Item1.X, x.Item1.Y)))
                                                                                                                       Dim dAngle As Object = If(Double.IsNaN(x.Item2), Nothing, CObj((x.Item2 + If(bFromEnd, 540, 360)) Mod 360))
                                                                                                                       extras.Add(If(bAngle, {dAngle}, {}).Concat(If(bPos, {CObj(result.Count)}, {})).ToArray())
                                                                                                                   Next
                                                                                                                   Return result
                                                                                                               End Function, If(bKeepZM, -1, 0))
        Dim sDefs As String = If(bAngle, "ANGLE:D", "") & If(bAngle AndAlso bPos, ",", "") & If(bPos, "POS:I", "")
        If pOutFC Is Nothing OrElse sDefs = "" Then Return pOutFC
        Return If(GeometryHelper.AddValues(pOutFC, sDefs, Function(x, k) extras(k)), pOutFC, Nothing)
    End Function

    Public Function FeatureVerticesToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As Object, ByVal bAngle As Object, ByVal sAng As Object, ByVal bDuplicates As Boolean, ByVal bPos As Object, ByVal bKeepZM As Boolean) As IFeatureClass
        Return VerticesToPoints(pInFC, sOutFName, sOption, bDuplicates, bKeepZM, If(CBool(If(bAngle, False)), sAng, Nothing), CBool(If(bPos, False)))
    End Function
    ''' <summary>The polylines to points wizard: its duplicates box reads "Remove duplicate points".</summary>
    Public Function PolyFC2Points(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As Object, ByVal bAngle As Object, ByVal sAng As Object, ByVal bRemoveDuplicates As Boolean, ByVal bPos As Object, ByVal bKeepZM As Boolean) As IFeatureClass
        Return FeatureVerticesToPoints(pInFC, sOutFName, sOption, bAngle, sAng, Not bRemoveDuplicates, bPos, bKeepZM)
    End Function
    Public Function PolyToPointExec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As Object, ByVal bDuplicates As Boolean, ByVal s1 As Object, ByVal s2 As Object, ByVal s3 As Object, ByVal bPos As Object, ByVal bKeepZM As Boolean) As IFeatureClass
        Return VerticesToPoints(pInFC, sOutFName, sOption, bDuplicates, bKeepZM, Nothing, CBool(If(bPos, False)))
    End Function
    Public Function PolygonToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As Object, ByVal bZ As Object, ByVal sLabel As Object, ByVal sInOption As Object, ByVal sOptionName As Object, ByVal bM As Object, ByVal bSingleParts As Object) As IFeatureClass
        Return VerticesToPoints(pInFC, sOutFName, sOption, False, CBool(If(bZ, False)) OrElse CBool(If(bM, False)))
    End Function
    ''' <summary>
    ''' The polygons to points wizard: its codes name its radios the other way round ("Centers" is
    ''' its In Shape radio, "Vertices" its Centers radio, "All" all vertices); rest holds its title,
    ''' its progress text, its POS check and its Z check.
    ''' </summary>
    Public Function fromPolysToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As Object, ByVal bMultipart As Object, ByVal sWhat As Object, ParamArray ByVal rest As Object()) As IFeatureClass
        Dim o As String = CStr(If(sOption, ""))
        Dim sMode As String = ResourceLoader.GetString(If(o = "Centers", 54369, If(o = "Vertices", 9158, If(o = "Labels", 9147, 54356))))
        Return VerticesToPoints(pInFC, sOutFName, sMode, False, rest.Length > 3 AndAlso CBool(If(rest(3), False)), Nothing, rest.Length > 2 AndAlso CBool(If(rest(2), False)))
    End Function
    ''' <summary>The polyline to points tool: its flags stand where FeatureVerticesToPoints takes angle, direction, duplicates, POS and Z.</summary>
    Public Function CreatePointFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sPointType As Object, Optional ByVal bAngle As Object = False, Optional ByVal sAng As Object = Nothing, Optional ByVal bDuplicates As Boolean = False, Optional ByVal bPos As Object = False, Optional ByVal bKeepZM As Boolean = False) As IFeatureClass
        Return FeatureVerticesToPoints(pInFC, sOutFName, sPointType, bAngle, sAng, bDuplicates, bPos, bKeepZM)
    End Function
    Public Function MultipointToPointsExec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal bKeepZM As Boolean) As IFeatureClass
        Return VerticesToPoints(pInFC, sOutFName, "", True, bKeepZM)
    End Function

    Public Function ConvertPolylineToMultipoint(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal sOption As Object) As IFeatureClass
        Return RebuildFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryMultipoint)
    End Function
    Public Function MultipointToPolylineExec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object) As IFeatureClass
        Return RebuildFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolyline)
    End Function
    Public Function MultipointToPolyline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object) As IFeatureClass
        Return RebuildFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolyline)
    End Function

    ''' <summary>
    ''' The polygons the polylines enclose together, noded where they cross (open ends and lines
    ''' that bound nothing give none); with bForce each open line part whose ends lie at most dTol
    ''' apart (any distance when dTol is 0) is closed first. Each polygon takes the attributes of
    ''' the first line along its boundary.
    ''' </summary>
    Public Function ConvertPolylineToPolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bOption As Object, Optional ByVal bForce As Object = Nothing, Optional ByVal dTol As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        Dim dGap As Double = If(IsNumeric(dTol), CDbl(dTol), 0)
        Dim lines As New List(Of NetTopologySuite.Geometries.Geometry)
        For Each f As IFeature In feats.Where(Function(x) x.Shape IsNot Nothing AndAlso Not x.Shape.IsEmpty)
            lines.Add(GeometryHelper.ToNts(f.Shape))
            If Not CBool(If(bForce, False)) Then Continue For
            For Each pts As List(Of IPoint) In FeatureClassBuilder.PartsOf(f.Shape)
                Dim d As Double = Math.Sqrt((pts(0).X - pts(pts.Count - 1).X) ^ 2 + (pts(0).Y - pts(pts.Count - 1).Y) ^ 2)
                If d > 0 AndAlso (dGap <= 0 OrElse d <= dGap) Then lines.Add(GeometryHelper.ToNts(PolylineFrom({pts(pts.Count - 1), pts(0)})))
            Next
        Next
        Dim pz As New NetTopologySuite.Operation.Polygonize.Polygonizer()
        If lines.Count > 0 Then pz.Add(NetTopologySuite.Operation.Union.UnaryUnionOp.Union(lines))
        Dim pSR As ISpatialReference = CType(pInFC, IGeoDataset).SpatialReference
        Return GeometryHelper.Emit(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, pz.GetPolygons().Select(Function(p) New Object() {GeometryHelper.FromNts(p, esriGeometryType.esriGeometryPolygon, pSR), feats.FirstOrDefault(Function(f) f.Shape IsNot Nothing AndAlso Not f.Shape.IsEmpty AndAlso GeometryHelper.ToNts(f.Shape).Intersection(p.Boundary).Length > 0)}).ToList())
    End Function
    Public Function PolylineToPolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bOption As Object, ByVal bForce As Object, ByVal dTol As Object) As IFeatureClass
        Return ConvertPolylineToPolygon(pInFC, sOutFName, bOption, bForce, dTol)
    End Function

    ''' <summary>Shapes without Z and M values.</summary>
    Public Function DropZMexec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal sLabel As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Return RebuildFeatures(pInFC, sOutFName, pInFC.ShapeType)
    End Function
    Public Function CreateOutputFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object) As IFeatureClass
        Return DropZMexec(pInFC, sOutFName)
    End Function
    Public Function checkVertexAttributes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sMode As Object) As IFeatureClass
        Return DropZMexec(pInFC, sOutFName)
    End Function

    ''' <summary>
    ''' Drops Z and M from every class of the batch into the workspace sOutWs, each named as its
    ''' input with sSuffix; True when every class was written.
    ''' </summary>
    Public Function RemoveZm(ByVal pClasses As Object, ByVal sOutWs As String, ByVal sSuffix As String, ByVal sLabel As Object, ByVal bFlag As Object, ByVal pMessages As Object) As Boolean
        Dim bAll As Boolean = True
        For Each pFC As IFeatureClass In CType(pClasses, IEnumerable)
            Dim sName As String = CType(pFC, IDataset).Name & sSuffix
            Dim sOut As String = System.IO.Path.Combine(PathNormalizer.Normalize(sOutWs), If(FieldHelper.GetWorkspaceType(sOutWs) = ResourceLoader.GetString(66182), sName, sName & ".shp"))
            bAll = bAll And DropZMexec(pFC, sOut) IsNot Nothing
        Next
        Return bAll
    End Function

    ''' <summary>Shapes with Z values from field sZField, or the number vZ when no such field, and M from sMField.</summary>
    Public Function ConvertShapeToShapeZ(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal sZField As Object, Optional ByVal vM As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Return RebuildFeatures(pInFC, sOutFName, pInFC.ShapeType, sZField, vM, If(IsNumeric(sZField), sZField, Nothing))
    End Function
    Public Function CreateShapeToShapeZ(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal sZField As Object, ByVal vM As Object) As IFeatureClass
        Return ConvertShapeToShapeZ(pInFC, sOutFName, sLabel, sZField, vM)
    End Function
    Public Function PolygonToShape(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal sZField As Object, ByVal vConstant As Object) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Return RebuildFeatures(pInFC, sOutFName, pInFC.ShapeType, sZField, Nothing, vConstant)
    End Function
    Public Function Point2PointZMexec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sZField As Object, ByVal sMField As Object) As IFeatureClass
        Return RebuildFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, sZField, sMField)
    End Function
    Public Function CreatePointToPointZ(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sZField As Object, ByVal sMField As Object) As IFeatureClass
        Return RebuildFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, sZField, sMField)
    End Function
    Public Function CreatePointsFeatureClassZM(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sZField As Object, ByVal sMField As Object) As IFeatureClass
        Return RebuildFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, sZField, sMField)
    End Function

    ''' <summary>Every shape simplified (rings closed and oriented, self-intersections resolved); empty results are dropped.</summary>
    Public Function FixInvalidPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal sLabel As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Return TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                       CType(g, ITopologicalOperator).Simplify()
                                                                       Return New IGeometry() {If(g.IsEmpty, Nothing, g)}
                                                                   End Function)
    End Function
    Public Function OpenFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object) As IFeatureClass
        Return FixInvalidPolygons(pInFC, sOutFName)
    End Function

    ''' <summary>
    ''' The FeaturesToEH wizard: for every feature a polygon of shape kind sKind (see ShapeOfKind;
    ''' "PolysToEH" the convex hull); an envelope (55572, the one kind whose expand box the wizard
    ''' shows) grown by dExpand percent of its size around the centre of its extent; for
    ''' "PtsToPolys" a square of side dExpand around every point.
    ''' </summary>
    Public Function CreateOutput(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As Object, ByVal sKind As Object, ByVal sOrient As Object, ByVal dExpand As Double) As IFeatureClass
        Dim sK As String = If(TypeOf sKind Is String, CStr(sKind), "")
        If sK = "PtsToPolys" Then
            Return TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(g) Vertices(g).Select(Function(p) CType(PolygonFrom({New Double() {p.X - dExpand / 2, p.Y - dExpand / 2}, New Double() {p.X - dExpand / 2, p.Y + dExpand / 2}, New Double() {p.X + dExpand / 2, p.Y + dExpand / 2}, New Double() {p.X + dExpand / 2, p.Y - dExpand / 2}}, g.SpatialReference), IGeometry)).ToList())
        End If
        If sK = "PolysToEH" Then sK = ResourceLoader.GetString(55559)
        If Not ShapeKinds.Contains(sK) Then Return Nothing
        Dim f As Double = 1 + If(sK = ResourceLoader.GetString(55572), dExpand / 100, 0)
        Return TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(g)
                                                                                             Dim pPoly As IGeometry = ShapeOfKind(g, sK, 0)
                                                                                             If pPoly Is Nothing Then Return New IGeometry() {}
                                                                                             Dim e As IEnvelope = pPoly.Envelope, cx As Double = (e.XMin + e.XMax) / 2, cy As Double = (e.YMin + e.YMax) / 2
                                                                                             Return New IGeometry() {PolygonFrom(Vertices(pPoly).Select(Function(p) New Double() {cx + (p.X - cx) * f, cy + (p.Y - cy) * f}), g.SpatialReference)}
                                                                                         End Function)
    End Function
    ''' <summary>The FeaturesToEH wizard's clip mode: every polygon clipped to where it overlaps the other polygons of its class; one that overlaps none gives nothing.</summary>
    Public Function CreateClipOutput(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As Object) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim all As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        Return TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(f As IFeature, g As IGeometry)
                                                                                             Dim others As List(Of IGeometry) = all.Where(Function(o) o.OID <> f.OID).Select(Function(o) o.ShapeCopy).ToList()
                                                                                             If others.Count = 0 Then Return New IGeometry() {}
                                                                                             Dim pClip As IGeometry = CType(g, ITopologicalOperator).Intersect(GeometryHelper.UnionAll(others), esriGeometryDimension.esriGeometry2Dimension)
                                                                                             Return New IGeometry() {If(pClip Is Nothing OrElse pClip.IsEmpty, Nothing, pClip)}
                                                                                         End Function)
    End Function
#End Region

#Region "Points to lines, polygons and multipoints"
    ''' <summary>
    ''' Joins the points of pInFC into one shape of type vType (polyline, polygon or multipoint,
    ''' see FieldHelper.ParseGeometryType) for each value of sIdField, or each combination of
    ''' values when sIdField is an array of field names (all points when no such field), in the
    ''' order of sOrderField, then of sSortField (else as stored), with Z from sZField and M from
    ''' sMField (the points' own Z or M for the wizard's geometry entry 84061). Each shape gets the
    ''' ID value (the values joined by commas) in field ID, and with a field sLinkField its points'
    ''' values of that field (each once, joined by commas) in field LINKS.
    ''' </summary>
    Friend Function PointsToShapes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As Object, ByVal sOrderField As Object, ByVal vType As Object, Optional ByVal sZField As Object = Nothing, Optional ByVal sMField As Object = Nothing, Optional ByVal sSortField As Object = Nothing, Optional ByVal sLinkField As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim eType As esriGeometryType = FieldHelper.ParseGeometryType(If(vType, ""))
        If eType = esriGeometryType.esriGeometryNull OrElse eType = esriGeometryType.esriGeometryPoint Then eType = esriGeometryType.esriGeometryPolyline
        Dim ids As Integer() = If(TypeOf sIdField Is Object(), CType(sIdField, Object()), {sIdField}).Select(Function(x) If(TypeOf x Is String AndAlso CStr(x) <> "", pInFC.FindField(CStr(x)), -1)).Where(Function(i) i >= 0).ToArray()
        Dim sGeometry As String = ResourceLoader.GetString(84061)
        Dim bZ As Boolean = TypeOf sZField Is String AndAlso (pInFC.FindField(CStr(sZField)) >= 0 OrElse CStr(sZField) = sGeometry)
        Dim bM As Boolean = TypeOf sMField Is String AndAlso (pInFC.FindField(CStr(sMField)) >= 0 OrElse CStr(sMField) = sGeometry)
        Dim iLink As Integer = If(TypeOf sLinkField Is String AndAlso CStr(sLinkField) <> "", pInFC.FindField(CStr(sLinkField)), -1)
        Dim groups = From f In Features(pInFC)
                     Let p As IPoint = CType(f.ShapeCopy, IPoint)
                     Select Key = String.Join(",", ids.Select(Function(i) CStr(If(IsDBNull(f.Value(i)), "", f.Value(i))))), Order = NumberOr(f, sOrderField, 0), SortN = NumberOr(f, sSortField, 0), SortS = Convert.ToString(FieldOr(f, sSortField)), Pt = NewPoint(p.X, p.Y, If(bZ, If(CStr(sZField) = sGeometry, p.Z, NumberOr(f, sZField, 0)), Double.NaN)), M = If(CStr(sMField) = sGeometry, p.M, NumberOr(f, sMField, 0)), Link = If(iLink >= 0, Convert.ToString(f.Value(iLink)), "")
                     Group By Key Into Members = Group
        Return WriteShapes(sOutFName, eType, CType(pInFC, IGeoDataset).SpatialReference, "ID:S" & If(iLink >= 0, ",LINKS:S", ""), groups.Select(Function(gr) New Object() {Rebuild(gr.Members.OrderBy(Function(x) x.Order).ThenBy(Function(x) x.SortN).ThenBy(Function(x) x.SortS).Select(Function(x)
                                                                                                                                                                                                              If bM Then
                                                                                                                                                                                                                  CType(x.Pt, IMAware).MAware = True
                                                                                                                                                                                                                  x.Pt.M = x.M
                                                                                                                                                                                                              End If
                                                                                                                                                                                                              Return x.Pt
                                                                                                                                                                                                          End Function), eType, If(bZ, Function(p As IPoint) p.Z, Nothing), If(bM, Function(p As IPoint) p.M, Nothing)), gr.Key, Left(String.Join(",", gr.Members.Select(Function(x) x.Link).Distinct()), 100)}), bZ, bM)
    End Function

    Public Function Point2PolygonExec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As Object, ByVal sOrderField As Object, ByVal vType As Object, ByVal sZField As Object, ByVal sMField As Object, ByVal sLinkField As Object) As IFeatureClass
        Return PointsToShapes(pInFC, sOutFName, sIdField, sOrderField, vType, sZField, sMField, Nothing, sLinkField)
    End Function
    ''' <summary>The wizard's modes write the kind of the API method each is titled after: "PointsToLine" polylines (ETGWCore.PointsToPolylines), "PointsToArc" polygons (PointsToPolygons), "Points to Polyline" multipoints (PointsToMultipoints).</summary>
    Public Function fPointsToLine(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As Object, ByVal sOrderField As Object, ByVal sMode As Object, ByVal sZField As Object, ByVal sMField As Object, ByVal sLinkField As Object) As IFeatureClass
        Dim vType As String = ResourceLoader.GetString(If(CStr(sMode) = "PointsToArc", 9171, If(CStr(sMode) = "Points to Polyline", 54208, 9338)))
        Return Point2PolygonExec(pInFC, sOutFName, sIdField, sOrderField, vType, sZField, sMField, sLinkField)
    End Function
    Public Function PointToLine(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As Object, ByVal sOrderField As Object, ByVal vType As Object, ByVal sGroupField As Object, ByVal sField2 As Object, ByVal pSort As Object) As IFeatureClass
        Return PointsToShapes(pInFC, sOutFName, New Object() {sIdField, sGroupField, sField2}, sOrderField, vType, Nothing, Nothing, pSort)
    End Function
    Public Function PointToMultiPoint(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As Object, ByVal sZField As Object, ByVal vType As Object, ByVal sXField As Object, ByVal sYField As Object, ByVal sSortField As Object) As IFeatureClass
        Return PointsToShapes(pInFC, sOutFName, sIdField, sSortField, vType, sZField)
    End Function
    Public Function PointsToPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As Object, ByVal sIdField As Object, ByVal pCalcFields As Object, ByVal vType As Object, ByVal v1 As Object, ByVal v2 As Object, ByVal pSortFields As Object) As IFeatureClass
        Return PointsToShapes(pInFC, CStr(If(TypeOf sOutFName Is String, sOutFName, sOutFName.GetAsText)), sIdField, If(TypeOf pSortFields Is String, pSortFields, Nothing), vType)
    End Function
#End Region

#Region "Lines, pies and inverses from directions and distances"
    ''' <summary>
    ''' A direction in arithmetic radians from a value v (a number, or a text such as "12-30-15" or
    ''' "N 45 E") of the callers' type and units. sType: an azimuth from north (the default; the
    ''' tool's 63743, the wizard's "Azimuth" and "Grid"), from south (63770), polar, counterclockwise
    ''' from east (63267, "Polar") or a quadrant bearing (63797, "Cardinal With Sign"). sUnits:
    ''' degrees (the default), degrees minutes seconds (63830, 63309: packed DDD.MMSS or a text of
    ''' two or three numbers), grads (63336, "GRAD", the wizard's GONS "ABSOLUTE CARTESIAN", the pie
    ''' tool's two grad units), radians (63353, "RAD", the pie tool's) or mils ("MILS").
    ''' </summary>
    Friend Function ToRadians(ByVal v As Object, ByVal sType As Object, ByVal sUnits As Object) As Double
        Dim u As String = CStr(If(sUnits, "")), t As String = CStr(If(sType, "")), inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim s As String = Convert.ToString(v, inv).Trim().ToUpperInvariant()
        Dim parts As Double() = Text.RegularExpressions.Regex.Matches(s, "\d+(\.\d+)?").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) Double.Parse(m.Value, inv)).ToArray()
        Dim d As Double = If(IsNumeric(v), CDbl(v), If(parts.Length > 0, parts(0), 0))
        If u = ResourceLoader.GetString(63830) OrElse u = ResourceLoader.GetString(63309) Then
            Dim r As Double = (Math.Abs(d) - Math.Floor(Math.Abs(d))) * 100
            d = If(parts.Length > 1 AndAlso Not IsNumeric(v), parts(0) + parts(1) / 60 + If(parts.Length > 2, parts(2) / 3600, 0), Math.Floor(Math.Abs(d)) + Math.Floor(r) / 60 + (r - Math.Floor(r)) * 100 / 3600) * If(s.StartsWith("-"), -1, 1)
        ElseIf {"RAD", ResourceLoader.GetString(63353), ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Radians}.Contains(u) Then
            d *= 180 / Math.PI
        ElseIf {"GRAD", "ABSOLUTE CARTESIAN", ResourceLoader.GetString(63336), ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Gradians, ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Grads_400}.Contains(u) Then
            d *= 0.9
        ElseIf u = "MILS" Then
            d *= 360 / 6400
        End If
        If t = "Polar" OrElse t = ResourceLoader.GetString(63267) Then Return d * Math.PI / 180
        If t = ResourceLoader.GetString(63770) Then d += 180
        If t = "Cardinal With Sign" OrElse t = ResourceLoader.GetString(63797) Then d = If(s.StartsWith("S"), 180 - d, d) * If(s.EndsWith("W"), -1, 1)
        Return Math.PI / 2 - d * Math.PI / 180
    End Function

    ''' <summary>
    ''' For every point, a line of the length in field sDistField (or the number it holds, times
    ''' dUnit map units, laid on the ground with bNamed, see LengthCalculator.OnGround) in the
    ''' direction of field sDirField (see ToRadians); with sAngleField a pie of that opening angle,
    ''' in the same units, instead.
    ''' </summary>
    Friend Function LinesFromPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistField As Object, ByVal sDirField As Object, ByVal sDirType As Object, ByVal sDirUnits As Object, Optional ByVal sAngleField As Object = Nothing, Optional ByVal dUnit As Double = 1, Optional ByVal bNamed As Boolean = False) As IFeatureClass
        Dim bPie As Boolean = sAngleField IsNot Nothing
        Return TransformFeatures(pInFC, sOutFName, If(bPie, esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryPolyline), Function(f As IFeature, g0 As IGeometry) LengthCalculator.OnGround(g0, bNamed, Function(g)
                                                                                                                                               Dim p As IPoint = CType(g, IPoint)
                                                                                                                                               Dim d As Double = dUnit * NumberOr(f, sDistField, If(IsNumeric(sDistField), CDbl(sDistField), 0))
                                                                                                                                               Dim a As Double = ToRadians(FieldOr(f, sDirField), sDirType, sDirUnits)
                                                                                                                                               If Not bPie Then Return New IGeometry() {PolylineFrom({p, NewPoint(p.X + d * Math.Cos(a), p.Y + d * Math.Sin(a))})}
                                                                                                                                               Dim w As Double = ToRadians(FieldOr(f, sAngleField), ResourceLoader.GetString(63267), sDirUnits)
                                                                                                                                               Dim arc = Enumerable.Range(0, 33).Select(Function(k) New Double() {p.X + d * Math.Cos(a - w / 2 + k * w / 32), p.Y + d * Math.Sin(a - w / 2 + k * w / 32)})
                                                                                                                                               Return New IGeometry() {If(d > 0 AndAlso w > 0, PolygonFrom({New Double() {p.X, p.Y}}.Concat(arc), Nothing), Nothing)}
                                                                                                                                           End Function), 0)
    End Function

    Public Function LinesFromPointUsingDirectionAndDistance(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistField As Object, ByVal sDirField As Object, ByVal sDirType As Object, ByVal sDirUnits As Object) As IFeatureClass
        Return LinesFromPoints(pInFC, sOutFName, sDistField, sDirField, sDirType, sDirUnits)
    End Function
    Public Function CreateLinesFromPointDirDist(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistField As Object, ByVal sDirField As Object, ByVal sDirType As Object, ByVal sDirUnits As Object) As IFeatureClass
        Return LinesFromPoints(pInFC, sOutFName, sDistField, sDirField, sDirType, sDirUnits)
    End Function
    Public Function calcu4points2LinesDirDist(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistField As Object, ByVal sDirField As Object, ByVal sDirType As Object, ByVal sDistUnits As Object) As IFeatureClass
        Return LinesFromPoints(pInFC, sOutFName, sDistField, sDirField, sDirType, sDistUnits)
    End Function
    Public Function PointsToPolygonSegmentsUsingDirectionDistanceAndAngle(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistField As Object, ByVal sDirField As Object, ByVal sAngleField As Object, ByVal sDirType As Object, ByVal sDirUnits As Object) As IFeatureClass
        Return LinesFromPoints(pInFC, sOutFName, sDistField, sDirField, sDirType, sDirUnits, sAngleField)
    End Function
    Public Function CreatePie(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistField As Object, ByVal sDirField As Object, ByVal sAngleField As Object, ByVal sDirType As Object, ByVal sDirUnits As Object) As IFeatureClass
        Return LinesFromPoints(pInFC, sOutFName, sDistField, sDirField, sDirType, sDirUnits, sAngleField)
    End Function
    ''' <summary>
    ''' The pie tool: the radius in its distance unit (metres, feet, yards or miles) taken into the
    ''' layer's unit (see LengthCalculator.MapUnit), on the ground; the angles in its angle unit.
    ''' </summary>
    Public Function PointTableToPointFromZAFPRUs(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDirField As Object, ByVal sAngleField As Object, ByVal sRadiusField As Object, ByVal sUnits As Object, ByVal sDirUnits As Object) As IFeatureClass
        Dim u As String = CStr(If(sUnits, ""))
        Return LinesFromPoints(pInFC, sOutFName, sRadiusField, sDirField, Nothing, sDirUnits, sAngleField, If(u = ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Feet, 0.3048, If(u = ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Yards, 0.9144, If(u = ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Miles, 1609.344, 1))) / LengthCalculator.MapUnit(CType(pInFC, IGeoDataset).SpatialReference), True)
    End Function

    ''' <summary>
    ''' COGO inverse: a line for each pair of successive vertices of every polyline or polygon (of
    ''' successive points of a point class) with its DISTANCE and DIRECTION, rounded to iLinPrec and
    ''' iAngPrec decimals (seconds for the DMS units); with bCoords the from and to coordinates, with
    ''' bZ their Z and M. sDirType is one of the four direction types the wizard or the tool passes
    ''' (north azimuth, south azimuth, polar, quadrant bearing such as "N 36.87 E"), sDirUnits one of
    ''' the five units (decimal degrees, packed DMS DDD.MMSS, D-MM-SS text, grads, radians); any other
    ''' value counts as the first. DIRECTION is text for a quadrant bearing or D-MM-SS.
    ''' </summary>
    Public Function CogoInverseExec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal bCoords As Object = False, Optional ByVal bZ As Object = False, Optional ByVal sDirType As Object = "", Optional ByVal sDirUnits As Object = "", Optional ByVal iLinPrec As Object = 3, Optional ByVal iAngPrec As Object = 4) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim iL As Integer = If(IsNumeric(iLinPrec), CInt(iLinPrec), 3), iA As Integer = If(IsNumeric(iAngPrec), CInt(iAngPrec), 4)
        Dim iType As Integer = ChoiceIndex(sDirType, {JalneVik.DeclarationsIn.DirTypePara_219822, JalneVik.DeclarationsIn.DirTypeSemiPara_219826, JalneVik.DeclarationsIn.DirTypeSemiAntiPara_219820, JalneVik.DeclarationsIn.DirTypeAntiPara_219812}, {63217, 63242, 63267, 63278})
        Dim iUnit As Integer = ChoiceIndex(sDirUnits, {JalneVik.DeclarationsIn.UnitsDeg_219769, JalneVik.DeclarationsIn.UnitsDec_219753, JalneVik.DeclarationsIn.UnitsMin_219774, JalneVik.DeclarationsIn.UnitsGra_219798, ResourceLoader.GetString(63353)}, {63324, 63329, 63309, 63336, 63353})
        Dim bXY As Boolean = CBool(If(bCoords, False)), bZM As Boolean = CBool(If(bZ, False))
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim angle = Function(d As Double) As Object
                        If iUnit = 3 Then Return Math.Round(d * 400 / 360, iA)
                        If iUnit = 4 Then Return Math.Round(d * Math.PI / 180, iA)
                        If iUnit <> 1 AndAlso iUnit <> 2 Then Return Math.Round(d, iA)
                        Dim s As Double = Math.Round(d * 3600, iA), dd As Double = Math.Floor(s / 3600), mm As Double = Math.Floor((s - dd * 3600) / 60)
                        s -= dd * 3600 + mm * 60
                        Return If(iUnit = 1, CObj(dd + mm / 100 + s / 10000), dd.ToString(inv) & "-" & mm.ToString("00") & "-" & s.ToString("00.########", inv))
                    End Function
        Dim num = Function(v As Double) If(Double.IsNaN(v), Nothing, CObj(v))
        Dim runs As List(Of List(Of Tuple(Of Integer, IPoint))) = If(pInFC.ShapeType = esriGeometryType.esriGeometryPoint, New List(Of List(Of Tuple(Of Integer, IPoint))) From {Features(pInFC).Select(Function(f) Tuple.Create(f.OID, CType(f.ShapeCopy, IPoint))).ToList()}, Features(pInFC).Select(Function(f) Vertices(f.Shape).Select(Function(p) Tuple.Create(f.OID, p)).ToList()).ToList())
        Dim rows As New List(Of Object())
        For Each pRun In runs
            For i As Integer = 0 To pRun.Count - 2
                Dim a As IPoint = pRun(i).Item2, b As IPoint = pRun(i + 1).Item2
                Dim dAz As Double = (Math.Atan2(b.X - a.X, b.Y - a.Y) * 180 / Math.PI + 360) Mod 360
                Dim vDir As Object = angle({dAz, (dAz + 180) Mod 360, (450 - dAz) Mod 360, If(dAz <= 90, dAz, If(dAz <= 180, 180 - dAz, If(dAz <= 270, dAz - 180, 360 - dAz)))}(iType))
                If iType = 3 Then vDir = If(dAz <= 90 OrElse dAz > 270, "N ", "S ") & Convert.ToString(vDir, inv) & If(dAz <= 180, " E", " W")
                rows.Add(New Object() {PolylineFrom({a, b}), pRun(i).Item1, Math.Round(Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2), iL), vDir}.Concat(If(bXY, New Object() {a.X, a.Y, b.X, b.Y}, {})).Concat(If(bZM, New Object() {num(a.Z), num(a.M), num(b.Z), num(b.M)}, {})).ToArray())
            Next
        Next
        Return WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, CType(pInFC, IGeoDataset).SpatialReference, "SOURCE_ID:I,DISTANCE:D,DIRECTION:" & If(iType = 3 OrElse iUnit = 2, "S", "D") & If(bXY, ",FROM_X:D,FROM_Y:D,TO_X:D,TO_Y:D", "") & If(bZM, ",FROM_Z:D,FROM_M:D,TO_Z:D,TO_M:D", ""), rows)
    End Function
    ''' <summary>The place of the caller's choice v in the first list (the wizard's texts) or among the ids of the second (the tool's codes); 0 when in neither.</summary>
    Private Function ChoiceIndex(ByVal v As Object, ByVal texts As String(), ByVal ids As Integer()) As Integer
        Dim s As String = CStr(If(v, ""))
        Return Math.Max(0, Math.Max(System.Array.IndexOf(texts, s), System.Array.IndexOf(ids.Select(Function(n) ResourceLoader.GetString(n)).ToArray(), s)))
    End Function
    Public Function Compute_Inverse(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bCoords As Object, ByVal bZ As Object, ByVal sDirType As Object, ByVal sDirUnits As Object, ByVal iLinPrec As Object, ByVal iAngPrec As Object) As IFeatureClass
        Return CogoInverseExec(pInFC, sOutFName, bCoords, bZ, sDirType, sDirUnits, iLinPrec, iAngPrec)
    End Function
    Public Function GetInverseMeasures_Method(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bCoords As Object, ByVal bZ As Object, ByVal sDirType As Object, ByVal sDirUnits As Object, ByVal iLinPrec As Object, ByVal iAngPrec As Object) As IFeatureClass
        Return CogoInverseExec(pInFC, sOutFName, bCoords, bZ, sDirType, sDirUnits, iLinPrec, iAngPrec)
    End Function
#End Region
End Module
End Namespace
