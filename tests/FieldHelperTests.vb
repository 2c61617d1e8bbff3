Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports Xunit

''' <summary>
''' FieldHelper's feature class jobs on shapefiles in a temp folder: create, convert, find and
''' delete an output, and mend field names for the output format.
''' </summary>
Public Class FieldHelperTests

    ''' <summary>
    ''' Under xUnit each fact gets a fresh instance, so the GUID in "N" form (32 hex digits, no
    ''' hyphens) gives every test its own empty folder. Shapefile names such as "pts" can then
    ''' repeat across tests without clashing.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "fht_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The folder is made before any fact runs, so the helpers and FieldHelper calls can write
    ''' their shapefiles straight into it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>
    ''' Builds sName.shp as a point class with one Double field, Height, and three features. i = 1,
    ''' 2, 3 gives points (1, 2), (2, 4), (3, 6) with Height 10, 20 and 30; later facts count on
    ''' these three rows and on the first one's Height of 10.
    ''' </summary>
    Private Function PointsClass(ByVal sName As String) As IFeatureClass
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
        pField.Name = "Height"
        pField.Type = esriFieldType.esriFieldTypeDouble
        pFields.AddField(CType(pField, IField))
        ' Only Height is passed in the field set; the object ID and shape field names travel as
        ' separate arguments.
        Dim pFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(Path.Combine(m_Folder, sName & ".shp"), "FID", "POINT", New UnknownCoordinateSystem, "Shape", False, False, CType(pFields, IFields))
        ' Insert(True) opens a buffered insert cursor, so rows may stay in memory until the Flush
        ' below.
        Dim pCursor As IFeatureCursor = pFC.Insert(True)
        ' One buffer is refilled on each pass and handed to InsertFeature, rather than a new
        ' buffer per row.
        Dim pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        For i As Integer = 1 To 3
            Dim pt As IPoint = New Point
            pt.PutCoords(i, 2 * i)
            pBuffer.Shape = pt
            ' The field index is looked up by name, so it does not depend on where Height sits
            ' among the class's fields.
            pBuffer.Value(pFC.FindField("Height")) = 10.0 * i
            pCursor.InsertFeature(pBuffer)
        Next
        ' Without the flush, buffered rows might not be written yet when callers count or read the
        ' class.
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
        ' AddField only reports success, so the resulting type is checked by finding the "length"
        ' field again.
        Assert.Equal(esriFieldType.esriFieldTypeDouble, pFC.Fields.Field(pFC.FindField("length")).Type)
        ' A geometry type the callers do not name gives no class.
        Assert.Null(FieldHelper.CreateFCUsingSchema(Path.Combine(m_Folder, "bad.shp"), "FID", "CIRCLE", Nothing, "Shape"))
    End Sub

    <Fact>
    Public Sub ConvertingCopiesTheRowsAndAnExistingOutputIsFoundAndDeleted()
        Dim pIn As IFeatureClass = PointsClass("src")
        Dim sOut As String = Path.Combine(m_Folder, "copy.shp")
        ' Checked before conversion, so the true results further down come from
        ' ConvertToFeatureClass and not from a leftover file.
        Assert.False(FieldHelper.OutputExists(sOut))
        Dim pOut As IFeatureClass = FieldHelper.ConvertToFeatureClass(pIn, sOut)
        Assert.Equal(3, pOut.FeatureCount(Nothing))
        Dim pFeature As IFeature = pOut.Search(Nothing, False).NextFeature
        ' The first feature read back holds Height 10, the row inserted for i = 1, so the copy
        ' carries the source values.
        Assert.Equal(10.0, CDbl(pFeature.Value(pOut.FindField("Height"))))
        Assert.True(FieldHelper.OutputExists(sOut))
        Assert.True(FieldHelper.Exists(sOut))
        ' An existing output is refused, not overwritten.
        Assert.Null(FieldHelper.ConvertToFeatureClass(pIn, sOut))
        ' Deletion is given the open class rather than its path; afterwards neither File.Exists
        ' nor OutputExists sees copy.shp.
        Assert.True(FieldHelper.DeleteFeatureClass(pOut))
        Assert.False(File.Exists(sOut))
        Assert.False(FieldHelper.OutputExists(sOut))
    End Sub

    <Fact>
    Public Sub InvalidFieldNamesAreMendedForTheOutputFormat()
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        ' Three names chosen for the mending rules: spaces and a hyphen, a second name that cuts
        ' to the same ten characters, and one starting with a digit.
        For Each sName As String In {"my field-name", "my field-nameX", "2nd"}
            Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
            pField.Name = sName
            pField.Type = esriFieldType.esriFieldTypeString
            pFields.AddField(CType(pField, IField))
        Next
        ' ToShapefileFields fills this map from each mended name back to the name it came from.
        Dim pMap As New Dictionary(Of String, String)
        Dim pShp As IFields = FieldHelper.ToShapefileFields(pFields, pMap)
        ' Spaces and the hyphen become underscores, giving "my_field_name", which is then cut to
        ' the shapefile limit of ten characters.
        Assert.Equal("my_field_n", pShp.Field(0).Name)
        ' Cut to ten characters this name would also be "my_field_n", so the clash is resolved as
        ' "my_field_1", still ten characters long.
        Assert.Equal("my_field_1", pShp.Field(1).Name)
        ' A name may not start with a digit, so "2nd" gets an "F" in front.
        Assert.Equal("F2nd", pShp.Field(2).Name)
        ' The map points from the renamed field to its original, so output fields can be traced to
        ' the input names.
        Assert.Equal("my field-nameX", pMap("my_field_1"))
        ' The geodatabase form has no ten-character limit, so the same name keeps its full length
        ' with only the invalid characters replaced.
        Assert.Equal("my_field_nameX", FieldHelper.ToGeodatabaseFields(pFields).Field(1).Name)
        ' The tools' validation takes the first entry of a multi-value text, unquoted.
        Assert.Equal("C:\a.shp", PathNormalizer.Normalize("'C:\a.shp';'C:\b.shp'"))
    End Sub
    <Fact>
    Public Sub GridAndPointsToLineJobsWriteTheShapesAsked()
        ' Six polygon features are expected, the product of the 3 and 2 arguments.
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

    ''' <summary>A tool's Validate with its parameters filled from texts, as the host's dialog does.</summary>
    Private Function Validated(ByVal tool As IGPFunction, ParamArray ByVal texts As String()) As IGPMessages
        ' Validate runs with True as its second argument on parameters filled by Parameters, and
        ' the facts inspect the messages it returns.
        Return tool.Validate(Parameters(tool, texts), True, New GPEnvironmentManager)
    End Function

    ''' <summary>The tool's parameters with values set from texts, as the host fills them.</summary>
    Private Shared Function Parameters(ByVal tool As IGPFunction, ParamArray ByVal texts As String()) As IArray
        ' The texts fill parameters 0 to texts.Length - 1 in order; any parameters after the last
        ' text keep the values ParameterInfo gave them.
        Dim params As IArray = tool.ParameterInfo
        For i As Integer = 0 To texts.Length - 1
            ' SetAsText parses each text in the value's own form, so a multi-entry value such as a
            ' field list is given as one text with its entries separated by semicolons.
            CType(params.Element(i), IGPParameter).Value.SetAsText(texts(i))
        Next
        Return params
    End Function

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    Private Shared Function NoError(ByVal messages As IGPMessages) As Boolean
        ' Returns True when no message is an error, and also for an empty message list, since Any
        ' over an empty range is False.
        Return Not Enumerable.Range(0, messages.Count).Any(Function(i) messages.GetMessage(i).IsError)
    End Function

    <Fact>
    Public Sub SnapPointsValidateTakesAShapefileOutput()
        MakeClass(Out("sp_in"), Pt, "NAME:S", False, Row({1, 1}, "a"))
        MakeClass(Out("sp_to"), Pt, "NAME:S", False, Row({2, 2}, "b"))
        ' The four texts are the input, the snap target, the output and the distance, in parameter
        ' order.
        Dim messages As IGPMessages = Validated(New JalneVik.LORBEVANSnapPoints, Out("sp_in"), Out("sp_to"), Out("sp_out"), "5")
        ' Message 2 belongs to the third parameter, the output; passing its description makes a
        ' failed assert show why.
        Assert.False(messages.GetMessage(2).IsError, messages.GetMessage(2).Description)
    End Sub

    <Fact>
    Public Sub PointsToRegularPolygonsValidateTakesAPolygonOutputAndRefusesAPointOne()
        MakeClass(Out("rp_in"), Pt, "AREA:D", False, Row({1, 1}, 4.0))
        ' rp_old already exists as a polygon class, so the loop checks that the output parameter
        ' accepts both a new path and an existing polygon one.
        MakeClass(Out("rp_old"), Pg, "ID:I", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, 1))
        For Each sOut As String In {Out("rp_new"), Out("rp_old")}
            Dim messages As IGPMessages = Validated(New JalneVik.LORBEVANPointsToRegularPolygons, Out("rp_in"), sOut, "4", "Apex")
            Assert.False(messages.GetMessage(1).IsError, messages.GetMessage(1).Description)
        Next
        ' Giving the point input as the output path must turn message 1, the output's, into an
        ' error.
        Assert.True(Validated(New JalneVik.LORBEVANPointsToRegularPolygons, Out("rp_in"), Out("rp_in"), "4", "Apex").GetMessage(1).IsError)
    End Sub

    ''' <summary>
    ''' The tool's Execute with overwriting on: a distance alone (no rotation, no area field) passes its
    ''' check; with neither, the run stops and the output already there is not deleted.
    ''' </summary>
    <Fact>
    Public Sub PointsToRegularPolygonsTakesADistanceAloneAndKeepsTheOldOutputWhenItStops()
        MakeClass(Out("rx_in"), Pt, "AREA:D", False, Row({1, 1}, 4.0))
        MakeClass(Out("rx_old"), Pg, "ID:I", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, 1))
        ' Each run fills seven parameters and leaves the rotation and area field texts empty. Only
        ' the seventh, the distance, differs between the two calls.
        Dim run = Function(sOut As String, sDistance As String) As IGPMessages
                      Dim tool As IGPFunction = New JalneVik.LORBEVANPointsToRegularPolygons
                      Dim params As IArray = Parameters(tool, Out("rx_in"), sOut, "4", "Apex", "", "", sDistance)
                      Dim messages As New GPMessages
                      ' OverwriteOutput is on, so rx_old survives the second run only if the tool
                      ' stops before touching the output.
                      tool.Execute(params, New ESRI.ArcGIS.Display.CancelTracker, New GPEnvironmentManager With {.OverwriteOutput = True}, messages)
                      Return messages
                  End Function
        Assert.True(NoError(run(Out("rx_new"), "5")))
        Assert.False(NoError(run(Out("rx_old"), "")))
        Assert.True(File.Exists(Out("rx_old")))
    End Sub

    <Fact>
    Public Sub TransferAttributesValidateTakesAFieldRow()
        MakeClass(Out("ta_in"), Pg, "ID:I", False, Row({0, 0, 0, 2, 2, 2, 0, 0}, 1))
        MakeClass(Out("ta_area"), Pg, "NAME:S,VAL:D", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, "a", 2.5))
        Assert.True(NoError(Validated(New JalneVik.LORBEVANTransferAttributes, Out("ta_in"), Out("ta_area"), Out("ta_out"), "VAL")))
    End Sub

    ''' <summary>A repeated field row and one the area layer lacks are dropped, and the rest still validates.</summary>
    <Fact>
    Public Sub TransferAttributesValidateDropsARepeatedAndAMissingFieldRow()
        MakeClass(Out("tr_in"), Pg, "ID:I", False, Row({0, 0, 0, 2, 2, 2, 0, 0}, 1))
        MakeClass(Out("tr_area"), Pg, "NAME:S,VAL:D", False, Row({0, 0, 0, 1, 1, 1, 0, 0}, "a", 2.5))
        Dim tool As IGPFunction = New JalneVik.LORBEVANTransferAttributes
        ' Four field rows go in: VAL twice, NOPE, which the area layer lacks, and NAME.
        Dim params As IArray = Parameters(tool, Out("tr_in"), Out("tr_area"), Out("tr_out"), "VAL;VAL;NOPE;NAME")
        Assert.True(NoError(tool.Validate(params, True, New GPEnvironmentManager)))
        ' Validate was called with True, and the cleaned list is read back from parameter 3's
        ' value table.
        Dim rows As IGPValueTable = CType(CType(params.Element(3), IGPParameter).Value, IGPValueTable)
        ' Column 0 of each remaining record gives VAL then NAME. The repeat and the missing field
        ' are gone, and the rest keep their order.
        Assert.Equal({"VAL", "NAME"}, Enumerable.Range(0, rows.RecordCount).Select(Function(r) rows.GetValue(r, 0).GetAsText).ToArray())
    End Sub

    <Fact>
    Public Sub CopyFieldsCopiesFromTheFieldSourceIntoTheTarget()
        Dim pTarget As IFeatureClass = MakeClass(Out("pts"), Pt, "NAME:S", False, Row({1, 1}, "a"), Row({2, 2}, "b"))
        Dim pSource As IFeatureClass = MakeClass(Out("cf_s2"), Pt, "SRCNAME:S,DBL:D", False, Row({5, 5}, "x", 1.5), Row({6, 6}, "y", 2.5))
        Assert.True(NoError(Validated(New JalneVik.LORBEVANCopyFields, Out("pts"), Out("cf_s2"), "SRCNAME;DBL")))
        ' Execute passes parameter 0 (the target) first, then parameter 1 (the field source).
        Assert.True(FieldHelper.CopyFields(pTarget, pSource, New List(Of String) From {"SRCNAME", "DBL"}))
        ' The features are read from a class opened again by path, so the check sees what was
        ' written to the file.
        Dim f As IFeature = Feats(FieldHelper.GetFCFromPath(Out("pts")))(1)
        ' The second target row carries the second source row's values, "y" and 2.5.
        Assert.Equal({"y", "2.5"}, {CStr(Val(f, "SRCNAME")), CStr(Val(f, "DBL"))})
    End Sub

    <Fact>
    Public Sub RedefineFieldsRenamesAndResizesAFieldThatKeepsItsType()
        ' The three attribute fields give one of each kind the map must handle: text, Double and
        ' Integer.
        Dim pIn As IFeatureClass = MakeClass(Out("rd_in"), Pt, "NAME:S,VAL:D,K:I", False, Row({1, 1}, "abc", 2.5, 7))
        ' Execute's map: each field to "new name, length, scale" joined by ane(63065); the row NAME LABEL 20 0.
        Dim sep As String = ResourceLoader.ane(63065)
        Dim pMap As New Dictionary(Of String, String)
        ' Range(2, 3) yields indices 2, 3 and 4, the three attribute fields that follow the
        ' class's first two fields.
        For Each pField As IField In Enumerable.Range(2, 3).Select(Function(i) pIn.Fields.Field(i))
            ' Text fields carry their Length in the middle slot and the others their Precision, so
            ' each entry starts as an unchanged copy of its field.
            pMap.Add(pField.Name, pField.Name & sep & If(pField.Type = esriFieldType.esriFieldTypeString, pField.Length, pField.Precision) & sep & pField.Scale)
        Next
        ' The indexer replaces NAME's entry, whereas Add would throw because the key is already
        ' present.
        pMap("NAME") = "LABEL" & sep & "20" & sep & "0"
        Dim pOut As IFeatureClass = FieldHelper.CopyWithFieldMap(pIn, Out("rd_out"), pMap)
        Dim pFields As IFields = FieldHelper.GetFCFromPath(Out("rd_out")).Fields
        ' The old name is gone, so the field was renamed rather than copied next to the original.
        Assert.True(pFields.FindField("NAME") < 0)
        Assert.Equal({esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeInteger}, {"LABEL", "VAL", "K"}.Select(Function(n) pFields.Field(pFields.FindField(n)).Type).ToArray())
        Assert.Equal(20, pFields.Field(pFields.FindField("LABEL")).Length)
        Dim f As IFeature = Feats(pOut).Single()
        ' The values travel with the renamed field: "abc" lands in LABEL, and the other two fields
        ' are unchanged.
        Assert.Equal({"abc", "2.5", "7"}, {CStr(Val(f, "LABEL")), CStr(Val(f, "VAL")), CStr(Val(f, "K"))})
    End Sub

    <Fact>
    Public Sub SortShapesValidateTakesANewOutput()
        MakeClass(Out("ss_in"), Pt, "NAME:S", False, Row({1, 1}, "a"))
        Assert.True(NoError(Validated(New JalneVik.LORBEVANSortShapes, Out("ss_in"), Out("ss_out"), "NAME")))
    End Sub
End Class
