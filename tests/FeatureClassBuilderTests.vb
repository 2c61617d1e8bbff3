Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' FeatureClassBuilder's line jobs, as the ETGWCore methods call them behind their gates, on
''' polyline shapefiles made in a temp folder: dangles, pseudo nodes, splitting, smoothing, nodes
''' and Z characteristics.
''' </summary>
Public Class FeatureClassBuilderTests

    ''' <summary>
    ''' Each test gets its own temp folder because xUnit builds a new instance of the class per
    ''' test, so output shapefile names such as "dangles" cannot collide between tests.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "fcb_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The folder must exist before any shapefile is created in it; Lines and every builder call
    ''' write there.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>
    ''' Builders receive this full .shp path as their output location.
    ''' </summary>
    Private Function OutPath(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>A polyline class with a text field ROAD and a number V; each line is {ROAD, V, x, y(, z), x, y(, z)...}.</summary>
    Private Function Lines(ByVal bZ As Boolean, ParamArray ByVal rows As Object()()) As IFeatureClass
        ' Both fields are given length 20; only ROAD, the string field, is bounded by it.
        Dim pFields As IFieldsEdit = CType(New Fields, IFieldsEdit)
        For Each sName As String In {"ROAD", "V"}
            Dim pField As IFieldEdit = CType(New Field, IFieldEdit)
            pField.Name = sName
            pField.Type = If(sName = "V", esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeString)
            pField.Length = 20
            pFields.AddField(CType(pField, IField))
        Next
        ' The random six-character suffix lets one test build several input classes without two of
        ' them sharing a file name.
        Dim pFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(OutPath("in" & Guid.NewGuid().ToString("N").Substring(0, 6)), "FID", "POLYLINE", New UnknownCoordinateSystem, "Shape", bZ, False, CType(pFields, IFields))
        Dim pCursor As IFeatureCursor = pFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        ' The rows are flat lists. For example, {"A", 1, 0, 0, 10, 0} without Z gives k = 2 and 4,
        ' so points (0, 0) and (10, 0); with Z the step is 3 and k + 2 supplies each Z.
        Dim iStep As Integer = If(bZ, 3, 2)
        For Each row As Object() In rows
            Dim pts As New List(Of IPoint)
            For k As Integer = 2 To row.Length - 1 Step iStep
                pts.Add(FeatureClassBuilder2.NewPoint(CDbl(row(k)), CDbl(row(k + 1)), If(bZ, CDbl(row(k + 2)), Double.NaN)))
            Next
            ' The same buffer is reused for every row, so the shape, ROAD and V are all
            ' overwritten before each insert.
            pBuffer.Shape = FeatureClassBuilder2.PolylineFrom(pts)
            pBuffer.Value(pFC.FindField("ROAD")) = row(0)
            pBuffer.Value(pFC.FindField("V")) = row(1)
            ' The cursor is opened with buffering, so the inserted rows are only guaranteed to be
            ' written once Flush runs; without Flush, later reads could miss them.
            pCursor.InsertFeature(pBuffer)
        Next
        pCursor.Flush()
        Return pFC
    End Function

    ''' <summary>
    ''' A builder that returns Nothing fails here, rather than with a null error later in the test.
    ''' </summary>
    Private Function Shapes(ByVal pFC As IFeatureClass) As List(Of IFeature)
        Assert.NotNull(pFC)
        Return FeatureClassBuilder2.Features(pFC).ToList()
    End Function

    Private Function PointsOf(ByVal pFeature As IFeature) As List(Of IPoint)
        Return FeatureClassBuilder2.Vertices(pFeature.Shape)
    End Function

    Private Function LineLength(ByVal pFeature As IFeature) As Double
        Return CType(pFeature.Shape, ICurve).Length
    End Function

    <Fact>
    Public Sub DanglesShorterThanTheToleranceAreRemovedAndUndershootsExtended()
        ' A crosses B, which overshoots A by 0.5; C stops 0.3 short of A.
        Dim pIn As IFeatureClass = Lines(False, New Object() {"A", 1, 0, 0, 10, 0}, New Object() {"B", 2, 5, -5, 5, 0.5}, New Object() {"C", 3, 8, 0.3, 8, 5})
        ' With tolerance 1, B's 0.5 overshoot is cut and C's 0.3 gap is closed. The lengths then
        ' add up to 10 + 5 + 5 = 20, since B (5.5) loses 0.5 and C (4.7) gains 0.3.
        Dim result As List(Of IFeature) = Shapes(FeatureClassBuilder.CleanDangles(pIn, OutPath("dangles"), 1, False, True, 0.001))
        ' A is cut at B and at C's extended end: 3 pieces, B keeps its long part, C reaches A.
        Assert.Equal(5, result.Count)
        Assert.Equal(20.0, result.Sum(Function(f) LineLength(f)), 6)
        ' No vertex may stay at y = 0.5, the tip of B's overshoot.
        Assert.DoesNotContain(result.SelectMany(Function(f) PointsOf(f)), Function(p) Math.Abs(p.Y - 0.5) < 0.000001)
        Dim c As IFeature = result.Single(Function(f) CStr(f.Value(f.Fields.FindField("ROAD"))) = "C")
        ' C's extended start must land exactly on A at (8, 0).
        Assert.Contains(PointsOf(c), Function(p) Math.Abs(p.X - 8) < 0.000000001 AndAlso Math.Abs(p.Y) < 0.000000001)
    End Sub

    <Fact>
    Public Sub PseudoNodesAreMergedOnlyBetweenEqualDissolveValues()
        Dim pIn As IFeatureClass = Lines(False, New Object() {"A", 1, 0, 0, 1, 0}, New Object() {"A", 2, 2, 0, 1, 0}, New Object() {"B", 4, 2, 0, 3, 0})
        ' The rule for V is looked up by resource id. The expected merged V of 3.0 is the two A
        ' values, 1 + 2, combined.
        Dim rules As New Dictionary(Of String, String) From {{"V", ResourceLoader.GetString(114720)}}
        ' Only the two "A" lines meet at (1, 0). B shares (2, 0) with the second A but has another
        ' ROAD value, so it stays separate and two features remain.
        Dim result As List(Of IFeature) = Shapes(FeatureClassBuilder.CleanPseudoNodes(pIn, OutPath("pseudo"), New List(Of String) From {"ROAD"}, rules))
        Assert.Equal(2, result.Count)
        Dim merged As IFeature = result.Single(Function(f) CStr(f.Value(f.Fields.FindField("ROAD"))) = "A")
        Assert.Equal(2.0, LineLength(merged), 6)
        Assert.Equal(3.0, CDbl(merged.Value(merged.Fields.FindField("V"))), 6)
        ' The second line ran the other way round: the merged one is still one unbroken path.
        Assert.Equal(3, PointsOf(merged).Count)
    End Sub

    <Fact>
    Public Sub APolylineSplitAtAFixedLengthGivesThePiecesInProportion()
        Dim pIn As IFeatureClass = Lines(False, New Object() {"A", 10, 0, 0, 6, 0, 6, 4})
        Dim rules As New Dictionary(Of String, String) From {{"V", ResourceLoader.GetString(60646)}, {"ROAD", ResourceLoader.GetString(54756)}}
        ' The input path (0,0)-(6,0)-(6,4) is 10 long. Cutting every 4 units gives pieces of 4, 4
        ' and 2, and V = 10 is shared out in the same proportion, giving 4, 4 and 2.
        Dim result As List(Of IFeature) = Shapes(FeatureClassBuilder.SplitPolylines(pIn, OutPath("split"), ResourceLoader.GetString("LayerDensity_density_by162_label"), 4, rules, Nothing))
        Assert.Equal({4.0, 4.0, 2.0}, result.Select(Function(f) Math.Round(LineLength(f), 6)).ToArray())
        Assert.Equal({4.0, 4.0, 2.0}, result.Select(Function(f) Math.Round(CDbl(f.Value(f.Fields.FindField("V"))), 6)).ToArray())
        Assert.All(result, Sub(f) Assert.Equal("A", CStr(f.Value(f.Fields.FindField("ROAD")))))
        ' The second piece turns the corner at (6, 0).
        Assert.Equal({"4 0", "6 0", "6 2"}, PointsOf(result(1)).Select(Function(p) Math.Round(p.X, 6) & " " & Math.Round(p.Y, 6)).ToArray())
        ' Split at every vertex (the only choice ETGWCore.SplitPolylines carries out).
        Assert.Equal(2, Shapes(FeatureClassBuilder.SplitPolylines(pIn, OutPath("split2"), ResourceLoader.GetString(54356), 0, Nothing, Nothing)).Count)
    End Sub

    <Fact>
    Public Sub ASmoothedLineKeepsItsEndPointsAndLeavesItsCorners()
        Dim pIn As IFeatureClass = Lines(False, New Object() {"A", 1, 0, 0, 2, 2, 4, 0, 6, 2, 8, 0})
        ' Both smoothing types run on the same zigzag input. The output name includes the type, so
        ' each run writes its own file.
        For Each sType As String In {ResourceLoader.GetString(59409), ResourceLoader.GetString(60267)}
            Dim pts As List(Of IPoint) = PointsOf(Shapes(FeatureClassBuilder.SmoothLines(pIn, OutPath("smooth" & sType), sType, 4, 4, True, 0, 0)).Single())
            Assert.Equal(0.0, pts(0).X, 9) : Assert.Equal(0.0, pts(0).Y, 9)
            Assert.Equal(8.0, pts(pts.Count - 1).X, 9) : Assert.Equal(0.0, pts(pts.Count - 1).Y, 9)
            ' Both types give 17 vertices for this five-vertex input with these arguments.
            Assert.Equal(17, pts.Count)
            ' The B-spline cuts the corner at (2, 2); the tension spline passes through it.
            Dim bCorner As Boolean = pts.Any(Function(p) Math.Abs(p.X - 2) < 0.000000001 AndAlso Math.Abs(p.Y - 2) < 0.000000001)
            ' The corner point appears only for the second resource type.
            Assert.Equal(sType = ResourceLoader.GetString(60267), bCorner)
        Next
    End Sub

    <Fact>
    Public Sub NodesAreExportedByKind()
        ' A T: three lines meet at (1, 0); two lines meet end to end at (5, 0).
        Dim pIn As IFeatureClass = Lines(False, New Object() {"A", 1, 0, 0, 1, 0}, New Object() {"B", 2, 1, 0, 2, 0}, New Object() {"C", 3, 1, 0, 1, 1},
                                         New Object() {"D", 4, 4, 0, 5, 0}, New Object() {"E", 5, 5, 0, 6, 0})
        ' With these flags the free line ends are not exported; only the T junction and the
        ' end-to-end join at (5, 0) come out.
        Dim result As List(Of IFeature) = Shapes(FeatureClassBuilder.ExportNodes(pIn, OutPath("nodes"), False, True, True, "ROAD"))
        Assert.Equal(2, result.Count)
        ' DEGREE counts the lines meeting at a node, so the T junction is the one with 3.
        Dim regular As IFeature = result.Single(Function(f) CInt(f.Value(f.Fields.FindField("DEGREE"))) = 3)
        Assert.Equal(1.0, CType(regular.Shape, IPoint).X)
        ' LINKS joins the ROAD values, the field named in the last argument, of the lines meeting
        ' there.
        Assert.Equal("A,B,C", CStr(regular.Value(regular.Fields.FindField("LINKS"))))
    End Sub

    ''' <summary>
    ''' The Export Nodes wizard as a user runs it: with only the box captioned for pseudo nodes
    ''' ticked, the pseudo node alone is exported.
    ''' </summary>
    <Fact>
    Public Sub ExportNodesWizardExportsTheKindOfTheBoxTicked()
        ' A T: three lines meet at (1, 0); two lines meet end to end at (5, 0).
        Dim pIn As IFeatureClass = Lines(False, New Object() {"A", 1, 0, 0, 1, 0}, New Object() {"B", 2, 1, 0, 2, 0}, New Object() {"C", 3, 1, 0, 1, 1},
                                         New Object() {"D", 4, 4, 0, 5, 0}, New Object() {"E", 5, 5, 0, 6, 0})
        ' The wizard reads its layers from the application's focus map, so a map holding the input
        ' as layer "net" is set up first.
        Dim app As New ESRI.ArcGIS.Framework.AppRef
        AppContext.MxApplication = app
        CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(New ESRI.ArcGIS.Carto.FeatureLayer With {.Name = "net", .FeatureClass = pIn})
        Dim info As New AppContext.DatasetNameInfo
        ' SetDatasetName fills info for the output path; the test stops here if that fails.
        Assert.True(AppContext.SetDatasetName(OutPath("picked"), info))
        ' OnClick is protected, so it is reached by reflection. This toggles a box as a user click
        ' does, instead of only setting Checked.
        Dim click = Sub(box As CheckBox) GetType(CheckBox).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
        ' The wizard runs inside JobData.WhileModal, whose first argument is a handler that closes
        ' the form passed to it.
        JobData.WhileModal(Sub(f) f.Close(),
                           Sub()
                               Using wiz As New JalneVik.ExportNodesWizard
                                   wiz.Show()
                                   ' The output as the output button's dialog fills it.
                                   GetType(JalneVik.ExportNodesWizard).GetField("m_outputFC", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(wiz, info)
                                   wiz.txtResult.Text = info.fullName
                                   wiz.LayerCombo.SelectedItem = "net"
                                   ' The layer and output are set on the first page; Next moves on
                                   ' to the page with the node-kind boxes.
                                   wiz.MainWizard.cmdNext.PerformClick()
                                   ' Every ticked box, including AllCheck, is clicked off first,
                                   ' so only the box clicked next stays on.
                                   For Each box In {wiz.AllCheck, wiz.DanglingCheck, wiz.PseudoCheck, wiz.RegularCheck}
                                       If box.Checked Then click(box)
                                   Next
                                   ' The box is found by its caption, so the test follows what a
                                   ' user sees rather than which field holds the box.
                                   click({wiz.DanglingCheck, wiz.PseudoCheck, wiz.RegularCheck}.Single(Function(b) b.Text.StartsWith("Pseudo")))
                                   wiz.MainWizard.cmdFinish.PerformClick()
                               End Using
                           End Sub)
        ' The wizard writes to the path stored in info, so the result is read back from that path.
        Dim node As IFeature = Shapes(FieldHelper.GetFCFromPath(OutPath("picked"))).Single()
        Assert.Equal(5.0, CType(node.Shape, IPoint).X)
        ' The exported node is the end-to-end join at (5, 0), where two lines meet.
        Assert.Equal(2, CInt(node.Value(node.Fields.FindField("DEGREE"))))
    End Sub

    <Fact>
    Public Sub ZCharacteristicsOfA3DLine()
        ' The vertices are (0,0,10), (3,4,20) and (6,8,10). Each segment is √(9 + 16 + 100) =
        ' √125, so the 3D length is 22.36. The steepest slope is atan(10 / 5) ≈ 63.4°, and the
        ' start and end heights are equal, giving an average slope of 0.
        Dim pIn As IFeatureClass = Lines(True, New Object() {"A", 1, 0, 0, 10, 3, 4, 20, 6, 8, 10})
        Dim pOut As IFeatureClass = Nothing
        ' pOut is filled through the ByRef argument, which is why it starts as Nothing.
        Assert.True(FeatureClassBuilder.GetZCharacteristics(pIn, True, OutPath("zchar"), pOut, "", 2, 1, -9999))
        Dim f As IFeature = Shapes(pOut).Single()
        Dim v = Function(s As String) CDbl(f.Value(f.Fields.FindField(s)))
        Assert.Equal({10.0, 20.0, 10.0, 10.0}, {v("Z_MIN"), v("Z_MAX"), v("Z_START"), v("Z_END")})
        Assert.Equal(22.36, v("LENGTH_3D"), 6)
        Assert.Equal(0.0, v("SLOPE_AVG"), 6)
        Assert.Equal(63.4, v("SLOPE_MAX"), 6)
        ' A line without Z gets the no-data value, written into the input class itself.
        Dim pFlat As IFeatureClass = Lines(False, New Object() {"A", 1, 0, 0, 1, 1})
        ' With no output path and no output class, the Z fields are added to pFlat itself, which
        ' is why pFlat is read back below.
        Assert.True(FeatureClassBuilder.ZCharacteristic(pFlat, False, "", Nothing, "", 2, 2, -9999))
        Dim g As IFeature = Shapes(pFlat).Single()
        Assert.Equal(-9999.0, CDbl(g.Value(g.Fields.FindField("Z_MAX"))))
    End Sub
End Class
