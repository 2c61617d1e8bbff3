Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' Overlay, merge, transfer and snap jobs with the second layer in another system: each
''' builder called as its API method or wizard calls it, with the input in UTM zone 33N and the second
''' layer in WGS 84 over the same ground, gives what it gives with both in UTM; SnapPolygons' check
''' refuses such a pair. And the overlays' fuzzy tolerance, and clean gaps within the XY tolerance.
''' </summary>
Public Class MixedReferenceOverlayTests

    Private ReadOnly m_Folder As String = NewFolder("mro")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>Each feature's attributes and vertices (to the millimetre) as text.</summary>
    Private Shared Function Shown(ByVal pFC As IFeatureClass) As List(Of String)
        Return Feats(pFC).Select(Function(f) String.Join(" ", Enumerable.Range(0, f.Fields.FieldCount).Where(Function(i) f.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry AndAlso f.Fields.Field(i).Type <> esriFieldType.esriFieldTypeOID).Select(Function(i) CStr(If(IsDBNull(f.Value(i)), "-", f.Value(i))))) & ": " &
                                                 String.Join(", ", FeatureClassBuilder2.Vertices(f.Shape).Select(Function(q) Math.Round(q.X, 3) & " " & Math.Round(q.Y, 3)))).ToList()
    End Function

    ''' <summary>
    ''' The job run on the input (a UTM class) with the second class made from rows in UTM 33N and
    ''' in WGS 84: the same output, in UTM 33N.
    ''' </summary>
    Private Sub SameAsInUtm(ByVal sName As String, ByVal eType As esriGeometryType, ByVal job As Func(Of IFeatureClass, String, IFeatureClass), ParamArray ByVal rows As Object()())
        Dim pUtm As IFeatureClass = MakeClassIn(Utm33N, Out(sName & "_u"), eType, "NAME:S", False, rows)
        Dim pWgs As IFeatureClass = MakeClassIn(Wgs84, Out(sName & "_w"), eType, "NAME:S", False, rows)
        Dim pOut As IFeatureClass = job(pWgs, Out(sName & "_wo"))
        Assert.True(NativeMethods.IsSameSpatialReference(CType(pOut, IGeoDataset).SpatialReference, Utm33N))
        Dim expected As List(Of String) = Shown(job(pUtm, Out(sName & "_uo")))
        Assert.NotEmpty(expected)
        Assert.Equal(expected, Shown(pOut))
    End Sub

    Private Function Square(ByVal sName As String) As IFeatureClass
        Return MakeClassIn(Utm33N, Out(sName), Pg, "NAME:S", False, Row({500000, 4649776, 500000, 4649876, 500100, 4649876, 500100, 4649776}, "in"))
    End Function

    <Fact>
    Public Sub ClipCutsToTheSecondLayerInAnotherSystem()
        ' As CYVOVOCore's Clip calls it.
        Dim pIn As IFeatureClass = Square("cl")
        SameAsInUtm("cl", Pg, Function(pClip, sOut) FeatureMerger.Clip(pIn, pClip, sOut, 0, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56417), ResourceLoader.GetMessage(56462)),
                    Row({500050, 4649700, 500050, 4649900, 500150, 4649900, 500150, 4649700}, "clip"))
    End Sub

    <Fact>
    Public Sub MergeWritesTheSecondLayerInTheFirstsSystem()
        ' As CYVOVOCore's Merge calls it.
        Dim pIn As IFeatureClass = Square("mg")
        SameAsInUtm("mg", Pg, Function(pMerge, sOut) FeatureMerger.MergeTwo(pIn, pMerge, sOut, ResourceLoader.GetMessage(56588), ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56635)),
                    Row({500200, 4649776, 500200, 4649876, 500300, 4649876}, "m"))
    End Sub

    <Fact>
    Public Sub TransferPolygonAttributesFindsTheSourceInAnotherSystem()
        ' As the wizard calls it: the target, then the source, with the fields and their types.
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("tr"), Pg, "ID:I", False, Row({500010, 4649786, 500010, 4649796, 500020, 4649796, 500020, 4649786}, 1))
        SameAsInUtm("tr", Pg, Function(pSource, sOut) FeatureMerger.TransferPolygons(pIn, pSource, sOut, New Dictionary(Of String, String) From {{"NAME", "String"}}),
                    Row({500000, 4649776, 500000, 4649876, 500100, 4649876, 500100, 4649776}, "src"))
    End Sub

    <Fact>
    Public Sub SnapPointsSnapsToAReferenceInAnotherSystem()
        ' As the wizard calls it (SnapPoints2Points): vertices only.
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("sp"), Pt, "NAME:S", False, Row({500001, 4649777}, "p"))
        SameAsInUtm("sp", Ln, Function(pRef, sOut) PolygonSnapper.SnapPoints2Points(pIn, pRef, sOut, 3, True, False, False),
                    Row({500000, 4649776, 500100, 4649876}, "r"))
    End Sub

    <Fact>
    Public Sub SnapPolygonsCheckRefusesLayersInTwoSystems()
        ' As the wizard calls it before snapping: one system passes, two give the tools' message.
        Dim sMsg As String = ""
        Assert.True(KeyTable.HaveSameSpatialReference(Square("sg_a"), sMsg, Square("sg_b")))
        Assert.False(KeyTable.HaveSameSpatialReference(Square("sg_c"), sMsg, MakeClassIn(Wgs84, Out("sg_w"), Pg, "NAME:S", False, Row({500000, 4649776, 500000, 4649876, 500100, 4649876}, "w"))))
        Assert.Equal(ResourceLoader.GetString(153277), sMsg)
    End Sub

    <Fact>
    Public Sub ClipAndEraseTakeCoordinatesWithinTheFuzzyToleranceAsOne()
        ' As CYVOVOCore's Clip and Erase call them: two squares side by side and a strip whose edge lies 0.005 inside
        ' them keep 0.005 wide slivers exactly (0), none at 0.01. The batch clip's default (the clip layer's XY
        ' tolerance, 0.001 m) on an input in WGS 84 is 0.001 m there too: its slivers stay.
        Dim rows = {Row(Rect(500000, 4649776, 500100, 4649876), "a"), Row(Rect(500100, 4649776, 500200, 4649876), "b")}
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("fz"), Pg, "NAME:S", False, rows)
        Dim pBelow As IFeatureClass = MakeClassIn(Utm33N, Out("fz_below"), Pg, "NAME:S", False, Row(Rect(499900, 4649700, 500300, 4649776.005), "c"))
        Dim pAbove As IFeatureClass = MakeClassIn(Utm33N, Out("fz_above"), Pg, "NAME:S", False, Row(Rect(499900, 4649776.005, 500300, 4649900), "e"))
        Dim counts = Function(d As Double) {Feats(FeatureMerger.Clip(pIn, pBelow, Out("fz_c" & d), d, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56417), ResourceLoader.GetMessage(56462))).Count, Feats(FeatureMerger.Erase1(pIn, pAbove, Out("fz_e" & d), d)).Count}
        Assert.Equal({2, 2}, counts(0))
        Assert.Equal({0, 0}, counts(0.01))
        Dim pPt As IFeatureClass = MakeClassIn(Utm33N, Out("fz_pt"), Pt, "NAME:S", False, Row({500050, 4649775.996}, "p"))
        Assert.Equal({0, 1}, {Feats(FeatureMerger.Clip(pPt, pIn, Out("fz_pc0"), 0)).Count, Feats(FeatureMerger.Clip(pPt, pIn, Out("fz_pc1"), 0.01)).Count})
        Assert.True(FeatureMerger.BatchOverlay({MakeClassIn(Wgs84, Out("fzw"), Pg, "NAME:S", False, rows)}, pBelow, m_Folder, NativeMethods.XYTolerance(pBelow), "_b", "", ResourceLoader.GetString(56322), False, Nothing))
        Assert.Equal(2, Feats(FieldHelper.GetFCFromPath(Out("fzw_b"))).Count)
    End Sub

    <Fact>
    Public Sub AdvancedMergeWithTheFuzzyToleranceLeavesNoGapOrOverlap()
        ' As the wizard calls it, at 0.01 with each priority: a square in the hole of a frame of four pieces, the hole
        ' 0.005 off (a gap on two sides, an overlap on the other two): valid pieces that fill the frame's outline once.
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("am"), Pg, "NAME:S", False, Row(Rect(500000, 4649776, 500100, 4649876), "a"))
        Dim pFrame As IFeatureClass = MakeClassIn(Utm33N, Out("am_f"), Pg, "NAME:S", False, Row(Rect(499900, 4649676, 500200, 4649775.995), "b"), Row(Rect(499900, 4649875.995, 500200, 4649976), "t"),
                                                  Row(Rect(499900, 4649775.995, 499999.995, 4649875.995), "l"), Row(Rect(500099.995, 4649775.995, 500200, 4649875.995), "r"))
        For Each hor As Short In {0, 1, 2}
            Dim pOut As IFeatureClass = FeatureMerger.Advanced_Merge(pIn, pFrame, Out("am_" & hor), 0.01, hor)
            Dim shapes = NetTopologySuite.IO.Esri.Shapefile.ReadAllGeometries(Out("am_" & hor))
            Dim u As NetTopologySuite.Geometries.Geometry = NetTopologySuite.Operation.Union.UnaryUnionOp.Union(shapes)
            Assert.True(shapes.All(Function(g) g.IsValid))
            Assert.Equal(90000, shapes.Sum(Function(g) g.Area), 6)
            Assert.Equal(90000, u.Area, 6)
        Next
    End Sub

    <Fact>
    Public Sub CleanGapsFindsTheGapOfALayerReprojectedToWgs84()
        ' As the wizard calls it with its box ticked, at about 0.5 m in the layer's unit: four polygons round a 0.2 m
        ' gap, corners on edges, made in UTM 33N and reprojected to WGS 84: the gap goes to L or R (as long a border)
        ' on both, areas in UTM.
        Dim rows = {Row(Rect(500000, 4649777, 500010, 4649785), "L"), Row(Rect(500010.2, 4649777, 500020.2, 4649785), "R"),
                    Row(Rect(500000, 4649776, 500020.2, 4649777), "B"), Row(Rect(500000, 4649785, 500020.2, 4649786), "T")}
        For Each c In {(Utm33N, 0.5), (Wgs84, 0.000005)}
            Dim pOut As IFeatureClass = FeatureMerger.getCleanGapsfClassOnly(MakeClassIn(c.Item1, Out("cg" & c.Item1.Name), Pg, "NAME:S", False, rows), Out("cg_out" & c.Item1.Name), c.Item2)
            Assert.Equal({20.2, 20.2, 80, 81.6}, Feats(pOut).Select(Function(f) Math.Round(CType(GeometryHelper.Projected(f.ShapeCopy, Utm33N), IArea).Area, 3)).OrderBy(Function(a) a).ToArray())
        Next
    End Sub

End Class
