Imports System.IO
Imports App
Imports JalneVik
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The sampling and grid jobs: each builder called as its wizard, or its tool's Execute
''' after the key check, calls it, with the arguments and hidden-text ids that caller passes, on a
''' 10 x 5 rectangle, a 30 x 10 extent and two polylines of lengths 20 and 50.
''' </summary>
Public Class SamplingJobsTests

    Private ReadOnly m_Folder As String = NewFolder("smp")
    Private ReadOnly m_Rect As IFeatureClass = MakeClass(Path.Combine(m_Folder, "rect.shp"), Pg, "ID:I", False, Row({0, 0, 0, 5, 10, 5, 10, 0}, 42))
    Private ReadOnly m_Lines As IFeatureClass = MakeClass(Path.Combine(m_Folder, "lines.shp"), Ln, "ID:I", False, Row({0, 0, 20, 0}, 7), Row({0, 10, 50, 10}, 8))

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    Private Shared Function Extent(ByVal x1 As Double, ByVal y1 As Double) As IEnvelope
        Dim pEnv As IEnvelope = New Envelope
        pEnv.PutCoords(0, 0, x1, y1)
        Return pEnv
    End Function

    ''' <summary>Each feature's point (or envelope corners) as rounded text, in order.</summary>
    Private Shared Function Where(ByVal pFC As IFeatureClass) As List(Of String)
        Return Feats(pFC).Select(Function(f) If(TypeOf f.Shape Is IPoint, Math.Round(CType(f.Shape, IPoint).X, 6) & " " & Math.Round(CType(f.Shape, IPoint).Y, 6), String.Join(" ", {f.Shape.Envelope.XMin, f.Shape.Envelope.YMin, f.Shape.Envelope.XMax, f.Shape.Envelope.YMax}.Select(Function(d) Math.Round(d, 6))))).ToList()
    End Function

    Private Shared Function Area(ByVal f As IFeature) As Double
        Return Math.Abs(CType(f.Shape, IArea).Area)
    End Function

    <Fact>
    Public Sub PointGridLaysPointsOutInTheChosenPattern()
        ' The wizard: square (60890) and triangle (60903) pass 0 as the Y spacing.
        Assert.Equal({"5 5", "15 5", "25 5"}, Where(FeatureClassFactory.CreatePointGrid(Out("sq"), Extent(30, 10), New UnknownCoordinateSystem, ResourceLoader.GetString(60890), 10.0, 0.0)))
        Assert.Equal({"5 5", "15 5", "25 5", "10 15", "20 15", "30 15"}, Where(FeatureClassFactory.CreatePointGrid(Out("tri"), Extent(30, 20), New UnknownCoordinateSystem, ResourceLoader.GetString(60903), 10.0, 0.0)))
        ' The origin tool: rectangle (55801), cell width, height, rows, columns, origin X, Y.
        Dim pRect As IFeatureClass = FeatureClassFactory.CreateIndexGrid(Out("rc"), New UnknownCoordinateSystem, ResourceLoader.GetString(55801), 10, 5, 2, 3, 0, 0)
        Assert.Equal(esriGeometryType.esriGeometryPoint, pRect.ShapeType)
        Assert.Equal({"5 2.5", "15 2.5", "25 2.5", "5 7.5", "15 7.5", "25 7.5"}, Where(pRect))
    End Sub

    <Fact>
    Public Sub StationLinesStandEveryStationOnTheChosenSide()
        ' The wizard passes LEFT / RIGHT in capitals; left of an eastward line is north of it.
        Dim pLeft = Feats(BufferBuilder.StationLines(m_Lines, Out("left"), 10, "LEFT", ResourceLoader.GetString(94100), 2.0))
        Assert.Equal(3 + 6, pLeft.Count)
        Assert.All(pLeft, Sub(f) Assert.Equal(2.0, f.Shape.Envelope.Height, 6))
        Assert.All(pLeft, Sub(f) Assert.Contains(Math.Round(f.Shape.Envelope.YMin, 6), {0.0, 10.0}))
        ' The tool: station distance, side (55829 right), length mode, then its optional length, 0 when empty.
        Dim sMode As String = Left(ResourceLoader.GetString(56010), 1)
        Dim pRight = Feats(BufferBuilder.ETStationLines(m_Lines, Out("right"), 5, ResourceLoader.GetString(55829), sMode, 3))
        Assert.Equal(5 + 11, pRight.Count)
        Assert.All(pRight, Sub(f) Assert.Equal(3.0, f.Shape.Envelope.Height, 6))
        Assert.All(pRight, Sub(f) Assert.Contains(Math.Round(f.Shape.Envelope.YMax, 6), {0.0, 10.0}))
        Assert.Equal(16, Feats(BufferBuilder.ETStationLines(m_Lines, Out("empty"), 5, ResourceLoader.GetString(55840), sMode, 0)).Count)
    End Sub

    <Fact>
    Public Sub PointsAlongPolylinesGoToTheChosenSide()
        ' The tool passes distance, the side parameter (55840 both, 55820 left, 55829 right), offset.
        Dim ys = Function(sName As String, iSide As Integer) Feats(OutputBuilder.GetPointsAlongLinesFC(m_Lines, Out(sName), 10, ResourceLoader.GetString(iSide), 1)).Select(Function(f) Math.Round(CType(f.Shape, IPoint).Y - If(CType(f.Shape, IPoint).Y > 5, 10, 0), 6)).Distinct().OrderBy(Function(y) y).ToList()
        Assert.Equal({-1.0}, ys("r", 55829))
        Assert.Equal({1.0}, ys("l", 55820))
        Assert.Equal({-1.0, 1.0}, ys("b", 55840))
    End Sub

    <Fact>
    Public Sub RandomPointsToolsTakeTheSeedAndTheIdField()
        ' The tools' seed (7, 30) is no distance to the boundary or to the line ends; the same seed gives the same points.
        Dim sLabel As String = ResourceLoader.GetString(155425)
        Dim inPoly = Function(sName As String) FeatureClassFactory.CreateRandomPoints(m_Rect, Out(sName), "", 5, 0, 0, 5, sLabel, sIdField:="ID", vSeed:=7.0)
        Dim p1 = Feats(inPoly("rp1"))
        Assert.Equal(5, p1.Count)
        Assert.All(p1, Sub(f) Assert.Equal(42, CInt(Val(f, "SOURCE_ID"))))
        Assert.Equal(Where(inPoly("rp2")), Where(inPoly("rp3")))
        Dim onLine = Function(sName As String) FeatureClassFactory.CreateRandomPointsOnPolyline(m_Lines, Out(sName), "", 3, 0, 3, sLabel, sIdField:="ID", vSeed:=30.0)
        Dim l1 = Feats(onLine("rl1"))
        Assert.Equal({7, 7, 7, 8, 8, 8}, l1.Select(Function(f) CInt(Val(f, "SOURCE_ID"))))
        Assert.Equal(Where(onLine("rl2")), Where(onLine("rl3")))
    End Sub

    <Fact>
    Public Sub RandomPointsToolsWithAnEmptySeedGiveOtherPointsEachRun()
        ' The tools pass an empty seed as 0.
        Dim sLabel As String = ResourceLoader.GetString(155425)
        Dim inPoly = Function(sName As String) Where(FeatureClassFactory.CreateRandomPoints(m_Rect, Out(sName), "", 5, 0, 0, 5, sLabel, sIdField:="ID", vSeed:=0.0))
        Assert.NotEqual(inPoly("rp0a"), inPoly("rp0b"))
        Dim onLine = Function(sName As String) Where(FeatureClassFactory.CreateRandomPointsOnPolyline(m_Lines, Out(sName), "", 3, 0, 3, sLabel, sIdField:="ID", vSeed:=0.0))
        Assert.NotEqual(onLine("rl0a"), onLine("rl0b"))
    End Sub

    <Fact>
    Public Sub UniformPointsToolAppliesTheDistributionMethod()
        Dim pIn As IFeatureClass = MakeClass(Out("upp"), Pg, "W:D", False, Row({0, 0, 0, 10, 10, 10, 10, 0}, 1.0), Row({20, 0, 20, 10, 30, 10, 30, 0}, 2.0))
        ' weight field, count, method, MaxPOI, count field, MinPOI: MINMAX spreads weights 1 and 2 over 4 to 16.
        Dim pMinMax = Feats(FeatureClassFactory.CYVOVOUniformPointsinPolygon(pIn, Out("mm"), "W", 0, "MINMAX", 16, "", 4))
        Assert.Equal({4, 16}, pMinMax.GroupBy(Function(f) CInt(Val(f, "SOURCE_ID"))).OrderBy(Function(g) g.Key).Select(Function(g) g.Count()))
        ' POI2_SQRT: the square root of the weight squared, at least MinPOI 4.
        Assert.Equal(8, Feats(FeatureClassFactory.CYVOVOUniformPointsinPolygon(pIn, Out("sq"), "W", 0, "POI2_SQRT", 0, "", 4)).Count)
        ' No weight field: the count in each polygon.
        Assert.Equal(8, Feats(FeatureClassFactory.CYVOVOUniformPointsinPolygon(pIn, Out("n"), "", 4, "MINMAX", 0, "", 0)).Count)
        ' MINMAX over MinPOI 1 to MaxPOI 20: the lighter polygon still gets its one point, the heavier 20.
        Assert.Equal({1, 20}, Feats(FeatureClassFactory.CYVOVOUniformPointsinPolygon(pIn, Out("mm1"), "W", 0, "MINMAX", 20, "", 1)).GroupBy(Function(f) CInt(Val(f, "SOURCE_ID"))).OrderBy(Function(g) g.Key).Select(Function(g) g.Count()))
    End Sub

    <Fact>
    Public Sub UniformPointsToolSpreadsOneOrTwoPointsOverTheSquare()
        ' What Execute passes with no weight field: count 1 (or 2), method, MaxPOI 0, no count field, MinPOI 0.
        Dim pIn As IFeatureClass = MakeClass(Out("up1"), Pg, "ID:I", False, Row({0, 0, 0, 10, 10, 10, 10, 0}, 1))
        Assert.Equal({"5 5"}, Where(FeatureClassFactory.CYVOVOUniformPointsinPolygon(pIn, Out("one"), "", 1, "MINMAX", 0, "", 0)))
        Assert.Equal({"2.5 2.5", "7.5 7.5"}, Where(FeatureClassFactory.CYVOVOUniformPointsinPolygon(pIn, Out("two"), "", 2, "MINMAX", 0, "", 0)))
    End Sub

    <Fact>
    Public Sub SquareGridsToolCutsCellsToThePolygon()
        ' ID field, size, units, width, width field, rotated rectangles.
        Dim pCells = Feats(FeatureClassFactory.CreateSquareGridFromPolygon(m_Rect, Out("cells"), "ID", 0.004, "Kilometers", 0, "", False))
        Assert.Equal(50.0, pCells.Sum(Function(f) Area(f)), 6)
        Assert.All(pCells, Sub(f) Assert.True(f.Shape.Envelope.YMin >= -0.000001 AndAlso f.Shape.Envelope.YMax <= 5.000001))
        Assert.All(pCells, Sub(f) Assert.Equal(42, CInt(Val(f, "SOURCE_ID"))))
        ' A 10 x 5 rectangle turned by 30 degrees, cells 5 wide and 2.5 high along its long side: four whole cells.
        Dim c As Double = Math.Cos(Math.PI / 6), s As Double = Math.Sin(Math.PI / 6)
        Dim pTurned As IFeatureClass = MakeClass(Out("turned"), Pg, "ID:I", False, Row({0, 0, -5 * s, 5 * c, 10 * c - 5 * s, 10 * s + 5 * c, 10 * c, 10 * s}, 1))
        Dim pRot = Feats(FeatureClassFactory.CreateSquareGridFromPolygon(pTurned, Out("rot"), "", 2.5, "Meters", 5, "", True))
        Assert.Equal(4, pRot.Count)
        Assert.All(pRot, Sub(f) Assert.Equal(12.5, Area(f), 6))
    End Sub

    <Fact>
    Public Sub CreateTilesExtentToolCoversTheExtentWithTiles()
        ' What Execute passes (its codes fall back to the layout 60890, units 59712 lower left, size as an area 57685), size.
        Dim pTiles As IFeatureClass = FeatureClassFactory.CreateTilesExtent(Out("tx"), Extent(30, 10), New UnknownCoordinateSystem, ResourceLoader.GetString(60890), ResourceLoader.GetString(59712), 100, ResourceLoader.GetString(57685))
        Assert.Equal(esriGeometryType.esriGeometryPolygon, pTiles.ShapeType)
        Assert.Equal({"0 0 10 10", "10 0 20 10", "20 0 30 10"}, Where(pTiles))
    End Sub

    <Fact>
    Public Sub CreateTilesExtentApiGivesTheLayoutOfTheSizeMode()
        ' ETGWCore.CreateTilesExtent: layout, lower left 59712, size, size mode.
        Dim tiles = Function(sName As String, iLayout As Integer, dSize As Double, iMode As Integer) Feats(FeatureClassFactory.CreateTilesFCFromExtent(Out(sName), Extent(30, 10), New UnknownCoordinateSystem, ResourceLoader.GetString(iLayout), ResourceLoader.GetString(59712), dSize, ResourceLoader.GetString(iMode)))
        ' Hexagons (60875) of edge length (57645) 10; triangles (60903) of side 10 by their diameter (57664) 20 / sqrt 3, covering the extent; squares (60890) of diagonal 10 sqrt 2.
        Assert.All(tiles("hx", 60875, 10, 57645), Sub(f) Assert.Equal(150 * Math.Sqrt(3), Area(f), 6))
        Dim pTri = tiles("tr", 60903, 20 / Math.Sqrt(3), 57664)
        Assert.All(pTri, Sub(f) Assert.Equal(25 * Math.Sqrt(3), Area(f), 6))
        Assert.Equal(300.0, pTri.Sum(Function(f) Math.Abs(CType(CType(f.Shape, ITopologicalOperator).Intersect(FeatureClassFactory.Cell(0, 0, 30, 10), esriGeometryDimension.esriGeometry2Dimension), IArea).Area)), 6)
        Assert.All(tiles("sq", 60890, 10 * Math.Sqrt(2), 57664), Sub(f) Assert.Equal(100.0, Area(f), 6))
    End Sub

    <Fact>
    Public Sub CreateTilesOriginToolGivesTheChosenShapeOfTheGivenSize()
        ' The tool's choices (square, hexagon, diamond), origin, columns, rows, size format, size, orientation.
        Dim tiles = Function(sName As String, sShape As String, sOrientation As String) Feats(FeatureClassFactory.CreateTileGridOrigin(Out(sName), New UnknownCoordinateSystem, sShape, 0, 0, 2, 2, ET_RES.strOptionDecimalDegrees, 10, sOrientation))
        ' Side 10: squares of 100, hexagons of 150 times the square root of 3, diamonds of 100 standing on a corner.
        Dim pSquares = tiles("sq", ET_RES.strOptionSquare, ET_RES.strInputOrientationTip2)
        Assert.Equal(4, pSquares.Count)
        Assert.All(pSquares, Sub(f) Assert.Equal(100.0, Area(f), 6))
        Assert.All(tiles("hx", ET_RES.strOptionHexagon, ET_RES.strInputOrientationTip3), Sub(f) Assert.Equal(150 * Math.Sqrt(3), Area(f), 6))
        Assert.All(tiles("dm", ET_RES.strOptionDiamond, ET_RES.strInputOrientationTip2), Sub(f) Assert.Equal({100.0, Math.Round(10 * Math.Sqrt(2), 6)}, {Math.Round(Area(f), 6), Math.Round(f.Shape.Envelope.Width, 6)}))
        ' Centre to side 10 (Tip1): squares of side 20.
        Assert.All(tiles("sq1", ET_RES.strOptionSquare, ET_RES.strInputOrientationTip1), Sub(f) Assert.Equal(400.0, Area(f), 6))
    End Sub

End Class
