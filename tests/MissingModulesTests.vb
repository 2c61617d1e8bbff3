Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The jobs behind Explode Multipart and the Calculate tool's measures (FeatureExporter and
''' DatasetChecker, as ETGWCore and the tools call them behind their gates), on shapefiles made in
''' a temp folder.
''' </summary>
Public Class MissingModulesTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "mm_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>A class of sType with a number field V holding one shape a row, V = 1, 2...</summary>
    Private Function ClassOf(ByVal sType As String, ParamArray ByVal shapes As IGeometry()) As IFeatureClass
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
        pField.Name = "V"
        pField.Type = esriFieldType.esriFieldTypeDouble
        pFields.AddField(CType(pField, IField))
        Dim pFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(Path.Combine(m_Folder, "in" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".shp"), "FID", sType, New UnknownCoordinateSystem, "Shape", False, False, CType(pFields, IFields))
        Dim pCursor As IFeatureCursor = pFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        For k As Integer = 0 To shapes.Length - 1
            pBuffer.Shape = shapes(k)
            pBuffer.Value(pFC.FindField("V")) = k + 1
            pCursor.InsertFeature(pBuffer)
        Next
        pCursor.Flush()
        Return pFC
    End Function

    ''' <summary>A square ring with its lower left corner at x, y.</summary>
    Private Function Square(ByVal x As Double, ByVal y As Double, ByVal d As Double) As IGeometry
        Dim pRing As IPointCollection = New Ring
        For Each c As Double() In New Double()() {New Double() {x, y}, New Double() {x, y + d}, New Double() {x + d, y + d}, New Double() {x + d, y}, New Double() {x, y}}
            pRing.AddPoint(FeatureClassBuilder2.NewPoint(c(0), c(1)))
        Next
        Return CType(pRing, IGeometry)
    End Function

    <Fact>
    Public Sub ExplodeKeepsEachHoleWithItsOuterRingAndTheValues()
        ' One feature: a 10 x 10 square with a 2 x 2 hole, and a separate 5 x 5 square.
        Dim pPolygon As IGeometryCollection = New Polygon
        For Each r As IGeometry In {Square(0, 0, 10), Square(4, 4, 2), Square(20, 0, 5)}
            pPolygon.AddGeometry(r)
        Next
        Dim pIn As IFeatureClass = ClassOf("POLYGON", CType(pPolygon, IGeometry))
        Dim pOut As IFeatureClass = FeatureExporter.MultipartToSinglepart(pIn, Path.Combine(m_Folder, "explode.shp"), "", "", New Dictionary(Of String, String), New Dictionary(Of String, String), "", False, Nothing, False, False)
        Dim result As List(Of IFeature) = FeatureClassBuilder2.Features(pOut).ToList()
        Assert.Equal({25.0, 96.0}, result.Select(Function(f) Math.Round(Math.Abs(CType(f.Shape, IArea).Area), 6)).OrderBy(Function(a) a))
        Assert.All(result, Sub(f) Assert.Equal(1.0, CDbl(f.Value(f.Fields.FindField("V")))))
    End Sub

    <Fact>
    Public Sub MeasureFieldsHoldTheMiddleAlongTheLineAndItsLength()
        Dim pLine As IPolyline = FeatureClassBuilder2.PolylineFrom({FeatureClassBuilder2.NewPoint(0, 0), FeatureClassBuilder2.NewPoint(10, 0), FeatureClassBuilder2.NewPoint(10, 30)})
        Dim pFC As IFeatureClass = ClassOf("POLYLINE", CType(pLine, IGeometry))
        Assert.True(DatasetChecker.CleanFCForProcessing(pFC, ResourceLoader.GetString(55110)))
        Assert.True(DatasetChecker.CleanFCForProcessing(pFC, ResourceLoader.GetString(55185)))
        ' An area is no measure of a line.
        Assert.False(DatasetChecker.CleanFCForProcessing(pFC, ResourceLoader.GetString(55198)))
        Dim f As IFeature = FeatureClassBuilder2.Features(pFC).Single()
        Dim v = Function(id As Integer) CDbl(f.Value(pFC.FindField(ResourceLoader.GetString(id))))
        Assert.Equal(10.0, v(82390), 6)
        Assert.Equal(10.0, v(82409), 6)
        Assert.Equal(40.0, v(82458), 6)
    End Sub

End Class
