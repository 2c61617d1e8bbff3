Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Nts = NetTopologySuite.Geometries

Namespace App
''' <summary>
''' Polygon jobs: clean, dissolve, eliminate, fill holes, generalize, smooth, partition,
''' adjacency, polygon to polyline (with left and right polygons) and polygon characteristics.
''' </summary>
Friend Module PolygonGeneralizer

#Region "Clean, dissolve, fill holes, generalize, smooth"
    ''' <summary>
    ''' Every polygon made valid, each one less the area of the features before it; with
    ''' bOverlaps the overlapping parts go to sOverlapsFName (pOverlapsFC).
    ''' </summary>
    Public Function CleanPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal dFuzzy As Double, ByVal sLabel2 As Object, ByVal bFlag As Object, ByVal bOverlaps As Boolean, ByVal sOverlapsFName As String, ByRef pOverlapsFC As IFeatureClass) As IFeatureClass
        ' Returns Nothing without a source class, so neither output is written and pOverlapsFC
        ' stays as the caller passed it.
        If pInFC Is Nothing Then Return Nothing
        ' done holds each cleaned polygon in feature order. Each later feature is cut against the
        ' union of these, so earlier features keep any area they share with later ones.
        Dim done As New List(Of Nts.Geometry), overlaps As New List(Of Object())
        Dim pSR As ISpatialReference = CType(pInFC, IGeoDataset).SpatialReference
        Dim rows As New List(Of Object())
        For Each f As IFeature In GeometryHelper.FeatureList(pInFC)
            ' Buffer(0) rebuilds the shape as a valid polygon, so the intersection and difference
            ' below get valid input. For example, a self-crossing bow-tie becomes its two lobes.
            Dim g As Nts.Geometry = GeometryHelper.ToNts(f.Shape).Buffer(0)
            ' The union of all earlier results is rebuilt for every feature, so the work grows
            ' with the square of the feature count. It stays Nothing for the first feature, which
            ' is kept whole.
            Dim before As Nts.Geometry = If(done.Count = 0, Nothing, NetTopologySuite.Operation.Union.UnaryUnionOp.Union(done))
            ' Polygons that only touch along a line or at a point intersect with zero area. No
            ' overlap row is written for them, and the difference leaves them unchanged.
            If before IsNot Nothing AndAlso g.Intersects(before) Then
                Dim o As Nts.Geometry = g.Intersection(before)
                ' Only overlaps with positive area are recorded, each tagged with the OID of the
                ' later feature that loses it. For example, if A comes before B and they share 10
                ' units², the 10 units² piece is stored with B's OID, and B comes out 10 units²
                ' smaller.
                If o.Area > 0 Then overlaps.Add(New Object() {GeometryHelper.FromNts(o, esriGeometryType.esriGeometryPolygon, pSR), f.OID})
                g = g.Difference(before)
            End If
            ' The cut geometry goes into done, so a third feature is tested against A plus what is
            ' left of B. This keeps the outputs from overlapping each other.
            done.Add(g)
            ' The row pairs the new shape with its source feature. A feature that lies wholly
            ' under earlier ones still gets a row, with an empty shape.
            rows.Add(New Object() {GeometryHelper.FromNts(g, esriGeometryType.esriGeometryPolygon, pSR), f})
        Next
        ' The overlaps class is written only when both the flag and a name are given. Its only
        ' attribute is FID_1, the losing feature's OID, in the order the overlaps were found.
        If bOverlaps AndAlso Not String.IsNullOrEmpty(sOverlapsFName) Then pOverlapsFC = FeatureClassBuilder2.WriteShapes(sOverlapsFName, esriGeometryType.esriGeometryPolygon, pSR, "FID_1:I", overlaps)
        ' Output rows follow the input feature order, one for each feature, so the output count
        ' equals the input count.
        Return GeometryHelper.Emit(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, rows)
    End Function
    Public Function CleanPolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal dFuzzy As Double, ByVal sLabel2 As Object, ByVal bFlag As Object, ByVal bOverlaps As Boolean, ByVal sOverlapsFName As String, ByRef pOverlapsFC As IFeatureClass) As IFeatureClass
        Return CleanPolygons(pInFC, sOutFName, sLabel, dFuzzy, sLabel2, bFlag, bOverlaps, sOverlapsFName, pOverlapsFC)
    End Function
    Public Function CleanPolygonsGP(ByVal vIn As Object, ByVal sOutFName As String, ByVal sLabel As Object, ByVal vFuzzy As Object, ByVal sLabel2 As Object, ByVal bFlag As Object, ByVal vOverlaps As Object, ByVal sOverlapsFName As Object, ByVal vName As Object) As IFeatureClass
        Dim pOverlapsFC As IFeatureClass = Nothing
        ' Overlaps are written exactly when a non-empty overlaps name is passed. A Nothing name
        ' becomes the empty string, which turns the overlaps output off.
        Return CleanPolygons(GeometryHelper.AsClass(vIn), sOutFName, sLabel, GeometryHelper.Num(vFuzzy), sLabel2, bFlag, Not String.IsNullOrEmpty(CStr(If(sOverlapsFName, ""))), CStr(If(sOverlapsFName, "")), pOverlapsFC)
    End Function

    ''' <summary>
    ''' One polygon for every combination of values of the dissolve fields (all features when none), with
    ''' those fields, each other attribute field of the rules (field to rule) merged by its rule (see
    ''' FeatureClassBuilder.MergedValue), and COUNT.
    ''' </summary>
    Public Function DissolvePolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal vFields As Object, Optional ByVal vRules As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        ' Dissolve fields that the class lacks are dropped silently. If none remain, every feature
        ' gets the same key and the output is one polygon.
        Dim fields As List(Of String) = GeometryHelper.NameList(vFields).Where(Function(s) pInFC.FindField(s) >= 0).ToList()
        ' Any rules object that is not a string-to-string dictionary is ignored, and only dissolve
        ' fields and COUNT are written.
        Dim rules As IDictionary(Of String, String) = If(TryCast(vRules, IDictionary(Of String, String)), New Dictionary(Of String, String))
        ' Rule fields are kept only when they exist, are not already dissolve fields, and have a
        ' type code below OID in esriFieldType. That admits only the plain value types and leaves
        ' out OID, geometry, blob and the later types.
        Dim ruled As List(Of String) = rules.Keys.Where(Function(s) Not fields.Contains(s) AndAlso pInFC.FindField(s) >= 0 AndAlso pInFC.Fields.Field(pInFC.FindField(s)).Type < esriFieldType.esriFieldTypeOID).ToList()
        ' The schema order must match the row order built below: dissolve fields, then rule
        ' fields, then COUNT.
        Dim sDefs As String = String.Join(",", fields.Concat(ruled).Select(Function(s)
                                                                  Dim t As esriFieldType = pInFC.Fields.Field(pInFC.FindField(s)).Type
                                                                  ' String fields become S, and Integer and
                                                                  ' SmallInteger fields become I. Every other admitted
                                                                  ' type is written as D. For example, ZONE as a
                                                                  ' string and POP as an integer give
                                                                  ' "ZONE:S,POP:I,COUNT:I".
                                                                  Return s & ":" & If(t = esriFieldType.esriFieldTypeString, "S", If(t = esriFieldType.esriFieldTypeInteger OrElse t = esriFieldType.esriFieldTypeSmallInteger, "I", "D"))
                                                              End Function).Concat({"COUNT:I"}))
        ' Features are grouped by their combined dissolve-field key, and each group's shapes are
        ' unioned into one geometry. A dissolve value comes from the group's first feature; all
        ' members share it by construction. Rule fields are merged across the whole group, and the
        ' last value is the group size.
        Dim rows = GeometryHelper.FeatureList(pInFC).GroupBy(Function(f) GeometryHelper.Key(f, fields)).Select(Function(grp) New Object() {GeometryHelper.UnionAll(grp.Select(Function(f) f.ShapeCopy))}.Concat(fields.Select(Function(s) grp.First().Value(pInFC.FindField(s)))).Concat(ruled.Select(Function(s) FeatureClassBuilder.MergedValue(pInFC, rules(s), s, grp.ToList()))).Concat({grp.Count()}).ToArray()).ToList()
        ' The output keeps the input's shape type and spatial reference. The rows' values are
        ' written positionally against sDefs.
        Return FeatureClassBuilder2.WriteShapes(sOutFName, pInFC.ShapeType, CType(pInFC, IGeoDataset).SpatialReference, sDefs, rows)
    End Function
    Public Function Shapes_Dissolve(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal vFields As Object, ByVal vRules As Object) As IFeatureClass
        Return DissolvePolygons(pInFC, sOutFName, vFields, vRules)
    End Function
    Public Function DissolveFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal vFields As Object, ByVal vRules As Object) As IFeatureClass
        Return DissolvePolygons(pInFC, sOutFName, vFields, vRules)
    End Function

    ''' <summary>Every polygon without its holes of an area up to dTol (all holes when dTol is 0 or less).</summary>
    Public Function FillPolygonHoles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal dTol As Double, Optional ByVal s1 As Object = Nothing, Optional ByVal s2 As Object = Nothing) As IFeatureClass
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(g)
                                                                                                           Dim p As Nts.Geometry = GeometryHelper.ToNts(g)
                                                                                                           ' Every part of the shape is taken as a polygon, so
                                                                                                           ' the input must be a polygon or multipolygon. A
                                                                                                           ' hole is kept only when dTol is positive and its
                                                                                                           ' area is above dTol. For example, with dTol 5 a
                                                                                                           ' hole of 3 units² is filled and one of 8 units²
                                                                                                           ' stays.
                                                                                                           Dim polys = Enumerable.Range(0, p.NumGeometries).Select(Function(i) CType(p.GetGeometryN(i), Nts.Polygon)).Select(Function(q) p.Factory.CreatePolygon(CType(q.ExteriorRing, Nts.LinearRing), q.Holes.Where(Function(h) dTol > 0 AndAlso p.Factory.CreatePolygon(h).Area > dTol).ToArray())).ToArray()
                                                                                                           ' Each feature yields one geometry, rebuilt as a
                                                                                                           ' multipolygon from the cleaned parts, whatever the
                                                                                                           ' part count.
                                                                                                           Return New IGeometry() {GeometryHelper.FromNts(p.Factory.CreateMultiPolygon(polys), esriGeometryType.esriGeometryPolygon, g.SpatialReference)}
                                                                                                       End Function)
    End Function
    Public Function FillHolesByMaxSurface(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal dTol As Double, ByVal s1 As Object, ByVal s2 As Object) As IFeatureClass
        Return FillPolygonHoles(pInFC, sOutFName, sLabel, dTol)
    End Function

    Public Function GeneralizePolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return FeatureClassBuilder.Generalize(pInFC, sOutFName, dTol)
    End Function
    Public Function DoGeneralizePolygonsGpUtilities(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return FeatureClassBuilder.Generalize(pInFC, sOutFName, dTol)
    End Function

    ''' <summary>
    ''' Smooths every polygon ring by corner cutting (each pass puts two points at 1/4 and 3/4 of
    ''' every edge), iSmooth passes (at least one), after densifying to dDens and before
    ''' generalizing by dGen when these are positive.
    ''' </summary>
    Public Function SmoothPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal iSmooth As Object, ByVal iFreedom As Object, ByVal dDens As Double, ByVal dGen As Double) As IFeatureClass
        ' A missing or non-numeric pass count falls back to 1. Zero or negative counts are raised
        ' to 1.
        Dim n As Integer = Math.Max(1, CInt(GeometryHelper.Num(iSmooth, 1)))
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(g)
                                                                                                           ' Densifying first adds vertices along long edges.
                                                                                                           ' Corner cutting then rounds along the whole edge
                                                                                                           ' instead of only near the original corners.
                                                                                                           If dDens > 0 Then CType(g, IPolycurve).Densify(dDens, 0)
                                                                                                           Dim pOut As IGeometryCollection = New Polygon
                                                                                                           Dim pColl As IGeometryCollection = CType(g, IGeometryCollection)
                                                                                                           ' Each ring is smoothed on its own, holes included,
                                                                                                           ' and becomes one ring of the output polygon.
                                                                                                           For r As Integer = 0 To pColl.GeometryCount - 1
                                                                                                               Dim pts As List(Of IPoint) = FeatureClassBuilder2.Vertices(pColl.Geometry(r))
                                                                                                               ' The closing vertex repeats the first one. Dropping
                                                                                                               ' it keeps the wrap-around edge from being zero
                                                                                                               ' length, which would produce two coincident points
                                                                                                               ' at the seam.
                                                                                                               If pts.Count > 1 AndAlso pts(0).X = pts(pts.Count - 1).X AndAlso pts(0).Y = pts(pts.Count - 1).Y Then pts.RemoveAt(pts.Count - 1)
                                                                                                               ' Each pass doubles the vertex count. For example, a
                                                                                                               ' 4-vertex square gives 8, 16 and 32 vertices after
                                                                                                               ' three passes, so high counts grow fast.
                                                                                                               For k As Integer = 1 To n
                                                                                                                   Dim q As List(Of IPoint) = pts
                                                                                                                   ' The (i + 1) Mod q.Count index pairs the last
                                                                                                                   ' vertex with the first, treating the ring as
                                                                                                                   ' closed.
                                                                                                                   pts = Enumerable.Range(0, q.Count).SelectMany(Function(i)
                                                                                                                                                                     Dim a As IPoint = q(i), b As IPoint = q((i + 1) Mod q.Count)
                                                                                                                                                                     ' The edge from (0,0) to (4,0) yields (1,0) and
                                                                                                                                                                     ' (3,0). The original corner points are not kept,
                                                                                                                                                                     ' which is what cuts the corners.
                                                                                                                                                                     Return {FeatureClassBuilder2.NewPoint(0.75 * a.X + 0.25 * b.X, 0.75 * a.Y + 0.25 * b.Y), FeatureClassBuilder2.NewPoint(0.25 * a.X + 0.75 * b.X, 0.25 * a.Y + 0.75 * b.Y)}
                                                                                                                                                                 End Function).ToList()
                                                                                                               Next
                                                                                                               Dim pRing As IPointCollection = New Ring
                                                                                                               ' The ring is closed again by appending the first
                                                                                                               ' point. Each vertex is built fresh from its
                                                                                                               ' coordinates.
                                                                                                               For Each p As IPoint In pts.Concat({pts(0)}) : pRing.AddPoint(FeatureClassBuilder2.NewPoint(p.X, p.Y)) : Next
                                                                                                               pOut.AddGeometry(CType(pRing, IGeometry))
                                                                                                           Next
                                                                                                           ' Generalizing comes last, so it removes the
                                                                                                           ' near-collinear vertices that repeated passes
                                                                                                           ' create.
                                                                                                           If dGen > 0 Then CType(pOut, IPolycurve).Generalize(dGen)
                                                                                                           Return New IGeometry() {CType(pOut, IGeometry)}
                                                                                                       End Function)
    End Function
    Public Function SmoothPolygonsBS(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal iSmooth As Object, ByVal iFreedom As Object, ByVal dDens As Double, ByVal dGen As Double) As IFeatureClass
        Return SmoothPolygons(pInFC, sOutFName, sLabel, iSmooth, iFreedom, dDens, dGen)
    End Function
#End Region

#Region "Eliminate"
    ''' <summary>Length of the border two polygons share.</summary>
    Friend Function SharedBorder(ByVal a As IGeometry, ByVal b As IGeometry) As Double
        ' Disjoint shapes return -1. Callers use this to tell them apart from shapes that touch
        ' only at points, which return 0.
        If CType(a, IRelationalOperator).Disjoint(b) Then Return -1
        ' Only the one-dimensional part of the two boundaries' intersection is measured, so a
        ' contact at a single corner adds no length.
        Dim pLine As IGeometry = CType(CType(a, ITopologicalOperator).Boundary, ITopologicalOperator).Intersect(CType(b, ITopologicalOperator).Boundary, esriGeometryDimension.esriGeometry1Dimension)
        ' For example, two unit squares side by side give 1, and two squares meeting at a corner
        ' give 0.
        Return If(pLine Is Nothing OrElse pLine.IsEmpty, 0, CType(pLine, ICurve).Length)
    End Function

    ''' <summary>
    ''' Merges the selected features and the extra pieces each into a neighbour of the other
    ''' features: the one it shares the longest border with (any other mode, as "LONGEST" and
    ''' "LEAST_THICKNESS"), the largest one ("LAGEST", "LARGEST"), or one with its value of field
    ''' sSameField; "DELETE" drops them. A piece
    ''' without a neighbour stays as it is (an extra piece is dropped).
    ''' </summary>
    Friend Function Absorb(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bSelected As Func(Of IFeature, Boolean), ByVal extra As IEnumerable(Of IGeometry), ByVal sMode As String, Optional ByVal sSameField As String = "") As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        ' Feature order sets the merge order, and each merge changes the shape later pieces are
        ' compared with.
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        ' Unselected features are the targets. Each holds a shape copy that can grow and the
        ' feature whose attributes the output keeps.
        Dim keep As List(Of Object()) = feats.Where(Function(f) Not bSelected(f)).Select(Function(f) New Object() {f.ShapeCopy, f}).ToList()
        ' Extra pieces have no feature, which the code below uses to tell them apart from selected
        ' features.
        Dim pieces As List(Of Object()) = feats.Where(bSelected).Select(Function(f) New Object() {f.ShapeCopy, f}).Concat(extra.Select(Function(g) New Object() {g, Nothing})).ToList()
        Dim sM As String = UCase(If(sMode, ""))
        For Each piece As Object() In pieces
            ' In DELETE mode no piece is merged or kept, so every selected feature and extra piece
            ' is left out of the output.
            If sM = "DELETE" Then Continue For
            Dim g As IGeometry = CType(piece(0), IGeometry)
            ' Candidates are every kept polygon that is not disjoint from the piece, including
            ' ones that meet it only at a point, with a border length of 0.
            Dim cands = keep.Select(Function(k) New With {.K = k, .L = SharedBorder(g, CType(k(0), IGeometry))}).Where(Function(x) x.L >= 0)
            ' The same-value filter compares the field as a key string. It applies only to
            ' selected features, so extra pieces may go to any neighbour.
            If sSameField <> "" AndAlso piece(1) IsNot Nothing Then cands = cands.Where(Function(x) GeometryHelper.Key(CType(x.K(1), IFeature), {sSameField}) = GeometryHelper.Key(CType(piece(1), IFeature), {sSameField}))
            ' For the longest border, ties go to the candidate that comes first in keep, because
            ' OrderByDescending keeps the original order of equal keys. In the largest mode a
            ' neighbour touching only at a corner can win.
            Dim best = If(sM = "LAGEST" OrElse sM = "LARGEST", cands.OrderByDescending(Function(x) CType(x.K(0), IArea).Area).FirstOrDefault(), cands.OrderByDescending(Function(x) x.L).FirstOrDefault())
            If best IsNot Nothing Then
                ' The target's shape is replaced by its union with the piece. Its feature, and so
                ' its attributes, stays the same.
                best.K(0) = CType(best.K(0), ITopologicalOperator).Union(g)
            ElseIf piece(1) IsNot Nothing Then
                ' A selected feature with no candidate joins keep unchanged. From then on it can
                ' also receive later pieces. An extra piece in the same case is dropped.
                keep.Add(piece)
            End If
        Next
        ' The output has one row for each feature in keep. Merged pieces exist only inside the
        ' shapes of their targets.
        Return GeometryHelper.Emit(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, keep)
    End Function

    ''' <summary>4·π·area / perimeter², 1 for a circle.</summary>
    Friend Function Circularity(ByVal g As IGeometry) As Double
        ' The perimeter is the shape's full boundary length, holes included, so holes lower the
        ' value.
        Dim p As Double = CType(g, ICurve).Length
        ' A zero perimeter gives 0 instead of dividing by zero. For example, a unit square gives
        ' 4π/16 ≈ 0.785, and a circle of radius 1 gives 4π·π/(2π)² = 1.
        Return If(p = 0, 0, 4 * Math.PI * Math.Abs(CType(g, IArea).Area) / (p * p))
    End Function

    ''' <summary>
    ''' Eliminates polygons selected by sSelType: "IDENTIFY" those that meet the where clause
    ''' sSQL, "SELECT_BY_AREA" those smaller than dQty, "SELECT_BY_CIRCULARITY" those less
    ''' circular than dQty; sMode as in Absorb ("BY_FIELD" merges into a neighbour with the same
    ''' value of field sField).
    ''' </summary>
    Public Function EliminateSliverPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sSelType As String, ByVal dQty As Double, ByVal sMode As String, ByVal sSQL As String, ByVal sField As String) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim ids As New HashSet(Of Integer)
        ' Only IDENTIFY runs the query. The matching OIDs are gathered once so the selector below
        ' can test membership without querying again.
        If sSelType = "IDENTIFY" Then
            Dim pFilter As IQueryFilter = New QueryFilter
            pFilter.WhereClause = sSQL
            Dim pCursor As IFeatureCursor = pInFC.Search(pFilter, False)
            Dim f As IFeature = pCursor.NextFeature
            Do While f IsNot Nothing
                ids.Add(f.OID) : f = pCursor.NextFeature
            Loop
        End If
        ' Any selection type other than IDENTIFY or SELECT_BY_CIRCULARITY falls through to the
        ' area test. For example, with dQty 100 a polygon of 50 units² is eliminated and one of
        ' exactly 100 units² is kept.
        Dim sel As Func(Of IFeature, Boolean) = Function(f) If(sSelType = "IDENTIFY", ids.Contains(f.OID), If(sSelType = "SELECT_BY_CIRCULARITY", Circularity(f.Shape) < dQty, Math.Abs(CType(f.Shape, IArea).Area) < dQty))
        ' No extra pieces are passed. The same-value field is passed only in BY_FIELD mode, and
        ' any other mode ignores sField.
        Return Absorb(pInFC, sOutFName, sel, {}, sMode, If(UCase(If(sMode, "")) = "BY_FIELD", sField, ""))
    End Function
    ''' <summary>
    ''' The tool's and API's eliminate: the selection ids 58274, 58255 (else the expression) and the
    ''' merge ids 58364, 58381, 58394, 58409, 58424 taken as the wizard's modes in the order of its
    ''' page (as its selection options follow 58242, 58255, 58274): LEAST_THICKNESS, LARGEST, LONGEST,
    ''' DELETE, BY_FIELD (with the join field).
    ''' </summary>
    Public Function Eliminate(ByVal vIn As Object, ByVal sOutFName As String, ByVal sSelection As Object, ByVal dRatio As Object, ByVal sMethod As Object, ByVal sExpression As Object, ByVal sJoinField As Object) As IFeatureClass
        Dim sExpr As String = CStr(If(sExpression, "")), sJoin As String = CStr(If(sJoinField, "")), sSel As String = CStr(If(sSelection, ""))
        Dim sM As String = CStr(If(sMethod, ""))
        ' The method text is matched against the strings the resource ids resolve to. Its position
        ' in the array picks the mode at the same position below.
        Dim k As Integer = Array.FindIndex({58364, 58381, 58394, 58409, 58424}, Function(n) ResourceLoader.GetString(n) = sM)
        ' A method text that matches none of the strings is passed on unchanged, so a mode name
        ' given directly still works.
        If k >= 0 Then sM = {"LEAST_THICKNESS", "LARGEST", "LONGEST", "DELETE", "BY_FIELD"}(k)
        ' A missing or non-numeric ratio reaches the area or circularity test as whatever
        ' GeometryHelper.Num returns.
        Return EliminateSliverPolygons(GeometryHelper.AsClass(vIn), sOutFName, If(sSel = ResourceLoader.GetString(58274), "SELECT_BY_CIRCULARITY", If(sSel = ResourceLoader.GetString(58255), "SELECT_BY_AREA", "IDENTIFY")), GeometryHelper.Num(dRatio), sM, sExpr, sJoin)
    End Function
#End Region

#Region "Partition, adjacency, polygon to polyline"
    ''' <summary>Every polygon split by the lines of pCutFC into the pieces they bound, each with the polygon's attributes.</summary>
    Public Function PartitionPolygons(ByVal vIn As Object, ByVal vCut As Object, ByVal sOutFName As String) As IFeatureClass
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn), pCutFC As IFeatureClass = GeometryHelper.AsClass(vCut)
        If pInFC Is Nothing OrElse pCutFC Is Nothing Then Return Nothing
        ' All cut features that GeometryHelper.FeatureList returns for the two classes are unioned
        ' once. The same cut geometry is then used for every polygon.
        Dim pCut As Nts.Geometry = GeometryHelper.ToNts(GeometryHelper.UnionAll(GeometryHelper.FeatureList(pCutFC, pInFC).Select(Function(f) f.ShapeCopy)))
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(g)
                                                                                                           Dim p As Nts.Geometry = GeometryHelper.ToNts(g)
                                                                                                           Dim pz As New NetTopologySuite.Operation.Polygonize.Polygonizer()
                                                                                                           ' Unioning the polygon's boundary with the cut lines
                                                                                                           ' nodes them where they cross, which the polygonizer
                                                                                                           ' needs to find faces. A cut line that ends inside
                                                                                                           ' the polygon leaves a dangle, which splits nothing.
                                                                                                           pz.Add(p.Boundary.Union(pCut))
                                                                                                           ' Faces are kept only when their interior point lies
                                                                                                           ' inside the original polygon. This drops faces
                                                                                                           ' formed by cut lines outside it or filling its
                                                                                                           ' holes. For example, a square crossed by one line
                                                                                                           ' yields its two halves.
                                                                                                           Return pz.GetPolygons().Where(Function(x) p.Contains(x.InteriorPoint)).Select(Function(x) GeometryHelper.FromNts(x, esriGeometryType.esriGeometryPolygon, g.SpatialReference)).ToList()
                                                                                                       End Function)
    End Function

    ''' <summary>
    ''' The borders neighbouring polygons share, as lines with the two polygons' values of
    ''' sIDField (their ids without one) and the length; with bBoth each pair is written both ways.
    ''' </summary>
    Friend Function Adjacency(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIDField As Object, ByVal bBoth As Boolean) As IFeatureClass
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn)
        If pInFC Is Nothing Then Return Nothing
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        ' A non-string id field argument becomes the empty string, and the OID is used instead.
        Dim sF As String = CStr(If(TypeOf sIDField Is String, sIDField, ""))
        ' The id is the field's value as a key string when the field exists, otherwise the OID as
        ' text, so both output id fields are strings.
        Dim id = Function(f As IFeature) If(pInFC.FindField(sF) >= 0, GeometryHelper.Key(f, {sF}), CStr(f.OID))
        Dim rows As New List(Of Object())
        ' Each unordered pair is tested once (j > i). The work grows with the square of the
        ' feature count.
        For i As Integer = 0 To feats.Count - 1
            For j As Integer = i + 1 To feats.Count - 1
                ' Pairs that are disjoint or touch only at points are skipped. Only borders of
                ' positive length are written.
                If SharedBorder(feats(i).Shape, feats(j).Shape) <= 0 Then Continue For
                Dim pLine As IGeometry = CType(CType(feats(i).Shape, ITopologicalOperator).Boundary, ITopologicalOperator).Intersect(CType(feats(j).Shape, ITopologicalOperator).Boundary, esriGeometryDimension.esriGeometry1Dimension)
                ' The border line is computed again here from the same two boundaries that
                ' SharedBorder used.
                rows.Add(New Object() {pLine, id(feats(i)), id(feats(j)), CType(pLine, ICurve).Length})
                ' The reverse row shares the same line and length with the ids swapped, so each
                ' neighbour pair can be found from either polygon's id.
                If bBoth Then rows.Add(New Object() {pLine, id(feats(j)), id(feats(i)), CType(pLine, ICurve).Length})
            Next
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, CType(pInFC, IGeoDataset).SpatialReference, "ID_1:S,ID_2:S,LENGTH:D", rows)
    End Function
    Public Function PolygonAdjacency(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIDField As Object) As IFeatureClass
        Return Adjacency(vIn, sOutFName, sIDField, False)
    End Function
    Public Function PolygonNeighbors(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIDField As Object) As IFeatureClass
        Return Adjacency(vIn, sOutFName, sIDField, True)
    End Function
    Public Function Feature_GetAdjacent(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIDField As Object) As IFeatureClass
        Return Adjacency(vIn, sOutFName, sIDField, False)
    End Function
    Public Function Feature_GetAdjacentNodes(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIDField As Object) As IFeatureClass
        Return Adjacency(vIn, sOutFName, sIDField, True)
    End Function
    Public Function CreateResults_PolygonAdjacencyTable(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIDField As Object) As IFeatureClass
        Return Adjacency(vIn, sOutFName, sIDField, True)
    End Function
    Public Function CreateResults_PolygonAdjacencyAllLines(ByVal vIn As Object, ByVal sOutFName As String, ByVal sIDField As Object) As IFeatureClass
        Return Adjacency(vIn, sOutFName, sIDField, False)
    End Function

    ''' <summary>
    ''' Polygon to polyline: the polygons' borders, each shared border once, as lines with the
    ''' value of sLinkField (the id without it) of the polygon on their left (LEFT_ID) and right
    ''' (RIGHT_ID); empty where there is none.
    ''' </summary>
    Public Function PolygonToPolyline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Object, ByVal sLinkField As Object, ByVal b As Object, ByVal s As Object, ByVal p As Object) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim feats As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
        ' polys follows the order of feats, so an index found in polys also picks the right
        ' feature for the side ids.
        Dim polys As List(Of Nts.Geometry) = feats.Select(Function(f) GeometryHelper.ToNts(f.Shape)).ToList()
        Dim merger As New NetTopologySuite.Operation.Linemerge.LineMerger()
        ' Unioning all boundaries nodes them where they meet and merges shared edges, so a border
        ' between two polygons appears once. LineMerger then joins the segments into the longest
        ' lines whose interior points meet only two segments.
        merger.Add(NetTopologySuite.Operation.Union.UnaryUnionOp.Union(polys.Select(Function(g) g.Boundary).ToList()))
        Dim sF As String = CStr(If(TypeOf sLinkField Is String, sLinkField, ""))
        Dim side = Function(x As Double, y As Double)
                       Dim pt As Nts.Geometry = New Nts.Point(x, y)
                       ' The first polygon in feature order that contains the point wins. A point
                       ' outside every polygon gives the empty string.
                       Dim k As Integer = polys.FindIndex(Function(g) g.Contains(pt))
                       Return If(k < 0, "", If(pInFC.FindField(sF) >= 0, GeometryHelper.Key(feats(k), {sF}), CStr(feats(k).OID)))
                   End Function
        Dim rows As New List(Of Object())
        ' Each merged line gets one row, and both sides are judged near its first segment only.
        For Each pLine As Nts.LineString In merger.GetMergedLineStrings()
            Dim a As Nts.Coordinate = pLine.GetCoordinateN(0), b2 As Nts.Coordinate = pLine.GetCoordinateN(1)
            ' The offset is a thousandth of the first segment's length, which keeps the test
            ' points close to that segment.
            Dim len As Double = a.Distance(b2), e As Double = len / 1000
            ' (nx, ny) is the left-hand normal of the first segment, scaled to the offset. For
            ' example, for (0,0)–(10,0), e is 0.01, the left point is (5, 0.01) and the right
            ' point is (5, -0.01).
            Dim mx As Double = (a.X + b2.X) / 2, my As Double = (a.Y + b2.Y) / 2, nx As Double = -(b2.Y - a.Y) / len * e, ny As Double = (b2.X - a.X) / len * e
            ' The left value comes from the point on the normal's side, and the right value from
            ' the mirrored point.
            rows.Add(New Object() {GeometryHelper.FromNts(pLine, esriGeometryType.esriGeometryPolyline), side(mx + nx, my + ny), side(mx - nx, my - ny)})
        Next
        ' Both id fields are strings, matching the side results, which are either the key text or
        ' an OID as text.
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, CType(pInFC, IGeoDataset).SpatialReference, "LEFT_ID:S,RIGHT_ID:S", rows)
    End Function
    Public Function ConvertToPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Object, ByVal sLinkField As Object, ByVal b As Object, ByVal s As Object, ByVal p As Object) As IFeatureClass
        Return PolygonToPolyline(pInFC, sOutFName, dFuzzy, sLinkField, b, s, p)
    End Function
    Public Function prProcConvertPolygonToPolylineAdv(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Object, ByVal sLinkField As Object, ByVal b As Object, ByVal s As Object, ByVal p As Object) As IFeatureClass
        Return PolygonToPolyline(pInFC, sOutFName, dFuzzy, sLinkField, b, s, p)
    End Function
#End Region

#Region "Polygon characteristics"
    ''' <summary>
    ''' Adds to the class, rounded to iPrec decimals: for polygons AREA, PERIMETER and CIRCULAR
    ''' (see Circularity), with bDepth DEPTH (the radius of the largest circle inside), with
    ''' bFractal FRACTAL (2·ln(perimeter/4)/ln(area)), with bCentroid CENTR_X and CENTR_Y; for
    ''' polylines LENGTH.
    ''' </summary>
    Friend Function PolyStats(ByVal pFC As IFeatureClass, ByVal bDepth As Boolean, ByVal bFractal As Boolean, ByVal bCentroid As Boolean, ByVal iPrec As Integer) As Boolean
        If pFC Is Nothing Then Return False
        ' Decimals are clamped to 0–15, the range Math.Round accepts, so a precision out of that
        ' range is not passed to it.
        Dim r = Function(d As Double) Math.Round(d, Math.Max(0, Math.Min(15, iPrec)))
        ' Any class that is not a polygon class is read as curves and gets only LENGTH.
        If pFC.ShapeType <> esriGeometryType.esriGeometryPolygon Then Return GeometryHelper.AddValues(pFC, "LENGTH:D", Function(f, k) New Object() {r(CType(f.Shape, ICurve).Length)})
        ' The optional fields are added in the same order as the values below, so the flags must
        ' match between the two.
        Dim sDefs As String = "AREA:D,PERIMETER:D,CIRCULAR:D" & If(bDepth, ",DEPTH:D", "") & If(bFractal, ",FRACTAL:D", "") & If(bCentroid, ",CENTR_X:D,CENTR_Y:D", "")
        Return GeometryHelper.AddValues(pFC, sDefs, Function(f, k)
                                                         ' A missing or empty shape gets no values.
                                                         If f.Shape Is Nothing OrElse f.Shape.IsEmpty Then Return Nothing
                                                         ' The absolute area is used, so ring orientation
                                                         ' cannot make the statistics negative.
                                                         Dim a As Double = Math.Abs(CType(f.Shape, IArea).Area), p As Double = CType(f.Shape, ICurve).Length
                                                         Dim v As New List(Of Object) From {r(a), r(p), r(Circularity(f.Shape))}
                                                         ' DEPTH is the length of the radius line, which
                                                         ' equals the radius. The search tolerance is a
                                                         ' thousandth of the perimeter, with a floor of 1e-7
                                                         ' so a tiny shape still gets a positive tolerance.
                                                         If bDepth Then v.Add(r(NetTopologySuite.Algorithm.Construct.MaximumInscribedCircle.GetRadiusLine(GeometryHelper.ToNts(f.Shape), Math.Max(p / 1000, 0.0000001)).Length))
                                                         ' Areas up to 1 give 0, since ln(1) is 0 and smaller
                                                         ' areas would flip the sign. For example, a 10 × 10
                                                         ' square gives 2·ln(10)/ln(100) = 1.
                                                         If bFractal Then v.Add(If(a > 1, r(2 * Math.Log(p / 4) / Math.Log(a)), 0))
                                                         ' Both centroid values belong to the single-line If,
                                                         ' so they are added together or not at all.
                                                         If bCentroid Then v.Add(r(CType(f.Shape, IArea).Centroid.X)) : v.Add(r(CType(f.Shape, IArea).Centroid.Y))
                                                         Return v.ToArray()
                                                     End Function)
    End Function
    Public Function PolygonCharacteristics(ByVal pFC As IFeatureClass, ByVal bDepth As Boolean, ByVal bFractal As Boolean, ByVal iPrec As Integer) As Boolean
        Return PolyStats(pFC, bDepth, bFractal, False, iPrec)
    End Function
    Public Function GeneratePolyCharacteristics(ByVal pFC As IFeatureClass, ByVal bDepth As Boolean, ByVal bCentroid As Boolean, ByVal iPrec As Integer) As Boolean
        Return PolyStats(pFC, bDepth, False, bCentroid, iPrec)
    End Function
    Public Function CalcFCGeometryPartitioned(ByVal pFC As IFeatureClass, ByVal bDepth As Boolean, ByVal bFractal As Boolean, ByVal iPrec As Integer) As Boolean
        Return PolyStats(pFC, bDepth, bFractal, False, iPrec)
    End Function
    Public Function CalcFCGeometryPartitionedReturnOutput(ByVal pFC As IFeatureClass, ByVal sOutFName As String, ByVal bDepth As Boolean, ByVal bFractal As Boolean, ByVal iPrec As Integer) As IFeatureClass
        ' The statistics go into a converted copy, so the source class is not changed.
        Dim pOutFC As IFeatureClass = FieldHelper.ConvertToFeatureClass(pFC, sOutFName)
        ' When the statistics fail, Nothing is returned instead of the copy.
        Return If(PolyStats(pOutFC, bDepth, bFractal, False, iPrec), pOutFC, Nothing)
    End Function
#End Region
End Module
End Namespace
