Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>
''' Overlays and merges of feature classes: clip, erase, symmetrical difference, batch clip and
''' erase, merge and advanced merge, attribute transfer and clean gaps.
''' </summary>
Friend Module FeatureMerger

#Region "Clip, erase, symmetrical difference"
    ''' <summary>
    ''' The part of a shape inside (bInside) or outside the other shape; points are kept or dropped whole (a point
    ''' within dFuzzy of it counts as inside). With the fuzzy tolerance dFuzzy the other shape near it is first
    ''' snapped to the shape and the shape to it (GeometryHelper.Snapped), as the host takes coordinates within its
    ''' cluster tolerance as one; polygons that moved are cut by GeometryHelper.RobustCut.
    ''' </summary>
    Private Function Cut(ByVal g As IGeometry, ByVal pOther As IGeometry, ByVal bInside As Boolean, Optional ByVal dFuzzy As Double = 0) As IGeometry
        Dim pNear As IGeometry = GeometryHelper.Near(pOther, g, 2 * dFuzzy)
        Dim o As IGeometry = GeometryHelper.Snapped(pNear, g, dFuzzy), h As IGeometry = GeometryHelper.Snapped(g, o, dFuzzy)
        If h Is g AndAlso o Is pNear Then o = pOther
        If h Is Nothing Then Return Nothing
        If o Is Nothing Then Return If(bInside, Nothing, h)
        If TypeOf h Is IPoint Then Return If(CType(h, IProximityOperator).ReturnDistance(o) > dFuzzy Xor bInside, h, Nothing)
        If TypeOf h Is IPolygon AndAlso o IsNot pOther Then Return GeometryHelper.RobustCut(h, o, bInside)
        If bInside Then Return CType(h, ITopologicalOperator).Intersect(o, h.Dimension)
        Return CType(h, ITopologicalOperator).Difference(o)
    End Function

    ''' <summary>The input's features cut to the clip polygons, with their attributes.</summary>
    Public Function Clip(ByVal pInFC As IFeatureClass, ByVal pClipFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, Optional ByVal s1 As Object = Nothing, Optional ByVal s2 As Object = Nothing, Optional ByVal s3 As Object = Nothing) As IFeatureClass
        Return GeometryHelper.Overlay(pInFC, pClipFC, sOutFName, Function(g, o) Cut(g, o, True, dFuzzy))
    End Function
    Public Function DoClip(ByVal pInFC As IFeatureClass, ByVal pClipFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, ByVal s1 As Object, ByVal s2 As Object, ByVal s3 As Object) As IFeatureClass
        Return Clip(pInFC, pClipFC, sOutFName, dFuzzy)
    End Function
    Public Function ClipFeaturesWithFuzzyMatchFromLayer(ByVal pInFC As IFeatureClass, ByVal pClipFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, ByVal s1 As Object, ByVal s2 As Object, ByVal s3 As Object) As IFeatureClass
        Return Clip(pInFC, pClipFC, sOutFName, dFuzzy)
    End Function
    Public Function PointInVectorPoygon(ByVal pInFC As IFeatureClass, ByVal pClipFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double) As IFeatureClass
        Return Clip(pInFC, pClipFC, sOutFName, dFuzzy)
    End Function

    ''' <summary>The input's features less the erase polygons, with their attributes.</summary>
    Public Function Erase1(ByVal pInFC As IFeatureClass, ByVal pEraseFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double) As IFeatureClass
        Return GeometryHelper.Overlay(pInFC, pEraseFC, sOutFName, Function(g, o) Cut(g, o, False, dFuzzy))
    End Function
    Public Function EraseFeatures(ByVal pInFC As IFeatureClass, ByVal pEraseFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double) As IFeatureClass
        Return Erase1(pInFC, pEraseFC, sOutFName, dFuzzy)
    End Function
    Public Function EraseFuzzyTolerence(ByVal pInFC As IFeatureClass, ByVal pEraseFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double) As IFeatureClass
        Return Erase1(pInFC, pEraseFC, sOutFName, dFuzzy)
    End Function

    ''' <summary>The parts of either class's features that the other class does not cover, with their attributes.</summary>
    Public Function SymmetricalDifference(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double) As IFeatureClass
        If pInFC Is Nothing OrElse pRefFC Is Nothing Then Return Nothing
        Dim a As List(Of IFeature) = GeometryHelper.FeatureList(pInFC), b As List(Of IFeature) = GeometryHelper.FeatureList(pRefFC, pInFC)
        Dim ua As IGeometry = GeometryHelper.UnionAll(a.Select(Function(f) f.ShapeCopy)), ub As IGeometry = GeometryHelper.UnionAll(b.Select(Function(f) f.ShapeCopy))
        Return GeometryHelper.Emit(pInFC, sOutFName, pInFC.ShapeType, a.Select(Function(f) New Object() {Cut(f.ShapeCopy, ub, False, dFuzzy), f}).Concat(b.Select(Function(f) New Object() {Cut(f.ShapeCopy, ua, False, dFuzzy), f})))
    End Function

    ''' <summary>
    ''' Clips (or, with sOp 56406, erases) every class of the list with pOtherFC into the workspace
    ''' sWs, each named sPrefix + its name + sSuffix, with the fuzzy tolerance dFuzzy; the other class's XY tolerance
    ''' (the tools' and API's default) is each class's own. True when every output was written.
    ''' </summary>
    Friend Function Batch(ByVal classes As IEnumerable(Of IFeatureClass), ByVal pOtherFC As IFeatureClass, ByVal sWs As String, ByVal sPrefix As String, ByVal sSuffix As String, ByVal bErase As Boolean, ByVal dFuzzy As Double) As Boolean
        Dim ok As Boolean = pOtherFC IsNot Nothing
        For Each pFC As IFeatureClass In classes.Where(Function(c) c IsNot Nothing)
            If Not ok Then Exit For
            Dim sOut As String = GeometryHelper.OutPath(sWs, sPrefix & CType(pFC, IDataset).Name & sSuffix)
            Dim d As Double = If(dFuzzy = NativeMethods.XYTolerance(pOtherFC), NativeMethods.XYTolerance(pFC), dFuzzy)
            ok = If(bErase, Erase1(pFC, pOtherFC, sOut, d), Clip(pFC, pOtherFC, sOut, d)) IsNot Nothing
        Next
        Return ok
    End Function
    Public Function BatchOverlay(ByVal classes As IFeatureClass(), ByVal pOtherFC As IFeatureClass, ByVal sWs As String, ByVal dFuzzy As Double, ByVal sSuffix As String, ByVal sGdb As Object, ByVal sOp As Object, ByVal bLoad As Boolean, ByVal pMap As Object) As Boolean
        Return Batch(classes, pOtherFC, sWs, "", sSuffix, CStr(sOp) = ResourceLoader.GetString(56406), dFuzzy)
    End Function
    Public Function ClipLayers(ByVal classes As IFeatureClass(), ByVal pOtherFC As IFeatureClass, ByVal sWs As String, ByVal dFuzzy As Double, ByVal sSuffix As String, ByVal sInvSuffix As Object, ByVal sOp As Object, ByVal bLoad As Boolean, ByVal pMap As Object) As Boolean
        Return Batch(classes, pOtherFC, sWs, "", sSuffix, False, dFuzzy)
    End Function
    Public Function BatchErase(ByVal classes As IFeatureClass(), ByVal pOtherFC As IFeatureClass, ByVal sConnection As String, ByVal dFuzzy As Double, ByVal sPrefix As String, ByVal sWs As String, ByVal sOp As Object, ByVal bLoad As Boolean, ByVal pMap As Object) As Boolean
        Return Batch(classes, pOtherFC, If(String.IsNullOrEmpty(sWs), sConnection, sWs), sPrefix, "", True, dFuzzy)
    End Function
#End Region

#Region "Merge"
    ''' <summary>All features of the classes in one new class with the fields of the first (values matched by field name).</summary>
    Friend Function MergeAll(ByVal classes As IEnumerable(Of IFeatureClass), ByVal sOutFName As String) As IFeatureClass
        Dim l As List(Of IFeatureClass) = classes.Where(Function(c) c IsNot Nothing).Distinct().ToList()
        If l.Count = 0 OrElse l.Any(Function(c) c.ShapeType <> l(0).ShapeType) Then Return Nothing
        Return GeometryHelper.Emit(l(0), sOutFName, l(0).ShapeType, l.SelectMany(Function(c) GeometryHelper.FeatureList(c, l(0))).Select(Function(f) New Object() {f.ShapeCopy, f}))
    End Function
    Public Function MergeTwo(ByVal pInFC As IFeatureClass, ByVal pMergeFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal s1 As Object = Nothing, Optional ByVal s2 As Object = Nothing, Optional ByVal s3 As Object = Nothing) As IFeatureClass
        Return MergeAll({pInFC, pMergeFC}, sOutFName)
    End Function
    Public Function Merge(ByVal pInFC As IFeatureClass, ByVal pMergeFC As IFeatureClass, ByVal sOutFName As String, ByVal s1 As Object, ByVal s2 As Object, ByVal s3 As Object) As IFeatureClass
        Return MergeAll({pInFC, pMergeFC}, sOutFName)
    End Function
    Public Function MergeMultiple(ByVal classes As IFeatureClass(), ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Return MergeAll({pInFC}.Concat(classes), sOutFName)
    End Function
    Public Function MergeFeatureClasses_Multi(ByVal classes As IFeatureClass(), ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Return MergeAll({pInFC}.Concat(classes), sOutFName)
    End Function
    Public Function mergeLayers(ByVal classes As IFeatureClass(), ByVal sLayer As Object, ByVal sOutFName As String) As IFeatureClass
        Return MergeAll({GeometryHelper.AsClass(sLayer)}.Concat(classes), sOutFName)
    End Function

    ''' <summary>
    ''' Merges two polygon classes where they overlap by priority: 0 the first class keeps the
    ''' overlaps, 1 the second, 2 overlaps become features of their own (with the first's
    ''' attributes); any other value merges them as they are. With the fuzzy tolerance dFuzzy the second's shapes
    ''' are first snapped to the first's and the first's to them (GeometryHelper.Snapped), so their pieces meet.
    ''' </summary>
    Public Function AdvancedMerge(ByVal pInFC As IFeatureClass, ByVal pMergeFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, ByVal iPriority As Integer) As IFeatureClass
        If pInFC Is Nothing OrElse pMergeFC Is Nothing Then Return Nothing
        If iPriority < 0 OrElse iPriority > 2 Then Return MergeAll({pInFC, pMergeFC}, sOutFName)
        Dim a As List(Of IFeature) = GeometryHelper.FeatureList(pInFC), b As List(Of IFeature) = GeometryHelper.FeatureList(pMergeFC, pInFC)
        Dim ga As List(Of IGeometry) = a.Select(Function(f) f.ShapeCopy).ToList(), gb As List(Of IGeometry) = b.Select(Function(f) f.ShapeCopy).ToList()
        Dim ua As IGeometry = GeometryHelper.UnionAll(ga)
        Dim sb As List(Of IGeometry) = gb.Select(Function(g) GeometryHelper.Snapped(g, GeometryHelper.Near(ua, g, 2 * dFuzzy), dFuzzy)).ToList(), ub As IGeometry = GeometryHelper.UnionAll(sb)
        Dim sa As List(Of IGeometry) = ga.Select(Function(g) GeometryHelper.Snapped(g, GeometryHelper.Near(ub, g, 2 * dFuzzy), dFuzzy)).ToList()
        ua = GeometryHelper.UnionAll(sa)
        Dim bMoved As Boolean = sa.Where(Function(g, i) g IsNot ga(i)).Concat(sb.Where(Function(g, i) g IsNot gb(i))).Any()
        ' Shapes snapped to each other are cut by the robust overlay (against the other's parts near them), else exactly.
        Dim cutM = Function(g As IGeometry, u As IGeometry, bIn As Boolean) If(bMoved AndAlso g IsNot Nothing AndAlso u IsNot Nothing, GeometryHelper.RobustCut(g, GeometryHelper.Near(u, g, 2 * dFuzzy), bIn), Cut(g, u, bIn))
        Dim rows = a.Select(Function(f, i) New Object() {If(iPriority = 0, sa(i), cutM(sa(i), ub, False)), f}).Concat(b.Select(Function(f, i) New Object() {If(iPriority = 1, sb(i), cutM(sb(i), ua, False)), f}))
        If iPriority = 2 Then rows = rows.Concat(a.Select(Function(f, i) New Object() {cutM(sa(i), ub, True), f}))
        Return GeometryHelper.Emit(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, rows.ToList())
    End Function
    Public Function Advanced_Merge(ByVal pInFC As IFeatureClass, ByVal pMergeFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Object, ByVal vPriority As Object) As IFeatureClass
        Return AdvancedMerge(pInFC, pMergeFC, sOutFName, GeometryHelper.Num(dFuzzy), CInt(GeometryHelper.Num(vPriority, 0)))
    End Function
    Public Function mDoAdvancedMerge(ByVal pInFC As IFeatureClass, ByVal pMergeFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Object, ByVal vPriority As Object) As IFeatureClass
        Return AdvancedMerge(pInFC, pMergeFC, sOutFName, GeometryHelper.Num(dFuzzy), CInt(GeometryHelper.Num(vPriority, 0)))
    End Function
#End Region

#Region "Transfer attributes, clean gaps"
    ''' <summary>
    ''' The target's features with fields of the source polygon that holds each one's centre (or
    ''' touches it): every source field of the dictionary's keys, under its own name, of the type its
    ''' value names (the wizard's type column: String, Double, or an integer option 104075, 104064),
    ''' else of the source field's type.
    ''' </summary>
    Public Function TransferAttributes(ByVal pTargetFC As IFeatureClass, ByVal pSourceFC As IFeatureClass, ByVal sOutFName As String, ByVal transfer As Dictionary(Of String, String)) As IFeatureClass
        If pTargetFC Is Nothing OrElse pSourceFC Is Nothing OrElse transfer Is Nothing Then Return Nothing
        Dim src As List(Of IFeature) = GeometryHelper.FeatureList(pSourceFC, pTargetFC)
        Dim keys As List(Of String) = transfer.Keys.Where(Function(k) pSourceFC.FindField(k) >= 0).ToList()
        Dim sDefs As String = String.Join(",", keys.Select(Function(k)
                                                                Dim t As esriFieldType = pSourceFC.Fields.Field(pSourceFC.FindField(k)).Type
                                                                Dim v As String = If(transfer(k), "")
                                                                If v = "String" Then t = esriFieldType.esriFieldTypeString
                                                                If v = "Double" Then t = esriFieldType.esriFieldTypeDouble
                                                                If v = ResourceLoader.GetString(104075) OrElse v = ResourceLoader.GetString(104064) Then t = esriFieldType.esriFieldTypeInteger
                                                                Return Left(k, 10) & ":" & If(t = esriFieldType.esriFieldTypeString, "S", If(t = esriFieldType.esriFieldTypeInteger OrElse t = esriFieldType.esriFieldTypeSmallInteger, "I", "D"))
                                                            End Function))
        If sDefs = "" Then Return Nothing
        Return GeometryHelper.EmitWith(pTargetFC, sOutFName, pTargetFC.ShapeType, sDefs, GeometryHelper.FeatureList(pTargetFC).Select(Function(f)
                                                                                                                                             Dim c As IPoint = If(TypeOf f.Shape Is IArea, CType(f.Shape, IArea).LabelPoint, FeatureClassBuilder2.Vertices(f.Shape)(0))
                                                                                                                                             Dim s As IFeature = src.FirstOrDefault(Function(x) Not CType(x.Shape, IRelationalOperator).Disjoint(c))
                                                                                                                                             Return New Object() {f.ShapeCopy, f}.Concat(keys.Select(Function(k) If(s Is Nothing, Nothing, s.Value(s.Fields.FindField(k))))).ToArray()
                                                                                                                                         End Function))
    End Function
    Public Function TransferPolygons(ByVal pTargetFC As IFeatureClass, ByVal pSourceFC As IFeatureClass, ByVal sOutFName As String, ByVal transfer As Dictionary(Of String, String)) As IFeatureClass
        Return TransferAttributes(pTargetFC, pSourceFC, sOutFName, transfer)
    End Function

    ''' <summary>Cleans polygons (see PolygonGeneralizer.CleanPolygons): valid shapes, overlaps given to the earlier feature.</summary>
    Public Function CleanPoly(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double) As IFeatureClass
        Return PolygonGeneralizer.CleanPolygons(pInFC, sOutFName, "", dFuzzy, "", True, False, "", Nothing)
    End Function

    ''' <summary>
    ''' Clean gaps: every gap between the polygons (a hole of their union) that closes at the width
    ''' dTol (none of it is dTol wide; any gap when dTol is 0 or less) is merged into the polygon it
    ''' shares the longest border with. Each shape is first snapped to the layer's vertices within its XY tolerance
    ''' (GeometryHelper.Snapped), as the host takes coordinates within it as one.
    ''' </summary>
    Public Function getCleanGapsfClassOnly(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Dim shapes As List(Of IGeometry) = GeometryHelper.FeatureList(pInFC).Select(Function(f) f.ShapeCopy).ToList()
        Dim pVertices As IGeometry = FeatureClassBuilder2.Rebuild(shapes.SelectMany(AddressOf FeatureClassBuilder2.Vertices), esriGeometryType.esriGeometryMultipoint, Function(p As IPoint) p.Z), dXY As Double = NativeMethods.XYTolerance(pInFC)
        Dim pAll As IGeometry = GeometryHelper.UnionAll(shapes.Select(Function(g) GeometryHelper.Snapped(g, GeometryHelper.Near(pVertices, g, 2 * dXY), dXY)))
        If pAll Is Nothing Then Return Nothing
        Dim gaps As New List(Of IGeometry)
        Dim pColl As IGeometryCollection = CType(pAll, IGeometryCollection)
        For i As Integer = 0 To pColl.GeometryCount - 1
            Dim pRing As IRing = CType(pColl.Geometry(i), IRing)
            If pRing.IsExterior Then Continue For
            Dim pGap As IGeometry = FeatureClassBuilder2.Rebuild(FeatureClassBuilder2.Vertices(pRing), esriGeometryType.esriGeometryPolygon)
            If pGap IsNot Nothing AndAlso (dTol <= 0 OrElse CType(pGap, ITopologicalOperator).Buffer(-dTol / 2).IsEmpty) Then gaps.Add(pGap)
        Next
        Return PolygonGeneralizer.Absorb(pInFC, sOutFName, Function(f) False, gaps, "LONGEST")
    End Function
    Public Function RemoveCrossGaps(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return getCleanGapsfClassOnly(pInFC, sOutFName, dTol)
    End Function
#End Region
End Module
End Namespace
