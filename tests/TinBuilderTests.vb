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

    ''' <summary>Four lines that close a 10 x 10 square, through the topology (lines taken as clean).</summary>
    <Fact>
    Public Sub LinesClosingASquareBuildOnePolygonOfItsArea()
        Dim bClean As Boolean = False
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

End Class
