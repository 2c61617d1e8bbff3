Imports System.IO
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' The jobs that tripped on the host stand-in: empty outputs, layers as datasets, decoded tables,
''' invalid shapes, Z classes rewritten, paths in another case, CreateObject and indexes.
''' </summary>
Public Class StandInJobsTests

    Private ReadOnly m_Folder As String = NewFolder("sij")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    Private Function OpenClass(ByVal sName As String) As IFeatureClass
        ' The class is reopened from disk through the shapefile workspace factory, so each check
        ' reads what was written; sName is the file name without .shp.
        Return CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass(sName)
    End Function

    ''' <summary>Runs one tool from the start, as the host's toolbox does; returns its last line.</summary>
    Private Shared Function RunTool(ByVal ParamArray args() As String) As String
        ' Console output is captured because the tool's outcome is read only from what Main
        ' prints. The previous writer is kept so it can be restored.
        Dim sw As New StringWriter(), previous = Console.Out
        Console.SetOut(sw)
        Try
            ' The argument list is "tool" followed by the tool name and its parameters, all as
            ' text.
            ArcMap.Program.Main({"tool"}.Concat(args).ToArray())
        Finally
            ' Restoring in Finally means a throwing tool does not leave later tests writing into
            ' this StringWriter.
            Console.SetOut(previous)
        End Try
        ' The split is on line feeds and each piece is trimmed, which drops a trailing carriage
        ' return, so the last line compares as plain text.
        Return sw.ToString().Trim().Split(ControlChars.Lf).Last().Trim()
    End Function

    ''' <summary>A shapefile written as another program writes it, read by the stand-in when opened.</summary>
    Private Sub WriteFile(ByVal sName As String, ByVal eType As ShapeType, ByVal sWkt As String)
        ' The files are written by NetTopologySuite rather than the host library, with one Int32
        ' field ID.
        Using w = Shapefile.OpenWrite(Out(sName), New Shapefiles.Writers.ShapefileWriterOptions(eType, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfNumericInt32Field("ID")}))
            w.Geometry = New NetTopologySuite.IO.WKTReader().Read(sWkt)
            w.Fields(0).Value = 1
            ' This writes one record; disposing the writer at End Using completes the .shp, .shx
            ' and .dbf.
            w.Write()
        End Using
    End Sub

    <Fact>
    Public Sub CreateFeatureClassWritesTheHeaderOfAnEmptyShapefile()
        ' The builder the CreateFeatureClass tool calls behind its key check, with its arguments.
        Assert.NotNull(FieldHelper.CreateFeatureClass(Out("empty"), "PointID", "POINT", New UnknownCoordinateSystem, "Location", False, False, Nothing))
        For Each sFile In {Out("empty"), Path.ChangeExtension(Out("empty"), ".shx")}
            Dim b As Byte() = File.ReadAllBytes(sFile)
            ' An empty shapefile is only its 100-byte header. Bytes 24 to 27 hold the big-endian
            ' file length in 16-bit words, and 100 bytes is 50 words.
            Assert.Equal(100, b.Length)
            Assert.Equal(50, (CInt(b(24)) << 24) Or (CInt(b(25)) << 16) Or (CInt(b(26)) << 8) Or b(27))
        Next
    End Sub

    <Fact>
    Public Sub NearFeatureAndPerpendicularsWizardsShowTheirLengthOnPageTwo()
        Dim app As New AppRef
        AppContext.MxApplication = app
        Dim pMap As IMap = CType(app.Document, IMxDocument).FocusMap
        ' A 50 by 40 polygon and a 100-long line along y 0 form the source and target layers that
        ' the wizards pick by name.
        pMap.AddLayer(New FeatureLayer With {.Name = "parcels", .FeatureClass = MakeClass(Out("parcels"), Pg, "NAME:S", False, Row({0, 0, 0, 40, 50, 40, 50, 0, 0, 0}, "a"))})
        pMap.AddLayer(New FeatureLayer With {.Name = "roads", .FeatureClass = MakeClass(Out("roads"), Ln, "NAME:S", False, Row({0, 0, 100, 0}, "r"))})
        Using wiz As New JalneVik.NearFeatureWizard
            wiz.Show()
            wiz.txtResult.Text = Out("near")
            wiz.SourceLayerCombo.SelectedItem = "parcels"
            ' The target combo and tolerance box are checked only after Next has moved the wizard
            ' to its second page.
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.TargetLayerCombo.SelectedItem = "roads"
            Assert.True(wiz.ToleranceTextBox.Visible)
            Assert.Equal("2", wiz.ToleranceTextBox.Text)
            Assert.True(wiz.MainWizard.cmdFinish.Enabled)
        End Using
        Using wiz As New JalneVik.PerpendicularsWizard
            wiz.Show()
            wiz.txtResult.Text = Out("perp")
            wiz.cmbLay.SelectedItem = "parcels"
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "roads"
            Assert.True(wiz.ToleranceTextBox.Visible)
            Assert.True(wiz.MainWizard.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CoordinatesToolsLeaveThePreviewFieldsOutOfTheirInput()
        MakeClass(Out("lots"), Pg, "NAME:S", False, Row({0, 0, 0, 10, 10, 10, 10, 0, 0, 0}, "a"), Row({20, 0, 20, 5, 25, 5, 20, 0}, "b"))
        ' The third argument is the prefix of the coordinate field names, looked up the same way
        ' as in the assertion below.
        Assert.Equal("Succeeded.", RunTool("PolygonCoordinates", Out("lots"), ResourceLoader.GetString(9158)))
        ' Execute's own pair of coordinate fields, holding the centre, and no preview pair beside them.
        Dim f As IFeature = Feats(OpenClass("lots")).First()
        ' Fields starting with the prefix are read in field order. Exactly two values, both 5,
        ' place the 10 by 10 square's centre at (5, 5) and rule out any second pair with that
        ' prefix.
        Assert.Equal({5.0, 5.0}, Enumerable.Range(0, f.Fields.FieldCount).Where(Function(i) f.Fields.Field(i).Name.StartsWith(ResourceLoader.GetString(9158))).Select(Function(i) CDbl(f.Value(i))).ToArray())
        MakeClass(Out("ways"), Ln, "NAME:S", False, Row({0, 0, 10, 10}, "a"), Row({20, 0, 20, 5, 25, 5}, "b"))
        ' Here the polyline tool only has to finish; its fields are not inspected.
        Assert.Equal("Succeeded.", RunTool("PolylineCoordinates", Out("ways"), "1"))
    End Sub

    <Fact>
    Public Sub FixGeometryMendsABowTiePolygon()
        ' The ring crosses itself at (5, 5), making two triangles of area 25 each.
        WriteFile("bowtie", ShapeType.Polygon, "POLYGON((0 0, 10 10, 10 0, 0 10, 0 0))")
        ' The builder the FixGeometry tool calls behind its licence checks, with its arguments.
        Dim f As List(Of IFeature) = Feats(FeatureClassBuilder2.OpenFeatureClass(OpenClass("bowtie"), Out("fixed"), "FixBrokenFeatures Feature Class"))
        ' The mended shape is a single feature with two rings whose areas add up to 50.
        Assert.Equal(2, CType(f.Single().Shape, IGeometryCollection).GeometryCount)
        Assert.Equal(50.0, Math.Abs(CType(f.Single().Shape, IArea).Area), 6)
    End Sub

    <Fact>
    Public Sub ZCharsInPlaceKeepsAPolylineZWithoutMeasures()
        ' A POLYLINE Z as other programs write it: its record holds no measures.
        WriteFile("hills", ShapeType.PolyLineZM, "LINESTRING Z(0 0 1, 10 0 5)")
        ' Dropping the last 32 bytes removes the record's M range and its two M values, four
        ' doubles in all, so it is left as a record without measures.
        Dim shp As Byte() = File.ReadAllBytes(Out("hills")).Reverse().Skip(32).Reverse().ToArray()
        Dim shx As Byte() = File.ReadAllBytes(Path.ChangeExtension(Out("hills"), ".shx"))
        ' The file length at byte 24 is in 16-bit words and big-endian; reversing BitConverter's
        ' little-endian bytes produces that order.
        BitConverter.GetBytes(shp.Length \ 2).Reverse().ToArray().CopyTo(shp, 24)
        ' The record content length at byte 104 leaves out the 100-byte file header and the 8-byte
        ' record header, hence length minus 108, in words.
        BitConverter.GetBytes((shp.Length - 108) \ 2).Reverse().ToArray().CopyTo(shp, 104)
        ' The single index entry carries the same content length, so .shp and .shx agree after the
        ' cut.
        BitConverter.GetBytes((shp.Length - 108) \ 2).Reverse().ToArray().CopyTo(shx, 104)
        File.WriteAllBytes(Out("hills"), shp)
        File.WriteAllBytes(Path.ChangeExtension(Out("hills"), ".shx"), shx)
        ' The overwrite option of the ZChars wizard: the characteristics go into the input itself.
        Assert.True(FeatureClassBuilder.ZCharacteristic(OpenClass("hills"), False, "", Nothing, "ZChars", 2, 2, -1))
        ' The class is reopened so the checks see the rewritten file rather than the handle passed
        ' in.
        Dim pFC As IFeatureClass = OpenClass("hills")
        Dim pDef As IGeometryDef = pFC.Fields.Field(pFC.FindField(pFC.ShapeFieldName)).GeometryDef
        Assert.True(pDef.HasZ)
        Assert.False(pDef.HasM)
        ' Z_MAX 5 is the higher of the two vertex Z values, 1 and 5.
        Assert.Equal(5.0, CDbl(Val(Feats(pFC).Single(), "Z_MAX")))
    End Sub

    <Fact>
    Public Sub BufferPolylinesWritesTheChosenFileThoughTheWizardAsksInUpperCase()
        Dim pIn As IFeatureClass = MakeClass(Out("roads"), Ln, "NAME:S", False, Row({0, 0, 10, 0}, "a"), Row({0, 20, 10, 20}, "b"))
        Dim sErr As String = ""
        ' The wizard upper-cases the chosen path; flat ends on both sides, a fixed distance.
        Dim pOut As IFeatureClass = BufferBuilder.BufferPolylines(pIn, UCase(Out("w_buf")), "Both", False, False, False, 2, "EachFeature", sErr)
        Assert.NotNull(pOut)
        ' The chosen folder is found whatever the case; no folder is made under the upper-cased path.
        Assert.False(Directory.Exists(UCase(m_Folder)) AndAlso UCase(m_Folder) <> m_Folder)
        Dim f As List(Of IFeature) = Feats(OpenClass("w_buf"))
        Assert.Equal(2, f.Count)
        ' A 10-long line buffered by 2 with flat ends is a 10 by 4 rectangle, so its area is 40.
        Assert.Equal(40.0, Math.Abs(CType(f(0).Shape, IArea).Area), 6)
    End Sub

    <Fact>
    Public Sub DeleteMultipleFieldsRunsToItsKeyCheckAndDropsTheFields()
        Dim pIn As IFeatureClass = MakeClass(Out("plots"), Pt, "NAME:S,H:D,K:I", False, Row({1, 1}, "a", 2.5, 3))
        Dim tool As IGPFunction = New JalneVik.LORBEVANDeleteMultipleFields
        Dim params As IArray = tool.ParameterInfo
        ' Parameters are set as text by index: input, output, then the fields to drop.
        CType(params.Element(0), IGPParameter).Value.SetAsText(Out("plots"))
        CType(params.Element(1), IGPParameter).Value.SetAsText(Out("plots_less"))
        ' Two rows of the value table: its field domain holds for each row.
        CType(params.Element(2), IGPParameter).Value.SetAsText("NAME;H")
        Dim validated As IGPMessages = tool.Validate(params, True, New GPEnvironmentManager)
        ' Only error messages fail the test, first from Validate and then from Execute; warnings
        ' are allowed.
        Assert.DoesNotContain(Enumerable.Range(0, validated.Count), Function(i) validated.GetMessage(i).IsError)
        Dim messages As New GPMessages
        tool.Execute(params, New ESRI.ArcGIS.Display.CancelTracker, New GPEnvironmentManager, messages)
        Assert.DoesNotContain(Enumerable.Range(0, messages.Count), Function(i) messages.GetMessage(i).IsError)
        ' Behind the key check: the builder Execute calls, with the field list it gathered.
        Dim pOut As IFeatureClass = FieldHelper.getCreatedSingleNewFeatureClass(pIn, Out("plots_less"), New List(Of String) From {"NAME", "H"}, True)
        ' FindField returns a negative index for a missing field, so NAME and H gone with K kept
        ' means only the listed fields were dropped.
        Assert.True(pOut.FindField("NAME") < 0 AndAlso pOut.FindField("H") < 0 AndAlso pOut.FindField("K") >= 0)
    End Sub

    <Fact>
    Public Sub DissolvePolygonsToolTakesAStatisticRowAndItsBuilderWritesIt()
        Dim pIn As IFeatureClass = MakeClass(Out("lots"), Pg, "NAME:S,VAL:D", False, Row({0, 0, 0, 10, 10, 10, 10, 0, 0, 0}, "a", 2.5), Row({10, 0, 10, 10, 20, 10, 20, 0, 10, 0}, "a", 4.0))
        Dim tool As IGPFunction = New JalneVik.LORBEVANDissolvePolygons
        Dim params As IArray = tool.ParameterInfo
        ' The fourth parameter is one value-table row holding the field name and then the
        ' statistic, separated by a space.
        Dim vals As String() = {Out("lots"), Out("lots_d"), "NAME", "VAL " & ResourceLoader.GetString(114720)}
        For i = 0 To 3 : CType(params.Element(i), IGPParameter).Value.SetAsText(vals(i)) : Next
        Dim validated As IGPMessages = tool.Validate(params, True, New GPEnvironmentManager)
        Assert.DoesNotContain(Enumerable.Range(0, validated.Count), Function(i) validated.GetMessage(i).IsError)
        ' Behind the key check: the builder Execute calls, each editable field's default with the row's statistic.
        Dim stats = Enumerable.Range(0, pIn.Fields.FieldCount).Select(Function(i) pIn.Fields.Field(i)).Where(Function(f) f.Editable).ToDictionary(Function(f) f.Name, Function(f) ResourceLoader.GetString(58231))
        stats("VAL") = CType(CType(params.Element(3), IGPParameter).Value, IGPValueTable).GetValue(0, 1).GetAsText()
        ' The two polygons share NAME a and merge into one, and VAL must come out as 6.5, which is
        ' 2.5 plus 4.0.
        Assert.Equal(6.5, CDbl(Val(Feats(PolygonGeneralizer.DissolveFeatureClass(pIn, Out("lots_d"), New List(Of String) From {"NAME"}, stats)).Single(), "VAL")))
        ' RedefineFields' row (field, new name, length, scale) passes its columns' domains as well.
        tool = New JalneVik.LORBEVANRedefineFields
        params = tool.ParameterInfo
        ' The one row has four columns: source field VAL, new name VAL2, length 12 and scale 3.
        vals = {Out("lots"), Out("lots_r"), "VAL VAL2 12 3"}
        For i = 0 To 2 : CType(params.Element(i), IGPParameter).Value.SetAsText(vals(i)) : Next
        validated = tool.Validate(params, True, New GPEnvironmentManager)
        Assert.DoesNotContain(Enumerable.Range(0, validated.Count), Function(i) validated.GetMessage(i).IsError)
    End Sub

    ''' <summary>Raises a control's event as a click on it does.</summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        ' This looks up the non-public method of that name taking exactly the argument's type and
        ' invokes it on the control. A missing method makes Invoke fail with an exception.
        c.GetType().GetMethod(sMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub PolygonWizardsListPolygonLayersAndDissolveWritesTheRulesPicked()
        Dim app As New AppRef
        AppContext.MxApplication = app
        Dim pMap As IMap = CType(app.Document, IMxDocument).FocusMap
        pMap.AddLayer(New FeatureLayer With {.Name = "lots", .FeatureClass = MakeClass(Out("lots"), Pg, "NAME:S,VAL:D,K:I,T:S", False, Row({0, 0, 0, 10, 10, 10, 10, 0, 0, 0}, "a", 2.5, 3, "x"), Row({10, 0, 10, 10, 20, 10, 20, 0, 10, 0}, "a", 4.0, 7, "y"))})
        pMap.AddLayer(New FeatureLayer With {.Name = "roads", .FeatureClass = MakeClass(Out("roads"), Ln, "NAME:S", False, Row({0, 0, 100, 0}, "r"))})
        ' PolygonToMaxInscribed's wizard lists the polygon layers alone.
        Using wiz As New JalneVik.PolygonToMaxInscribedWizard
            ' Only the polygon layer is listed, although the map also holds the roads line layer.
            Assert.Equal({"lots"}, wiz.cmbLay.Items.Cast(Of Object)().Select(Function(o) o.ToString()))
        End Using
        Dim info As New AppContext.DatasetNameInfo
        ' SetDatasetName fills info from the output path, so it can be given to the wizard below
        ' as its output.
        Assert.True(AppContext.SetDatasetName(Out("lots_w"), info))
        WhileModal(Sub(f) f.Close(),
                   Sub()
                       Using wiz As New JalneVik.DissolvePolygonsWizard
                           wiz.Show()
                           ' The output as the output button's dialog fills it.
                           GetType(JalneVik.DissolvePolygonsWizard).GetField("m_template", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(wiz, info)
                           wiz.txtResult.Text = info.fullName
                           wiz.cmbLay.SelectedItem = "lots"
                           wiz.Wizard1.cmdNext.PerformClick()
                           ' NAME is picked as the dissolve field and moved over with cmd0 before
                           ' Next moves the wizard to the rules page.
                           wiz.lst1.SelectedItem = "NAME"
                           wiz.cmd0.PerformClick()
                           wiz.Wizard1.cmdNext.PerformClick()
                           ' Rows VAL, K, T: the largest VAL, the smallest K; text has its own rules.
                           Dim lists As New List(Of String)
                           ' Each pair is a grid row and then an option index: row 0 VAL takes
                           ' option 2, row 1 K option 1, and row 2 T option 0.
                           For Each pick In {(0, 2), (1, 1), (2, 0)}
                               Raise(wiz.pFlexGrid, "OnCellClick", New DataGridViewCellEventArgs(1, pick.Item1))
                               ' The options are recorded before picking, so lists shows what each
                               ' row's field type offers.
                               lists.Add(String.Join(",", wiz.lstOptions.Items.Cast(Of Object)()))
                               wiz.lstOptions.SelectedIndex = pick.Item2
                               Raise(wiz.lstOptions, "OnClick", EventArgs.Empty)
                           Next
                           Dim sNumeric As String = "Datestamp," & ResourceLoader.ane(114705) & "," & ResourceLoader.ane(114690)
                           ' The numeric rows VAL and K offer the same three options, while the
                           ' text row T offers two.
                           Assert.Equal({sNumeric, sNumeric, "ObjectID," & ResourceLoader.ane(114681)}, lists)
                           wiz.Wizard1.cmdFinish.PerformClick()
                       End Using
                   End Sub)
        Dim f1 As IFeature = Feats(OpenClass("lots_w")).Single()
        ' VAL 4.0 is the larger of 2.5 and 4.0, and K 3 is the smaller of 3 and 7, matching
        ' options 2 and 1.
        Assert.Equal({4.0, 3.0}, {CDbl(Val(f1, "VAL")), CDbl(Val(f1, "K"))})
    End Sub

    <Fact>
    Public Sub AttributeAndSpatialIndexToolsLeaveIndexesTheClassLists()
        MakeClass(Out("wells"), Pt, "NUM:I", False, Row({1, 1}, 7), Row({2, 3}, 8))
        ' The last two arguments are passed as text, and the check below expects NUM's index to
        ' come out unique.
        Assert.Equal("Succeeded.", RunTool("AttributeIndex", Out("wells"), "NUM", "false", "true"))
        Assert.Equal("Succeeded.", RunTool("SpatialIndex", Out("wells")))
        Dim pIndexes As IIndexes = OpenClass("wells").Indexes
        ' Each index is described by its first field and uniqueness. The expected pair, NUM unique
        ' and Shape not, leaves room for no other index.
        Dim indexed = Enumerable.Range(0, pIndexes.IndexCount).Select(Function(i) pIndexes.Index(i).Fields.Field(0).Name & ":" & pIndexes.Index(i).IsUnique).ToArray()
        Assert.Equal({"NUM:True", "Shape:False"}, indexed)
    End Sub

End Class
