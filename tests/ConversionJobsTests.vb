Imports System.IO
Imports App
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Xunit

''' <summary>
''' The conversion jobs: the builders their wizards and tools call, with the arguments
''' those callers pass, on two squares, an L-shaped and a straight line and two multipoints.
''' </summary>
Public Class ConversionJobsTests

    ''' <summary>
    ''' Every shapefile these tests write goes under this one folder, and the tests that later open
    ''' an output by name open the shapefile workspace on this same folder. If the two ever differ,
    ''' the output cannot be found.
    ''' </summary>
    Private ReadOnly m_Folder As String = NewFolder("conv")

    ''' <summary>
    ''' Out gives the .shp path for a short name, and that short name is what OpenFeatureClass takes
    ''' later. For example, Out("zm_m") is the file that is reopened as "zm_m".
    ''' </summary>
    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>An L-shaped line (0,0 0,10 10,10) and a straight line (20,0 30,0), NAME "L" and "S".</summary>
    Private Function Lines(ByVal sName As String) As IFeatureClass
        ' The flat list is read as X,Y pairs. 0,0 0,10 10,10 is the L, with three vertices and
        ' length 20 (two legs of 10). 20,0 30,0 is the straight line, with two vertices and length
        ' 10. Later asserts check these counts and lengths.
        Return MakeClass(Out(sName), Ln, "NAME:S", False, Row({0, 0, 0, 10, 10, 10}, "L"), Row({20, 0, 30, 0}, "S"))
    End Function

    ''' <summary>
    ''' Each point feature becomes "X Y" text in feature order, so asserts compare whole ordered
    ''' arrays. Whole-number doubles convert without decimals, so 10.0 reads "10".
    ''' </summary>
    Private Shared Function XY(ByVal pFC As IFeatureClass) As String()
        Return Feats(pFC).Select(Function(f) CType(f.Shape, IPoint).X & " " & CType(f.Shape, IPoint).Y).ToArray()
    End Function

    <Fact>
    Public Sub PolygonToPolylineWizardConvertsLinesToMultipointsAndMultipointsToLines()
        ' The L gives a multipoint of three vertices and the straight line one of two, hence the
        ' point counts {3, 2}.
        Dim pMulti As List(Of IFeature) = Feats(FeatureClassBuilder2.PolygonToPolylineEx(Lines("ln"), Out("ln_mp"), ResourceLoader.getLANG(54199), ""))
        Assert.Equal({3, 2}, pMulti.Select(Function(f) CType(f.Shape, IPointCollection).PointCount).ToArray())
        ' The same coordinates, stored as multipoints, are joined back into lines of length 20 and
        ' 10. The second output keeps NAME "b", so each line keeps its own feature's attributes.
        Dim pIn As IFeatureClass = MakeClass(Out("mp"), MPt, "NAME:S", False, Row({0, 0, 0, 10, 10, 10}, "a"), Row({20, 0, 30, 0}, "b"))
        Dim pLines As List(Of IFeature) = Feats(FeatureClassBuilder2.PolygonToPolylineAlt(pIn, Out("mp_ln"), ResourceLoader.getLANG(54199)))
        Assert.Equal({20.0, 10.0}, pLines.Select(Function(f) CType(f.Shape, ICurve).Length).ToArray())
        Assert.Equal("b", CStr(Val(pLines(1), "NAME")))
    End Sub

    <Fact>
    Public Sub ExplodeMultiPartValidatesAnOutputInAFolderAndPreviewsItsFields()
        Dim tool As IGPFunction = New JalneVik.LORBEVANExplodeMultiPart()
        Dim params As IArray = tool.ParameterInfo
        ' The three texts fill the tool's parameters by index: input, output and an empty third.
        Dim texts = {Path.Combine(m_Folder, "ex_in.shp"), Out("ex_out"), ""}
        ' The input shapefile is written before the parameters are filled, so it exists when
        ' Validate reads its fields.
        Lines("ex_in")
        For i As Integer = 0 To texts.Length - 1
            Dim p As IGPParameter = CType(params.Element(i), IGPParameter)
            ' A parameter without a value gets one created from the text by its data type. One
            ' that already has a value takes the text through SetAsText.
            If p.Value Is Nothing Then CType(p, IGPParameterEdit).Value = p.DataType.CreateValue(texts(i)) Else p.Value.SetAsText(texts(i))
        Next
        Dim messages As IGPMessages = tool.Validate(params, True, New GPEnvironmentManager)
        ' Only message 1, the output's, is checked. It must not be an error, even though the
        ' output file does not exist yet.
        Assert.False(messages.GetMessage(1).IsError, messages.GetMessage(1).Description)
        ' After validation the output parameter holds a table description, and the preview of its
        ' fields must already include ORIG_FID.
        Assert.True(CType(CType(params.Element(1), IGPParameter).Value, IDETable).Fields.FindField("ORIG_FID") >= 0)
    End Sub

    <Fact>
    Public Sub PolygonsToPointsWizardGivesCentresForCentersAndAPointInsideForInShape()
        ' This is a U: the 10x10 square minus a 6x8 notch (x 2 to 8, y 2 to 10), so its area is
        ' 100 - 48 = 52. Its centroid is x = 5 by symmetry, and y = (100·5 - 48·6)/52 = 212/52 ≈
        ' 4.08.
        Dim pU As IFeatureClass = MakeClass(Out("u"), Pg, "NAME:S", False, Row({0, 0, 0, 10, 2, 10, 2, 2, 8, 2, 8, 10, 10, 10, 10, 0}, "u"))
        Dim run = Function(sCode As String) Feats(FeatureClassBuilder2.fromPolysToPoints(pU, Out("u_" & sCode), sCode, False, "vertices", "Polygons To Points", "Works 1 of ", False, False))
        ' "Vertices" gives the centroid (5, 4.08). That point lies inside the notch, outside the
        ' polygon itself, which is why the next case checks containment.
        Dim pCentre As IPoint = CType(run("Vertices").Single().Shape, IPoint)
        Assert.Equal(5.0, pCentre.X, 6) : Assert.Equal(212.0 / 52, pCentre.Y, 6)
        Dim pIn As IGeometry = run("Centers").Single().Shape
        ' "Centers" must give a point that the U contains, unlike the centroid above.
        Assert.True(CType(Feats(pU).Single().Shape, IRelationalOperator).Contains(pIn))
        ' "All" gives one point per listed vertex; the U's row lists eight.
        Assert.Equal(8, run("All").Count)
    End Sub

    <Fact>
    Public Sub PolygonsToPointsWizardTakesItsPositionBoxBeforeItsZBox()
        Dim pU As IFeatureClass = MakeClass(Out("p"), Pg, "NAME:S", False, Row({0, 0, 0, 10, 10, 10, 10, 0}, "p"))
        ' With the position box (second-to-last argument) ticked, a POS field is written.
        Dim pPos As IFeatureClass = FeatureClassBuilder2.fromPolysToPoints(pU, Out("p_pos"), "All", False, "vertices", "Polygons To Points", "Works 1 of ", True, False)
        Assert.True(pPos.Fields.FindField("POS") >= 0)
        ' With only the Z box (last argument) ticked, no POS field is written.
        Dim pZ As IFeatureClass = FeatureClassBuilder2.fromPolysToPoints(pU, Out("p_z"), "All", False, "vertices", "Polygons To Points", "Works 1 of ", False, True)
        Assert.True(pZ.Fields.FindField("POS") < 0)
    End Sub

    ''' <summary>The polygons to points wizard's box that reads "Add Z coordinate value", ticked: Z kept, no POS field.</summary>
    <Fact>
    Public Sub PolygonsToPointsWizardKeepsZForItsZBox()
        ' With the Z flag on, the row is read as X,Y,Z triples: (0,0,1), (0,10,2), (10,10,3) and
        ' (10,0,4).
        ShowInMap(MakeClass(Out("pz"), Pg, "NAME:S", True, Row({0, 0, 1, 0, 10, 2, 10, 10, 3, 10, 0, 4}, "z")))
        Using wiz As New JalneVik.PolygonsToPointsWizard
            wiz.Show()
            ' The output is given twice: through SetOutput with the wizard's member name, and in
            ' the result text box the user sees.
            SetOutput(wiz, "pResult", Out("pz_pts"))
            wiz.txtResult.Text = Out("pz_pts")
            wiz.cmbLay.SelectedIndex = 0
            ' Next moves to the second page, where the Centers radio and the "Add Z" box are.
            wiz.WizardControl.cmdNext.PerformClick()
            wiz.CentersInRadio.Checked = True
            wiz.SecondPage.Controls.OfType(Of System.Windows.Forms.CheckBox)().Single(Function(c) c.Text.StartsWith("Add Z")).Checked = True
            ' Any modal form that Finish opens is closed, so the click returns and the output can
            ' be read.
            WhileModal(Sub(f) f.Close(), Sub() wiz.WizardControl.cmdFinish.PerformClick())
        End Using
        Dim pFC As IFeatureClass = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass("pz_pts")
        Assert.True(pFC.Fields.FindField("POS") < 0)
        ' Each vertex comes back with its own Z, 1 to 4 in order, and no POS field is added.
        Assert.Equal({"0 0 1", "0 10 2", "10 10 3", "10 0 4"}, Where(pFC, True).ToArray())
    End Sub

    ''' <summary>The points to points ZM wizard with only its measure box ticked: M from the field, no Z.</summary>
    <Fact>
    Public Sub PointsToPointsZMWizardTakesTheMeasureFieldAsMOnly()
        ' There are two double fields: H 5.5 and MV 7.5, on the point (1,2).
        ShowInMap(MakeClass(Out("zm"), Pt, "H:D,MV:D", False, Row({1, 2}, 5.5, 7.5)))
        Using wiz As New JalneVik.PointsToPointsZMWizard
            wiz.Show()
            SetOutput(wiz, "g_ResultFeatureClass", Out("zm_m"))
            wiz.txtResult.Text = Out("zm_m")
            wiz.cmbLay.SelectedIndex = 0
            ' Only the measure box is ticked, with MV as its field. The expected result is M = 7.5
            ' and no Z; H is not used.
            wiz.MeasureCheckBox.Checked = True
            wiz.MeasureComboBox.SelectedItem = "MV"
            WhileModal(Sub(f) f.Close(), Sub() wiz.MainWizard.cmdFinish.PerformClick())
        End Using
        Dim pFC As IFeatureClass = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass("zm_m")
        Assert.False(NativeMethods.hasZ(pFC))
        Assert.Equal(7.5, CType(Feats(pFC).Single().Shape, IPoint).M, 6)
    End Sub

    <Fact>
    Public Sub PolylinesToPointsGiveNodesMidpointsAndTheToolsAngleAndPosFields()
        Dim pIn As IFeatureClass = Lines("pl")
        ' The angle flag also picks the angle-type text passed to PolyFC2Points: string 54567 when
        ' it is on, 54642 when it is off.
        Dim run = Function(sName As String, sOption As String, bAngle As Boolean, bPos As Boolean) FeatureClassBuilder2.PolyFC2Points(pIn, Out(sName), sOption, bAngle, ResourceLoader.GetString(If(bAngle, 54567, 54642)), False, bPos, False)
        ' Nodes are each line's two ends: 0,0 and 10,10 for the L, 20,0 and 30,0 for the straight
        ' line.
        Assert.Equal({"0 0", "10 10", "20 0", "30 0"}, XY(run("nodes", "Nodes", False, False)))
        ' Midpoints are taken by length. Half of the L's 20 is 10, which lands on the vertex 0,10.
        ' Half of the straight line is 25,0.
        Assert.Equal({"0 10", "25 0"}, XY(run("mid", ResourceLoader.GetString(54545), False, False)))
        ' The wizard's "Remove duplicate points" box, ticked: a closed line's start is not repeated.
        Dim pRing As IFeatureClass = MakeClass(Out("ring"), Ln, "NAME:S", False, Row({0, 0, 0, 10, 10, 10, 0, 0}, "r"))
        ' The ring lists four vertices with 0,0 repeated at the end, so removing duplicates leaves
        ' 3 points.
        Assert.Equal(3, Feats(FeatureClassBuilder2.PolyFC2Points(pRing, Out("ring_pts"), ResourceLoader.GetString(54356), False, "", True, False, False)).Count)
        Dim pTool As List(Of IFeature) = Feats(FeatureClassBuilder2.CreatePointFeatureClass(pIn, Out("tool"), ResourceLoader.GetString(54356), True, ResourceLoader.GetString(54576), False, True, False))
        Assert.Equal({270.0, 180.0, 180.0, 180.0, 180.0}, pTool.Select(Function(f) CDbl(Val(f, "ANGLE"))).ToArray())
        ' All five vertices are written, three of the L and two of the straight line. POS numbers
        ' each vertex within its feature, restarting at 1 for the second line.
        Assert.Equal({1, 2, 3, 1, 2}, pTool.Select(Function(f) CInt(Val(f, "POS"))).ToArray())
    End Sub

    <Fact>
    Public Sub PolylinesToPolygonsJoinsSegmentsAndClosesOpenLinesOnlyWhenForced()
        Dim pSegs As IFeatureClass = MakeClass(Out("segs"), Ln, "NAME:S", False, Row({0, 0, 0, 10}, "a"), Row({0, 10, 10, 10}, "b"), Row({10, 10, 10, 0}, "c"), Row({10, 0, 0, 0}, "d"))
        ' The segments a to d meet end to start and form the 10x10 square, area 100. The joined
        ' polygon takes NAME from the first segment, "a".
        Dim pSquare As IFeature = Feats(FeatureClassBuilder2.ConvertPolylineToPolygon(pSegs, Out("segs_pg"), True, False, 0.0)).Single()
        Assert.Equal(100.0, Math.Abs(CType(pSquare.Shape, IArea).Area), 6)
        Assert.Equal("a", CStr(Val(pSquare, "NAME")))
        Dim pL As IFeatureClass = MakeClass(Out("l"), Ln, "NAME:S", False, Row({0, 0, 0, 10, 10, 10}, "L"))
        ' The L's ends, 0,0 and 10,10, do not meet, and closing is not forced, so no polygon is
        ' made.
        Assert.Empty(Feats(FeatureClassBuilder2.ConvertPolylineToPolygon(pL, Out("l_open"), True, False, 0.0)))
        ' Forced closing only bridges a gap within the tolerance. The gap here is √200 ≈ 14.14: 5
        ' is too short, and 15 closes the L into the triangle of area 50.
        Assert.Empty(Feats(FeatureClassBuilder2.ConvertPolylineToPolygon(pL, Out("l_far"), True, True, 5.0)))
        Assert.Equal(50.0, Math.Abs(CType(Feats(FeatureClassBuilder2.ConvertPolylineToPolygon(pL, Out("l_near"), True, True, 15.0)).Single().Shape, IArea).Area), 6)
    End Sub

    <Fact>
    Public Sub FeaturesToEHPolygonsExpandByPercentAndMakeSquaresAroundPoints()
        Dim pSq As IFeatureClass = MakeClass(Out("sq"), Pg, "NAME:S", False, Row({0, 0, 0, 10, 10, 10, 10, 0}, "a"), Row({20, 0, 20, 10, 30, 10, 30, 0}, "b"))
        Dim area = Function(pFC As IFeatureClass) Feats(pFC).Select(Function(f) Math.Round(Math.Abs(CType(f.Shape, IArea).Area), 6)).ToArray()
        ' Expanding each 10x10 square by 50 percent gives 15x15, an area of 225 each.
        Assert.Equal({225.0, 225.0}, area(FeatureClassBuilder2.CreateOutput(pSq, Out("env"), "Polygon", ResourceLoader.GetString(55572), "GEODESIC", 50)))
        ' The hull modes show no expand box: the 50 it holds grows nothing there.
        Assert.Equal({100.0, 100.0}, area(FeatureClassBuilder2.CreateOutput(pSq, Out("eh"), "Polygon", "PolysToEH", "GEODESIC", 50)))
        ' The hull of the L is the triangle 0,0 0,10 10,10, with area 50. The result holds a
        ' single feature of that area.
        Assert.Equal({50.0}, area(FeatureClassBuilder2.CreateOutput(Lines("hl"), Out("hull50"), "Polygon", ResourceLoader.GetString(55559), "GEODESIC", 50)))
        Dim pPts As IFeatureClass = MakeClass(Out("pts"), Pt, "NAME:S", False, Row({5, 5}, "p"))
        ' A square of side 2 around the point gives area 4.
        Assert.Equal({4.0}, area(FeatureClassBuilder2.CreateOutput(pPts, Out("pts_pg"), "Polygon", "PtsToPolys", "PLANAR", 2)))
        ' Converting the two lines to polygons here yields exactly one feature.
        Assert.Equal(1, Feats(FeatureClassBuilder2.AddFeatureClassWithSpatialIndex(Lines("hull"), Out("hull_pg"), "POLYGON", "0", "True", 0.0)).Count)
    End Sub

    <Fact>
    Public Sub DirectionLinesAndPiesTakeTheCallersDirectionTypesAndUnits()
        ' The single row is the point 0,0 with DIR 1, DIST 10, ANG 0.5 and Q "S 30 W".
        Dim pIn As IFeatureClass = MakeClass(Out("dd"), Pt, "DIR:D,DIST:D,ANG:D,Q:S", False, Row({0, 0}, 1.0, 10.0, 0.5, "S 30 W"))
        Dim tip = Function(pFC As IFeatureClass) Feats(pFC).Select(Function(f) Math.Round(CType(f.Shape, IPolyline).ToPoint.X, 3) & " " & Math.Round(CType(f.Shape, IPolyline).ToPoint.Y, 3)).Single()
        Dim tool = Function(sName As String, sDir As String, iType As Integer, iUnit As Integer) tip(FeatureClassBuilder2.CreateLinesFromPointDirDist(pIn, Out(sName), "DIST", sDir, ResourceLoader.GetString(iType), ResourceLoader.GetString(iUnit)))
        ' 10·cos 1° = 9.998 and 10·sin 1° = 0.175, so this pair reads DIR as 1 degree
        ' counterclockwise from the X axis.
        Assert.Equal("9.998 0.175", tool("polar", "DIR", 63267, 8149))
        ' 10·sin 1 = 8.415 and 10·cos 1 = 5.403, so this pair reads DIR as 1 radian clockwise from
        ' the Y axis.
        Assert.Equal("8.415 5.403", tool("rad", "DIR", 63743, 63353))
        ' S 30 W is 30 degrees west of south: x = -10·sin 30° = -5 and y = -10·cos 30° = -8.66.
        Assert.Equal("-5 -8.66", tool("quad", "Q", 63797, 63309))
        ' The wizard's "Polar" and "RAD" give 10·cos 1 and 10·sin 1, so 1 radian is measured from
        ' the X axis here.
        Assert.Equal("5.403 8.415", tip(FeatureClassBuilder2.calcu4points2LinesDirDist(pIn, Out("wiz"), "DIST", "DIR", "Polar", "RAD")))
        Dim pPie As IArea = CType(Feats(FeatureClassBuilder2.PointTableToPointFromZAFPRUs(pIn, Out("pie"), "DIR", "ANG", "DIST", ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Feet, ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Radians)).Single().Shape, IArea)
        ' The radius is 10 feet, or 3.048 m, and the angle is 0.5 radian. The sector's area is
        ' therefore ½·r²·θ.
        Assert.Equal(0.5 * 3.048 ^ 2 * 0.5, Math.Abs(pPie.Area), 2)
        Assert.True(pPie.Centroid.X > pPie.Centroid.Y)
    End Sub

    <Fact>
    Public Sub MultipointsToPointsToolGivesAPointAVertex()
        Dim pIn As IFeatureClass = MakeClass(Out("mp2"), MPt, "NAME:S", False, Row({0, 0, 0, 10, 10, 10}, "a"), Row({20, 0, 30, 0}, "b"))
        ' Each multipoint vertex becomes its own point: three from "a" and two from "b", in order.
        Assert.Equal({"0 0", "0 10", "10 10", "20 0", "30 0"}, XY(FeatureClassBuilder2.CreateFeatureClass(pIn, Out("mp2_pt"), ResourceLoader.GetString(54199), False)))
    End Sub

    <Fact>
    Public Sub PointToPolylineToolGroupsByAllItsColumnsAndSorts()
        ' All points share GRP 1. IDs 1 and 2 split them into two lines, and S sets each line's
        ' vertex order.
        Dim pIn As IFeatureClass = MakeClass(Out("grp"), Pt, "GRP:I,ID:I,S:D", False, Row({0, 0}, 1, 1, 2.0), Row({5, 5}, 1, 2, 1.0), Row({1, 0}, 1, 1, 1.0), Row({6, 5}, 1, 2, 2.0))
        Dim pOut As List(Of IFeature) = Feats(FeatureClassBuilder2.PointToLine(pIn, Out("grp_ln"), "GRP", "", ResourceLoader.GetString(9338), "ID", "", "S"))
        ' ID 1 is sorted by S as (1,0), then (0,0). ID 2 is sorted as (5,5), then (6,5).
        Assert.Equal({"1 0 0 0", "5 5 6 5"}, pOut.Select(Function(f) String.Join(" ", FeatureClassBuilder2.Vertices(f.Shape).Select(Function(p) p.X & " " & p.Y))).ToArray())
    End Sub

    <Fact>
    Public Sub PointsToPolylinesZMWizardWritesEachModesKindWithItsLinkValue()
        ' Two groups of three points each: A with link "x" and B with link "y".
        Dim pIn As IFeatureClass = MakeClass(Out("zm"), Pt, "GRP:S,LNK:S", False, Row({0, 0}, "A", "x"), Row({9, 0}, "A", "x"), Row({9, 9}, "A", "x"), Row({20, 0}, "B", "y"), Row({29, 0}, "B", "y"), Row({29, 9}, "B", "y"))
        Dim modes As String() = {"PointsToLine", "PointsToArc", "Points to Polyline"}
        For k As Integer = 0 To 2
            Dim pOut As List(Of IFeature) = Feats(FeatureClassBuilder2.fPointsToLine(pIn, Out("zm" & k), "GRP", "", modes(k), "", "", "LNK"))
            ' The three modes write a polyline, a polygon and a multipoint, in that order.
            Assert.Equal({Ln, Pg, MPt}(k), pOut(0).Shape.GeometryType)
            ' Each output feature's LINKS field carries its group's LNK value.
            Assert.Equal({"x", "y"}, pOut.Select(Function(f) CStr(Val(f, "LINKS"))).ToArray())
        Next
    End Sub

    ''' <summary>The wizard's geometry entry takes the points' own Z; an M field without Z gives the lines their measures.</summary>
    <Fact>
    Public Sub PointsToPolylinesZMWizardTakesZFromTheGeometryAndMWithoutZ()
        Dim pIn As IFeatureClass = MakeClass(Out("zg"), Pt, "GRP:S,MV:D", True, Row({0, 0, 5}, "A", 1.0), Row({9, 0, 7}, "A", 2.0))
        ' With string 84061 as the Z entry, the line takes the points' own Z values, 5 and 7.
        Dim pZ As IPointCollection = Feats(FeatureClassBuilder2.fPointsToLine(pIn, Out("zg0"), "GRP", "", "PointsToLine", ResourceLoader.GetString(84061), "", ""))(0).Shape
        Assert.Equal({5.0, 7.0}, {pZ.Point(0).Z, pZ.Point(1).Z})
        ' There is no Z entry, but MV is given as the M field, so the vertices carry measures 1
        ' and 2.
        Dim pM As IPointCollection = Feats(FeatureClassBuilder2.fPointsToLine(pIn, Out("zg1"), "GRP", "", "PointsToLine", "", "MV", ""))(0).Shape
        Assert.Equal({1.0, 2.0}, {pM.Point(0).M, pM.Point(1).M})
    End Sub

    ''' <summary>The names the declared fields get when added to a shapefile, in order.</summary>
    Private Function StoredNames(ByVal sName As String, ParamArray ByVal declared As String()) As String()
        Dim pFC As IFeatureClass = MakeClass(Out(sName), Pt, "ID:I", False)
        For Each s As String In declared
            Dim pField As IFieldEdit = New Field
            pField.Name = s : pField.Type = esriFieldType.esriFieldTypeDouble
            pFC.AddField(pField)
        Next
        ' The added fields are the last declared.Length fields, in the order they were added.
        ' Their stored names are read back because a shapefile's names can differ from the
        ' declared ones.
        Return Enumerable.Range(pFC.Fields.FieldCount - declared.Length, declared.Length).Select(Function(i) pFC.Fields.Field(i).Name).ToArray()
    End Function

    <Fact>
    Public Sub PolylineAndPolygonCoordinatesWriteTheDeclaredFieldsWithTheirOptions()
        Dim pIn As IFeatureClass = Lines("lc")
        Dim sError As String = ""
        ' The polyline prefix plus "50" matches the 0.5 ratio passed in the next call.
        Dim sPre As String = ET_SpecialTools1019.PolylineCoordinatesTexts.strPolyline & "50"
        Assert.True(LengthCalculator.ConvertPolylineToPointCoordinates(pIn, 0.5, JalneVik.Resources.StringsRes.From1, False, 2, sError), sError)
        Dim names As String() = StoredNames("lc_names", sPre & ET_SpecialTools1019.PolylineCoordinatesTexts.strX1, sPre & ET_SpecialTools1019.PolylineCoordinatesTexts.strY1)
        ' Halfway along, the L is at its vertex 0,10 and the straight line at 25,0.
        Assert.Equal({"0 10", "25 0"}, Feats(pIn).Select(Function(f) CDbl(Val(f, names(0))) & " " & CDbl(Val(f, names(1)))).ToArray())
        Assert.True(LengthCalculator.ConvertPolylineToPointCoordinates(pIn, 0.25, JalneVik.Resources.StringsRes.FromELevation, False, 1, sError), sError)
        Dim sText As String = pIn.Fields.Field(pIn.Fields.FieldCount - 2).Name
        ' A quarter along, the L is at (0,5) and the straight line at (22.5,0). The second-to-last
        ' field holds these X values written with one decimal.
        Assert.Equal({"0.0", "22.5"}, Feats(pIn).Select(Function(f) CStr(Val(f, sText))).ToArray())

        Dim pPg As IFeatureClass = MakeClass(Out("pc"), Pg, "NAME:S", False, Row({0, 0, 0, 1, 1, 1, 1, 0}, "a"))
        Assert.True(LengthCalculator.WriteCoordinates(pPg, True, ResourceLoader.GetString(8149), False, 0, sError), sError)
        Dim sKind As String = ResourceLoader.GetString(9158)
        names = StoredNames("pc_names", sKind & ResourceLoader.GetString(8693), sKind & ResourceLoader.GetString(8702))
        ' The unit square's value here is 0.5, written with 0 decimals. Math.Round(0.5, 0) rounds
        ' to even, so the assert expects 0.
        Assert.Equal(Math.Round(0.5, 0), CDbl(Val(Feats(pPg).Single(), names(0))))
    End Sub

End Class
