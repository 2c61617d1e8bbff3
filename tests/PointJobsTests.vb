Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The point jobs: dispersing, snapping points and polyline ends, and regular
''' polygons and rectangles around points, each builder called with the arguments its wizard, its
''' tool's Execute (after the key check) or its API method passes.
''' </summary>
Public Class PointJobsTests

    Private ReadOnly m_Folder As String = NewFolder("pjt")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    Private Function Make(ByVal sName As String, ByVal eType As esriGeometryType, ByVal sFields As String, ByVal bZ As Boolean, ParamArray ByVal rows As Object()()) As IFeatureClass
        Return MakeClass(Out(sName), eType, sFields, bZ, rows)
    End Function

    ''' <summary>The vertices of each feature as rounded "x y" (and " z" when asked) text.</summary>
    Private Shared Function Where(ByVal pFC As IFeatureClass, Optional ByVal bZ As Boolean = False) As List(Of String)
        Return Feats(pFC).Select(Function(f) String.Join(", ", FeatureClassBuilder2.Vertices(f.Shape).Select(Function(q) Math.Round(q.X, 6) & " " & Math.Round(q.Y, 6) & If(bZ, " " & Math.Round(q.Z, 6), "")))).ToList()
    End Function

    Private Shared Function Area(ByVal pFC As IFeatureClass) As Double
        Return Math.Round(Math.Abs(CType(Feats(pFC).Single().Shape, IArea).Area), 6)
    End Function

    <Fact>
    Public Sub DisperseSpreadsAtRandomOrOnARingAsTheCallerAsks()
        Dim pIn As IFeatureClass = Make("dp", Pt, "NAME:S", False, Row({10, 0}, "a"), Row({10, 0}, "b"), Row({10, 0}, "c"), Row({30, 30}, "d"))
        ' The wizard passes False for Random: each point somewhere within the distance, not all on the ring.
        Dim d = Feats(OutputBuilder.createDispersedPointLayer(pIn, Out("dp_rnd"), 2.0, False)).Take(3).Select(Function(f) Math.Sqrt((CType(f.Shape, IPoint).X - 10) ^ 2 + CType(f.Shape, IPoint).Y ^ 2)).ToList()
        Assert.True(d.All(Function(x) x <= 2.0) AndAlso d.Any(Function(x) x < 1.999999), String.Join(" ", d))
        Assert.Equal("12 0", Where(OutputBuilder.createDispersedPointLayer(pIn, Out("dp_reg"), 2.0, True))(0))
        ' The tool passes True for its geodesic method: on geographic coordinates the distance is in metres.
        Dim pGeo As IFeatureClass = FeatureClassBuilder2.WriteShapes(Out("dp_geo"), Pt, New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984), "NAME:S", {New Object() {FeatureClassBuilder2.NewPoint(10, 60), "a"}, New Object() {FeatureClassBuilder2.NewPoint(10, 60), "b"}})
        Assert.Equal("12 60", Where(OutputBuilder.DisperseFC(pGeo, Out("dp_planar"), 2.0, False))(0))
        Assert.Equal("10.000036 60", Where(OutputBuilder.DisperseFC(pGeo, Out("dp_geodesic"), 2.0, True))(0))
    End Sub

    <Fact>
    Public Sub SnapPointsGoesToTheTargetsChosen()
        Dim pPts As IFeatureClass = Make("sp", Pt, "NAME:S", True, Row({1, 4, 0}, "a"))
        Dim pRef As IFeatureClass = Make("sp_ref", Ln, "NAME:S", True, Row({0, 5, 10, 9, 5, 19}, "r"))
        ' The wizard: SNAP_EDGE passes False, True; Snap Z takes the reference's Z there.
        Assert.Equal({"1 5 11"}, Where(PolygonSnapper.SnapPoints2Points(pPts, pRef, Out("sp_e"), 3, False, True, True), True))
        Assert.Equal({"0 5 0"}, Where(PolygonSnapper.SnapPoints2Points(pPts, pRef, Out("sp_ve"), 3, True, True, False), True))
        ' The tool: Copy Line Vertices keeps a line's reference to its vertices.
        Dim pFar As IFeatureClass = Make("sp_far", Pt, "NAME:S", False, Row({5, 4}, "a"))
        Assert.Equal({"5 5"}, Where(PolygonSnapper.GPSnapPointsFunction(pFar, pRef, Out("sp_t0"), 3, False, False, False)))
        Assert.Equal({"5 4"}, Where(PolygonSnapper.GPSnapPointsFunction(pFar, pRef, Out("sp_t1"), 3, False, True, False)))
    End Sub

    <Fact>
    Public Sub SnapPolylinesReadsTheWizardsTargetsAndTheToolsOwnOptions()
        Dim pLn As IFeatureClass = Make("sl", Ln, "NAME:S", True, Row({5, 0, 0, 5, 4.6, 0}, "a"))
        Dim pRef As IFeatureClass = Make("sl_ref", Ln, "NAME:S", True, Row({0, 5, 10, 9, 5, 19}, "r"))
        Dim snapEnd = Function(sName As String, bV As Boolean, bE As Boolean, bZ As Boolean) Where(PolygonSnapper.SnapPolylines(pLn, pRef, Out(sName), 1, bV, bE, True, "END", bZ), True).Single().Split(","c).Last().Trim()
        ' The wizard's Edge and Vertex (True, True), Edge Only (False, True) and Vertex (True, False).
        Assert.Equal("5 5 15", snapEnd("sl_ve", True, True, True))
        Assert.Equal("5 5 0", snapEnd("sl_e", False, True, False))
        Assert.Equal("5 4.6 0", snapEnd("sl_v", True, False, False))
        ' Its vertex modes: Vertex (False, END), Node (False, EDGE_END: the reference's ends only), Inserted Vertices (True, END).
        Dim pBent As IFeatureClass = Make("sl_bent", Ln, "NAME:S", False, Row({0, 5, 5.3, 2, 5.5, 5, 9, 5}, "r"))
        Dim pFlat As IFeatureClass = Make("sl_flat", Ln, "NAME:S", False, Row({5, 0, 5, 4.6}, "a"))
        Dim modes = Function(sName As String, bInsert As Boolean, sMode As String) Where(PolygonSnapper.SnapPolylines(pFlat, pBent, Out(sName), 1, True, False, bInsert, sMode, False)).Single()
        Assert.Equal("5 0, 5.5 5", modes("sl_mv", False, "END"))
        Assert.Equal("5 0, 5 4.6", modes("sl_mn", False, "EDGE_END"))
        Assert.Equal("5 0, 5.3 2, 5.5 5", modes("sl_mi", True, "END"))
        ' The tool: IgnorePseudos leaves the end two lines share; the lone end goes to the vertex.
        Dim pNet As IFeatureClass = Make("sl_net", Ln, "NAME:S", False, Row({1, 4.6, 1, 0}, "a"), Row({1, 4.6, -3, 4.6}, "b"), Row({4, 4.5, 4, 0}, "c"))
        Dim pVx As IFeatureClass = Make("sl_vx", Ln, "NAME:S", False, Row({0, 5, 1, 5, 4, 5, 9, 5}, "r"))
        Assert.Equal({"1 4.6, 1 0", "1 4.6, -3 4.6", "4 5, 4 0"}, Where(PolygonSnapper.SnapPolylines(pNet, pVx, Out("sl_tool"), 1, True, False, False, ResourceLoader.GetResourcesEnglish(54558), False)))
    End Sub

    <Fact>
    Public Sub RegularPolygonsTakeTheSizeAsEachCallerMeansIt()
        Dim pIn As IFeatureClass = Make("rp", Pt, "NAME:S", False, Row({10, 10}, "a"))
        ' The wizard: the maximum width, and the polyline type writes outlines.
        Assert.Equal(2.0, Feats(OutputBuilder.RegularPolygonsAroundPoints(pIn, Out("rp_w"), 4, "ESRIGEOMETRYPOLYGON", 2, False, "", 0)).Single().Shape.Envelope.Width, 6)
        Assert.Equal(esriGeometryType.esriGeometryPolyline, OutputBuilder.RegularPolygonsAroundPoints(pIn, Out("rp_l"), 4, "ESRIGEOMETRYPOLYLINE", 2, False, "", 0).ShapeType)
        ' The tool: the distance to the corners (Apex) or to the edge midpoints (Midpoint).
        Assert.Equal({8.0, 16.0}, {"Apex", "Midpoint"}.Select(Function(s) Area(OutputBuilder.RegularFeaturesPolygon(pIn, Out("rp_" & s), 4, s, 0, False, "", 2))))
        ' The API: the size as the diameter (57664) or the area (57685).
        Assert.Equal({4.5, 3.0}, {57664, 57685}.Select(Function(i) Area(OutputBuilder.CreateRegularPolygonsFC(pIn, Out("rp_" & i), 4, ResourceLoader.GetString(i), 3, False, "", 0))))
    End Sub

    <Fact>
    Public Sub RectanglesTakeTheFieldsTheWizardAndTheToolName()
        Dim pIn As IFeatureClass = Make("rc", Pt, "W:D,H:D,A:D", False, Row({10, 10}, 4.0, 2.0, 90.0))
        Dim box = Function(pFC As IFeatureClass) String.Join(" ", {Feats(pFC).Single().Shape.Envelope}.SelectMany(Function(e) {e.XMin, e.YMin, e.XMax, e.YMax}).Select(Function(d) Math.Round(d, 6)))
        ' The wizard: each size from the field named when its box is checked.
        Assert.Equal("9 8 11 12", box(OutputBuilder.RectanglesAroundPoints(pIn, Out("rc_w"), 0, True, "W", 0, True, "H", 0, True, "A", "Center")))
        ' The tool: the output second, the fields, then its lower left corner (63444).
        Assert.Equal("8 10 10 14", box(OutputBuilder.CreateRectanglesFromPoints(pIn, Out("rc_t"), 0, True, "W", 0, True, "H", 0, True, "A", ResourceLoader.GetString(63444))))
    End Sub
End Class
