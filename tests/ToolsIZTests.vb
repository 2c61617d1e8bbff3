Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports Xunit

''' <summary>
''' The rotate tool's Validate as the host calls it: it names the output's workspace kind in its own
''' keyed texts and builds the output schema (input shape type plus the ORIG_FID field) for a folder output.
''' </summary>
Public Class ToolsIZTests
    Implements IDisposable

    Private ReadOnly _dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "toolsiz_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(_dir, True)
    End Sub

    ''' <summary>The tool's parameters with values set from texts, as the host fills them.</summary>
    Private Shared Function Parameters(tool As IGPFunction, ParamArray texts As String()) As IArray
        Dim params As IArray = tool.ParameterInfo
        For i As Integer = 0 To texts.Length - 1
            CType(params.Element(i), IGPParameter).Value.SetAsText(texts(i))
        Next
        Return params
    End Function

    <Fact>
    Public Sub RotateShapesBuildsTheOutputSchemaOfAShapefileInAFolder()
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
        ws.CreateFeatureClass("parcels", fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Dim input = IO.Path.Combine(_dir, "parcels.shp")
        Dim tool As IGPFunction = New JalneVik.LORBEVANRotateShapes()

        Dim params = Parameters(tool, input, IO.Path.Combine(_dir, "turned.shp"), "30")
        Dim messages = tool.Validate(params, True, New GPEnvironmentManager)

        Assert.False(messages.GetMessage(1).IsError)
        Dim output As IDETable = CType(CType(params.Element(1), IGPParameter).Value, IDETable)
        Assert.Equal(esriGeometryType.esriGeometryPolygon, CType(output, IDEFeatureClass).ShapeType)
        Assert.NotEqual(-1, output.Fields.FindField(App.ResourceLoader.GetString("LORBEVANTool_ORIG_FID")))
    End Sub

    ''' <summary>
    ''' The move tool's Execute with overwriting on and an offset missing: the run stops with its error and
    ''' the output already there is not deleted.
    ''' </summary>
    <Fact>
    Public Sub MoveShapesWithAnOffsetMissingKeepsTheExistingOutput()
        Dim input = IO.Path.Combine(_dir, "lots.shp"), existing = IO.Path.Combine(_dir, "moved.shp")
        MakeClass(input, Pg, "ID:I", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, 1))
        MakeClass(existing, Pg, "ID:I", False, Row({5, 5, 5, 6, 6, 6, 5, 5}, 1))
        Dim tool As IGPFunction = New JalneVik.LORBEVANMoveShapes()
        Dim params = Parameters(tool, input, existing, "10")
        Dim messages As New GPMessages

        tool.Execute(params, New ESRI.ArcGIS.Display.CancelTracker, New GPEnvironmentManager With {.OverwriteOutput = True}, messages)

        Assert.True(Enumerable.Range(0, messages.Count).Any(Function(i) messages.GetMessage(i).IsError))
        Assert.True(IO.File.Exists(existing))
    End Sub

    ''' <summary>
    ''' RedefineFields' Execute with a row that keeps its field's name and changes only its length and scale:
    ''' the run reports no name clash.
    ''' </summary>
    <Fact>
    Public Sub RedefineFieldsKeepingAFieldsNameReportsNoClash()
        Dim input = IO.Path.Combine(_dir, "lots.shp")
        MakeClass(input, Pg, "VAL:D", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, 2.5))
        Dim tool As IGPFunction = New JalneVik.LORBEVANRedefineFields()
        Dim params = Parameters(tool, input, IO.Path.Combine(_dir, "lots_r.shp"), "VAL VAL 12 3")
        Dim messages As New GPMessages

        tool.Execute(params, New ESRI.ArcGIS.Display.CancelTracker, New GPEnvironmentManager, messages)

        Assert.False(Enumerable.Range(0, messages.Count).Any(Function(i) messages.GetMessage(i).IsError))
    End Sub

    ''' <summary>PolygonToPoints' Validate gives the output schema the fields of the list option set in the same pass.</summary>
    <Fact>
    Public Sub PolygonToPointsSchemaHasTheFieldsOfTheOptionPicked()
        Dim input = IO.Path.Combine(_dir, "lots.shp")
        MakeClass(input, Pg, "ID:I", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, 1))
        Dim tool As IGPFunction = New JalneVik.LORBEVANPolygonToPoints()
        Dim params = Parameters(tool, input, IO.Path.Combine(_dir, "pts.shp"), App.ResourceLoader.GetString(54356))

        tool.Validate(params, True, New GPEnvironmentManager)

        Dim output As IDETable = CType(CType(params.Element(1), IGPParameter).Value, IDETable)
        Assert.NotEqual(-1, output.Fields.FindField(App.ResourceLoader.GetString(83660)))
    End Sub

    ''' <summary>The renode tool's Validate gives the output schema a double length field and two node fields.</summary>
    <Fact>
    Public Sub RenodeValidateTypesTheOutputLengthFieldAsADouble()
        Dim input = IO.Path.Combine(_dir, "roads.shp")
        MakeClass(input, Ln, "ID:I", False, Row({0, 0, 10, 10}, 1))
        Dim tool As IGPFunction = New JalneVik.LORBEVANRenode()
        Dim params = Parameters(tool, input, IO.Path.Combine(_dir, "renoded.shp"))

        tool.Validate(params, True, New GPEnvironmentManager)

        Dim output As IFields = CType(CType(params.Element(1), IGPParameter).Value, IDETable).Fields
        Assert.Equal({esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeInteger}, Enumerable.Range(0, output.FieldCount).Select(Function(i) output.Field(i).Type).ToArray())
    End Sub

End Class
