Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' FieldHelper's feature class jobs on shapefiles in a temp folder: create, convert, find and
''' delete an output, and mend field names for the output format.
''' </summary>
Public Class FieldHelperTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "fht_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    Private Function PointsClass(ByVal sName As String) As IFeatureClass
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
        pField.Name = "Height"
        pField.Type = esriFieldType.esriFieldTypeDouble
        pFields.AddField(CType(pField, IField))
        Dim pFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(Path.Combine(m_Folder, sName & ".shp"), "FID", "POINT", New UnknownCoordinateSystem, "Shape", False, False, CType(pFields, IFields))
        Dim pCursor As IFeatureCursor = pFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        For i As Integer = 1 To 3
            Dim pt As IPoint = New Point
            pt.PutCoords(i, 2 * i)
            pBuffer.Shape = pt
            pBuffer.Value(pFC.FindField("Height")) = 10.0 * i
            pCursor.InsertFeature(pBuffer)
        Next
        pCursor.Flush()
        Return pFC
    End Function

    <Fact>
    Public Sub CreatedClassHasTheGeometryTypeSpatialReferenceAndFieldsAskedFor()
        Dim pFC As IFeatureClass = PointsClass("pts")
        Assert.Equal(esriGeometryType.esriGeometryPoint, pFC.ShapeType)
        Assert.NotNull(CType(pFC, IGeoDataset).SpatialReference)
        Assert.True(pFC.FindField("Height") >= 0)
        Assert.True(FieldHelper.AddField(pFC, "length", ResourceLoader.GetString(7861), 10, 5, "", 0))
        Assert.Equal(esriFieldType.esriFieldTypeDouble, pFC.Fields.Field(pFC.FindField("length")).Type)
        ' A geometry type the callers do not name gives no class.
        Assert.Null(FieldHelper.CreateFCUsingSchema(Path.Combine(m_Folder, "bad.shp"), "FID", "CIRCLE", Nothing, "Shape"))
    End Sub

    <Fact>
    Public Sub ConvertingCopiesTheRowsAndAnExistingOutputIsFoundAndDeleted()
        Dim pIn As IFeatureClass = PointsClass("src")
        Dim sOut As String = Path.Combine(m_Folder, "copy.shp")
        Assert.False(FieldHelper.OutputExists(sOut))
        Dim pOut As IFeatureClass = FieldHelper.ConvertToFeatureClass(pIn, sOut)
        Assert.Equal(3, pOut.FeatureCount(Nothing))
        Dim pFeature As IFeature = pOut.Search(Nothing, False).NextFeature
        Assert.Equal(10.0, CDbl(pFeature.Value(pOut.FindField("Height"))))
        Assert.True(FieldHelper.OutputExists(sOut))
        Assert.True(FieldHelper.Exists(sOut))
        ' An existing output is refused, not overwritten.
        Assert.Null(FieldHelper.ConvertToFeatureClass(pIn, sOut))
        Assert.True(FieldHelper.DeleteFeatureClass(pOut))
        Assert.False(File.Exists(sOut))
        Assert.False(FieldHelper.OutputExists(sOut))
    End Sub

    <Fact>
    Public Sub InvalidFieldNamesAreMendedForTheOutputFormat()
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        For Each sName As String In {"my field-name", "my field-nameX", "2nd"}
            Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
            pField.Name = sName
            pField.Type = esriFieldType.esriFieldTypeString
            pFields.AddField(CType(pField, IField))
        Next
        Dim pMap As New Dictionary(Of String, String)
        Dim pShp As IFields = FieldHelper.ToShapefileFields(pFields, pMap)
        Assert.Equal("my_field_n", pShp.Field(0).Name)
        Assert.Equal("my_field_1", pShp.Field(1).Name)
        Assert.Equal("F2nd", pShp.Field(2).Name)
        Assert.Equal("my field-nameX", pMap("my_field_1"))
        Assert.Equal("my_field_nameX", FieldHelper.ToGeodatabaseFields(pFields).Field(1).Name)
        ' The tools' validation takes the first entry of a multi-value text, unquoted.
        Assert.Equal("C:\a.shp", PathNormalizer.Normalize("'C:\a.shp';'C:\b.shp'"))
    End Sub
    <Fact>
    Public Sub GridAndPointsToLineJobsWriteTheShapesAsked()
        Dim pGrid As IFeatureClass = FeatureClassFactory.VectorGridOrigin(Path.Combine(m_Folder, "grid.shp"), New UnknownCoordinateSystem, "Polygons", 0, 0, 3, 2, 10, 5)
        Assert.Equal(esriGeometryType.esriGeometryPolygon, pGrid.ShapeType)
        Assert.Equal(6, pGrid.FeatureCount(Nothing))
        ' The point type the core API passes (g_ksShapeTypePoint) gives the cells' centres.
        Dim pPts As IFeatureClass = FeatureClassFactory.CreatePointGrid(Path.Combine(m_Folder, "pgrid.shp"), New UnknownCoordinateSystem, ResourceLoader.GetString(16459), 0, 0, 3, 2, 10, 5)
        Assert.Equal(esriGeometryType.esriGeometryPoint, pPts.ShapeType)
        Assert.Equal(6, pPts.FeatureCount(Nothing))
        ' All points of one ID become one line through them, in their order.
        Dim pLine As IFeatureClass = FeatureClassBuilder2.fPointsToLine(PointsClass("ln"), Path.Combine(m_Folder, "line.shp"), "", "Height", "PointsToLine", "", "", "")
        Assert.Equal(1, pLine.FeatureCount(Nothing))
        Assert.Equal(3, CType(pLine.Search(Nothing, False).NextFeature.Shape, IPointCollection).PointCount)
        ' The generalize tool reads its input's geometry type by path, as GEOMETRY_POLYLINE.
        Assert.Equal(ResourceLoader.GetString(9338), FieldHelper.SearchForFieldGeometryType(Path.Combine(m_Folder, "line.shp")))
    End Sub
End Class
