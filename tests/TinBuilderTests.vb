Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The TIN builders behind the licence gate (AppPaths, as ETGWCore calls them): the input is
''' exported to the engine's binary file, the runTIN job runs and its output becomes a class.
''' </summary>
Public Class TinBuilderTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "tbt_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    Private Function NewClass(ByVal sName As String, ByVal sType As String, ByVal shapes As IEnumerable(Of IGeometry)) As IFeatureClass
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
        pField.Name = "NAME"
        pField.Type = esriFieldType.esriFieldTypeString
        pField.Length = 20
        pFields.AddField(CType(pField, IField))
        Dim pFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(Path.Combine(m_Folder, sName & ".shp"), "FID", sType, New UnknownCoordinateSystem, "Shape", False, False, CType(pFields, IFields))
        Dim pCursor As IFeatureCursor = pFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        Dim k As Integer = 0
        For Each g As IGeometry In shapes
            k += 1
            pBuffer.Shape = g
            pBuffer.Value(pFC.FindField("NAME")) = "f" & k
            pCursor.InsertFeature(pBuffer)
        Next
        pCursor.Flush()
        Return pFC
    End Function

    Private Shared Function Pt(ByVal x As Double, ByVal y As Double) As IPoint
        Dim p As IPoint = New Point
        p.PutCoords(x, y)
        Return p
    End Function

    Private Shared Function Shapes(ByVal pFC As IFeatureClass) As List(Of IFeature)
        Dim list As New List(Of IFeature)
        Dim pCursor As IFeatureCursor = pFC.Search(Nothing, False)
        Dim pF As IFeature = pCursor.NextFeature
        Do While pF IsNot Nothing
            list.Add(pF)
            pF = pCursor.NextFeature
        Loop
        Return list
    End Function

    ''' <summary>Four lines that close a 10 x 10 square, through the topology (lines taken as clean) and through the triangulation (lines cleaned).</summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub LinesClosingASquareBuildOnePolygonOfItsArea(ByVal bClean As Boolean)
        Dim c As Double()() = {New Double() {100, 100}, New Double() {110, 100}, New Double() {110, 110}, New Double() {100, 110}}
        Dim lines As New List(Of IGeometry)
        For i As Integer = 0 To 3
            Dim pLine As IPolyline = New Polyline
            pLine.FromPoint = Pt(c(i)(0), c(i)(1))
            pLine.ToPoint = Pt(c((i + 1) Mod 4)(0), c((i + 1) Mod 4)(1))
            lines.Add(pLine)
        Next
        Dim pLabels As IFeatureClass = NewClass("labels", "POINT", {Pt(105, 105)})
        Dim sMsg As String = ""
        Dim pOut As IFeatureClass = AppPaths.BuildPolygons(NewClass("lines", "POLYLINE", lines), Path.Combine(m_Folder, "poly" & bClean & ".shp"), bClean, 0.001, pLabels, sMsg)
        Assert.NotNull(pOut)
        Dim fs As List(Of IFeature) = Shapes(pOut)
        Assert.Single(fs)
        Assert.Equal(100.0, Math.Abs(CType(fs(0).Shape, IArea).Area), 6)
        ' The label point inside gives the polygon its attributes.
        Assert.Equal("f1", CStr(fs(0).Value(pOut.FindField("NAME"))))
    End Sub

    <Fact>
    Public Sub ThreePointsGiveThiessenCellsThatCoverTheirHull()
        Dim pIn As IFeatureClass = NewClass("pts", "POINT", {Pt(100, 100), Pt(140, 100), Pt(120, 130)})
        Dim sMsg As String = ""
        Dim pOut As IFeatureClass = AppPaths.BuildThiessen(pIn, Path.Combine(m_Folder, "thiessen.shp"), 5.0, True, sMsg)
        Assert.NotNull(pOut)
        Dim fs As List(Of IFeature) = Shapes(pOut)
        Assert.Equal(3, fs.Count)
        Dim pHull As IPolygon = New Polygon
        For Each p As IPoint In {Pt(100, 100), Pt(120, 130), Pt(140, 100)}
            CType(pHull, IPointCollection).AddPoint(p)
        Next
        pHull.Close()
        CType(pHull, ITopologicalOperator).Simplify()
        ' The cells do not overlap, so the parts of the hull they hold add up to the hull when they cover it.
        Dim dCovered As Double = fs.Sum(Function(f) Math.Abs(CType(CType(f.Shape, ITopologicalOperator).Intersect(pHull, esriGeometryDimension.esriGeometry2Dimension), IArea).Area))
        Assert.Equal(600.0, dCovered, 6)
        ' Each cell holds its own point and carries that point's attributes.
        For Each f As IFeature In fs
            Dim sName As String = CStr(f.Value(pOut.FindField("NAME")))
            Dim pOwn As IFeature = Shapes(pIn).First(Function(x) CStr(x.Value(pIn.FindField("NAME"))) = sName)
            Assert.True(CType(f.Shape, IRelationalOperator).Contains(pOwn.Shape))
        Next
    End Sub

    Private Shared Function Rect(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As IGeometry
        Dim pPoly As IPolygon = New Polygon
        For Each p As IPoint In {Pt(x1, y1), Pt(x1, y2), Pt(x2, y2), Pt(x2, y1)}
            CType(pPoly, IPointCollection).AddPoint(p)
        Next
        pPoly.Close()
        Return pPoly
    End Function

    ''' <summary>
    ''' Two squares 1 apart: a distance of 2 joins them into one polygon over both squares and the gap,
    ''' and 0.5 leaves the two squares.
    ''' </summary>
    <Fact>
    Public Sub NearbySquaresAggregateIntoOnePolygon()
        Dim sMsg As String = ""
        Dim pIn As IFeatureClass = NewClass("sq2", "POLYGON", {Rect(100, 100, 110, 110), Rect(111, 100, 121, 110)})
        Assert.Equal(2, Shapes(AppPaths.PolyAggregate(pIn, Path.Combine(m_Folder, "agg10.shp"), 0.5, 0, sMsg)).Count)
        Dim pOut As IFeatureClass = AppPaths.PolyAggregate(pIn, Path.Combine(m_Folder, "agg.shp"), 2.0, 0, sMsg)
        Assert.NotNull(pOut)
        Dim fs As List(Of IFeature) = Shapes(pOut)
        Assert.Single(fs)
        Assert.True(CType(fs(0).Shape, IRelationalOperator).Contains(Rect(100.01, 100.01, 120.99, 109.99)))
        Assert.Equal(210.0, Math.Abs(CType(fs(0).Shape, IArea).Area), 6)
    End Sub

    ''' <summary>
    ''' The inner centerline of a 100 x 10 rectangle (long sides with a vertex every 5, so the
    ''' triangles span the width) runs along its middle, y = 105, from end to end.
    ''' </summary>
    <Fact>
    Public Sub CenterlineOfALongRectangleRunsAlongItsMiddle()
        Dim pRect As IPolygon = New Polygon
        For x As Integer = 100 To 200 Step 5
            CType(pRect, IPointCollection).AddPoint(Pt(x, 100))
        Next
        For x As Integer = 200 To 100 Step -5
            CType(pRect, IPointCollection).AddPoint(Pt(x, 110))
        Next
        pRect.Close()
        Dim sMsg As String = ""
        Dim pOut As IFeatureClass = AppPaths.CreateCenterlines(NewClass("rect", "POLYGON", {pRect}), Path.Combine(m_Folder, "cl.shp"), 0.1, 50, ResourceLoader.GetString(58136), False, sMsg)
        Assert.NotNull(pOut)
        Dim fs As List(Of IFeature) = Shapes(pOut)
        Assert.Single(fs)
        Dim pPts As IPointCollection = CType(fs(0).Shape, IPointCollection)
        ' The ends may run into a corner; every vertex between them lies on the middle line.
        For k As Integer = 1 To pPts.PointCount - 2
            Assert.Equal(105.0, pPts.Point(k).Y, 6)
        Next
        Dim pEnv As IEnvelope = fs(0).Shape.Envelope
        Assert.InRange(pEnv.XMin, 100.0, 105.0)
        Assert.InRange(pEnv.XMax, 195.0, 200.0)
    End Sub

    ''' <summary>
    ''' Four points of the plane z = x over a 10 x 10 square: two triangles that cover the square,
    ''' each sloping 45 degrees down to the west (aspect 270), with their Z from the field.
    ''' </summary>
    <Fact>
    Public Sub PolygonZTinOfAPlaneGivesItsSlopeAndAspect()
        Dim rows As New List(Of Object())
        For Each c As Double() In {New Double() {100, 100}, New Double() {110, 100}, New Double() {110, 110}, New Double() {100, 110}}
            rows.Add(New Object() {Pt(c(0), c(1)), c(0) - 100})
        Next
        Dim pIn As IFeatureClass = FeatureClassBuilder2.WriteShapes(Path.Combine(m_Folder, "zpts.shp"), esriGeometryType.esriGeometryPoint, New UnknownCoordinateSystem, "ELEV:D", rows)
        Dim sMsg As String = ""
        Dim pOut As IFeatureClass = AppPaths.BuildPolygonZTIN(pIn, Path.Combine(m_Folder, "ztin.shp"), "ELEV", 315, 45, sMsg)
        Assert.NotNull(pOut)
        Dim fs As List(Of IFeature) = Shapes(pOut)
        Assert.Equal(2, fs.Count)
        Assert.Equal(100.0, fs.Sum(Function(f) Math.Abs(CType(f.Shape, IArea).Area)), 6)
        For Each f As IFeature In fs
            Assert.Equal(45.0, CDbl(f.Value(pOut.FindField("SLOPE"))), 6)
            Assert.Equal(270.0, CDbl(f.Value(pOut.FindField("ASPECT"))), 6)
            Dim pPts As IPointCollection = CType(f.Shape, IPointCollection)
            For k As Integer = 0 To pPts.PointCount - 1
                Assert.Equal(pPts.Point(k).X - 100, pPts.Point(k).Z, 6)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Eight points of an L (three cells of 10): the convex hull's edge across the notch (14.1)
    ''' is longer than 12, so the hull is cut in to the L's area, 300, not the convex 350.
    ''' </summary>
    <Fact>
    Public Sub ConcaveHullCutsInAcrossEdgesLongerThanTheDistance()
        Dim pts As New List(Of IGeometry)
        For Each c As Double() In {New Double() {100, 100}, New Double() {110, 100}, New Double() {120, 100}, New Double() {100, 110}, New Double() {110, 110}, New Double() {120, 110}, New Double() {100, 120}, New Double() {110, 120}}
            pts.Add(Pt(c(0), c(1)))
        Next
        Dim pIn As IFeatureClass = NewClass("lpts", "POINT", pts)
        Dim sMsg As String = ""
        Dim pOut As IFeatureClass = AppPaths.CreateConcaveHull(pIn, Path.Combine(m_Folder, "concave.shp"), 12, sMsg)
        Assert.NotNull(pOut)
        Dim fs As List(Of IFeature) = Shapes(pOut)
        Assert.Single(fs)
        Assert.Equal(300.0, Math.Abs(CType(fs(0).Shape, IArea).Area), 6)
    End Sub

    ''' <summary>Two groups of three points far apart: with a distance of 15, one polygon around each group.</summary>
    <Fact>
    Public Sub ClusterPolygonsSurroundEachGroupOfClosePoints()
        Dim pts As New List(Of IGeometry)
        For Each c As Double() In {New Double() {100, 100}, New Double() {110, 100}, New Double() {100, 110}, New Double() {200, 200}, New Double() {210, 200}, New Double() {200, 210}}
            pts.Add(Pt(c(0), c(1)))
        Next
        Dim pIn As IFeatureClass = NewClass("cpts", "POINT", pts)
        Dim sMsg As String = ""
        Dim pOut As IFeatureClass = AppPaths.CreateClusterPolygons(pIn, Path.Combine(m_Folder, "clusters.shp"), 15, False, sMsg)
        Assert.NotNull(pOut)
        Dim fs As List(Of IFeature) = Shapes(pOut)
        Assert.Equal(2, fs.Count)
        For Each f As IFeature In fs
            Assert.Equal(50.0, Math.Abs(CType(f.Shape, IArea).Area), 6)
        Next
    End Sub

End Class
