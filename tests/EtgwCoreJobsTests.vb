Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The builders behind the licence gates of ETGWCore's jobs, called with the arguments the
''' ETGWCore methods pass, on small shapefiles made in a temp folder.
''' </summary>
Public Class EtgwCoreJobsTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "ecj_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The folder must exist before Make or any builder writes into it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>
    ''' Full .shp path in this test's folder, used both for inputs and for builder outputs.
    ''' </summary>
    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>
    ''' A class of eType with the fields sFields ("NAME:S,H:D"); one row a feature: its vertex list
    ''' (x1, y1, x2, y2... or x, y, z triples when bZ) then its field values.
    ''' </summary>
    Private Function Make(ByVal sName As String, ByVal eType As esriGeometryType, ByVal sFields As String, ByVal bZ As Boolean, ParamArray ByVal rows As Object()()) As IFeatureClass
        ' The number of values per vertex in a row: x, y when bZ is False, or x, y, z when it is
        ' True.
        Dim n As Integer = If(bZ, 3, 2)
        Dim shapes = rows.Select(Function(r)
                                     Dim c As Double() = CType(r(0), Double())
                                     ' Without Z, each point gets Double.NaN as its Z, so
                                     ' NewPoint's Z argument is always filled.
                                     Dim pts = Enumerable.Range(0, c.Length \ n).Select(Function(k) FeatureClassBuilder2.NewPoint(c(n * k), c(n * k + 1), If(bZ, c(n * k + 2), Double.NaN)))
                                     ' When bZ is True, Rebuild is given a selector that reads
                                     ' each point's Z. Otherwise it gets Nothing and the shape
                                     ' carries no Z.
                                     Return New Object() {FeatureClassBuilder2.Rebuild(pts, eType, If(bZ, Function(p As IPoint) p.Z, Nothing))}.Concat(r.Skip(1)).ToArray()
                                 End Function)
        ' The same bZ goes to WriteShapes so that the class is created with Z values when its
        ' shapes have them.
        Return FeatureClassBuilder2.WriteShapes(Out(sName), eType, New UnknownCoordinateSystem, sFields, shapes.ToList(), bZ)
    End Function

    ''' <summary>
    ''' Coordinates first, then the field values, as Make reads them.
    ''' </summary>
    Private Shared Function Row(ByVal coords As Double(), ParamArray ByVal values As Object()) As Object()
        Return New Object() {coords}.Concat(values).ToArray()
    End Function

    Private Shared Function Feats(ByVal pFC As IFeatureClass) As List(Of IFeature)
        ' Fails here with a clear assertion when a builder returns Nothing, rather than with a
        ' null error deeper inside FeatureClassBuilder2.Features.
        Assert.NotNull(pFC)
        Return FeatureClassBuilder2.Features(pFC).ToList()
    End Function

    Private Shared Function Val(ByVal f As IFeature, ByVal sField As String) As Object
        Dim i As Integer = f.Fields.FindField(sField)
        ' A missing field would make FindField return -1; this assertion names the field instead
        ' of indexing with -1.
        Assert.True(i >= 0, "no field " & sField)
        Return f.Value(i)
    End Function

    ''' <summary>
    ''' Absolute value, so the direction of a ring's vertices does not change the sign.
    ''' </summary>
    Private Shared Function Area(ByVal f As IFeature) As Double
        Return Math.Abs(CType(f.Shape, IArea).Area)
    End Function

    Private Shared Function Len(ByVal f As IFeature) As Double
        Return CType(f.Shape, ICurve).Length
    End Function

    Private Shared Function Pts(ByVal pFC As IFeatureClass) As List(Of Double())
        ' Unrounded x, y pairs; the tests that use these compare with a tolerance.
        Return Feats(pFC).Select(Function(f) New Double() {CType(f.Shape, IPoint).X, CType(f.Shape, IPoint).Y}).ToList()
    End Function

    Private Const Pt As esriGeometryType = esriGeometryType.esriGeometryPoint
    Private Const Ln As esriGeometryType = esriGeometryType.esriGeometryPolyline
    Private Const Pg As esriGeometryType = esriGeometryType.esriGeometryPolygon
    Private Const MPt As esriGeometryType = esriGeometryType.esriGeometryMultipoint

#Region "Geometry conversions (FeatureClassBuilder2)"
    <Fact>
    Public Sub CogoInverseGivesEachSegmentItsDistanceAzimuthAndEnds()
        ' The segments run from (0, 0) to (3, 4), 5 long, and from (3, 4) to (3, 10), 6 long.
        Dim pIn As IFeatureClass = Make("cogo", Ln, "NAME:S", False, Row({0, 0, 3, 4, 3, 10}, "a"))
        Dim f As List(Of IFeature) = Feats(FeatureClassBuilder2.CogoInverseExec(pIn, Out("cogo_out"), True, False, "", "", 3, 4))
        Assert.Equal({5.0, 6.0}, f.Select(Function(x) CDbl(Val(x, "DISTANCE"))).ToArray())
        ' The first segment has dx 3 and dy 4; clockwise from north its azimuth is atan(3/4) ≈
        ' 36.8699 degrees.
        Assert.Equal(36.8699, CDbl(Val(f(0), "DIRECTION")), 4)
        ' The second segment runs due north, which gives azimuth 0.
        Assert.Equal(0.0, CDbl(Val(f(1), "DIRECTION")), 4)
        Assert.Equal(3.0, CDbl(Val(f(1), "FROM_X")), 6) : Assert.Equal(10.0, CDbl(Val(f(1), "TO_Y")), 6)
    End Sub

    <Fact>
    Public Sub DropZMKeepsTheShapeWithoutZ()
        ' Vertices (0, 0, 5) and (4, 0, 7). In 3D the length would be √(16 + 4) ≈ 4.47.
        Dim pIn As IFeatureClass = Make("zline", Ln, "NAME:S", True, Row({0, 0, 5, 4, 0, 7}, "a"))
        Dim pOut As IFeatureClass = FeatureClassBuilder2.DropZMexec(pIn, Out("nozm"), ResourceLoader.GetString(54199))
        Assert.False(pOut.Fields.Field(pOut.FindField(pOut.ShapeFieldName)).GeometryDef.HasZ)
        Dim f As IFeature = Feats(pOut).Single()
        ' Once Z is dropped, the length is the flat 4.
        Assert.Equal(4.0, Len(f), 6)
        Assert.Equal("a", CStr(Val(f, "NAME")))
    End Sub

    <Fact>
    Public Sub PointsJoinByIdIntoMultipointsPolygonsAndPolylines()
        ' Two groups by ID; ORD gives the order (stored order would cross the square).
        Dim pIn As IFeatureClass = Make("grp", Pt, "GID:S,ORD:D", False, Row({0, 0}, "A", 1), Row({1, 1}, "A", 3), Row({0, 1}, "A", 4), Row({1, 0}, "A", 2), Row({5, 5}, "B", 1), Row({8, 9}, "B", 2))
        Dim pPolys As List(Of IFeature) = Feats(FeatureClassBuilder2.Point2PolygonExec(pIn, Out("grp_pg"), "GID", "ORD", ResourceLoader.GetString(9171), "", "", ""))
        ' The first option gives a polygon with the unit square's area of 1.
        Assert.Equal(1.0, Area(pPolys.Single(Function(f) CStr(Val(f, "ID")) = "A")), 6)
        Dim pLines As List(Of IFeature) = Feats(FeatureClassBuilder2.Point2PolygonExec(pIn, Out("grp_ln"), "GID", "ORD", ResourceLoader.GetString(9338), "", "", ""))
        ' As an open line, the same four points cover three unit edges, 3 in all. B, from (5, 5)
        ' to (8, 9), is a 3-4-5 run of length 5.
        Assert.Equal(3.0, Len(pLines.Single(Function(f) CStr(Val(f, "ID")) = "A")), 6)
        Assert.Equal(5.0, Len(pLines.Single(Function(f) CStr(Val(f, "ID")) = "B")), 6)
        Dim pMulti As List(Of IFeature) = Feats(FeatureClassBuilder2.Point2PolygonExec(pIn, Out("grp_mp"), "GID", "ORD", ResourceLoader.GetString(54208), "", "", ""))
        Assert.Equal(MPt, pMulti(0).Shape.GeometryType)
        ' The multipoints keep every point of their group: 4 for A and 2 for B.
        Assert.Equal({4, 2}, pMulti.OrderBy(Function(f) CStr(Val(f, "ID"))).Select(Function(f) CType(f.Shape, IPointCollection).PointCount).ToArray())
    End Sub

    <Fact>
    Public Sub MultipointsBecomePointsAndPolylines()
        Dim pIn As IFeatureClass = Make("mp", MPt, "NAME:S", False, Row({0, 0, 3, 4, 3, 10}, "a"))
        ' Each point of the multipoint becomes a feature that keeps the parent's NAME.
        Dim pPts As List(Of IFeature) = Feats(FeatureClassBuilder2.MultipointToPointsExec(pIn, Out("mp_pts"), ResourceLoader.GetString(54199), False))
        Assert.Equal(3, pPts.Count)
        Assert.True(pPts.All(Function(f) CStr(Val(f, "NAME")) = "a"))
        ' Joined in order, (0,0), (3,4) and (3,10) give 5 + 6 = 11.
        Assert.Equal(11.0, Len(Feats(FeatureClassBuilder2.MultipointToPolylineExec(pIn, Out("mp_ln"), ResourceLoader.GetString(54199))).Single()), 6)
    End Sub

    <Fact>
    Public Sub PointsAndShapesTakeZFromAField()
        Dim pIn As IFeatureClass = Make("pz", Pt, "H:D,MM:D", False, Row({1, 2}, 7.5, 3.0))
        ' Z comes from field H and M comes from field MM, while x and y are left unchanged.
        Dim p As IPoint = CType(Feats(FeatureClassBuilder2.Point2PointZMexec(pIn, Out("pz_out"), "H", "MM")).Single().Shape, IPoint)
        Assert.Equal(7.5, p.Z, 6) : Assert.Equal(3.0, p.M, 6) : Assert.Equal(2.0, p.Y, 6)
        Dim pLines As IFeatureClass = Make("lz", Ln, "H:D", False, Row({0, 0, 1, 0}, 4.0))
        ' Every vertex of the line takes its Z from the row's H value, 4.
        Dim pOut As IFeatureClass = FeatureClassBuilder2.ConvertShapeToShapeZ(pLines, Out("lz_out"), ResourceLoader.GetString(54199), "H", False)
        Assert.True(FeatureClassBuilder2.Vertices(Feats(pOut).Single().Shape).All(Function(v) v.Z = 4.0))
    End Sub

    <Fact>
    Public Sub PolygonsGiveVerticesCentroidsAndLabelPoints()
        Dim pIn As IFeatureClass = Make("pgv", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"))
        ' The vertex option gives the square's 4 corners; the closing vertex is not written a
        ' second time.
        Dim pVert = Pts(FeatureClassBuilder2.PolyToPointExec(pIn, Out("pgv_v"), ResourceLoader.GetString(54356), False, ResourceLoader.GetString(54199), ResourceLoader.GetString(54444), ResourceLoader.GetString(54481), False, False))
        Assert.Equal(4, pVert.Count)
        For Each sOption As String In {ResourceLoader.GetString(9158), ResourceLoader.GetString(9147)}
            ' The option string is part of the output name, so each pass writes its own file.
            Dim c = Pts(FeatureClassBuilder2.PolyToPointExec(pIn, Out("pgv_" & sOption), sOption, False, ResourceLoader.GetString(54199), ResourceLoader.GetString(54444), ResourceLoader.GetString(54481), False, False)).Single()
            ' For a 2 by 2 square, both options give its centre, (1, 1).
            Assert.Equal(1.0, c(0), 6) : Assert.Equal(1.0, c(1), 6)
        Next
    End Sub

    <Fact>
    Public Sub PolylineVerticesBecomePointsWithoutRepeats()
        ' The vertex (1, 0) appears twice in a row.
        Dim pIn As IFeatureClass = Make("plv", Ln, "NAME:S", False, Row({0, 0, 1, 0, 1, 0, 2, 0}, "a"))
        Dim p = Pts(FeatureClassBuilder2.FeatureVerticesToPoints(pIn, Out("plv_out"), ResourceLoader.GetString(54356), False, "From", False, False, False))
        ' The repeated vertex gives a single point, so three points come out, at x 0, 1 and 2.
        Assert.Equal({0.0, 1.0, 2.0}, p.Select(Function(x) x(0)).ToArray())
    End Sub

    <Fact>
    Public Sub PolygonsPolylinesAndMultipointsConvert()
        Dim pSquare As IFeatureClass = Make("sq", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"))
        ' The outline of a 2 by 2 square is 8 long, and it keeps NAME "a".
        Dim pRing As IFeature = Feats(FeatureClassBuilder2.ConvertPolygonToPolyline(pSquare, Out("sq_ln"), ResourceLoader.GetString(54199))).Single()
        Assert.Equal(8.0, Len(pRing), 6) : Assert.Equal("a", CStr(Val(pRing, "NAME")))
        Dim pLine As IFeatureClass = Make("open", Ln, "NAME:S", False, Row({0, 0, 0, 3, 4, 3}, "b"))
        ' Closing (0,0), (0,3), (4,3) makes a right triangle with legs 3 and 4, so its area is 3 ×
        ' 4 / 2 = 6.
        Assert.Equal(6.0, Area(Feats(FeatureClassBuilder2.ConvertPolylineToPolygon(pLine, Out("open_pg"), True, True, 0.0)).Single()), 6)
        ' One point for each of the three vertices.
        Dim pMulti As IFeature = Feats(FeatureClassBuilder2.ConvertPolylineToMultipoint(pLine, Out("open_mp"), ResourceLoader.GetString(54199), "")).Single()
        Assert.Equal(3, CType(pMulti.Shape, IPointCollection).PointCount)
    End Sub

    <Fact>
    Public Sub FixGeometryResolvesABowTie()
        ' The ring (0,0), (2,2), (2,0), (0,2) crosses itself at (1,1). By the shoelace rule its
        ' signed area is 0.
        Dim pIn As IFeatureClass = Make("bow", Pg, "NAME:S", False, Row({0, 0, 2, 2, 2, 0, 0, 2}, "a"))
        Dim f As IFeature = Feats(FeatureClassBuilder2.FixInvalidPolygons(pIn, Out("bow_fixed"), ResourceLoader.GetString(54199))).Single()
        ' Once fixed, it is two triangles of area 1 each, 2 in all.
        Assert.Equal(2.0, Area(f), 6)
    End Sub
#End Region

#Region "Moves, transforms, nearest and joins (BufferBuilder)"
    <Fact>
    Public Sub ShapesMoveRotateAndScale()
        Dim pIn As IFeatureClass = Make("tr", Ln, "NAME:S", False, Row({1, 0, 2, 0}, "a"))
        ' A shift of (5, -2) takes (1, 0) to (6, -2) and (2, 0) to (7, -2).
        Dim mv = FeatureClassBuilder2.Vertices(Feats(BufferBuilder.MoveFeatures(pIn, Out("tr_mv"), ResourceLoader.GetString(54851), 5, -2, 0.0, 0.0, Nothing)).Single().Shape)
        Assert.Equal(6.0, mv(0).X, 6) : Assert.Equal(-2.0, mv(1).Y, 6)
        ' A turn of 90 degrees about (0, 0) takes (2, 0) to (0, 2), so a positive angle turns
        ' anticlockwise.
        Dim rt = FeatureClassBuilder2.Vertices(Feats(BufferBuilder.TransformShapes(pIn, Out("tr_rt"), ResourceLoader.GetString(54860), 0, 0, 90, 0.0, ResourceLoader.GetString(54865), Nothing)).Single().Shape)
        Assert.Equal(0.0, rt(1).X, 6) : Assert.Equal(2.0, rt(1).Y, 6)
        ' Scaled about (1, 0) with an x factor of 3, (1, 0) stays put and (2, 0) goes to 1 + 3 ×
        ' (2 - 1) = 4. The y factor has no visible effect because y is 0.
        Dim sc = FeatureClassBuilder2.Vertices(Feats(BufferBuilder.TransformShapes(pIn, Out("tr_sc"), ResourceLoader.GetString(54860), 1, 0, 3, 2, ResourceLoader.GetString(54878), Nothing)).Single().Shape)
        Assert.Equal(1.0, sc(0).X, 6) : Assert.Equal(4.0, sc(1).X, 6)
    End Sub

    <Fact>
    Public Sub SortShapesOrdersByTheFieldsGiven()
        Dim pIn As IFeatureClass = Make("srt", Pt, "H:D", False, Row({0, 0}, 2.0), Row({1, 0}, 9.0), Row({2, 0}, 5.0))
        ' The dictionary maps each field to its sort direction; here H is sorted descending.
        Dim pOut As IFeatureClass = BufferBuilder.SortShapes(pIn, Out("srt_out"), New Dictionary(Of String, String) From {{"H", "Descending"}})
        Assert.Equal({9.0, 5.0, 2.0}, Feats(pOut).Select(Function(f) CDbl(Val(f, "H"))).ToArray())
    End Sub

    <Fact>
    Public Sub ClosestAndNearFeaturesGetIdAndDistanceWithinTheTolerance()
        Dim pIn As IFeatureClass = Make("cl", Pt, "NAME:S", False, Row({0, 0}, "a"), Row({3, 4}, "b"), Row({100, 0}, "c"))
        Dim f As List(Of IFeature) = Feats(BufferBuilder.ClosestFeatureDistance(pIn, Out("cl_out"), 10))
        ' a and b are each other's nearest, at distance 5. c, at (100, 0), has nothing within 10,
        ' so its NEAR_FID is -1. FIDs count from 0.
        Assert.Equal({1, 0, -1}, f.Select(Function(x) CInt(Val(x, "NEAR_FID"))).ToArray())
        Assert.Equal(5.0, CDbl(Val(f(0), "NEAR_DIST")), 6)
        Dim pNear As IFeatureClass = Make("nr", Ln, "NAME:S", False, Row({0, 2, 10, 2}, "l"))
        Dim g As List(Of IFeature) = Feats(BufferBuilder.NearFeature(pIn, pNear, Out("nr_out"), 50))
        ' a and b both lie 2 from the line y = 2. c is about 90 from its end at (10, 2), beyond
        ' 50; its NEAR_FID is negative, so the check maps it to -1.
        Assert.Equal({2.0, 2.0, -1.0}, g.Select(Function(x) If(CInt(Val(x, "NEAR_FID")) < 0, -1.0, CDbl(Val(x, "NEAR_DIST")))).ToArray())
    End Sub

    <Fact>
    Public Sub SpatialJoinTakesTheAttributesOfTheContainingPolygon()
        Dim pIn As IFeatureClass = Make("sj", Pt, "NAME:S", False, Row({1, 1}, "in"), Row({9, 9}, "out"))
        Dim pJoin As IFeatureClass = Make("sjp", Pg, "ZONE:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "Z1"))
        ' Only the point at (1, 1) lies in the polygon. Joined fields get the "J_" prefix.
        Dim f As List(Of IFeature) = Feats(BufferBuilder.SpatialJoin(pIn, pJoin, Out("sj_in"), "", False, 0, VelriVan.ETGlobals.csSTJ_closest))
        Assert.Equal("Z1", CStr(Val(f.Single(), "J_ZONE")))
        ' With True, the outside point is kept as well, so both rows come out.
        Assert.Equal(2, Feats(BufferBuilder.SpatialJoin(pIn, pJoin, Out("sj_all"), "", True, 0, VelriVan.ETGlobals.csSTJ_closest)).Count)
    End Sub

    <Fact>
    Public Sub SpiderDiagramsLinkDestinationsToNearestOrLinkedCentres()
        Dim pCentres As IFeatureClass = Make("ctr", Pt, "KEY:S", False, Row({0, 0}, "x"), Row({10, 0}, "y"))
        Dim pDest As IFeatureClass = Make("dst", Pt, "KEY:S", False, Row({1, 0}, "y"), Row({9, 0}, "x"), Row({50, 0}, "x"))
        ' Each destination links to its nearest centre within 5: (1,0) to centre 0 and (9,0) to
        ' centre 1. The point at (50, 0) is too far from both.
        Dim f As List(Of IFeature) = Feats(BufferBuilder.SpiderDiagram(pDest, pCentres, Out("spd"), 5, Nothing))
        Assert.Equal({0, 1}, f.Select(Function(x) CInt(Val(x, "CENTER_FID"))).ToArray())
        ' Both of those links are 1 long.
        Assert.Equal(2.0, f.Sum(Function(x) Len(x)), 6)
        Dim g As List(Of IFeature) = Feats(BufferBuilder.SpiderDiagramAttributeLink(pCentres, "KEY", pDest, "KEY", Out("spa"), False, False, 1000000000.0))
        ' Linking by KEY: y at (1,0) goes to centre y at (10,0), a length of 9. The two x
        ' destinations go to (0,0), at 9 and 50. The total is 68.
        Assert.Equal(59.0 + 9.0, g.Sum(Function(x) Len(x)), 6)
    End Sub

    <Fact>
    Public Sub ConvexHullEnclosesAllFeatures()
        Dim pIn As IFeatureClass = Make("hull", Pt, "NAME:S", False, Row({0, 0}, "a"), Row({4, 0}, "b"), Row({0, 4}, "c"), Row({1, 1}, "d"), Row({4, 4}, "e"))
        ' (1, 1) lies inside, so the hull is the 4 by 4 square through the other four points.
        Assert.Equal(16.0, Area(Feats(BufferBuilder.ConvexHull(pIn, Out("hull_out"), 0.0)).Single()), 6)
    End Sub
#End Region

#Region "Points, fields and merges (OutputBuilder, PointConnectionTools, FacilityAllocator, FeatureMerger)"
    <Fact>
    Public Sub FieldJobsAddAreasCoordinatesAndCheckAnIndex()
        ' Rectangles of 200 × 100 and 100 × 100 area units; both rows share NAME "a".
        Dim pIn As IFeatureClass = Make("fj", Pg, "NAME:S", False, Row({0, 0, 0, 100, 200, 100, 200, 0}, "a"), Row({0, 0, 0, 100, 100, 100, 100, 0}, "a"))
        Assert.True(LengthCalculator.CalculateArea(pIn, Nothing, VelriVan.ETGlobals.csHectares, "HA", ""))
        ' In hectares, 20000 and 10000 become 2 and 1.
        Assert.Equal({2.0, 1.0}, Feats(pIn).Select(Function(f) CDbl(Val(f, "HA"))).ToArray())
        Assert.True(DatasetChecker.CalculateValues(pIn, VelriVan.ETGlobals.csAddOIDCopyField))
        ' ORIG_FID holds each row's object ID, 0 and 1.
        Assert.Equal({0, 1}, Feats(pIn).Select(Function(f) CInt(Val(f, "ORIG_FID"))).ToArray())
        Dim pPts As IFeatureClass = Make("fjp", Pt, "NAME:S", False, Row({3, 4}, "a"))
        Assert.True(DatasetChecker.CalculateValues(pPts, VelriVan.ETGlobals.csAddXYCoordinates))
        Dim pXY As IFeature = Feats(pPts).Single()
        ' Reads every double field, whatever its name, so the check is that the point's x and y, 3
        ' and 4, were written.
        Assert.Equal({3.0, 4.0}, Enumerable.Range(0, pXY.Fields.FieldCount).Where(Function(i) pXY.Fields.Field(i).Type = esriFieldType.esriFieldTypeDouble).Select(Function(i) CDbl(pXY.Value(i))).ToArray())
        Assert.True(FieldHelper.AddAttributeIndex(pPts, "NAME", True, True))
        ' The same call returns False on pIn, whose two rows share NAME "a".
        Assert.False(FieldHelper.AddAttributeIndex(pIn, "NAME", True, True))
    End Sub

    <Fact>
    Public Sub RegularPolygonsStationsAndThinning()
        Dim pIn As IFeatureClass = Make("rp", Pt, "W:D", False, Row({10, 10}, 2.0), Row({10.5, 10}, 1.0), Row({20, 10}, 3.0))
        ' Six sides with a size of 2, so every vertex lies 2 from (10, 10).
        Dim hex As IFeature = Feats(OutputBuilder.CreateRegularPolygonsFC(pIn, Out("rp_hex"), 6, ResourceLoader.GetString(57645), 2, True, "", 0)).First()
        Dim v = FeatureClassBuilder2.Vertices(hex.Shape)
        ' Six corners plus the closing vertex.
        Assert.Equal(7, v.Count)
        Assert.True(v.All(Function(q) Math.Abs(Math.Sqrt((q.X - 10) ^ 2 + (q.Y - 10) ^ 2) - 2) < 0.000001))
        ' The point at (10.5, 10) lies 0.5 from (10, 10), within 1, and is thinned. The points
        ' with W 2 and W 3 remain.
        Assert.Equal({2.0, 3.0}, Feats(OutputBuilder.ThinPoints(pIn, Out("rp_thin"), 1, False, "W")).Select(Function(f) CDbl(Val(f, "W"))).ToArray())
        Dim pLine As IFeatureClass = Make("st", Ln, "NAME:S", False, Row({0, 0, 10, 0, 10, 5}, "a"))
        ' The line runs 10 east and then 5 north, 15 in all.
        Dim st As List(Of IFeature) = Feats(OutputBuilder.CreateStationPoints(pLine, Out("st_out"), 4, Nothing))
        ' Stations every 4, plus the end of the line at 15.
        Assert.Equal({0.0, 4.0, 8.0, 12.0, 15.0}, st.Select(Function(f) CDbl(Val(f, "STATION"))).ToArray())
        ' Station 12 lies 2 past the corner at (10, 0), at (10, 2).
        Assert.Equal(10.0, CType(st(3).Shape, IPoint).X, 6) : Assert.Equal(2.0, CType(st(3).Shape, IPoint).Y, 6)
    End Sub

    <Fact>
    Public Sub PointsConnectToTheirClosestNeighbourAndIntoChains()
        ' Not all on one line: the triangulation needs a triangle.
        ' The chain's ends lie farther apart than the gap (5), which the linear tool would join.
        Dim pIn As IFeatureClass = Make("cp", Pt, "NAME:S", False, Row({10, 10}, "a"), Row({13, 11}, "b"), Row({16, 10}, "c"), Row({60, 15}, "d"))
        ' a to b and b to c are each √(9 + 1) = √10 ≈ 3.16, within 5. a to c is 6, and d is far
        ' from all.
        Dim pLinks As List(Of IFeature) = Feats(PointConnectionTools.ET_ConnectToClosestPoint(pIn, Out("cp_out"), 5, False))
        Assert.True(pLinks.Count >= 2)
        Assert.True(pLinks.All(Function(f) Math.Abs(Len(f) - Math.Sqrt(10)) < 0.000001))
        Dim pChain As List(Of IFeature) = Feats(PointConnectionTools.ETC_ConnectLinearPoints(pIn, Out("cp_chain"), 5, True))
        ' The chain is a-b-c, 2√10 long.
        Assert.Equal(2 * Math.Sqrt(10), pChain.Sum(Function(f) Len(f)), 6)
    End Sub

    <Fact>
    Public Sub PointsAlongOneAxisChainWithinTheGapAndLeaveNoIntermediateClass()
        ' The extent is 30 by 0.1, so its short side is far below the gap (15).
        Dim pIn As IFeatureClass = Make("ax", Pt, "NAME:S", False, Row({10, 10}, "a"), Row({20, 10.1}, "b"), Row({30, 10}, "c"), Row({40, 10.1}, "d"))
        ' The steps are 10 in x and 0.1 in y, so each link is √100.01.
        Dim pChain As List(Of IFeature) = Feats(PointConnectionTools.ETC_ConnectLinearPoints(pIn, Out("ax_chain"), 15, True))
        Assert.Equal(3 * Math.Sqrt(100.01), pChain.Sum(Function(f) Len(f)), 6)
        ' Only the input and the chain remain in the folder, so the tool leaves no working
        ' shapefile behind.
        Assert.Equal({"ax.shp", "ax_chain.shp"}, Directory.GetFiles(m_Folder, "*.shp").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
    End Sub

    <Fact>
    Public Sub TwoPointsFartherApartThanTheCutOffAreNotConnected()
        ' The points lie √(100² + 50²) ≈ 111.8 apart.
        Dim pIn As IFeatureClass = Make("two", Pt, "NAME:S", False, Row({10, 10}, "a"), Row({110, 60}, "b"))
        ' Beyond the cut-off of 20, neither tool writes a link, and the output class is empty
        ' rather than Nothing.
        Assert.Empty(Feats(PointConnectionTools.ET_ConnectToClosestPoint(pIn, Out("two_far"), 20, False)))
        Assert.Empty(Feats(PointConnectionTools.ETC_ConnectLinearPoints(pIn, Out("two_chain"), 20, True)))
        ' With a cut-off of 200, the pair is linked once.
        Assert.Single(Feats(PointConnectionTools.ET_ConnectToClosestPoint(pIn, Out("two_near"), 200, False)))
    End Sub

    <Fact>
    Public Sub AllocateLinksCustomersToTheBestFacilities()
        Dim pFac As IFeatureClass = Make("fac", Pt, "NAME:S", False, Row({0, 0}, "f0"), Row({10, 0}, "f1"), Row({100, 0}, "f2"))
        Dim pCust As IFeatureClass = Make("cus", Pt, "NAME:S", False, Row({1, 0}, "c0"), Row({9, 0}, "c1"), Row({11, 0}, "c2"))
        Dim sMsg As String = ""
        ' Choosing one facility, f1 at (10, 0) serves the customers at 9 + 1 + 1 = 11. f0 would
        ' give 1 + 9 + 11 = 21, and f2 much more.
        Dim pLinks As List(Of IFeature) = Feats(FacilityAllocator.Allocate(pFac, pCust, Out("alloc_ln"), Out("alloc_fac"), 1, "NAME", "", "NAME", 0.0, sMsg))
        Assert.True(pLinks.All(Function(f) CInt(Val(f, "FAC_FID")) = 1))
        Assert.Equal(9.0 + 1 + 1, pLinks.Sum(Function(f) CDbl(Val(f, "DISTANCE"))), 6)
        ' The facility output holds only the chosen facility, with a count of its 3 customers.
        Assert.Equal(3, CInt(Val(Feats(FieldHelper.GetFCFromPath(Out("alloc_fac"))).Single(), "CUSTOMERS")))
    End Sub

    <Fact>
    Public Sub AdvancedMergeGivesOverlapsByPriority()
        Dim pA As IFeatureClass = Make("ma", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"))
        Dim pB As IFeatureClass = Make("mb", Pg, "NAME:S", False, Row({1, 0, 1, 2, 3, 2, 3, 0}, "b"))
        Dim first As List(Of IFeature) = Feats(FeatureMerger.AdvancedMerge(pA, pB, Out("m0"), 0, 0))
        ' Priority 0 keeps A whole (4) and leaves B only its part outside A (2).
        Assert.Equal({4.0, 2.0}, first.Select(Function(f) Math.Round(Area(f), 6)).ToArray())
        Dim second As List(Of IFeature) = Feats(FeatureMerger.AdvancedMerge(pA, pB, Out("m1"), 0, 1))
        ' Priority 1 reverses this: B is whole and A keeps 2.
        Assert.Equal({2.0, 4.0}, second.Select(Function(f) Math.Round(Area(f), 6)).ToArray())
    End Sub

    <Fact>
    Public Sub CleanGapsResolvesOverlaps()
        Dim pIn As IFeatureClass = Make("cg", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"), Row({1, 0, 1, 2, 3, 2, 3, 0}, "b"))
        Dim pClean As List(Of IFeature) = Feats(FeatureMerger.CleanPoly(pIn, Out("cg_clean"), 0.001))
        ' Two 2 by 2 squares that overlap over 1 by 2 cover 4 + 4 - 2 = 6, so the overlap is
        ' counted once.
        Assert.Equal(6.0, pClean.Sum(Function(f) Area(f)), 6)
    End Sub

    <Fact>
    Public Sub CleanGapsWithoutCleaningGivesTheEnclosedGapToANeighbour()
        ' Four rectangles round a 2 x 2 hole, off the axes (the engine takes a 0 coordinate for a
        ' part separator); at 3 the hole is narrower than the tolerance and goes to a neighbour.
        Dim pGap As IFeatureClass = Make("gap", Pg, "NAME:S", False, Row({10, 10, 10, 12, 16, 12, 16, 10}, "b"), Row({10, 14, 10, 16, 16, 16, 16, 14}, "t"),
                                         Row({10, 12, 10, 14, 12, 14, 12, 12}, "l"), Row({14, 12, 14, 14, 16, 14, 16, 12}, "r"))
        Dim sMsg As String = ""
        ' A tolerance of 3 exceeds the hole's width of 2.
        Dim pOut As IFeatureClass = AppPaths.RemSlivers(pGap, Out("gap_out"), 3, sMsg)
        Assert.True(pOut IsNot Nothing, sMsg)
        ' The bottom strip, 12, takes the 4 of the hole and becomes 16. The others keep 12, 4 and
        ' 4.
        Assert.Equal({16.0, 12.0, 4.0, 4.0}, Feats(pOut).Select(Function(f) Math.Round(Area(f), 6)).ToArray())
    End Sub
#End Region

#Region "Polygons (PolygonGeneralizer, PolygonSnapper)"
    ''' <summary>A polygon of corners (x1, y1, x2, y2...) less the holes given the same way.</summary>
    Private Shared Function Holed(ByVal outer As Double(), ParamArray ByVal holes As Double()()) As IGeometry
        ' Turns a flat corner list into a polygon, as Make does but without writing it.
        Dim poly = Function(c As Double()) FeatureClassBuilder2.PolygonFrom(Enumerable.Range(0, c.Length \ 2).Select(Function(k) New Double() {c(2 * k), c(2 * k + 1)}), Nothing)
        Dim g As IGeometry = poly(outer)
        For Each h As Double() In holes
            ' Each hole is subtracted in turn from what is left of the outer polygon.
            g = CType(g, ITopologicalOperator).Difference(poly(h))
        Next
        Return g
    End Function

    <Fact>
    Public Sub CleanPolygonsGivesOverlapsToTheEarlierFeature()
        Dim pIn As IFeatureClass = Make("cpg", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"), Row({1, 0, 1, 2, 3, 2, 3, 0}, "b"))
        Dim pOverlaps As IFeatureClass = Nothing
        ' The earlier feature keeps its full square. The 1 by 2 overlap is written to
        ' Out("cpg_ovl") and returned through pOverlaps.
        Dim f As List(Of IFeature) = Feats(PolygonGeneralizer.CleanPolygons(pIn, Out("cpg_out"), ResourceLoader.GetString(58129), 0.001, ResourceLoader.GetString(54199), True, True, Out("cpg_ovl"), pOverlaps))
        Assert.Equal({4.0, 2.0}, f.Select(Function(x) Math.Round(Area(x), 6)).ToArray())
        Assert.Equal(2.0, Area(Feats(pOverlaps).Single()), 6)
    End Sub

    <Fact>
    Public Sub EliminateMergesTheSelectedSliverIntoItsNeighbourWithTheSameValue()
        ' The sliver shares 10 units with A and 1 with B; the join field sends it to B.
        Dim pIn As IFeatureClass = Make("elm", Pg, "NAME:S,CLS:S", False, Row({0, 0, 0, 10, 10, 10, 10, 0}, "A", "x"), Row({10, 0, 10, 10, 20, 10, 20, 0}, "B", "y"), Row({0, 10, 0, 11, 11, 11, 11, 10}, "S", "y"))
        Dim f As List(Of IFeature) = Feats(PolygonGeneralizer.Eliminate(pIn, Out("elm_out"), ResourceLoader.GetString(58242), 0.0, ResourceLoader.GetString(58424), "NAME = 'S'", "CLS"))
        ' A keeps 100. B absorbs the 11 by 1 sliver: 100 + 11 = 111.
        Assert.Equal({"A 100", "B 111"}, f.Select(Function(x) CStr(Val(x, "NAME")) & " " & Math.Round(Area(x), 6)).ToArray())
    End Sub

    <Fact>
    Public Sub FillPolygonHolesFillsOnlyHolesUpToTheArea()
        ' A 10 by 10 square with a 1 by 1 hole and a 2 by 2 hole.
        Dim pIn As IFeatureClass = FeatureClassBuilder2.WriteShapes(Out("holes"), Pg, New UnknownCoordinateSystem, "NAME:S", {New Object() {Holed({0, 0, 0, 10, 10, 10, 10, 0}, {1, 1, 1, 2, 2, 2, 2, 1}, {5, 5, 5, 7, 7, 7, 7, 5}), "a"}})
        Dim f As IFeature = Feats(PolygonGeneralizer.FillPolygonHoles(pIn, Out("holes_out"), ResourceLoader.GetString(54199), 2, ResourceLoader.GetString(58913), ResourceLoader.GetString(58974))).Single()
        ' Only holes up to area 2 are filled, so the 1 by 1 hole closes and the 4 remains: 100 - 4
        ' = 96.
        Assert.Equal(96.0, Area(f), 6)
    End Sub

    <Fact>
    Public Sub GeneralizeDropsVerticesWithinTheTolerance()
        ' (5, 10.05) lies 0.05 off the top side, within the tolerance of 0.1.
        Dim pIn As IFeatureClass = Make("gen", Pg, "NAME:S", False, Row({0, 0, 0, 10, 5, 10.05, 10, 10, 10, 0}, "a"))
        For Each pOut As IFeatureClass In {FeatureClassBuilder.GeneralizePolygons(pIn, Out("gen_sa"), 0.1, ResourceLoader.GetString(54199)), PolygonGeneralizer.GeneralizePolygons(pIn, Out("gen_ai"), 0.1)}
            ' Both generalizers drop it, leaving four corners and the closing vertex.
            Assert.Equal(5, FeatureClassBuilder2.Vertices(Feats(pOut).Single().Shape).Count)
        Next
        Dim pLine As IFeatureClass = Make("genl", Ln, "NAME:S", False, Row({0, 0, 5, 0.05, 10, 0, 10, 5}, "a"))
        ' (5, 0.05) lies 0.05 off the straight run and is dropped, so 3 vertices remain.
        Assert.Equal(3, FeatureClassBuilder2.Vertices(Feats(FeatureClassBuilder.Generalize(pLine, Out("genl_out"), 0.1, ResourceLoader.Message(54199))).Single().Shape).Count)
    End Sub

    <Fact>
    Public Sub PartitionSplitsPolygonsAlongTheLines()
        Dim pIn As IFeatureClass = Make("prt", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"))
        Dim pCut As IFeatureClass = Make("prtc", Ln, "NAME:S", False, Row({1, -1, 1, 3}, "c"))
        Dim f As List(Of IFeature) = Feats(PolygonGeneralizer.PartitionPolygons(pIn, pCut, Out("prt_out")))
        ' A cut at x = 1 splits the 2 by 2 square into two halves of 2, and each half keeps NAME
        ' "a".
        Assert.Equal({2.0, 2.0}, f.Select(Function(x) Math.Round(Area(x), 6)).ToArray())
        Assert.True(f.All(Function(x) CStr(Val(x, "NAME")) = "a"))
        ' A rectangle 6 by 2 tilted 30 degrees, cut across at 2 and 4 (and a line ending inside): 3 pieces, no .prj and in WGS 84.
        Dim r = Function(c As Double()) Enumerable.Range(0, c.Length \ 2).SelectMany(Function(k) {500000 + c(2 * k) * Math.Cos(Math.PI / 6) - c(2 * k + 1) * Math.Sin(Math.PI / 6), 4649776 + c(2 * k) * Math.Sin(Math.PI / 6) + c(2 * k + 1) * Math.Cos(Math.PI / 6)}).ToArray()
        ' The line at 5 spans local y -1 to 1, so it ends inside the rectangle and does not cut it
        ' through.
        Dim rows = {Row(r({0, 0, 0, 2, 6, 2, 6, 0}), "a"), Row(r({2, -1, 2, 3}), "c"), Row(r({4, -1, 4, 3}), "c"), Row(r({5, -1, 5, 1}), "c")}
        For Each pair In {({Make("prt2", Pg, "NAME:S", False, rows(0)), Make("prtc2", Ln, "NAME:S", False, rows.Skip(1).ToArray())}), ({MakeClassIn(Wgs84, Out("prt3"), Pg, "NAME:S", False, rows(0)), MakeClassIn(Wgs84, Out("prtc3"), Ln, "NAME:S", False, rows.Skip(1).ToArray())})}
            ' f.Count is 2 after the first partition and 3 after the next, so the outputs go to
            ' "prt_out2" and "prt_out3".
            f = Feats(PolygonGeneralizer.PartitionPolygons(pair(0), pair(1), Out("prt_out" & f.Count)))
            Assert.Equal(3, f.Count)
            ' Three pieces of 2 by 2 each take a third of the 12, so each must exceed total /
            ' 3.01.
            Assert.True(f.All(Function(x) CStr(Val(x, "NAME")) = "a" AndAlso Area(x) > Area(Feats(pair(0)).Single()) / 3.01))
        Next
    End Sub

    <Fact>
    Public Sub AdjacencyListsSharedBordersOnceOrBothWays()
        Dim pIn As IFeatureClass = Make("adj", Pg, "PID:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "p"), Row({2, 0, 2, 2, 4, 2, 4, 0}, "q"), Row({9, 9, 9, 10, 10, 10, 10, 9}, "r"))
        Dim a As IFeature = Feats(PolygonGeneralizer.PolygonAdjacency(pIn, Out("adj1"), "PID")).Single()
        ' p and q share the side at x = 2, 2 long. r touches neither, and the pair is listed once.
        Assert.Equal("p q 2", CStr(Val(a, "ID_1")) & " " & CStr(Val(a, "ID_2")) & " " & CDbl(Val(a, "LENGTH")))
        ' Listed both ways, each of p and q appears once as ID_1.
        Assert.Equal({"p", "q"}, Feats(PolygonGeneralizer.PolygonNeighbors(pIn, Out("adj2"), "PID")).Select(Function(x) CStr(Val(x, "ID_1"))).OrderBy(Function(x) x).ToArray())
    End Sub

    <Fact>
    Public Sub PolygonCharacteristicsAreWrittenRounded()
        Dim pIn As IFeatureClass = Make("pch", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"))
        ' The last argument, 2, is the number of decimals kept.
        Assert.True(PolygonGeneralizer.PolygonCharacteristics(pIn, True, True, 2))
        Dim f As IFeature = Feats(pIn).Single()
        ' CIRCULAR 0.79 matches 4πA / P² = 4π·4 / 64 = π / 4 ≈ 0.785, rounded to two places.
        Assert.Equal({4.0, 8.0, 0.79, 1.0}, {"AREA", "PERIMETER", "CIRCULAR", "DEPTH"}.Select(Function(x) CDbl(Val(f, x))).ToArray())
    End Sub

    <Fact>
    Public Sub SmoothPolygonsCutsTheCorners()
        Dim pIn As IFeatureClass = Make("smp", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"))
        Dim f As IFeature = Feats(PolygonGeneralizer.SmoothPolygonsBS(pIn, Out("smp_out"), ResourceLoader.GetString(59409), 1, 3, 0, 0)).Single()
        ' 3.5 is 4 less four corner triangles of 0.125, that is, triangles with legs of 0.5.
        Assert.Equal(3.5, Area(f), 6)
    End Sub

    <Fact>
    Public Sub PolygonsAndLineEndsSnapWithinTheTolerance()
        ' (2.1, 2.1) lies about 0.14 from the corner (2, 2). (0.1, 1) lies more than 1 from every
        ' corner.
        Dim pRef As IFeatureClass = Make("snr", Pt, "NAME:S", False, Row({2.1, 2.1}, "r"), Row({0.1, 1}, "s"))
        Dim pPg As IFeatureClass = Make("snp", Pg, "NAME:S", False, Row({0, 0, 0, 2, 2, 2, 2, 0}, "a"))
        For Each pOut As IFeatureClass In {PolygonSnapper.SnapPolygons(pPg, pRef, Out("snp_a"), 0.2, True, False, False, ResourceLoader.GetString(54356), False), PolygonSnapper.SnapPolygonBoundaries(pPg, pRef, Out("snp_b"), 0.2, True, False, True)}
            ' Only the corner (2, 2) moves, to (2.1, 2.1). By the shoelace rule the area becomes
            ' 4.2.
            Assert.Equal(4.0 + 0.2, Area(Feats(pOut).Single()), 6)
        Next
        Dim pLn As IFeatureClass = Make("snl", Ln, "NAME:S", False, Row({0, 1, 1, 1, 2, 2}, "l"))
        Dim v = FeatureClassBuilder2.Vertices(Feats(PolygonSnapper.FindEndsForPolylines(pLn, pRef, Out("snl_out"), 0.2, True, False, False, ResourceLoader.GetString(54558), False)).Single().Shape)
        ' The start (0, 1) snaps to (0.1, 1) and the end (2, 2) snaps to (2.1, 2.1). The middle
        ' vertex stays at x = 1.
        Assert.Equal({0.1, 1.0, 2.1}, v.Select(Function(q) Math.Round(q.X, 6)).ToArray())
    End Sub
#End Region

#Region "Lines (FeatureClassBuilder)"
    <Fact>
    Public Sub ContourGapsCloseBetweenEqualLevelsOnly()
        ' Both level-10 pieces, and the level-20 and level-30 pieces, are 0.5 apart, within the
        ' gap of 1.
        Dim pIn As IFeatureClass = Make("ctg", Ln, "ELEV:D", False, Row({0, 0, 5, 0}, 10.0), Row({5.5, 0, 10, 0}, 10.0), Row({0, 5, 4, 5}, 20.0), Row({4.5, 5, 9, 5}, 30.0))
        Dim f As List(Of IFeature) = Feats(FeatureClassBuilder.CleanContourGaps(pIn, Out("ctg_out"), "ELEV", 1))
        ' Only the equal level-10 pieces join, 5 + 0.5 + 4.5 = 10, which leaves 3 features.
        Assert.Equal(3, f.Count)
        Assert.Equal(10.0, Len(f.Single(Function(x) CDbl(Val(x, "ELEV")) = 10)), 6)
    End Sub

    <Fact>
    Public Sub CleanAndRenodeCutLinesWhereTheyCross()
        ' h and v cross at (1, 1); dup repeats h.
        Dim pIn As IFeatureClass = Make("crs", Ln, "NAME:S", False, Row({0, 1, 2, 1}, "h"), Row({1, 0, 1, 2}, "v"), Row({0, 1, 2, 1}, "dup"))
        Dim pRenode As List(Of IFeature) = Feats(FeatureClassBuilder.Renode(pIn, Out("crs_rn")))
        ' Every piece ends at the crossing, so each is 1 long.
        Assert.True(pRenode.All(Function(x) Math.Abs(Len(x) - 1) < 0.000001))
        Dim pDups As IFeatureClass = Nothing
        Dim pClean As List(Of IFeature) = Feats(FeatureClassBuilder.CleanPolylines(pIn, Out("crs_cl"), ResourceLoader.GetString(58129), 0.001, ResourceLoader.GetString(54199), True, True, Out("crs_dup"), pDups))
        ' h and v are each cut in two at the crossing, giving 4 pieces.
        Assert.Equal(4, pClean.Count)
        ' The duplicate line, 2 long, goes to the class returned through pDups.
        Assert.Equal(2.0, Feats(pDups).Sum(Function(x) Len(x)), 6)
    End Sub

    <Fact>
    Public Sub FlipPolylineZTurnsLinesThatRunDownhill()
        ' "down" runs from Z 9 to Z 1; "up" runs from Z 1 to Z 9.
        Dim pIn As IFeatureClass = Make("flp", Ln, "NAME:S", True, Row({0, 0, 9, 5, 0, 1}, "down"), Row({0, 1, 1, 5, 1, 9}, "up"))
        Dim f As List(Of IFeature) = Feats(FeatureClassBuilder.FlipPolylineZ(pIn, Out("flp_out"), False))
        ' After the flip, both lines rise from start to end, so the downhill one was reversed.
        Assert.True(f.All(Function(x) CType(x.Shape, ICurve).FromPoint.Z < CType(x.Shape, ICurve).ToPoint.Z))
    End Sub

    <Fact>
    Public Sub PolylineCharacteristicsAreWritten()
        Dim pIn As IFeatureClass = Make("plc", Ln, "NAME:S", False, Row({0, 0, 3, 4, 6, 0}, "a"))
        Assert.True(FeatureClassBuilder.PolylineDescription(pIn, False, 2))
        Dim f As IFeature = Feats(pIn).Single()
        ' The length is 5 + 5 = 10 over a chord of 6, so SINUOSITY is 10 / 6 ≈ 1.67. AZIMUTH 90 is
        ' the due-east bearing from start to end.
        Assert.Equal({10.0, 3, 1, 1.67, 90.0}, {"LENGTH", "VERTICES", "PARTS", "SINUOSITY", "AZIMUTH"}.Select(Function(x) CDbl(Val(f, x))).ToArray())
    End Sub

    <Fact>
    Public Sub SplitWithAClassCutsAtCrossingsAndNearPoints()
        Dim pIn As IFeatureClass = Make("spl", Ln, "NAME:S", False, Row({0, 0, 10, 0}, "a"))
        Dim pCut As IFeatureClass = Make("splc", Ln, "NAME:S", False, Row({4, -1, 4, 1}, "c"))
        Dim f As List(Of IFeature) = Feats(FeatureClassBuilder.SplitPolylinesWithFeatureClass(pIn, pCut, Out("spl_out"), 0, Nothing, Nothing))
        ' The cut at x = 4 gives pieces of 4 and 6. They are sorted because the order in which
        ' they are written is not checked.
        Assert.Equal({4.0, 6.0}, f.Select(Function(x) Math.Round(Len(x), 6)).OrderBy(Function(x) x).ToArray())
        Dim pPts As IFeatureClass = Make("splp", Pt, "NAME:S", False, Row({7, 0.1}, "p"), Row({7, 3}, "far"))
        ' (7, 0.1) lies within 0.5 and splits the line. (7, 3) is too far to cut it.
        Assert.Equal(2, Feats(FeatureClassBuilder.SplitPolylinesWithFeatureClass(pIn, pPts, Out("spl_pts"), 0.5, Nothing, Nothing)).Count)
    End Sub

    <Fact>
    Public Sub BezierSmoothingPassesThroughTheVertices()
        Dim pIn As IFeatureClass = Make("bez", Ln, "NAME:S", False, Row({0, 0, 2, 2, 4, 0}, "a"))
        Dim v = FeatureClassBuilder2.Vertices(Feats(FeatureClassBuilder.TSplineConversion(pIn, Out("bez_out"), ResourceLoader.sFunName(60282), 4, 4, True, 0, 0)).Single().Shape)
        Assert.True(v.Count > 3)
        ' The smoothed line still passes exactly through the middle vertex (2, 2).
        Assert.Contains(v, Function(q) Math.Abs(q.X - 2) < 0.000000001 AndAlso Math.Abs(q.Y - 2) < 0.000000001)
        ' The line ends on the last input vertex, x = 4.
        Assert.Equal(4.0, v.Last().X, 9)
    End Sub
#End Region

#Region "Surfaces, grids and records (Interpolator, FeatureClassFactory, LineRasterizer, DuplicateFinder)"
    ''' <summary>One TIN triangle on the plane z = x.</summary>
    Private Function Plane() As IFeatureClass
        ' Vertices (0,0,0), (0,10,0) and (10,0,10), so z = x everywhere. The random suffix gives
        ' each call its own file.
        Return Make("tin" & Guid.NewGuid().ToString("N").Substring(0, 6), Pg, "NAME:S", True, Row({0, 0, 0, 0, 10, 0, 10, 0, 10}, "t"))
    End Function

    <Fact>
    Public Sub TinGivesZContoursAndSlopes()
        Dim pPts As IFeatureClass = Make("izp", Pt, "NAME:S", False, Row({4, 2}, "in"), Row({40, 2}, "out"))
        ' (40, 2) lies off the triangle and is left out. (4, 2) lies on it, and z = x gives 4.
        Dim p As IPoint = CType(Feats(Interpolator.InterpolateZforPoints(pPts, Plane(), Out("izp_out"))).Single().Shape, IPoint)
        Assert.Equal(4.0, p.Z, 6)
        Dim c As List(Of IFeature) = Feats(Interpolator.InterpolateContours(Plane(), Out("ctr"), 0, 5, False))
        ' The level-5 contour runs along x = 5 from y = 0 to the hypotenuse x + y = 10 at y = 5,
        ' so it is 5 long.
        Assert.Equal(5.0, Len(c.Single(Function(x) CDbl(Val(x, "CONTOUR")) = 5)), 6)
        Dim t As IFeature = Feats(Interpolator.AnalyzeTIN(Plane(), Out("atin"), True, True, True, True, 315, 45, True, Nothing, False)).Single()
        ' z rises by 1 for each 1 in x, so the slope is atan 1 = 45 degrees.
        Assert.Equal(45.0, CDbl(Val(t, "SLOPE")), 3)
        ' Downhill points to −x, which is west, or 270 degrees.
        Assert.Equal(270.0, CDbl(Val(t, "ASPECT")), 3)
    End Sub

    <Fact>
    Public Sub GridsAndUniformPointsCoverTheArea()
        Dim pEnv As IEnvelope = New Envelope
        pEnv.PutCoords(0, 0, 4, 2)
        Dim g As List(Of IFeature) = Feats(FeatureClassFactory.VectorGridExtent(Out("grid"), pEnv, New UnknownCoordinateSystem, "Polygons", 1, 1))
        ' A 4 by 2 extent in cells of 1 gives 8 cells.
        Assert.Equal(8, g.Count)
        Assert.Equal(8.0, g.Sum(Function(x) Area(x)), 6)
        Assert.Equal(8, Feats(FeatureClassFactory.VectorGridExtent(Out("gridp"), pEnv, New UnknownCoordinateSystem, "Points", 1, 1)).Count)
        Dim t As List(Of IFeature) = Feats(FeatureClassFactory.CreateTilesFCFromExtent(Out("tiles"), pEnv, New UnknownCoordinateSystem, ResourceLoader.sFunName(60875), ResourceLoader.sFunName(59712), 1, ResourceLoader.sFunName(57645)))
        ' A hexagon of side 1 has area 3√3 / 2 = 1.5√3.
        Assert.True(t.Count >= 8 AndAlso t.All(Function(x) Math.Abs(Area(x) - 1.5 * Math.Sqrt(3)) < 0.000001))
        ' The hexagons cover at least the extent's 8.
        Assert.True(t.Sum(Function(x) Area(x)) >= 8)
        Assert.All(Feats(FeatureClassFactory.CreateTilesFCFromExtent(Out("tilesa"), pEnv, New UnknownCoordinateSystem, ResourceLoader.sFunName(60875), ResourceLoader.sFunName(61018), 4, ResourceLoader.sFunName(57685))), Sub(x) Assert.Equal(4.0, Area(x), 6))
        Dim pIn As IFeatureClass = Make("upp", Pg, "NAME:S", False, Row({0, 0, 0, 10, 10, 10, 10, 0}, "a"))
        Dim u As List(Of IFeature) = Feats(FeatureClassFactory.UniformPointsInPolygons(pIn, Out("upp_out"), "", 25, "Fixed in degrees, Clockwise from North", 0, "", 1))
        ' The point count may fall short of the 25 asked for.
        Assert.InRange(u.Count, 9, 25)
        ' Every point stays 1 or more inside the 0 to 10 square.
        Assert.True(u.All(Function(x) CType(x.Shape, IPoint).X >= 1 AndAlso CType(x.Shape, IPoint).X <= 9))
    End Sub

    <Fact>
    Public Sub PolygonPointFarthestInsideAndDuplicateMarks()
        Dim pIn As IFeatureClass = Make("ins", Pg, "NAME:S", False, Row({0, 0, 0, 2, 6, 2, 6, 0}, "a"), Row({10, 0, 10, 1, 11, 1, 11, 0}, "a"))
        Dim f As IFeature = Feats(LineRasterizer.FeatureToPointExec(pIn, Out("ins_out"), ResourceLoader.GetString(54444), ResourceLoader.GetString(54481), 20000)).First()
        ' The point farthest inside the 6 by 2 rectangle lies on its midline, y = 1, at distance 1
        ' from its long sides.
        Assert.Equal(1.0, CType(f.Shape, IPoint).Y, 1)
        Assert.Equal(1.0, CDbl(Val(f, "RADIUS")), 1)
        Assert.True(DuplicateFinder.MarkDuplicates(pIn, "NAME", False, ResourceLoader.GetString(62355)))
        ' Shapefile field names are capped at 10 characters, so the field is read under the first
        ' 10 of its name. The first "a" gets 0 and the repeat gets 1.
        Assert.Equal({0, 1}, Feats(pIn).Select(Function(x) CInt(Val(x, Left(ResourceLoader.GetString(62355), 10)))).ToArray())
    End Sub
#End Region

End Class
