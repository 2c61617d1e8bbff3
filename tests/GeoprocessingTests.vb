Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports JalneVik
Imports Xunit

''' <summary>
''' A tool of the toolbox as the host runs it: the factory hands it out by name, ParameterInfo gives the
''' parameters, the host fills their values from text, then calls Validate or Execute.
''' </summary>
Public Class GeoprocessingTests
    Implements IDisposable

    Private ReadOnly _dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "gptest_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(_dir, True)
    End Sub

    ''' <summary>An empty shapefile of the given shape type in the test folder; returns its path.</summary>
    Private Function MakeShapefile(name As String, shapeType As esriGeometryType) As String
        Dim fields As IFieldsEdit = New FieldsClass
        Dim oid As IFieldEdit = New FieldClass
        oid.Name = "FID" : oid.Type = esriFieldType.esriFieldTypeOID
        fields.AddField(oid)
        Dim geometryDef As IGeometryDefEdit = New GeometryDefClass
        geometryDef.GeometryType = shapeType
        Dim shape As IFieldEdit = New FieldClass
        shape.Name = "Shape" : shape.Type = esriFieldType.esriFieldTypeGeometry : shape.GeometryDef = geometryDef
        fields.AddField(shape)
        Dim ws As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(_dir, 0)
        ws.CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Return IO.Path.Combine(_dir, name & ".shp")
    End Function

    ''' <summary>The tool by its name and its parameters with values set from texts, as the host fills them.</summary>
    Private Shared Function Parameters(tool As IGPFunction, ParamArray texts As String()) As IArray
        Dim params As IArray = tool.ParameterInfo
        For i As Integer = 0 To texts.Length - 1
            Dim param As IGPParameter = params.Element(i)
            param.Value.SetAsText(texts(i))
        Next
        Return params
    End Function

    Private Shared Function GetTool(name As String) As IGPFunction
        Dim factory As IGPFunctionFactory = New LORBEVANFactory
        Return factory.GetFunction(name)
    End Function

    <Fact>
    Public Sub ValidateReportsEmptyRequiredInputAndWrongShapeTypeAtTheirParameters()
        Dim tool = GetTool("Clip")
        Dim lines = MakeShapefile("lines", esriGeometryType.esriGeometryPolyline)
        Dim params = Parameters(tool, "", lines, IO.Path.Combine(_dir, "out.shp"), "10")

        Dim messages = tool.Validate(params, True, New GPEnvironmentManager)

        Assert.Equal(4, messages.Count)
        Assert.True(messages.GetMessage(0).IsError)      ' required input left empty
        Assert.True(messages.GetMessage(1).IsError)      ' cutting features must be polygons
        Assert.False(messages.GetMessage(3).IsError)     ' a cell size of 10 is accepted
    End Sub

    ''' <summary>
    ''' Unregistered, the key check stops the run; an existing output is deleted only once all
    ''' checks have passed, so with overwrite on it stays, and no overwrite warning is given.
    ''' </summary>
    <Fact>
    Public Sub ExecuteKeepsAnExistingOutputWhenOverwriteIsOnAndTheKeyCheckStopsTheRun()
        Dim tool = GetTool("Clip")
        Dim polygons = MakeShapefile("polygons", esriGeometryType.esriGeometryPolygon)
        Dim output = MakeShapefile("out", esriGeometryType.esriGeometryPolygon)
        Dim params = Parameters(tool, polygons, polygons, output, "10")
        Dim messages As IGPMessages = New GPMessages

        tool.Execute(params, Nothing, New GPEnvironmentManager With {.OverwriteOutput = True}, messages)

        Assert.Equal(0, messages.Count)
        Assert.True(IO.File.Exists(output))
        Assert.True(IO.File.Exists(polygons))
    End Sub

    ''' <summary>The length of the run log, 0 while there is none.</summary>
    Private Shared Function LogLength() As Long
        Return If(IO.File.Exists(App.DialogHelper.LogPath), New IO.FileInfo(App.DialogHelper.LogPath).Length, 0)
    End Function

    <Fact>
    Public Sub ExecuteStopsAtAnExistingOutputWhenOverwriteIsOff()
        Dim tool = GetTool("Clip")
        Dim polygons = MakeShapefile("polygons", esriGeometryType.esriGeometryPolygon)
        Dim output = MakeShapefile("out", esriGeometryType.esriGeometryPolygon)
        Dim params = Parameters(tool, polygons, polygons, output, "10")
        Dim messages As IGPMessages = New GPMessages
        Dim lLog As Long = LogLength()

        tool.Execute(params, Nothing, New GPEnvironmentManager, messages)

        Assert.Equal(1, messages.Count)
        Assert.True(messages.GetMessage(0).IsError)
        Assert.True(IO.File.Exists(output))
        ' The run ends at that error: it goes on to none of the steps that build the output, so it
        ' writes nothing more to the run log.
        Assert.Equal(lLog, LogLength())
    End Sub

    <Fact>
    Public Sub CleanPseudoRunsWithTwoFieldRulesThatNameTheSamePartnerField()
        Dim tool = GetTool("CleanPseudo")
        Dim lines = MakeLinesWithFieldsABW("roads")
        ' Rows of field, rule, partner field: A and B both weighted by W.
        Dim weighted As String = App.ResourceLoader.GetString(186611)
        Dim params = Parameters(tool, lines, IO.Path.Combine(_dir, "merged.shp"), "", "A " & weighted & " W;B " & weighted & " W")
        Dim messages As IGPMessages = New GPMessages

        tool.Execute(params, Nothing, New GPEnvironmentManager, messages)

        Assert.DoesNotContain(Enumerable.Range(0, messages.Count).Select(Function(k) messages.GetMessage(k)), Function(m) m.IsError)
    End Sub

    ''' <summary>A polyline shapefile with the double fields A, B and W; returns its path.</summary>
    Private Function MakeLinesWithFieldsABW(name As String) As String
        Dim path = MakeShapefile(name, esriGeometryType.esriGeometryPolyline)
        Dim fc = CType(New ShapefileWorkspaceFactory().OpenFromFile(_dir, 0), IFeatureWorkspace).OpenFeatureClass(name)
        For Each fieldName In {"A", "B", "W"}
            Dim field As IFieldEdit = New FieldClass
            field.Name = fieldName : field.Type = esriFieldType.esriFieldTypeDouble
            fc.AddField(field)
        Next
        Return path
    End Function

    <Fact>
    Public Sub SplitPolylinesRunsWithTwoFieldRulesThatNameTheSameSecondField()
        Dim tool = GetTool("SplitPolylines")
        Dim lines = MakeLinesWithFieldsABW("roads")
        ' Rows of field, rule, second field: A and B both counted by W.
        Dim count As String = App.ResourceLoader.GetString("strFichaNewField_StatisticsFunction_Count")
        Dim params = Parameters(tool, lines, IO.Path.Combine(_dir, "split.shp"), App.ResourceLoader.GetString("strMethodparams1Free"), "", "A " & count & " W;B " & count & " W")
        Dim messages As IGPMessages = New GPMessages

        tool.Execute(params, Nothing, New GPEnvironmentManager, messages)

        Assert.DoesNotContain(Enumerable.Range(0, messages.Count).Select(Function(k) messages.GetMessage(k)), Function(m) m.IsError)
    End Sub

    <Fact>
    Public Sub SplitPolylinesWithFeatureClassRunsWithTwoFieldRulesThatNameTheSameSourceField()
        Dim tool = GetTool("SplitPolylinesWithFCl")
        Dim lines = MakeLinesWithFieldsABW("roads")
        Dim cutters = MakeShapefile("cutters", esriGeometryType.esriGeometryPolyline)
        ' Rows of field, rule, source field: A and B both weighted by W.
        Dim weighted As String = App.ResourceLoader.GetString(186611)
        Dim params = Parameters(tool, lines, cutters, IO.Path.Combine(_dir, "split.shp"), "", "A " & weighted & " W;B " & weighted & " W")
        Dim messages As IGPMessages = New GPMessages

        tool.Execute(params, Nothing, New GPEnvironmentManager, messages)

        Assert.DoesNotContain(Enumerable.Range(0, messages.Count).Select(Function(k) messages.GetMessage(k)), Function(m) m.IsError)
    End Sub

    <Fact>
    Public Sub SplitPolylinesValidateKeepsTheSecondFieldOfACountOnATextField()
        Dim tool = GetTool("SplitPolylines")
        Dim lines = IO.Path.Combine(_dir, "named.shp")
        MakeClass(lines, Ln, "NAME:S,W:D", False, Row({0, 0, 1, 1}, "a", 2.0))
        Dim count As String = App.ResourceLoader.GetString("strFichaNewField_StatisticsFunction_Count")
        Dim params = Parameters(tool, lines, IO.Path.Combine(_dir, "split.shp"), App.ResourceLoader.GetString("strMethodparams1Free"), "", "NAME " & count & " W")

        tool.Validate(params, True, New GPEnvironmentManager)

        Assert.Equal("W", CType(CType(params.Element(4), IGPParameter).Value, IGPValueTable).GetValue(0, 2).GetAsText)
    End Sub

    ''' <summary>
    ''' Every tool the factory lists, as the toolbox opens it: its parameters are there, and validating them
    ''' empty neither throws nor passes a tool that has a required input.
    ''' </summary>
    <Fact>
    Public Sub EveryListedToolGivesItsParametersAndRejectsEmptyRequiredInputs()
        Dim factory As IGPFunctionFactory = New LORBEVANFactory
        Dim names = CType(factory.GetFunctionNames(), IArray)
        Dim faults As New List(Of String)
        For i As Integer = 0 To names.Count - 1
            Dim name = CType(names.Element(i), IGPName).Name
            Dim tool = factory.GetFunction(name)
            If tool Is Nothing Then Continue For
            Dim params = tool.ParameterInfo
            If params Is Nothing Then faults.Add(name & ": no parameters") : Continue For
            Try
                Dim messages = tool.Validate(params, False, New GPEnvironmentManager)
                Dim required = Enumerable.Range(0, params.Count).Select(Function(k) CType(params.Element(k), IGPParameter)).Any(
                    Function(p) p.ParameterType = esriGPParameterType.esriGPParameterTypeRequired AndAlso p.Direction = esriGPParameterDirection.esriGPParameterDirectionInput)
                If required AndAlso Not Enumerable.Range(0, messages.Count).Any(Function(k) messages.GetMessage(k).IsError) Then faults.Add(name & ": empty required input passes")
            Catch ex As Exception
                faults.Add(name & ": " & ex.GetType.Name & " " & ex.Message)
            End Try
        Next
        Assert.True(names.Count > 100)
        Assert.Empty(faults)
    End Sub

End Class
