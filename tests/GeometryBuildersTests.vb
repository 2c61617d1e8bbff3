Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The builders behind the gated ETGWCore/CYVOVOCore methods and tools (BufferBuilder,
''' PolygonGeneralizer, FeatureMerger, PolygonSnapper) on small shapefiles made in a temp folder.
''' </summary>
Public Class GeometryBuildersTests

    ''' <summary>
    ''' As in the other fixtures, each fact instance gets its own GUID-named folder.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "gbt_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>A class of eType with field NAME, one feature a vertex list (x1, y1, x2, y2...).</summary>
    Private Function Shapes(ByVal sName As String, ByVal eType As esriGeometryType, ParamArray ByVal coords As Double()()) As IFeatureClass
        ' Each coordinate array becomes one feature: the pairs (c(2k), c(2k+1)) become points
        ' rebuilt into eType. NAME is "F" plus the array's position, so the first feature is F0,
        ' and integer division ignores a trailing odd value.
        Dim rows = coords.Select(Function(c, i) New Object() {FeatureClassBuilder2.Rebuild(Enumerable.Range(0, c.Length \ 2).Select(Function(k) FeatureClassBuilder2.NewPoint(c(2 * k), c(2 * k + 1))), eType), "F" & i})
        Return FeatureClassBuilder2.WriteShapes(Out(sName), eType, New UnknownCoordinateSystem, "NAME:S", rows.ToList())
    End Function

    Private Shared Function Areas(ByVal pFC As IFeatureClass) As List(Of Double)
        ' Taking the absolute value keeps the checks independent of the sign the area is reported
        ' with.
        Return FeatureClassBuilder2.Features(pFC).Select(Function(f) Math.Abs(CType(f.Shape, IArea).Area)).ToList()
    End Function

    <Fact>
    Public Sub PolylineBufferHasTheAreaOfItsSidesAndEnds()
        Dim pLines As IFeatureClass = Shapes("line", esriGeometryType.esriGeometryPolyline, {0, 0, 10, 0})
        Dim sErr As String = ""
        ' A flat buffer of distance 1 on both sides of a 10-unit line is a 10 × 2 rectangle, with
        ' area 20.
        Dim pBoth As IFeatureClass = BufferBuilder.BufferPolylines(pLines, Out("both"), "Both", False, False, False, 1, "", sErr)
        Assert.Equal(20.0, Areas(pBoth).Single(), 6)
        Dim pRound As IFeatureClass = BufferBuilder.BufferPolylines(pLines, Out("round"), "Both", True, False, False, 1, "", sErr)
        ' Round ends add two half discs of radius 1, π in all; the lower bound leaves room for
        ' curves drawn as chords, which lose a little area.
        Assert.InRange(Areas(pRound).Single(), 20 + Math.PI - 0.05, 20 + Math.PI)
        ' The left of a line running from (0, 0) to (10, 0) is the +y side, so the buffer is a 10
        ' × 1 strip between y = 0 and y = 1.
        Dim pLeft As IFeatureClass = BufferBuilder.BufferPolylines(pLines, Out("left"), "Left", False, False, False, 1, "", sErr)
        Dim pShape As IGeometry = FeatureClassBuilder2.Features(pLeft).Single().Shape
        Assert.Equal(10.0, Math.Abs(CType(pShape, IArea).Area), 6)
        Assert.True(pShape.Envelope.YMin >= -0.000001 AndAlso pShape.Envelope.YMax > 0.99)
    End Sub

    <Fact>
    Public Sub TwoTouchingPolygonsDissolveIntoOne()
        ' The two unit squares share the edge x = 1 from y = 0 to 1.
        Dim pPolys As IFeatureClass = Shapes("polys", esriGeometryType.esriGeometryPolygon, {0, 0, 0, 1, 1, 1, 1, 0}, {1, 0, 1, 1, 2, 1, 2, 0})
        Dim pOut As IFeatureClass = PolygonGeneralizer.DissolvePolygons(pPolys, Out("dissolved"), New List(Of String))
        Dim pShape As IGeometry = FeatureClassBuilder2.Features(pOut).Single().Shape
        Assert.Equal(2.0, Math.Abs(CType(pShape, IArea).Area), 6)
        ' One part with area 2 shows that the shared edge is gone.
        Assert.Equal(1, CType(pShape, IGeometryCollection).GeometryCount)
    End Sub

    <Fact>
    Public Sub SliverGoesToTheNeighbourWithTheLongestSharedBorder()
        ' The sliver shares 10 units of border with the first square and 1 unit with the second.
        Dim pPolys As IFeatureClass = Shapes("sliver", esriGeometryType.esriGeometryPolygon, {0, 0, 0, 10, 10, 10, 10, 0}, {10, 0, 10, 10, 20, 10, 20, 0}, {0, 10, 0, 11, 11, 11, 11, 10})
        ' The sliver is 11 × 1, area 11, below the threshold of 20. Joined to the first square it
        ' gives 111, and the second square stays at 100.
        Dim pOut As IFeatureClass = PolygonGeneralizer.EliminateSliverPolygons(pPolys, Out("elim"), "SELECT_BY_AREA", 20, "LONGEST", "", "")
        Assert.Equal({100.0, 111.0}, Areas(pOut).Select(Function(a) Math.Round(a, 6)).OrderBy(Function(a) a).ToArray())
    End Sub

    <Fact>
    Public Sub ClipKeepsTheInsideAndEraseTheOutside()
        Dim pLines As IFeatureClass = Shapes("cl", esriGeometryType.esriGeometryPolyline, {-5, 0.5, 5, 0.5})
        Dim pClip As IFeatureClass = Shapes("cp", esriGeometryType.esriGeometryPolygon, {0, 0, 0, 1, 1, 1, 1, 0})
        Dim len = Function(pFC As IFeatureClass) FeatureClassBuilder2.Features(pFC).Sum(Function(f) CType(f.Shape, ICurve).Length)
        ' The line at y = 0.5 crosses the unit square from x = 0 to 1, so clipping keeps length 1
        ' and erasing keeps the other 9 of its 10.
        Assert.Equal(1.0, len(FeatureMerger.Clip(pLines, pClip, Out("clipped"), 0)), 6)
        Assert.Equal(9.0, len(FeatureMerger.Erase1(pLines, pClip, Out("erased"), 0)), 6)
    End Sub

    <Fact>
    Public Sub PointsSnapOnlyWithinTheTolerance()
        Dim pPts As IFeatureClass = Shapes("pts", esriGeometryType.esriGeometryPoint, {2, 0.2}, {5, 5})
        Dim pRef As IFeatureClass = Shapes("ref", esriGeometryType.esriGeometryPolyline, {0, 0, 10, 0})
        ' Point (2, 0.2) is 0.2 from the line y = 0, inside the tolerance of 0.5, so it moves to
        ' (2, 0); (5, 5) is 5 away and stays.
        Dim pOut As IFeatureClass = PolygonSnapper.SnapPoints2Points(pPts, pRef, Out("snapped"), 0.5, False, True, False)
        Dim pts = FeatureClassBuilder2.Features(pOut).Select(Function(f) CType(f.Shape, IPoint)).ToList()
        Assert.Equal(2.0, pts(0).X, 6) : Assert.Equal(0.0, pts(0).Y, 6)
        Assert.Equal(5.0, pts(1).Y, 6)
        ' Vertex mode: no vertex is within reach, so the point stays.
        Dim pV As IFeatureClass = PolygonSnapper.SnapPoints2Points(pPts, pRef, Out("snappedv"), 0.5, True, False, False)
        ' The nearest vertex, (0, 0), is about 2.01 from (2, 0.2), far outside 0.5.
        Assert.Equal(0.2, FeatureClassBuilder2.Features(pV).Select(Function(f) CType(f.Shape, IPoint)).First().Y, 6)
    End Sub

    <Fact>
    Public Sub SharedBorderBecomesOneLineWithBothPolygons()
        Dim pPolys As IFeatureClass = Shapes("pl", esriGeometryType.esriGeometryPolygon, {0, 0, 0, 1, 1, 1, 1, 0}, {1, 0, 1, 1, 2, 1, 2, 0})
        Dim pOut As IFeatureClass = PolygonGeneralizer.PolygonToPolyline(pPolys, Out("lines"), 0, "NAME", False, "", Nothing)
        ' Only an edge shared by two polygons has both LEFT_ID and RIGHT_ID filled.
        Dim both = FeatureClassBuilder2.Features(pOut).Where(Function(f) CStr(f.Value(f.Fields.FindField("LEFT_ID"))) <> "" AndAlso CStr(f.Value(f.Fields.FindField("RIGHT_ID"))) <> "").ToList()
        ' The shared edge runs along x = 1 from y = 0 to 1, so its envelope is 1 high.
        Assert.Equal(1.0, both.Single().Shape.Envelope.Height, 6)
        ' Total length 7 is the outer boundary of the 2 × 1 rectangle, 6, plus the shared edge
        ' counted once.
        Assert.Equal(7.0, FeatureClassBuilder2.Features(pOut).Sum(Function(f) CType(f.Shape, ICurve).Length), 6)
    End Sub
End Class
