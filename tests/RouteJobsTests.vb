Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The linear referencing jobs: RouteBuilder called as the wizards call it (create routes, locate
''' points and polygons, dissolve and overlay events), on a route r1 from (1010, 1010) to (1020, 1010).
''' </summary>
Public Class RouteJobsTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this field and every Out path belong to the
    ''' running test.
    ''' </summary>
    Private ReadOnly m_Folder As String = JobData.NewFolder("rtj")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>The lowest and the highest M of a feature's vertices, rounded.</summary>
    Private Shared Function Ms(ByVal f As IFeature) As Double()
        ' Rounding to six places lets measures that differ only by floating error compare equal;
        ' Min and Max do not depend on vertex order.
        Dim m = FeatureClassBuilder2.Vertices(f.Shape).Select(Function(p) Math.Round(p.M, 6))
        Return {m.Min(), m.Max()}
    End Function

    ''' <summary>The M at the vertex of a feature at x.</summary>
    Private Shared Function MAtX(ByVal f As IFeature, ByVal x As Double) As Double
        ' First throws if no vertex lies within 1e-6 of x, so asking for a measure where the route
        ' has no vertex fails the test there.
        Return Math.Round(FeatureClassBuilder2.Vertices(f.Shape).First(Function(p) Math.Abs(p.X - x) < 0.000001).M, 6)
    End Function

    ''' <summary>Route r1 measured 0 to 10 from west to east (CreateRoutes with no measure method).</summary>
    Private Function Route() As String
        ' Events calls Route for every square set, so the second call in one test reuses the route
        ' file already written.
        If File.Exists(Out("route")) Then Return Out("route")
        ' The two r1 pieces meet at x 1015, so the builder joins them into one route 10 long,
        ' which every expected measure below relies on.
        JobData.MakeClass(Out("lines"), JobData.Ln, "RID:S", False, JobData.Row({1010, 1010, 1015, 1010}, "r1"), JobData.Row({1015, 1010, 1020, 1010}, "r1"))
        Assert.NotNull(RouteBuilder.RoutesFromStartCorner(Out("lines"), Out("route"), "RID", ResourceLoader.ane(89029), False, ""))
        Return Out("route")
    End Function

    ''' <summary>The parts of the route inside each square (x from x0 to x1), as LocatePolygons writes them.</summary>
    Private Function Events(ByVal sName As String, ParamArray ByVal squares As Double()()) As String
        ' Each square spans y 1005 to 1015 and so crosses the route at y 1010; on this route the
        ' measure is x minus 1010, so {1012, 1016} covers 2 to 6.
        JobData.MakeClass(Out(sName & "_sq"), JobData.Pg, "NAME:S", False, squares.Select(Function(s) JobData.Row({s(0), 1005, s(0), 1015, s(1), 1015, s(1), 1005}, sName)).ToArray())
        Assert.True(RouteBuilder.FindObjectLocatePolygons(Out(sName & "_sq"), Route(), "RID", Out(sName), ResourceLoader.GetString(89639), Nothing, ""))
        Return Out(sName)
    End Function

    <Fact>
    Public Sub CreateRoutesMeasureFieldStartsAtTheCornerAndFromToKeepsEachLine()
        JobData.MakeClass(Out("in"), JobData.Ln, "RID:S,LEN:D,F:D,T:D", False,
                          JobData.Row({1010, 1010, 1020, 1010}, "r1", 100.0, 0.0, 100.0),
                          JobData.Row({1020, 1010, 1025, 1010, 1030, 1010}, "r1", 50.0, 500.0, 600.0))
        ' Lower right: the route starts at x 1030, the second line 50 long, the first 100.
        Dim f As IFeature = JobData.Feats(RouteBuilder.RoutesFromStartCorner(Out("in"), Out("one"), "RID", ResourceLoader.ane(89024), False, "LEN")).Single()
        ' Starting at the lower right puts x 1030 at 0; the second line's LEN of 50 brings x 1020
        ' to 50, and the first line's 100 brings x 1010 to 150. The drawn lengths of 10 each are
        ' ignored.
        Assert.Equal({0.0, 50.0, 150.0}, {MAtX(f, 1030), MAtX(f, 1020), MAtX(f, 1010)})
        f = JobData.Feats(RouteBuilder.RoutesFromMeasureFields(Out("in"), Out("two"), "RID", "F", "T")).Single()
        ' From and to fields give each line its own range: 0 to 100 over the first line, and 500
        ' to 600 over the second, whose midpoint x 1025 gets 550. The shared vertex at 1020 reads
        ' 100 as the first match.
        Assert.Equal({0.0, 100.0, 550.0, 600.0}, {MAtX(f, 1010), MAtX(f, 1020), MAtX(f, 1025), MAtX(f, 1030)})
    End Sub

    <Fact>
    Public Sub CalibrateRoutesMeasuresBeyondItsPointsOnlyWhereItsBoxesAsk()
        ' Both points lie 1 north of the route, within the 2.0 search distance, and fall at route
        ' distances 2 and 6. That sets measures 100 and 500, a rate of 100 per unit.
        JobData.MakeClass(Out("calp"), JobData.Pt, "RID:S,MV:D", False, JobData.Row({1012, 1011}, "r1", 100.0), JobData.Row({1016, 1011}, "r1", 500.0))
        ' All three boxes (7): between the points and beyond both ends; the first only (1): the ends keep their lengths.
        Dim measures As Double()() = {7, 1}.Select(Function(o9)
                                                   Dim f As IFeature = JobData.Feats(RouteBuilder.CalibrateRoutesWithPoints(Route(), Out("calp"), Out("cal" & o9), "RID", "RID", False, "MV", True, o9, False, 2.0)).Single()
                                                   Return New Double() {MAtX(f, 1010), MAtX(f, 1015), MAtX(f, 1020)}
                                               End Function).ToArray()
        ' Option 7 carries the 100-per-unit rate past both points. x 1010 is 2 before the first
        ' point, so 100 - 200 = -100; x 1020 is 4 past the second, so 500 + 400 = 900.
        Assert.Equal({-100.0, 400.0, 900.0}, measures(0))
        ' Option 1 recalibrates only the stretch between the points, so x 1015 still gets 400
        ' while the ends keep their old measures 0 and 10.
        Assert.Equal({0.0, 400.0, 10.0}, measures(1))
    End Sub

    <Fact>
    Public Sub LocatePointsTakesTheRoutesFirst()
        JobData.MakeClass(Out("pts"), JobData.Pt, "NAME:S", False, JobData.Row({1015, 1011}, "a"))
        ' The point at (1015, 1011) lies 1 off the route, within tolerance 2.0. The routes are
        ' passed before the points.
        Assert.True(RouteBuilder.LocatePoints(Route(), Out("pts"), "RID", Out("loc"), 2.0, "CONTAINED", Nothing))
        Dim f As IFeature = JobData.Feats(FieldHelper.GetFCFromPath(Out("loc"))).Single()
        Assert.Equal({"a", "r1"}, {CStr(JobData.Val(f, "NAME")), CStr(JobData.Val(f, "RID"))})
        ' MEAS 5 is x 1015 minus 1010 on the 0 to 10 route, and DISTANCE 1 is the point's offset
        ' from the line.
        Assert.Equal({5.0, 1.0}, {Math.Round(CDbl(JobData.Val(f, "MEAS")), 6), Math.Round(CDbl(JobData.Val(f, "DISTANCE")), 6)})
    End Sub

    <Fact>
    Public Sub LocatePolygonsMeasuresTheCuts()
        Dim feats As List(Of IFeature) = JobData.Feats(FieldHelper.GetFCFromPath(Events("ev", {1005, 1015}, {1012, 1016})))
        ' Ordering by POLY_FID pairs each row with its square. The square from 1005 to 1015 is
        ' clipped by the route start to 0 to 5, and the one from 1012 to 1016 gives 2 to 6.
        Assert.Equal({"0 5", "2 6"}, feats.OrderBy(Function(f) CInt(JobData.Val(f, "POLY_FID"))).Select(Function(f) String.Join(" ", Ms(f))).ToArray())
        Assert.All(feats, Sub(f) Assert.Equal("r1", CStr(JobData.Val(f, "RID"))))
    End Sub

    <Fact>
    Public Sub DissolveEventsSingleGivesOneFeatureForEachConnectedRun()
        ' The first two e1 pieces touch at x 1012, and the third starts at 1016 after a gap, so
        ' the single-part dissolve yields runs of 2 lines and 1 line.
        JobData.MakeClass(Out("ev"), JobData.Ln, "EID:S", False, JobData.Row({1010, 1010, 1012, 1010}, "e1"), JobData.Row({1012, 1010, 1014, 1010}, "e1"), JobData.Row({1016, 1010, 1018, 1010}, "e1"))
        Assert.True(RouteBuilder.Dissolve_Lines(Out("ev"), Out("single"), "EID", False, ResourceLoader.GetString(89639), Nothing))
        Assert.Equal({1, 2}, JobData.Feats(FieldHelper.GetFCFromPath(Out("single"))).Select(Function(f) CInt(JobData.Val(f, "COUNT"))).OrderBy(Function(n) n).ToArray())
        ' With the multipart flag set, the same three pieces end up in one feature whose COUNT is
        ' 3.
        Assert.True(RouteBuilder.Dissolve_Lines(Out("ev"), Out("multi"), "EID", True, ResourceLoader.GetString(89639), Nothing))
        Assert.Equal(3, CInt(JobData.Val(JobData.Feats(FieldHelper.GetFCFromPath(Out("multi"))).Single(), "COUNT")))
    End Sub

    <Fact>
    Public Sub OverlayEventsIntersectAndUnionAlongTheRoute()
        Dim sA As String = Events("a", {1005, 1015}), sB As String = Events("b", {1012, 1016})
        ' The output is opened only when the overlay call returns True. The intersect of 0 to 5
        ' and 2 to 6 leaves 2 to 5.
        Dim both As IFeature = JobData.Feats(If(RouteBuilder.spatialDeformationEvents(sA, sB, Out("inter"), True, "Deformation", Nothing), FieldHelper.GetFCFromPath(Out("inter")), Nothing)).Single()
        Assert.Equal({2.0, 5.0}, Ms(both))
        ' Both inputs carry RID, so the overlay keeps the second input's route field as RID_1.
        Assert.Equal({"r1", "r1"}, {CStr(JobData.Val(both, "RID")), CStr(JobData.Val(both, "RID_1"))})
        Assert.True(RouteBuilder.spatialDeformationEvents(sA, sB, Out("union"), False, "Deformation", Nothing))
        ' The union splits at every event end: 0 to 2 from a alone, 2 to 5 shared, and 5 to 6 from
        ' b alone. Sorting the text makes the check independent of write order.
        Assert.Equal({"0 2", "2 5", "5 6"}, JobData.Feats(FieldHelper.GetFCFromPath(Out("union"))).Select(Function(f) String.Join(" ", Ms(f))).OrderBy(Function(s) s).ToArray())
    End Sub

End Class
