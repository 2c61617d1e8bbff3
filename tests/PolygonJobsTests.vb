Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The polygon jobs (aggregate, clean gaps, transfer, dissolve rules, characteristics,
''' eliminate) through the builders their wizards and tools call, with the arguments those pass, on
''' small classes; and more (shapes at the origin, eliminate's merge types, clean gaps
''' without the TIN).
''' </summary>
Public Class PolygonJobsTests

    Private ReadOnly m_Folder As String = NewFolder("pgj")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    Private Shared Function Area(ByVal f As IFeature) As Double
        Return Math.Round(Math.Abs(CType(f.Shape, IArea).Area), 6)
    End Function

    ''' <summary>Four polygons round an enclosed 0.2 x 8 gap (x 110..110.2, y 101..109).</summary>
    Private Function FourAroundAGap() As IFeatureClass
        Return MakeClass(Out("gap"), Pg, "NAME:S", False, Row(Rect(100, 101, 110, 109), "L"), Row(Rect(110.2, 101, 120.2, 109), "R"),
                         Row(Rect(100, 100, 120.2, 101), "B"), Row(Rect(100, 109, 120.2, 110), "T"))
    End Function

    ''' <summary>Two 10 x 10 squares 1 apart and one far off, aggregated at 2 (the tool's call): the near two join, with the attributes of the first.</summary>
    <Fact>
    Public Sub AggregateJoinsPolygonsCloserThanTheDistanceAndKeepsAttributes()
        Dim pIn As IFeatureClass = MakeClass(Out("agg"), Pg, "NAME:S", False, Row(Rect(100, 100, 110, 110), "A"), Row(Rect(111, 100, 121, 110), "B"), Row(Rect(200, 200, 210, 210), "C"))
        Dim sMsg As String = ""
        Dim f As List(Of IFeature) = Feats(AppPaths.AggregatePolygon(pIn, Out("agg_out"), 2, 0, sMsg))
        Assert.Equal({"A 210", "C 100"}, f.Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
    End Sub

    ''' <summary>The aggregate wizard's call (distance 2, area 0) on squares with ID 1..3: the far one comes out alone with its own ID.</summary>
    <Fact>
    Public Sub AggregateKeepsTheIdOfTheInputPolygon()
        Dim pIn As IFeatureClass = MakeClass(Out("aid"), Pg, "ID:I", False, Row(Rect(100, 100, 110, 110), 1), Row(Rect(111, 100, 121, 110), 2), Row(Rect(200, 200, 210, 210), 3))
        Dim sMsg As String = ""
        Assert.Equal({1, 3}, Feats(AppPaths.CreateOverlappingRegionsOrSplitAreas(pIn, Out("aid_out"), 2, 0, sMsg)).Select(Function(x) CInt(Val(x, "ID"))).ToArray())
    End Sub

    ''' <summary>The default clean gaps (the wizard's box unticked) at 0.5: the four polygons, the gap given to the one with the longest border.</summary>
    <Fact>
    Public Sub CleanGapsGivesAGapNarrowerThanTheToleranceToANeighbour()
        Dim sMsg As String = ""
        Dim f As List(Of IFeature) = Feats(AppPaths.getCleanGapsfClass(FourAroundAGap(), Out("gap_out"), 0.5, sMsg))
        Assert.Equal({"L 81.6", "R 80", "B 20.2", "T 20.2"}, f.Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
    End Sub

    ''' <summary>
    ''' The default clean gaps (the wizard's call) on four polygons round a 0.2 x 0.2 gap, each corner
    ''' on the next one's edge and no vertex shared, in UTM 33N and in WGS 84 (there the corners lie
    ''' about 1e-11 degree off the edges, within the XY tolerance): the gap is filled in both (area in UTM).
    ''' </summary>
    <Fact>
    Public Sub CleanGapsFillsTheGapWhereShapesMeetWithinTheXYTolerance()
        Dim rows = {Rect(65.3, 22.3, 80.2, 40), Rect(80.2, 23.4, 94.5, 40.2), Rect(80, 40.2, 93.7, 59.6), Rect(69, 40, 80, 56.6)}.Select(Function(r, k) Row(r.Select(Function(c, i) c + If(i Mod 2 = 0, 500000, 4649776)).ToArray(), k + 1)).ToArray()
        For Each pSR As ISpatialReference In {Utm33N, Wgs84}
            Dim sMsg As String = ""
            Dim pIn As IFeatureClass = MakeClassIn(pSR, Out("tol_" & pSR.Name), Pg, "ID:I", False, rows)
            Dim f As List(Of IFeature) = Feats(AppPaths.getCleanGapsfClass(pIn, Out("tol_out_" & pSR.Name), If(TypeOf pSR Is IGeographicCoordinateSystem, 0.00001, 0.5), sMsg))
            Assert.Equal(952.39, Math.Round(f.Sum(Function(x)
                                                      Dim g As IGeometry = x.ShapeCopy
                                                      g.Project(Utm33N)
                                                      Return CType(g, IArea).Area
                                                  End Function), 2))
        Next
    End Sub

    ''' <summary>
    ''' An engine run that gives nothing (a centerline type the engine does not know, as the wizard
    ''' passes it) is a failure with its code, not an empty class; clean gaps where no gap is enclosed
    ''' keeps the polygons as they are.
    ''' </summary>
    <Fact>
    Public Sub AnEngineRunThatGivesNothingFailsButNoGapKeepsThePolygons()
        Dim pIn As IFeatureClass = MakeClass(Out("nogap"), Pg, "NAME:S", False, Row(Rect(100, 100, 110, 110), "A"), Row(Rect(110, 100, 120, 110), "B"))
        Dim sMsg As String = ""
        Assert.Null(AppPaths.CreateCenterlines(pIn, Out("cl_out"), 0, 20, "INSIDE", False, sMsg))
        Assert.Equal("0", sMsg)
        Assert.False(File.Exists(Out("cl_out")))
        Assert.Equal({"A 100", "B 100"}, Feats(AppPaths.RemSlivers(pIn, Out("nogap_out"), 0.5, sMsg)).Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
    End Sub

    ''' <summary>
    ''' Measures written on a WGS 84 layer keep the digits degrees need (read from the .dbf): the area
    ''' tool's call with no system on 10 m and 20 m squares (square degrees, 4 times apart) and the
    ''' near tool's distance between points 1.414 m apart, to 1e-9 degree (0.1 mm).
    ''' </summary>
    <Fact>
    Public Sub MeasuresOnALayerInDegreesKeepTheirDigits()
        Dim pSq As IFeatureClass = MakeClassIn(Wgs84, Out("deg_sq"), Pg, "ID:I", False, Row(Rect(500000, 4649776, 500010, 4649786), 1), Row(Rect(500100, 4649776, 500120, 4649796), 2))
        Assert.True(LengthCalculator.pCalculatorArea(pSq, Nothing, "Square Feet", "Area_Calc1", ""))
        Dim pPt As IFeatureClass = MakeClassIn(Wgs84, Out("deg_pt"), Pt, "ID:I", False, Row({500000.05, 4649776.05}, 1), Row({500001.05, 4649777.05}, 2))
        Dim p As List(Of IPoint) = Feats(pPt).Select(Function(f) CType(f.Shape, IPoint)).ToList()
        Assert.NotNull(BufferBuilder.NearFeature(pPt, pPt, Out("deg_near"), 0))
        Assert.True(LengthCalculator.DE_PointCoordinates(pPt, Nothing, False, Nothing, ""))
        Dim dbf = Function(sName As String, sField As String) NetTopologySuite.IO.Esri.Shapefile.ReadAllFeatures(Out(sName)).Select(Function(x) CDbl(x.Attributes(sField))).ToArray()
        Dim a As Double() = dbf("deg_sq", "Area_Calc1")
        Assert.Equal(4.0, a(1) / a(0), 3)
        Assert.Equal(Math.Sqrt((p(1).X - p(0).X) ^ 2 + (p(1).Y - p(0).Y) ^ 2), dbf("deg_near", "NEAR_DIST")(0), 9)
        Assert.Equal(p(1).Y, dbf("deg_pt", "Y_COORD")(1), 9)
    End Sub

    ''' <summary>The transfer wizard's dictionary: the source field, then the type the wizard's grid shows.</summary>
    <Fact>
    Public Sub TransferKeepsTheSourceFieldNames()
        Dim pTgt As IFeatureClass = MakeClass(Out("tgt"), Pg, "K:I", False, Row(Rect(101, 101, 102, 102), 1))
        Dim pSrc As IFeatureClass = MakeClass(Out("src"), Pg, "ZONE:S,POP:D", False, Row(Rect(100, 100, 110, 110), "west", 2.5))
        Dim f As IFeature = Feats(FeatureMerger.TransferPolygons(pTgt, pSrc, Out("tr_out"), New Dictionary(Of String, String) From {{"ZONE", "String"}, {"POP", "Double"}})).Single()
        Assert.Equal("west 2.5", CStr(Val(f, "ZONE")) & " " & CDbl(Val(f, "POP")))
    End Sub

    ''' <summary>The dissolve tool's statistics: every editable field with rule 58231, VAL with rule 114720 (sum).</summary>
    <Fact>
    Public Sub DissolveWritesEachFieldByItsRule()
        Dim pIn As IFeatureClass = MakeClass(Out("dis"), Pg, "CLS:S,VAL:D", False, Row(Rect(100, 100, 101, 101), "a", 2.0), Row(Rect(101, 100, 102, 101), "a", 3.0), Row(Rect(105, 100, 106, 101), "b", 7.0))
        Dim rules As New Dictionary(Of String, String) From {{"CLS", ResourceLoader.GetString(58231)}, {"VAL", ResourceLoader.GetString(114720)}}
        Dim f As List(Of IFeature) = Feats(PolygonGeneralizer.DissolveFeatureClass(pIn, Out("dis_out"), New List(Of String) From {"CLS"}, rules))
        Assert.Equal({"a 5 2", "b 7 1"}, f.Select(Function(x) CStr(Val(x, "CLS")) & " " & CDbl(Val(x, "VAL")) & " " & CInt(Val(x, "COUNT"))).ToArray())
    End Sub

    ''' <summary>The characteristics wizard's call with its Depth box ticked writes DEPTH.</summary>
    <Fact>
    Public Sub CharacteristicsWizardWritesDepthWhenTicked()
        Dim pIn As IFeatureClass = MakeClass(Out("pch"), Pg, "NAME:S", False, Row(Rect(100, 100, 102, 102), "a"))
        Dim f As IFeature = Feats(PolygonGeneralizer.CalcFCGeometryPartitionedReturnOutput(pIn, Out("pch_out"), True, False, 5)).Single()
        Assert.Equal(1.0, CDbl(Val(f, "DEPTH")), 3)
    End Sub

    ''' <summary>The eliminate tool's selection by circularity (58274) at 0.5: the 11 x 1 sliver (0.24) goes, the squares (0.79) stay.</summary>
    <Fact>
    Public Sub EliminateToolSelectsByTheMethodItIsGiven()
        Dim pIn As IFeatureClass = MakeClass(Out("elm"), Pg, "NAME:S", False, Row(Rect(100, 100, 110, 110), "A"), Row(Rect(110, 100, 120, 110), "B"), Row(Rect(100, 110, 111, 111), "S"))
        Dim f As List(Of IFeature) = Feats(PolygonGeneralizer.Eliminate(pIn, Out("elm_out"), ResourceLoader.GetString(58274), 0.5, ResourceLoader.GetString(58364), "", ""))
        Assert.Equal({"A 111", "B 100"}, f.Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
    End Sub

    ''' <summary>
    ''' The engine-backed builders (the API's calls) on shapes at the origin and on the axes: the
    ''' aggregated squares keep the first's attributes, the lines along x = 0 enclose their square,
    ''' and the Thiessen cell of the point at (0, 0) has its point's name.
    ''' </summary>
    <Fact>
    Public Sub EngineFunctionsTakeShapesAtTheOrigin()
        Dim sMsg As String = ""
        Dim pSq As IFeatureClass = MakeClass(Out("o_sq"), Pg, "NAME:S", False, Row(Rect(0, 0, 10, 10), "A"), Row(Rect(11, 0, 21, 10), "B"))
        Assert.Equal({"A 210"}, Feats(AppPaths.PolyAggregate(pSq, Out("o_agg"), 2, 0, sMsg)).Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
        Dim pLn As IFeatureClass = MakeClass(Out("o_ln"), Ln, "NAME:S", False, Row(New Double() {0, 0, 0, 10}, "W"), Row(New Double() {0, 10, 10, 10}, "N"), Row(New Double() {10, 10, 10, 0}, "E"), Row(New Double() {10, 0, 0, 0}, "S"))
        Assert.Equal({100.0}, Feats(AppPaths.BuildPolygons(pLn, Out("o_bp"), False, 0.001, Nothing, sMsg)).Select(Function(x) Area(x)).ToArray())
        Dim pPt As IFeatureClass = MakeClass(Out("o_pt"), Pt, "NAME:S", False, Row(New Double() {0, 0}, "O"), Row(New Double() {10, 0}, "E"), Row(New Double() {0, 10}, "N"), Row(New Double() {10, 10}, "NE"))
        Assert.Equal({"O 36", "E 36", "N 36", "NE 36"}, Feats(AppPaths.BuildThiessen(pPt, Out("o_th"), 1, True, sMsg)).Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
    End Sub

    ''' <summary>
    ''' The eliminate tool's merge types on a sliver touching the large polygon on 2 and the small one
    ''' on 10: 58364 and 58394 the longest border, 58381 the largest, 58409 deletes it.
    ''' </summary>
    <Fact>
    Public Sub EliminateToolMergesByTheTypeItIsGiven()
        Dim pIn As IFeatureClass = MakeClass(Out("elt"), Pg, "NAME:S", False, Row(Rect(100, 100, 120, 120), "L"), Row(Rect(120, 100, 130, 110), "S"), Row(Rect(120, 110, 130, 112), "X"))
        Dim got = {58364, 58381, 58394, 58409}.Select(Function(n) String.Join(" ", Feats(PolygonGeneralizer.Eliminate(pIn, Out("elt_" & n), ResourceLoader.GetString(58274), 0.5, ResourceLoader.GetString(n), "", "")).Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x))))
        Assert.Equal({"L 400 S 120", "L 420 S 100", "L 400 S 120", "L 400 S 100"}, got.ToArray())
    End Sub

    ''' <summary>Clean gaps with the wizard's box ticked (the tool's True) takes the tolerance as a width: the 0.2 wide gap goes at 0.5, not at 0.1.</summary>
    <Fact>
    Public Sub CleanGapsWithoutTheTinTakesTheToleranceAsAWidth()
        Dim pIn As IFeatureClass = FourAroundAGap()
        Assert.Equal({"L 81.6", "R 80", "B 20.2", "T 20.2"}, Feats(FeatureMerger.getCleanGapsfClassOnly(pIn, Out("cgw_05"), 0.5)).Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
        Assert.Equal({"L 80", "R 80", "B 20.2", "T 20.2"}, Feats(FeatureMerger.RemoveCrossGaps(pIn, Out("cgw_01"), 0.1)).Select(Function(x) CStr(Val(x, "NAME")) & " " & Area(x)).ToArray())
    End Sub

End Class
