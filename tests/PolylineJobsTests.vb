Imports System.IO
Imports App
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Xunit

''' <summary>
''' Flip Z, perpendiculars, centerlines, merge, batch erase and move: each job through the builder
''' its wizard or tool calls (behind the licence gate), with the arguments that caller passes.
''' </summary>
Public Class PolylineJobsTests

    Private ReadOnly m_Folder As String = NewFolder("plj")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    Private Shared Function Curve(ByVal f As IFeature) As ICurve
        Return CType(f.Shape, ICurve)
    End Function

    <Fact>
    Public Sub FlipPolylineZWizardDownGivesLinesFallingFromStartToEnd()
        Dim pIn As IFeatureClass = MakeClass(Out("fz"), Ln, "NAME:S", True, Row({0, 0, 1, 10, 0, 5}, "up"), Row({0, 5, 9, 10, 5, 2}, "down"))
        ' The wizard passes True when its Down choice (the default) is checked.
        Dim f As List(Of IFeature) = Feats(FeatureClassBuilder.OpenFeatureClass(pIn, Out("fz_out"), True))
        Assert.Equal(2, f.Count)
        Assert.True(f.All(Function(x) Curve(x).FromPoint.Z > Curve(x).ToPoint.Z))
    End Sub

    <Fact>
    Public Sub PerpendicularsWizardDrawsLinesFromPolygonsToTheNearestLine()
        Dim pPolys As IFeatureClass = MakeClass(Out("pp"), Pg, "NAME:S", False, Row({10, 20, 10, 30, 20, 30, 20, 20, 10, 20}, "far"), Row({50, 5, 50, 15, 60, 15, 60, 5, 50, 5}, "near"), Row({80, 50, 80, 60, 90, 60, 90, 50, 80, 50}, "beyond"))
        Dim pLines As IFeatureClass = MakeClass(Out("pl"), Ln, "NAME:S", False, Row({0, 0, 100, 0}, "road"))
        ' The wizard passes the two classes and the length from its box.
        Dim f As List(Of IFeature) = Feats(OutputBuilder.makeEdgeFeatures(pPolys, pLines, Out("pp_out"), 25.0))
        Assert.Equal({20.0, 5.0}, f.Select(Function(x) CDbl(Val(x, "DISTANCE"))).ToArray())
        Assert.True(f.All(Function(x) Curve(x).ToPoint.Y = 0 AndAlso Curve(x).FromPoint.X = Curve(x).ToPoint.X))
    End Sub

    <Fact>
    Public Sub CreateCenterlinesWritesOneLinePerRectangleWithCornersOnTheAxes()
        Dim pIn As IFeatureClass = MakeClass(Out("cl"), Pg, "NAME:S", False, Row({0, 0, 0, 10, 100, 10, 100, 0, 0, 0}, "a"), Row({0, 20, 0, 30, 100, 30, 100, 20, 0, 20}, "b"))
        Dim sMsg As String = ""
        ' As ETGWCore.CreateCenterlines passes them: widths, the first centerline type, no smoothing.
        Dim f As List(Of IFeature) = Feats(AppPaths.CreateCenterlines(pIn, Out("cl_out"), 0, 20, ResourceLoader.GetString(58136), False, sMsg))
        Assert.Equal(2, f.Count)
        ' Along the middle of each rectangle, not from corner to corner.
        Dim inner = Function(x As IFeature)
                        Dim v = FeatureClassBuilder2.Vertices(x.Shape)
                        Return String.Join(" ", v.Skip(1).Take(v.Count - 2).Select(Function(q) Math.Round(q.Y, 6)).Distinct())
                    End Function
        Assert.Equal({"5", "25"}, f.Select(inner).OrderBy(Function(y) y.Length).ToArray())
    End Sub

    <Fact>
    Public Sub MergeToolAcceptsAnOutputInAGeodatabase()
        MakeClass(Out("m1"), Pg, "NAME:S", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, "a"))
        MakeClass(Out("m2"), Pg, "NAME:S", False, Row({5, 0, 5, 1, 6, 1, 5, 0}, "b"))
        Directory.CreateDirectory(Path.Combine(m_Folder, "out.gdb"))
        Dim tool As IGPFunction = New JalneVik.LORBEVANMerge()
        Dim params As IArray = tool.ParameterInfo
        Dim texts = {Out("m1"), Out("m2"), Path.Combine(m_Folder, "out.gdb", "merged")}
        For i As Integer = 0 To texts.Length - 1
            CType(params.Element(i), IGPParameter).Value.SetAsText(texts(i))
        Next
        Dim messages As IGPMessages = tool.Validate(params, True, New GPEnvironmentManager)
        Assert.False(messages.GetMessage(2).IsError, messages.GetMessage(2).Description)
    End Sub

    <Fact>
    Public Sub BatchEraseWritesIntoTheChosenWorkspace()
        Dim pIn As IFeatureClass = MakeClass(Out("be"), Ln, "NAME:S", False, Row({0, 0, 10, 0}, "a"))
        Dim pCut As IFeatureClass = MakeClass(Out("be_cut"), Pg, "NAME:S", False, Row({4, -1, 4, 1, 6, 1, 6, -1, 4, -1}, "c"))
        Dim sWs As String = Path.Combine(m_Folder, "chosen")
        Directory.CreateDirectory(sWs)
        ' As the tool's Execute passes them, the workspace chosen and the path worked out from it.
        Assert.True(FeatureMerger.BatchErase({pIn}, pCut, sWs, 0, "e_", FieldHelper.GetNewWSPath(sWs), ResourceLoader.GetString(56406), False, Nothing))
        Assert.True(File.Exists(Path.Combine(sWs, "e_be.shp")))
        Assert.False(File.Exists(Out("e_be")))
    End Sub

    <Fact>
    Public Sub MoveShapesMovesTheZValuesToo()
        Dim pIn As IFeatureClass = MakeClass(Out("mv"), Ln, "NAME:S", True, Row({0, 0, 1, 10, 0, 2}, "a"))
        ' The tool with its four offsets given (dX, dY, dZ, dM) and no point layer.
        Dim f As IFeature = Feats(BufferBuilder.ShapeMove(pIn, Out("mv_out"), "", 10, 5, 3, 0, Nothing)).Single()
        Assert.Equal({10.0, 5.0, 4.0, 20.0, 5.0, 5.0}, {Curve(f).FromPoint.X, Curve(f).FromPoint.Y, Curve(f).FromPoint.Z, Curve(f).ToPoint.X, Curve(f).ToPoint.Y, Curve(f).ToPoint.Z})
    End Sub

    <Fact>
    Public Sub BufferPolylinesToolTakesItsUnitSideFlagAndFlatEnds()
        Dim pIn As IFeatureClass = MakeClass(Out("bt"), Ln, "NAME:S", False, Row({0, 0, 10, 0}, "a"), Row({0, 50, 10, 50}, "b"))
        ' As the tool's Execute passes them: unit, side flag (59701 gives False), flat ends, field flag, distance, field, code.
        Dim code As String = ResourceLoader.GetString(155425)
        Dim f As List(Of IFeature) = Feats(BufferBuilder.BufferPolylines(pIn, Out("bt_m"), "METROS", False, True, False, 2, "", code))
        Assert.Equal({40.0, 40.0}, f.Select(Function(x) Math.Round(CType(x.Shape, IArea).Area, 6)).ToArray())
        Assert.Equal({-2.0, 48.0}, f.Select(Function(x) Math.Round(x.Shape.Envelope.YMin, 6)).ToArray())
        ' 59712 (True) buffers the left side only; the unit scales the distance.
        Dim g As List(Of IFeature) = Feats(BufferBuilder.BufferPolylines(pIn, Out("bt_k"), "KILOMETROS", True, True, False, 0.001, "", code))
        Assert.Equal({10.0, 10.0}, g.Select(Function(x) Math.Round(CType(x.Shape, IArea).Area, 6)).ToArray())
        Assert.Equal({0.0, 50.0}, g.Select(Function(x) Math.Round(x.Shape.Envelope.YMin, 6)).ToArray())
    End Sub

    <Fact>
    Public Sub StationLinesStartAndEndModesRunToTheLinesStartAndEnd()
        Dim pIn As IFeatureClass = MakeClass(Out("st"), Ln, "NAME:S", False, Row({0, 0, 100, 0}, "a"))
        Dim lengths = Function(pFC As IFeatureClass) Feats(pFC).Select(Function(x) Math.Round(Curve(x).Length, 6)).ToArray()
        ' The wizard's left side with its START and END modes (length sent as 0), then the API's two modes.
        Assert.Equal({25.0, 50.0, 75.0, 100.0}, lengths(BufferBuilder.StationLines(pIn, Out("st_s"), 25, "LEFT", "START", 0.0)))
        Assert.Equal({100.0, 75.0, 50.0, 25.0}, lengths(BufferBuilder.StationLines(pIn, Out("st_e"), 25, "LEFT", "END", 0.0)))
        Assert.Equal({25.0, 50.0, 75.0, 100.0}, lengths(BufferBuilder.StationLines(pIn, Out("st_as"), 25, ResourceLoader.GetString(55820), ResourceLoader.GetString(56027), 0.0)))
        Assert.Equal({100.0, 75.0, 50.0, 25.0}, lengths(BufferBuilder.StationLines(pIn, Out("st_ae"), 25, ResourceLoader.GetString(55820), ResourceLoader.GetString(56044), 0.0)))
    End Sub

    <Fact>
    Public Sub SortShapesToolSortsDescendingForItsSecondOrder()
        Dim pIn As IFeatureClass = MakeClass(Out("so"), Pt, "H:D", False, Row({0, 0}, 2.0), Row({1, 0}, 9.0), Row({2, 0}, 5.0))
        ' The tool passes the order column's code as chosen: 159975, the second of its domain.
        Dim pOut As IFeatureClass = BufferBuilder.SortShapes(pIn, Out("so_out"), New Dictionary(Of String, String) From {{"H", ResourceLoader.GetString(159975)}})
        Assert.Equal({9.0, 5.0, 2.0}, Feats(pOut).Select(Function(x) CDbl(Val(x, "H"))).ToArray())
    End Sub

End Class
