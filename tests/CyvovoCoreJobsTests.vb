Imports System.IO
Imports App
Imports JalneVik
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The builders behind the licence-gated CYVOVOCore methods, each called with the arguments (and
''' hidden-string ids) its method passes, on small shapefiles made in a temp folder.
''' </summary>
Public Class CyvovoCoreJobsTests

    ''' <summary>
    ''' Short aliases for the geometry types that Shapes takes, so each row of a test stays on one
    ''' line.
    ''' </summary>
    Private Const Pt As esriGeometryType = esriGeometryType.esriGeometryPoint
    Private Const Line As esriGeometryType = esriGeometryType.esriGeometryPolyline
    Private Const Poly As esriGeometryType = esriGeometryType.esriGeometryPolygon
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder under the temp
    ''' path with a fresh GUID, and output names such as "clean" or "dups" cannot clash between
    ''' tests.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "cyj_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The folder must exist before the first shapefile is written to it, because both Shapes and
    ''' every builder write their output there.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>
    ''' Gives the full .shp path for a name in this test's folder. The same path serves as a
    ''' builder's output and, through FieldHelper.GetFCFromPath, for reading a side output back.
    ''' </summary>
    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>
    ''' Puts the coordinate array first and the field values after it; for example, Row({0, 0, 3,
    ''' 4}, "a", 1.5) gives {coords, "a", 1.5}, the layout Shapes expects.
    ''' </summary>
    Private Shared Function Row(ByVal c As Double(), ParamArray ByVal v As Object()) As Object()
        Return New Object() {c}.Concat(v).ToArray()
    End Function

    ''' <summary>
    ''' Corners of an axis-aligned square with lower left (x, y) and side s, walked up the left side
    ''' first; Sq(0, 0, 2) gives {0, 0, 0, 2, 2, 2, 2, 0}. The first corner is not repeated at the
    ''' end.
    ''' </summary>
    Private Shared Function Sq(ByVal x As Double, ByVal y As Double, ByVal s As Double) As Double()
        Return {x, y, x, y + s, x + s, y + s, x + s, y}
    End Function

    ''' <summary>A class of eType with fields sFields ("NAME:S,VAL:D"); each row a vertex list (x1, y1, x2, y2...) and its values.</summary>
    Private Function Shapes(ByVal sName As String, ByVal eType As esriGeometryType, ByVal sFields As String, ParamArray ByVal rows As Object()()) As IFeatureClass
        ' Turns each row's first item into x, y pairs (c.Length \ 2 of them, so an odd trailing
        ' number is ignored), rebuilds them as a geometry of eType, and passes the row's other
        ' items on as the field values, in the order given in sFields.
        Return FeatureClassBuilder2.WriteShapes(Out(sName), eType, New UnknownCoordinateSystem, sFields, rows.Select(Function(r)
                                                                                                                         Dim c As Double() = CType(r(0), Double())
                                                                                                                         Return New Object() {FeatureClassBuilder2.Rebuild(Enumerable.Range(0, c.Length \ 2).Select(Function(k) FeatureClassBuilder2.NewPoint(c(2 * k), c(2 * k + 1))), eType)}.Concat(r.Skip(1)).ToArray()
                                                                                                                     End Function).ToList())
    End Function

    ''' <summary>
    ''' Materialises the features into a list, so a test can count them, index them and enumerate
    ''' them more than once.
    ''' </summary>
    Private Shared Function Feats(ByVal pFC As IFeatureClass) As List(Of IFeature)
        Return FeatureClassBuilder2.Features(pFC).ToList()
    End Function

    ''' <summary>
    ''' Looks the field up by name, so the tests do not depend on where a builder puts its fields
    ''' among the OID and shape fields.
    ''' </summary>
    Private Shared Function V(ByVal f As IFeature, ByVal sField As String) As Object
        Return f.Value(f.Fields.FindField(sField))
    End Function

    ''' <summary>
    ''' NAME values in the order the class returns its features; the tests that compare these
    ''' without sorting rely on that order.
    ''' </summary>
    Private Shared Function Names(ByVal pFC As IFeatureClass) As String()
        Return Feats(pFC).Select(Function(f) CStr(V(f, "NAME"))).ToArray()
    End Function

    ''' <summary>
    ''' Takes the absolute value so that the direction of a ring's vertices, which sets the sign of
    ''' IArea.Area, does not affect any comparison.
    ''' </summary>
    Private Shared Function Area(ByVal g As IGeometry) As Double
        Return Math.Abs(CType(g, IArea).Area)
    End Function

    ''' <summary>
    ''' Rounds to 6 decimals so that exact checks such as "= 1.0", "Mod 2" and string joins are not
    ''' upset by floating-point noise from offsets and rotations.
    ''' </summary>
    Private Shared Function XY(ByVal f As IFeature) As Double()
        Return {Math.Round(CType(f.Shape, IPoint).X, 6), Math.Round(CType(f.Shape, IPoint).Y, 6)}
    End Function

    <Fact>
    Public Sub FieldJobsAddLengthsRenameAndCopyFieldsInPlace()
        ' The first line runs from (0, 0) to (3, 4), a 3-4-5 triangle, so its length is 5. The
        ' second runs 10 along the x axis.
        Dim pLines As IFeatureClass = Shapes("lines", Line, "NAME:S,VAL:D", Row({0, 0, 3, 4}, "a", 1.5), Row({0, 0, 10, 0}, "b", 2.5))
        Dim sLog As String = ""
        ' Passing Nothing and two empty strings still makes the calculator add a LENGTH field and
        ' fill it in place on the input class.
        Assert.True(LengthCalculator.CalculateLength(pLines, Nothing, "", "", sLog))
        Assert.Equal({5.0, 10.0}, Feats(pLines).Select(Function(f) Math.Round(CDbl(V(f, "LENGTH")), 6)))
        Assert.True(FieldHelper.RenameField(pLines, "NAME", "LABEL"))
        ' FindField returns -1 once the rename has removed NAME.
        Assert.Equal(-1, pLines.FindField("NAME"))
        Assert.Equal({"a", "b"}, Feats(pLines).Select(Function(f) CStr(V(f, "LABEL"))))
        Dim pTarget As IFeatureClass = Shapes("target", Line, "ID:I", Row({0, 0, 1, 1}, 7), Row({1, 1, 2, 2}, 8))
        ' Copying VAL from the lines into a class that has only ID leaves 1.5 and 2.5 on the two
        ' target rows, in the order they are stored.
        Assert.True(FieldHelper.CopyFields(pTarget, pLines, New List(Of String) From {"VAL"}))
        Assert.Equal({1.5, 2.5}, Feats(pTarget).Select(Function(f) CDbl(V(f, "VAL"))))
        Assert.True(FieldHelper.AddSpatialIndex(pLines, sLog))
    End Sub

    <Fact>
    Public Sub DeleteAndOrderFieldsKeepTheRowsWithTheFieldsAsked()
        Dim pIn As IFeatureClass = Shapes("attrs", Pt, "A:I,B:S,C:D", Row({1, 1}, 1, "x", 0.5), Row({2, 2}, 2, "y", 1.5))
        Dim pOut As IFeatureClass = FieldHelper.DeleteFields(pIn, Out("del"), New List(Of String) From {"B"}, True)
        Assert.Equal(-1, pOut.FindField("B"))
        Assert.Equal({0.5, 1.5}, Feats(pOut).Select(Function(f) CDbl(V(f, "C"))))
        Assert.True(pIn.FindField("B") >= 0)
        Dim pOrdered As IFeatureClass = FieldHelper.OrderFields(pIn, Out("ord"), New List(Of String) From {"C", "A", "B"})
        ' Leaves out the OID and geometry fields, which a builder places itself, so that only the
        ' user fields are compared against the order asked for.
        Dim sOrder = Enumerable.Range(0, pOrdered.Fields.FieldCount).Select(Function(i) pOrdered.Fields.Field(i)).Where(Function(f) f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry).Select(Function(f) f.Name)
        Assert.Equal({"C", "A", "B"}, sOrder)
        Assert.Equal({"x", "y"}, Feats(pOrdered).Select(Function(f) CStr(V(f, "B"))))
        ' Without an output name the fields go from the input itself.
        Assert.Same(pIn, FieldHelper.DeleteFields(pIn, "", New List(Of String) From {"A"}, False))
        ' The call with an empty output name returned pIn itself, so pIn has now lost field A.
        Assert.Equal(-1, pIn.FindField("A"))
    End Sub

    <Fact>
    Public Sub CirclesEqualAreaCirclesAndRectanglesFitTheirFeatures()
        ' A square turned 45 degrees with a notch in each side: none of its sides lies along its smallest rectangle.
        Dim pIn As IFeatureClass = Shapes("kinds", Poly, "NAME:S", Row({0, 0, 6, 4, 10, 10, 14, 4, 20, 0, 14, -4, 10, -10, 6, -4}, "star"), Row(Sq(0, 0, 2), "sq"))
        ' Runs the shape builder with the given kind id and keys the output shapes by NAME;
        ' ToDictionary needs the two names "star" and "sq" to be distinct.
        Dim make = Function(sName As String, iKind As Integer) Feats(FeatureClassBuilder2.CreateFeatureClass(pIn, Out(sName), ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(iKind), ResourceLoader.GetMessage(55550), 0)).ToDictionary(Function(f) CStr(V(f, "NAME")), Function(f) f.Shape)
        Dim pCircles = make("circles", 55537)
        ' The circle round a 2 by 2 square passes through its corners, so its radius is √2 and its
        ' area 2π. The upper bound is exactly 2π and the lower bound sits 0.01 below it, which
        ' allows for the curve being stored as straight segments.
        Assert.InRange(Area(pCircles("sq")), 2 * Math.PI - 0.01, 2 * Math.PI)
        ' The centroid of that circle sits on the square's centre, x = 1.
        Assert.Equal(1.0, CType(pCircles("sq"), IArea).Centroid.X, 6)
        Dim pEqual = make("equal", 55993)
        ' The equal-area circle of a square of area 4 should have area 4, less a little for its
        ' segmented outline.
        Assert.InRange(Area(pEqual("sq")), 3.99, 4.0)
        Dim pRects = make("rects", 55801)
        ' The star's tips (0,0), (10,10), (20,0), (10,-10) form a square of side 10√2, so its
        ' best-fitting rectangle is that square turned 45 degrees, with area 200. The axis-aligned
        ' box would be 20 by 20, area 400.
        Assert.Equal(200.0, Area(pRects("star")), 6)
        Assert.Equal(4.0, Area(pRects("sq")), 6)
        ' Called with GetString and a different last option id, the builder still gives one output
        ' feature for each of the two inputs.
        Dim pRect As IFeatureClass = FeatureClassBuilder2.CreateFeatureClass(pIn, Out("rects2"), ResourceLoader.GetString(54199), ResourceLoader.GetString(55801), ResourceLoader.GetString(55645), 0)
        Assert.Equal(2, pRect.FeatureCount(Nothing))
    End Sub

    <Fact>
    Public Sub LinesAndPiesGoFromEachPointByItsDirectionAndDistance()
        ' A single point at (1, 1) with DIST 10, DIR 90 and ANG 90.
        Dim pPts As IFeatureClass = Shapes("dirs", Pt, "DIST:D,DIR:D,ANG:D", Row({1, 1}, 10.0, 90.0, 90.0))
        Dim pLine As IPolyline = CType(Feats(FeatureClassBuilder2.LinesFromPointUsingDirectionAndDistance(pPts, Out("dirlines"), "DIST", "DIR", "", "")).Single().Shape, IPolyline)
        ' The line ends at (11, 1), due east of the start. Direction 90 therefore points east,
        ' which means the direction is taken clockwise from north.
        Assert.Equal(11.0, pLine.ToPoint.X, 6)
        Assert.Equal(1.0, pLine.ToPoint.Y, 6)
        Dim pPie As IGeometry = Feats(FeatureClassBuilder2.PointsToPolygonSegmentsUsingDirectionDistanceAndAngle(pPts, Out("pies"), "DIST", "DIR", "ANG", "", "")).Single().Shape
        ' A 90-degree wedge of radius 10 has area 100π / 4 = 25π ≈ 78.54. Its arc is stored as
        ' segments, so the lower bound 78 leaves room below the exact value.
        Assert.InRange(Area(pPie), 78.0, 25 * Math.PI)
        ' A wedge centred on east and starting at x = 1 has its centroid east of the point,
        ' between x = 5 and the arc's tip at x = 11.
        Assert.InRange(CType(pPie, IArea).Centroid.X, 5.0, 11.0)
    End Sub

    <Fact>
    Public Sub PointsAlongPolylinesStandOffOnTheSideAsked()
        Dim pLines As IFeatureClass = Shapes("pal", Line, "NAME:S", Row({0, 0, 10, 0}, "a"))
        ' 55820 left, 55829 right, 55840 both, as the station lines read them.
        Dim pRight = Feats(OutputBuilder.PointsAlongPolylinesAtDefinedDistanceAndOffset(pLines, Out("right"), 5, ResourceLoader.GetString(55829), 1))
        Assert.Equal({0.0, 5.0, 10.0}, pRight.Select(Function(f) XY(f)(0)))
        ' For a line running east, the right side is south, so an offset of 1 puts every point at
        ' y = -1.
        Assert.All(pRight, Sub(f) Assert.Equal(-1.0, XY(f)(1)))
        Dim pBoth = Feats(OutputBuilder.PointsAlongPolylinesAtDefinedDistanceAndOffset(pLines, Out("both"), 5, ResourceLoader.GetString(55840), 1))
        ' The both-sides option writes each of the three stations twice, once at +1 and once at
        ' -1.
        Assert.Equal(3, pBoth.Where(Function(f) XY(f)(1) = 1.0).Count())
        Assert.Equal(3, pBoth.Where(Function(f) XY(f)(1) = -1.0).Count())
    End Sub

    <Fact>
    Public Sub StationLinesStandSquareToTheLineOnTheSideAsked()
        Dim pLines As IFeatureClass = Shapes("stl", Line, "NAME:S", Row({0, 0, 10, 0}, "a"))
        ' Stations every 5 with the 55820 side, the 56010 option and a length of 2.
        Dim pOut = Feats(BufferBuilder.StationLines(pLines, Out("stations"), 5, ResourceLoader.GetString(55820), ResourceLoader.GetString(56010), 2.0))
        ' The STATION values are the distances along the line: 0, 5 and 10.
        Assert.Equal({0.0, 5.0, 10.0}, pOut.Select(Function(f) Math.Round(CDbl(V(f, "STATION")), 6)))
        Assert.All(pOut, Sub(f)
                             ' Each station line is 2 long, starts on the line at y = 0 (YMin) and
                             ' has zero width, so it stands straight up, on the north side, square
                             ' to an eastward line.
                             Assert.Equal(2.0, CType(f.Shape, ICurve).Length, 6)
                             Assert.Equal(0.0, f.Shape.Envelope.YMin, 6)
                             Assert.Equal(0.0, f.Shape.Envelope.Width, 6)
                         End Sub)
    End Sub

    <Fact>
    Public Sub BatchClipAndEraseWriteOneClassPerInputWithTheSuffix()
        ' Each input crosses the unit square from x = -5 to 5 (or y = -5 to 5) at 0.5, so 1 unit
        ' lies inside the square and 9 lie outside.
        Dim pA As IFeatureClass = Shapes("roads", Line, "NAME:S", Row({-5, 0.5, 5, 0.5}, "r"))
        Dim pB As IFeatureClass = Shapes("rivers", Line, "NAME:S", Row({0.5, -5, 0.5, 5}, "w"))
        Dim pClip As IFeatureClass = Shapes("area", Poly, "NAME:S", Row(Sq(0, 0, 1), "c"))
        Dim sWs As String = Path.Combine(m_Folder, "batch")
        Directory.CreateDirectory(sWs)
        ' The first call writes each input class again under its own name plus "_c", into sWs.
        Assert.True(FeatureMerger.BatchOverlay({pA, pB}, pClip, sWs, 0.001, "_c", FieldHelper.GetGDBasFGDBPath(sWs), ResourceLoader.GetString(56322), False, Nothing))
        ' The second call writes the same inputs with the suffix "_e".
        Assert.True(FeatureMerger.BatchOverlay({pA, pB}, pClip, sWs, 0.001, "_e", FieldHelper.GetGDBasFGDBPath(sWs), ResourceLoader.GetString(56406), False, Nothing))
        Dim len = Function(s As String) Feats(FieldHelper.GetFCFromPath(Path.Combine(sWs, s & ".shp"))).Sum(Function(f) CType(f.Shape, ICurve).Length)
        ' The "_c" outputs keep the 1 unit inside the square and the "_e" outputs keep the 9
        ' outside, one class for each input.
        Assert.Equal({1.0, 1.0, 9.0, 9.0}, {"roads_c", "rivers_c", "roads_e", "rivers_e"}.Select(Function(s) Math.Round(len(s), 6)))
    End Sub

    <Fact>
    Public Sub OverlaysMergeSymmetricalDifferenceAndTransferAttributes()
        Dim p1 As IFeatureClass = Shapes("m1", Poly, "NAME:S", Row(Sq(0, 0, 2), "a"))
        Dim p2 As IFeatureClass = Shapes("m2", Poly, "NAME:S", Row(Sq(1, 1, 2), "b"), Row(Sq(5, 5, 1), "c"))
        Dim p3 As IFeatureClass = Shapes("m3", Poly, "NAME:S", Row(Sq(9, 9, 1), "d"))
        ' MergeTwo writes the features of p1 and then those of p2, in stored order.
        Assert.Equal({"a", "b", "c"}, Names(FeatureMerger.MergeTwo(p1, p2, Out("two"), ResourceLoader.GetMessage(56588), ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56635))))
        ' Sorted before comparing, because this check does not depend on the order in which
        ' MergeMultiple writes its inputs.
        Assert.Equal({"a", "b", "c", "d"}, Names(FeatureMerger.MergeMultiple({p2, p3}, p1, Out("multi"))).OrderBy(Function(s) s))
        ' Each square loses the unit square the other covers.
        Dim pDiff = Feats(FeatureMerger.SymmetricalDifference(p1, Shapes("m4", Poly, "NAME:S", Row(Sq(1, 1, 2), "b")), Out("symdiff"), 0))
        ' Squares of area 4 that overlap in the unit square from (1,1) to (2,2) each keep 4 - 1 =
        ' 3.
        Assert.Equal({3.0, 3.0}, pDiff.Select(Function(f) Math.Round(Area(f.Shape), 6)))
        Assert.Equal({"a", "b"}, pDiff.Select(Function(f) CStr(V(f, "NAME"))))
        ' Point 1 lies in "west", point 2 lies in "east", and point 3, at (20, 20), lies in
        ' neither.
        Dim pTgt As IFeatureClass = Shapes("tgt", Pt, "ID:I", Row({0.5, 0.5}, 1), Row({5.5, 5.5}, 2), Row({20, 20}, 3))
        Dim pSrc As IFeatureClass = Shapes("src", Poly, "NAME:S,POP:I", Row(Sq(0, 0, 2), "west", 10), Row(Sq(5, 5, 1), "east", 20))
        Dim pOut = Feats(FeatureMerger.TransferAttributes(pTgt, pSrc, Out("transfer"), New Dictionary(Of String, String) From {{"NAME", "String"}, {"POP", ""}}))
        ' The point that lies in no polygon still gets a row, with NAME left empty.
        Assert.Equal({"west", "east", ""}, pOut.Select(Function(f) Convert.ToString(V(f, "NAME"))))
        ' Only the first two POP values are compared; the third point has no source polygon.
        Assert.Equal({10, 20}, pOut.Take(2).Select(Function(f) CInt(V(f, "POP"))))
        ' The target's own ID field comes through unchanged, in the input order.
        Assert.Equal({1, 2, 3}, pOut.Select(Function(f) CInt(V(f, "ID"))))
    End Sub

    <Fact>
    Public Sub SelectSplitAndRemoveDuplicatesWriteTheFeaturesThatQualify()
        ' d sits exactly on a, and the points have the VAL values 1 to 4, so each check below can
        ' pick its features out by name.
        Dim pIn As IFeatureClass = Shapes("parcels", Pt, "NAME:S,ZONE:S,VAL:D", Row({0.5, 0.5}, "a", "A", 1.0), Row({1.5, 0.5}, "b", "B", 2.0), Row({5.5, 0.5}, "c", "A", 3.0), Row({0.5, 0.5}, "d", "B", 4.0))
        ' The where clause keeps VAL 2, 3 and 4, which are b, c and d.
        Assert.Equal({"b", "c", "d"}, Names(BufferBuilder.ExportSelectFeature(pIn, Out("sel"), ResourceLoader.GetMessage(54199), "VAL > 1.5")))
        ' With no reference class, d is the repeat of a; the first one met is kept, so the result
        ' is a, b, c.
        Assert.Equal({"a", "b", "c"}, Names(DuplicateRemover.RemoveDuplicate(pIn, Out("nodup"), ResourceLoader.GetMessage(54199), Nothing)))
        ' With a reference class at (0.5, 0.5) and (5.5, 0.5), every input point that coincides
        ' with a reference point is dropped (a, c and d), which leaves only b.
        Assert.Equal({"b"}, Names(DuplicateRemover.RemoveDuplicate(pIn, Out("nodup2"), ResourceLoader.GetMessage(54199), Shapes("dref", Pt, "NAME:S", Row({0.5, 0.5}, "x"), Row({5.5, 0.5}, "y")))))
        Dim sWs As String = Path.Combine(m_Folder, "split")
        Directory.CreateDirectory(sWs)
        ' Each output of a split is named prefix plus value, and this reads one back to count its
        ' features.
        Dim count = Function(s As String) FieldHelper.GetFCFromPath(Path.Combine(sWs, s & ".shp")).FeatureCount(Nothing)
        Assert.True(BufferBuilder.SplitByAttribute(pIn, sWs, "z_", "ZONE", False, Nothing))
        ' ZONE A holds a and c; ZONE B holds b and d.
        Assert.Equal({2, 2}, {count("z_A"), count("z_B")})
        ' The "west" box spans x 0 to 2 and y 0 to 1, so it holds a, b and d. The "east" square
        ' holds only c.
        Dim pZones As IFeatureClass = Shapes("zones", Poly, "NAME:S", Row({0, 0, 0, 1, 2, 1, 2, 0}, "west"), Row(Sq(5, 0, 1), "east"))
        ' Outputs are named by the zone's NAME value after the "loc_" prefix.
        Assert.True(BufferBuilder.SplitByLocation(pIn, pZones, sWs, 0.001, "loc_", "NAME", False, Nothing))
        Assert.Equal({3, 1}, {count("loc_west"), count("loc_east")})
    End Sub

    <Fact>
    Public Sub CleanPointsSetsRepeatsAsideAndDisperseSpreadsThemOnACircle()
        Dim pIn As IFeatureClass = Shapes("cpts", Pt, "NAME:S", Row({0, 0}, "a"), Row({0, 0}, "b"), Row({0, 0}, "c"), Row({3, 3}, "d"))
        Dim pDup As IFeatureClass = Nothing
        ' The first of the three points at the origin is kept. The other two go to the second
        ' class, which is returned through pDup and also written at Out("dups").
        Assert.Equal({"a", "d"}, Names(OutputBuilder.CleanPoints(pIn, Out("clean"), True, Out("dups"), pDup)))
        Assert.Equal({"b", "c"}, Names(FieldHelper.GetFCFromPath(Out("dups"))))
        Dim pDisp = Feats(OutputBuilder.DispersePoints(pIn, Out("disp"), 1.0, False))
        ' The three coincident points end at three distinct places on the unit circle around the
        ' origin: each lies at distance 1 from it, within 1e-6.
        Assert.Equal(3, pDisp.Select(Function(f) XY(f)).Where(Function(p) Math.Abs(Math.Sqrt(p(0) ^ 2 + p(1) ^ 2) - 1) < 0.000001).Select(Function(p) p(0) & " " & p(1)).Distinct().Count())
        ' d at (3, 3) has no repeat, so it stays where it was and is still written last.
        Assert.Equal({3.0, 3.0}, XY(pDisp.Last()))
    End Sub

    <Fact>
    Public Sub ConnectPointsJoinsEachPointToItsNearestNeighboursWithinTheCutOff()
        Dim pIn As IFeatureClass = Shapes("conn", Pt, "NAME:S", Row({0, 0}, "a"), Row({1, 0}, "b"), Row({0, 2}, "c"), Row({10, 10}, "d"))
        ' Up to 2 neighbours within 5. d at (10, 10) is more than 5 from every other point, so it
        ' gets no link.
        Dim pOnce = Feats(ConnectPointsProcessor.ConnectPoints(pIn, Out("conn1"), 2, 5.0, False))
        Assert.Equal(3, pOnce.Count)
        ' The three links are a-b = 1, a-c = 2 and b-c = √(1 + 4) = √5. Each pair is written once
        ' when the last argument is False.
        Assert.Equal(1 + 2 + Math.Sqrt(5), pOnce.Sum(Function(f) CDbl(V(f, "length"))), 6)
        ' With True, the count doubles to 6, twice the three links.
        Assert.Equal(6, ConnectPointsProcessor.ConnectPoints(pIn, Out("conn2"), 2, 5.0, True).FeatureCount(Nothing))
    End Sub

    <Fact>
    Public Sub PointsMeetTheReferenceLinesWithinTheSearchTolerance()
        Dim pRef As IFeatureClass = Shapes("refl", Line, "NAME:S", Row({0, 0, 10, 0}, "r"))
        ' "far" lies 50 from the line, beyond the tolerance of 5, so it drops out of the outputs
        ' below.
        Dim pPts As IFeatureClass = Shapes("near", Pt, "NAME:S", Row({3, 2}, "up"), Row({6, -1}, "down"), Row({5, 50}, "far"))
        Dim pPerp = Feats(OutputBuilder.PerpendicularsToPolylines(pPts, pRef, Out("perp"), 5))
        ' "up" at (3, 2) lies 2 from the line and "down" at (6, -1) lies 1 from it.
        Assert.Equal({2.0, 1.0}, pPerp.Select(Function(f) Math.Round(CType(f.Shape, ICurve).Length, 6)))
        ' The perpendicular from (3, 2) meets the line at its foot, (3, 0).
        Assert.Equal(3.0, CType(pPerp(0).Shape, IPolyline).ToPoint.X, 6)
        Assert.Equal(0.0, CType(pPerp(0).Shape, IPolyline).ToPoint.Y, 6)
        Dim pAng = Feats(OutputBuilder.PointAngleAndPosition(pPts, pRef, Out("ang"), 5))
        ' SIDE is 1 for the point on the left of an eastward line and -1 for the point on its
        ' right.
        Assert.Equal({1, -1}, pAng.Select(Function(f) CInt(V(f, "SIDE"))))
        ' The reference line is straight and runs east, so the ANGLE at each foot is 0.
        Assert.All(pAng, Sub(f) Assert.Equal(0.0, CDbl(V(f, "ANGLE")), 6))
        Dim pCross As IFeatureClass = Shapes("cross", Line, "NAME:S", Row({2, -1, 2, 1}, "a"), Row({-1, 1, 11, 1}, "b"))
        ' Only line a, at x = 2 from y -1 to 1, crosses y = 0. Line b lies at y = 1, clear of the
        ' reference line.
        Assert.Equal({"2 0"}, Feats(OutputBuilder.PointIntersection(pCross, pRef, Out("cut"), 0.0)).Select(Function(f) XY(f)(0) & " " & XY(f)(1)))
        ' A polygon reference is met where the lines cross its outline.
        Dim pBox As IFeatureClass = Shapes("box", Poly, "NAME:S", Row(Sq(0, 0, 2), "q"))
        ' Line b at y = 1 crosses the box's sides at x = 0 and x = 2. Line a runs along the box's
        ' right side, so any points it gives are filtered out by keeping only those with y = 1.
        Assert.Equal({"0 1", "2 1"}, Feats(OutputBuilder.PointIntersection(pCross, pBox, Out("cut2"), 0.0)).Select(Function(f) XY(f)(0) & " " & XY(f)(1)).Where(Function(s) s.EndsWith(" 1")).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub RectanglesAroundPointsTakeTheirSizesFromFieldsAndStandAtTheLocationAsked()
        ' The first point has a 4 by 2 rectangle with angle 0. The second has a 2 by 2 square
        ' turned 45 degrees.
        Dim pPts As IFeatureClass = Shapes("rp", Pt, "W:D,H:D,A:D", Row({10, 10}, 4.0, 2.0, 0.0), Row({0, 0}, 2.0, 2.0, 45.0))
        Dim pCentre = Feats(OutputBuilder.PointsToRectangles(pPts, Out("rcentre"), 0.0, True, "W", 0.0, True, "H", 0.0, True, "A", ResourceLoader.GetString(9158)))
        Dim pEnv As IEnvelope = pCentre(0).Shape.Envelope
        ' Centred on (10, 10), a 4 by 2 rectangle spans x 8 to 12 and y 9 to 11.
        Assert.Equal({8.0, 9.0, 12.0, 11.0}, {pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax}.Select(Function(d) Math.Round(d, 6)))
        ' A 2 by 2 square turned 45 degrees has its diagonal across, so its envelope is 2√2 wide.
        Assert.Equal(Math.Round(2 * Math.Sqrt(2), 6), Math.Round(pCentre(1).Shape.Envelope.Width, 6))
        ' 57565, the first corner option, puts the point at the lower left corner.
        pEnv = Feats(OutputBuilder.PointsToRectangles(pPts, Out("rcorner"), 0.0, True, "W", 0.0, True, "H", 0.0, True, "A", ResourceLoader.GetString(57565)))(0).Shape.Envelope
        ' With the point at the lower left corner, the same rectangle spans x 10 to 14 and y 10 to
        ' 12.
        Assert.Equal({10.0, 10.0, 14.0, 12.0}, {pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax}.Select(Function(d) Math.Round(d, 6)))
    End Sub

    <Fact>
    Public Sub TilesAndPointGridsCoverTheOriginOrExtentAsked()
        ' Three columns by two rows of squares of side 10, from origin (0, 0) at the lower left.
        Dim pTiles = Feats(FeatureClassFactory.CreateTilesAtOrigin(Out("tiles"), New UnknownCoordinateSystem, g_ksShapeTypeSquare, 0, 0, 3, 2, g_kstillGridOriginLowerLeft, 10))
        Assert.Equal(6, pTiles.Count)
        Assert.All(pTiles, Sub(f) Assert.Equal(100.0, Area(f.Shape), 6))
        ' The far corner is (3 × 10, 2 × 10) = (30, 20).
        Assert.Equal({30.0, 20.0}, {pTiles.Max(Function(f) f.Shape.Envelope.XMax), pTiles.Max(Function(f) f.Shape.Envelope.YMax)})
        ' An area of 4 gives 2 by 2 tiles; from the upper left they go down.
        Dim pDown = Feats(FeatureClassFactory.CreateTilesAtOrigin(Out("tilesdown"), New UnknownCoordinateSystem, g_ksShapeTypeSquare, 0, 0, 1, 1, g_kstillGridOriginUpperLEFT, 4, g_ksillgridArea)).Single().Shape.Envelope
        ' From the upper-left origin, the 2 by 2 tile spans x 0 to 2 and y -2 to 0.
        Assert.Equal({2.0, -2.0, 0.0}, {pDown.XMax, pDown.YMin, pDown.YMax})
        Dim pExtent As IEnvelope = New Envelope
        pExtent.PutCoords(0, 0, 25, 10)
        Dim pGrid = Feats(FeatureClassFactory.CreatePointGridExtent(Out("pgext"), pExtent, New UnknownCoordinateSystem, g_ksShapeTypePoint, 10, 10))
        ' Points are 10 apart from the extent's corner plus half a cell, at x 5, 15 and 25. The
        ' 10-high extent gives only one row, at y = 5.
        Assert.Equal({"5 5", "15 5", "25 5"}, pGrid.Select(Function(f) XY(f)(0) & " " & XY(f)(1)))
    End Sub

    <Fact>
    Public Sub GridsAndRandomPointsStayInsideEachInputFeature()
        Dim pPoly As IFeatureClass = Shapes("pg", Poly, "NAME:S", Row(Sq(0, 0, 10), "p"))
        ' Grid spacing of 2 with arithmetic angle 0.
        Dim pGridPts = Feats(FeatureClassFactory.CreatePointGridFromPolys(pPoly, Out("pgpoly"), "", 2.0, g_ksillGridAngleArithmetic, 0, ""))
        ' The grid has a node at the polygon's centroid (5, 5): cell centres at 2, 4, 6, 8 stay inside.
        Assert.Equal(16, pGridPts.Count)
        ' Every point has even coordinates. With nodes on 2, 4, 6 and 8, the 0 and 10 lines lie on
        ' the square's outline and are not taken.
        Assert.All(pGridPts, Sub(f) Assert.Equal({0.0, 0.0}, XY(f).Select(Function(c) c Mod 2)))
        Dim pCells = Feats(FeatureClassFactory.CreateSquareGridsInPolygons(pPoly, Out("sqpoly"), "", 2.0, g_ksillGridAngleArithmetic, 0, "", True))
        ' 64 is sixteen cells of area 4, an 8 by 8 block.
        Assert.Equal(64.0, pCells.Sum(Function(f) Area(f.Shape)), 6)
        ' Cells of 2.5 line up with the sides: those only sharing an edge from outside are left out.
        Assert.Equal(16, Feats(FeatureClassFactory.CreateSquareGridsInPolygons(pPoly, Out("sqtouch"), "", 2.5, g_ksillGridAngleArithmetic, 0, "", False)).Count)
        ' 30 degrees clockwise (from north) turns the grid as -30 arithmetic does.
        Dim turned = Function(sName As String, sFrom As String, d As Double) Feats(FeatureClassFactory.CreatePointGridFromPolys(pPoly, Out(sName), "", 2.0, sFrom, d, "")).Select(Function(f) String.Join(" ", XY(f).Select(Function(c) Math.Round(c, 6)))).OrderBy(Function(t) t).ToList()
        ' Both lists are sorted so that the comparison does not depend on the order the points are
        ' written.
        Assert.Equal(turned("cw", g_ksillGridAngleUpDown, 30), turned("ccw", g_ksillGridAngleArithmetic, -30))
        ' Declared As Object so that it can be passed to CreateRandomPointGrid's message argument.
        Dim sMsg As Object = ""
        ' Five random points inside the square; the results show they stay at least 1 from its
        ' sides.
        Dim pRandom = Feats(FeatureClassFactory.CreateRandomPointGrid(pPoly, Out("rndpoly"), "", 5, 1.0, 1.0, 5, sMsg))
        Assert.Equal(5, pRandom.Count)
        ' Every coordinate lies in 1 to 9, 1 inside each side of the 0 to 10 square.
        Assert.All(pRandom, Sub(f) Assert.True(XY(f).All(Function(c) c >= 1 AndAlso c <= 9)))
        Dim pLines As IFeatureClass = Shapes("rl", Line, "NAME:S", Row({0, 0, 10, 0}, "l"))
        Dim pAlong = Feats(FeatureClassFactory.CreateRandomPointsAlongLines(pLines, Out("rndline"), "", 4, 1.0, 4, sMsg))
        Assert.Equal(4, pAlong.Count)
        ' Points along the line stay on y = 0, with x between 1 and 9, 1 in from each end.
        Assert.All(pAlong, Sub(f) Assert.True(XY(f)(1) = 0 AndAlso XY(f)(0) >= 1 AndAlso XY(f)(0) <= 9))
    End Sub

    <Fact>
    Public Sub MaxInscribedCircleSitsMidwayInAnOblong()
        ' A 10 by 4 rectangle; the largest circle inside has radius 2 and sits on the midline y =
        ' 2.
        Dim pIn As IFeatureClass = Shapes("oblong", Poly, "NAME:S", Row({0, 0, 0, 4, 10, 4, 10, 0}, "o"))
        Dim f As IFeature = Feats(LineRasterizer.MaxInscribedCircleFromPolygon(pIn, Out("inscribed"), ResourceLoader.GetString(52281), ResourceLoader.GetString(54481))).Single()
        ' The radius is found by approximation, so the check allows the range 1.8 to 2.0.
        Assert.InRange(CDbl(V(f, "RADIUS")), 1.8, 2.0)
        Assert.InRange(XY(f)(1), 1.8, 2.2)
    End Sub

End Class
