Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports Xunit

''' <summary>
''' The advanced merge tool's Validate as the host calls it: the search radius the user typed is
''' checked, a negative one refused with its message and a zero one only warned about.
''' </summary>
Public Class ToolsAITests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own uniquely named temp folder, so the shapefiles made here
    ''' never collide, and Dispose removes the folder with everything in it.
    ''' </summary>
    Private ReadOnly _dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "toolsai_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(_dir, True)
    End Sub

    ''' <summary>An empty polygon shapefile in the test folder; returns its path.</summary>
    Private Function MakePolygons(name As String) As String
        ' The schema holds just an OID field and a polygon geometry field, so the shapefile has no
        ' attributes and no features. It is only a valid input and destination path for the merge
        ' tool.
        Dim fields As IFieldsEdit = New FieldsClass
        Dim oid As IFieldEdit = New FieldClass
        oid.Name = "FID" : oid.Type = esriFieldType.esriFieldTypeOID
        fields.AddField(oid)
        Dim geometryDef As IGeometryDefEdit = New GeometryDefClass
        geometryDef.GeometryType = esriGeometryType.esriGeometryPolygon
        Dim shape As IFieldEdit = New FieldClass
        shape.Name = "Shape" : shape.Type = esriFieldType.esriFieldTypeGeometry : shape.GeometryDef = geometryDef
        fields.AddField(shape)
        Dim ws As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(_dir, 0)
        ' The shapefile workspace takes the bare name and adds the .shp extension, which is why
        ' the returned path appends it.
        ws.CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Return IO.Path.Combine(_dir, name & ".shp")
    End Function

    ''' <summary>Validate with the radius typed by the user (the host marks that parameter altered).</summary>
    Private Function ValidateWithRadius(tool As IGPFunction, input As String, destination As String, radius As String) As IGPMessages
        Dim params As IArray = tool.ParameterInfo
        ' Parameters 0 to 3 are input, destination, output and an empty fourth value, set in that
        ' order by text.
        Dim texts = {input, destination, IO.Path.Combine(_dir, "merged.shp"), ""}
        For i As Integer = 0 To texts.Length - 1
            CType(params.Element(i), IGPParameter).Value.SetAsText(texts(i))
        Next
        ' Index 4 is the search radius. Setting Altered makes Validate treat the value as typed by
        ' the user rather than a default.
        Dim radiusParam As IGPParameterEdit = CType(params.Element(4), IGPParameterEdit)
        radiusParam.Value.SetAsText(radius)
        radiusParam.Altered = True
        Return tool.Validate(params, True, New GPEnvironmentManager)
    End Function

    <Fact>
    Public Sub AdvancedMergeRefusesANegativeSearchRadiusAndWarnsOfAZeroOne()
        Dim tool As IGPFunction = New JalneVik.LORBEVANAdvancedMerge()
        ' The radius parameter is read from the same tool so its DisplayName can build the
        ' expected error text.
        Dim radius As IGPParameter = CType(tool.ParameterInfo.Element(4), IGPParameter)
        Dim input = MakePolygons("parcels"), destination = MakePolygons("blocks")

        Dim messages = ValidateWithRadius(tool, input, destination, "-5")

        ' The error is reported on message 4, the radius slot, as the display name followed by
        ' resource 153445. The input's message stays free of errors.
        Assert.True(messages.GetMessage(4).IsError)
        Assert.Equal(radius.DisplayName & App.ResourceLoader.GetString(153445), messages.GetMessage(4).Description)
        Assert.False(messages.GetMessage(0).IsError)

        ' Zero is checked on a new tool instance and only warns.
        messages = ValidateWithRadius(New JalneVik.LORBEVANAdvancedMerge(), input, destination, "0")

        Assert.Equal(esriGPMessageType.esriGPMessageTypeWarning, messages.GetMessage(4).Type)
    End Sub

End Class
