Imports System.IO
Imports App
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Xunit

''' <summary>
''' Reverse geocoding, COGO inverse, contours, TIN analysis, generate/ungenerate and the Google Earth
''' writer, each called as its wizard or tool calls it (behind the licence gate), on small data.
''' </summary>
Public Class SurfaceJobsTests

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test method, so this initializer runs
    ''' once per test and each test writes into the folder that call returns.
    ''' </summary>
    Private ReadOnly m_Folder As String = NewFolder("surf")

    ''' <summary>
    ''' Turns a bare name into a shapefile path in the test's folder; for example, Out("ctr") gives
    ''' ctr.shp there. Each test passes its own names so outputs do not collide within one folder.
    ''' </summary>
    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>The surface z = x + y over the square (0 0)-(10 10), as four triangles meeting at (5 5).</summary>
    Private Function Surface(Optional ByVal sName As String = "tin") As IFeatureClass
        ' The corners are listed in order around the square, so c((i + 1) Mod 4) is the next
        ' corner and wraps from index 3 back to index 0.
        Dim c = {New Double() {0, 0}, New Double() {10, 0}, New Double() {10, 10}, New Double() {0, 10}}
        ' Each row is three x, y, z vertices: corner i, the centre (5, 5, 10) and the next corner,
        ' with z = x + y at the corners. For i = 0 that gives (0 0 0), (5 5 10), (10 0 10), named
        ' "t0".
        Return MakeClass(Out(sName), Pg, "NAME:S", True, Enumerable.Range(0, 4).Select(Function(i) Row({c(i)(0), c(i)(1), c(i)(0) + c(i)(1), 5, 5, 10, c((i + 1) Mod 4)(0), c((i + 1) Mod 4)(1), c((i + 1) Mod 4)(0) + c((i + 1) Mod 4)(1)}, "t" & i)).ToArray())
    End Function

    <Fact>
    Public Sub ReverseGeocodeWritesEveryFieldTheWizardChose()
        ' Input point (101, 101) lies about 1.41 from locator point (100, 100), and (150, 101)
        ' lies about 1.41 from (151, 100). Each input therefore has one clear nearest locator,
        ' well inside the 5 passed below.
        Dim pPts As IFeatureClass = MakeClass(Out("rg_in"), Pt, "ID:I", False, Row({101, 101}, 1), Row({150, 101}, 2))
        Dim pLoc As IFeatureClass = MakeClass(Out("rg_loc"), Pt, "NAME:S,ZIP:S,VAL:D", False, Row({100, 100}, "Elm", "111", 1.5), Row({151, 100}, "Oak", "222", 2.5))
        ' Only NAME and VAL are keys here, so ZIP stays out of the output and FindField returns -1
        ' for it.
        Dim chosen As New Dictionary(Of String, String) From {{"NAME", ResourceLoader.GetString(92437)}, {"VAL", ResourceLoader.GetString(92437)}}
        Dim f As List(Of IFeature) = Feats(OutputBuilder.ReverseGeocodeWin(pPts, pLoc, Out("rg_out"), 5, New Dictionary(Of String, String), chosen, "None"))
        Assert.Equal({"Elm", "Oak"}, f.Select(Function(x) CStr(Val(x, "NAME"))).ToArray())
        Assert.Equal({1.5, 2.5}, f.Select(Function(x) CDbl(Val(x, "VAL"))).ToArray())
        Assert.Equal(-1, f(0).Fields.FindField("ZIP"))
    End Sub

#Region "COGO inverse"
    <Fact>
    Public Sub CogoInverseWizardJoinsSuccessivePoints()
        Dim pPts As IFeatureClass = MakeClass(Out("cg_pts"), Pt, "ID:I", False, Row({3, 4}, 1), Row({6, 8}, 2))
        ' The two successive points (3, 4) and (6, 8) differ by dx = 3 and dy = 4. That gives one
        ' joining feature with distance 5 and direction atan(3/4) = 36.87 degrees.
        Dim f As IFeature = Feats(FeatureClassBuilder2.GetInverseMeasures_Method(pPts, Out("cg_out"), False, False, JalneVik.DeclarationsIn.DirTypePara_219822, JalneVik.DeclarationsIn.UnitsDeg_219769, 2, 2)).Single()
        Assert.Equal(5.0, CDbl(Val(f, "DISTANCE")))
        Assert.Equal(36.87, CDbl(Val(f, "DIRECTION")))
        Assert.Equal(2, CType(f.Shape, IPointCollection).PointCount)
    End Sub

    <Fact>
    Public Sub CogoInverseToolKeepsDirectionTypeUnitsPrecisionsCoordinatesAndZ()
        ' One 3D line from (103, 104, 7) to (106, 100, 9): dx = 3, dy = -4, distance 5. Its
        ' azimuth from north is atan2(3, -4) = 143.13 degrees, and every direction below is
        ' derived from that angle.
        Dim pLines As IFeatureClass = MakeClass(Out("cg_ln"), Ln, "NAME:S", True, Row({103, 104, 7, 106, 100, 9}, "a"))
        ' Quadrant bearing in degrees-minutes-seconds: S 36.8699 E is S 36-52-12 E.
        Dim f As IFeature = Feats(FeatureClassBuilder2.Compute_Inverse(pLines, Out("cg_q"), True, True, ResourceLoader.GetString(63278), ResourceLoader.GetString(63309), 1, 0)).Single()
        Assert.Equal("S 36-52-12 E", CStr(Val(f, "DIRECTION")))
        Assert.Equal(5.0, CDbl(Val(f, "DISTANCE")))
        ' The endpoint coordinates and z values are copied through unchanged, so FROM_X is 103,
        ' TO_Y is 100, FROM_Z is 7 and TO_Z is 9.
        Assert.Equal(103.0, CDbl(Val(f, "FROM_X"))) : Assert.Equal(100.0, CDbl(Val(f, "TO_Y")))
        Assert.Equal(7.0, CDbl(Val(f, "FROM_Z"))) : Assert.Equal(9.0, CDbl(Val(f, "TO_Z")))
        ' South azimuth in grads; polar in radians.
        Assert.Equal(Math.Round((143.1301 - 180 + 360) * 400 / 360, 2), CDbl(Val(Feats(FeatureClassBuilder2.Compute_Inverse(pLines, Out("cg_s"), False, False, ResourceLoader.GetString(63242), ResourceLoader.GetString(63336), 2, 2)).Single(), "DIRECTION")))
        ' As a polar angle, the line is atan2(-4, 3) = -0.927 rad, which becomes 5.356 after 2π is
        ' added. The south azimuth above is (143.1301 - 180 + 360) × 400 / 360 = 359.03 grads.
        Assert.Equal(Math.Round(Math.Atan2(-4, 3) + 2 * Math.PI, 3), CDbl(Val(Feats(FeatureClassBuilder2.Compute_Inverse(pLines, Out("cg_p"), False, False, ResourceLoader.GetString(63267), ResourceLoader.GetString(63353), 2, 3)).Single(), "DIRECTION")))
    End Sub
#End Region

#Region "Contours and the TIN"
    <Fact>
    Public Sub ContoursAlongTriangleEdgesAreKept()
        ' On Surface, the contour z = 10 follows the diagonal from (10, 0) through (5, 5) to (0,
        ' 10). That diagonal lies exactly on two triangle edges, each √50 long, giving a total of
        ' 2√50. The contour z = 5 runs from (5, 0) to (2.5, 2.5) to (0, 5), two pieces of √12.5
        ' each, which also totals √50.
        Dim c As List(Of IFeature) = Feats(Interpolator.InterpolateContours(Surface(), Out("ctr"), 0, 5, False))
        Dim ten As IFeature = c.Single(Function(x) CDbl(Val(x, "CONTOUR")) = 10)
        Assert.Equal(2 * Math.Sqrt(50), CType(ten.Shape, ICurve).Length, 6)
        Assert.Equal(Math.Sqrt(50), CType(c.Single(Function(x) CDbl(Val(x, "CONTOUR")) = 5).Shape, ICurve).Length, 6)
    End Sub

    <Fact>
    Public Sub InterpolateContoursToolTakesAShapefileOutput()
        ' The tool reads its input from disk by path, so the surface shapefile must exist before
        ' the parameter texts are set.
        Surface("ic_tin")
        Dim tool As IGPFunction = New JalneVik.LORBEVANInterpolateContours()
        Dim params As IArray = tool.ParameterInfo
        Dim texts = {Out("ic_tin"), Out("ic_out"), "5", "2", "true"}
        For i As Integer = 0 To texts.Length - 1
            ' The parameters are filled by position, in the order the texts list them: input,
            ' output, then the three option values.
            CType(params.Element(i), IGPParameter).Value.SetAsText(texts(i))
        Next
        ' After validation with the output updated, message 1 must not be an error. The output
        ' parameter's value then carries the fields the tool will write, checked below by a
        ' resource name.
        Dim messages As IGPMessages = tool.Validate(params, True, New GPEnvironmentManager)
        Assert.False(messages.GetMessage(1).IsError, messages.GetMessage(1).Description)
        Dim output As IDETable = CType(CType(params.Element(1), IGPParameter).Value, IDETable)
        Assert.NotEqual(-1, output.Fields.FindField(ResourceLoader.LORBEVANString(126999)))
    End Sub

    <Fact>
    Public Sub PointsOnContoursStartAtTheDistanceAndGiveAngleAndLength()
        ' A single line runs north from (100, 100) to (100, 112) and is 12 long.
        Dim pLines As IFeatureClass = MakeClass(Out("pc_in"), Ln, "CONTOUR:D", False, Row({100, 100, 100, 112}, 20.0))
        ' Points begin 2 along the line and repeat every 5, giving distances 2, 7 and 12; the last
        ' one falls exactly on the line's end. The Y values are those distances plus 100, and
        ' ANGLE is 90 because the line heads along +Y.
        Dim f As List(Of IFeature) = Feats(Interpolator.CreatePointsOnContourLines(pLines, Out("pc_out"), 5, 2, True))
        Assert.Equal({102.0, 107.0, 112.0}, f.Select(Function(x) Math.Round(CType(x.Shape, IPoint).Y, 6)).ToArray())
        Assert.Equal({2.0, 7.0, 12.0}, f.Select(Function(x) Math.Round(CDbl(Val(x, "LENGTH")), 6)).ToArray())
        Assert.All(f, Sub(x) Assert.Equal(90.0, CDbl(Val(x, "ANGLE")), 6))
        ' With False as the last argument, the output has no ANGLE field at all.
        Assert.Equal(-1, Feats(Interpolator.CreatePointsOnContourLines(pLines, Out("pc_no"), 5, 0, False))(0).Fields.FindField("ANGLE"))
    End Sub

    <Fact>
    Public Sub AnalyzeTinWritesOnlyTheFieldsTheWizardChose()
        ' Triangle t0 has corners (0, 0), (5, 5) and (10, 0), so its plan area is 10 × 5 / 2 = 25.
        ' Its mean z is (0 + 10 + 10) / 3 = 20/3. SLOPE and HILLSHADE are left out because their
        ' flags are False.
        Dim f As IFeature = Feats(Interpolator.AnalyzeTIN(Surface(), Out("at_out"), True, False, False, False, 315, 45, True, Nothing, False))(0)
        Assert.Equal(-1, f.Fields.FindField("SLOPE"))
        Assert.Equal(-1, f.Fields.FindField("HILLSHADE"))
        Assert.Equal(25.0, CDbl(Val(f, "AREA")), 6)
        Assert.Equal(20.0 / 3, CDbl(Val(f, "ELEV")), 6)
    End Sub
#End Region

#Region "Generate and ungenerate"
    <Fact>
    Public Sub GenerateReadsTheAttributesAndJoinsThePartsOfOneId()
        Dim sText As String = Path.Combine(m_Folder, "gen.txt")
        ' The text starts with a header line. Each part is an attribute line, its vertices and
        ' END, and a final extra END closes the file. The two parts with ID 1 must merge into one
        ' feature, while ID 2 stays separate.
        File.WriteAllLines(sText, {"ID,NAME", "1,a", "100,100", "110,100", "110,110", "END", "1,a", "120,120", "130,120", "130,130", "END", "2,b", "200,200", "210,200", "210,210", "END", "END"})
        Dim sep As String = ResourceLoader.GetETString(66455)
        ' Each field spec joins three parts with the resource separator: a resource type text,
        ' then two numbers.
        Dim fields As New Dictionary(Of String, String) From {{"ID", ResourceLoader.GetETString(68455) & sep & "5" & sep & "0"}, {"NAME", ResourceLoader.GetETString(68420) & sep & "20" & sep & "0"}}
        Dim f As List(Of IFeature) = Feats(BufferBuilder.GenerateTable(sText, Out("gen"), ResourceLoader.GetETString(9171), True, True, fields, ResourceLoader.GetETString(99569), Nothing))
        Assert.Equal({"a", "b"}, f.Select(Function(x) CStr(Val(x, "NAME"))).ToArray())
        Assert.Equal(2, CInt(Val(f(1), "ID")))
        ' Feature 1 holds two parts. Each is a right triangle with legs of 10 and area 50, so the
        ' total is 100. Abs makes the check independent of ring orientation.
        Assert.Equal(2, CType(f(0).Shape, IGeometryCollection).GeometryCount)
        Assert.Equal(100.0, Math.Abs(CType(f(0).Shape, IArea).Area), 6)
    End Sub

    <Fact>
    Public Sub UngenerateToolWritesItsSeparatorAHeaderAndMeasures()
        Dim pLines As IFeatureClass = MakeClass(Out("ug_in"), Ln, "NAME:S", False, Row({100, 100, 103, 104}, "a"))
        Dim sFile As String = Path.Combine(m_Folder, "ug.txt"), sep As String = ResourceLoader.GetString(66455)
        Assert.True(BufferBuilder.Ungeneralize(pLines, sFile, False, True, True, sep, Nothing))
        Dim lines As String() = File.ReadAllLines(sFile)
        Assert.Equal("ID", lines(0))
        ' The third column of a vertex is NaN because the input class stores no measure values.
        Assert.Equal({"100", "100", "NaN"}, lines(2).Split({sep}, StringSplitOptions.None))
        Assert.Equal("END", lines(4))
    End Sub
#End Region

    <Fact>
    Public Sub GoogleEarthPlacemarksTakeTheirFeaturesNameFieldValue()
        ' 4326 is the WGS 84 geographic code, so the placemark coordinates are already longitude
        ' and latitude.
        Dim pGcs As ISpatialReference = New SpatialReferenceEnvironmentClass().CreateGeographicCoordinateSystem(4326)
        Dim pFC As IFeatureClass = FeatureClassBuilder2.WriteShapes(Out("ge_in"), Pt, pGcs, "NAME:S", {New Object() {FeatureClassBuilder2.NewPoint(10, 50), "Elm"}, New Object() {FeatureClassBuilder2.NewPoint(11, 51), "Oak"}})
        Dim settings As New NativeMethods.LayerSettings With {.layerName = "ge_in", .layerNameField = "NAME", .layerType = ResourceLoader.ane(16459)}
        Dim sKml As String = Path.Combine(m_Folder, "ge.kml")
        ' bCreateKml is private, so reflection reaches it directly without the wizard. The final
        ' argument, 6, is passed as the precision.
        Dim writer = GetType(JalneVik.LORBEVANExportToGoogleEarth).GetMethod("bCreateKml", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(CBool(writer.Invoke(New JalneVik.LORBEVANExportToGoogleEarth(), New Object() {pFC, sKml, settings, 6})))
        ' Matching on LocalName finds the Placemark and name elements whatever namespace the
        ' writer gives them.
        Dim names = XDocument.Load(sKml).Descendants().Where(Function(e) e.Name.LocalName = "Placemark").Select(Function(e) e.Elements().First(Function(n) n.Name.LocalName = "name").Value)
        Assert.Equal({"Elm", "Oak"}, names.ToArray())
    End Sub

    ''' <summary>
    ''' A map that gives its layers for any UID: the feature-layer UID the Google Earth wizard asks
    ''' with is a hidden text the stand-in's map cannot resolve.
    ''' </summary>
    Private Class AnyUidMap
        Inherits ESRI.ArcGIS.Carto.Map
        Implements ESRI.ArcGIS.Carto.IMap
        ''' <summary>
        ''' Shadows together with Implements re-maps IMap.Layers for this class, so callers going
        ''' through the interface reach this property instead of the base one.
        ''' </summary>
        Public Shadows ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As ESRI.ArcGIS.Carto.IEnumLayer Implements ESRI.ArcGIS.Carto.IMap.Layers
            Get
                ' The UID the caller asks with is dropped and Nothing is passed instead, so the
                ' base lookup never sees the UID it cannot resolve.
                Return MyBase.Layers(Nothing, recursive)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The Google Earth wizard: an export that fails (its layer lost its data) closes its file, and
    ''' the export run again to the same file writes it.
    ''' </summary>
    <Fact>
    Public Sub GoogleEarthWizardClosesTheFileOfAFailedExport()
        Dim pGcs As ISpatialReference = New SpatialReferenceEnvironmentClass().CreateGeographicCoordinateSystem(4326)
        Dim pFC As IFeatureClass = FeatureClassBuilder2.WriteShapes(Out("gw_in"), Pt, pGcs, "NAME:S", {New Object() {FeatureClassBuilder2.NewPoint(10, 50), "Elm"}, New Object() {FeatureClassBuilder2.NewPoint(11, 51), "Oak"}})
        Dim app As New ESRI.ArcGIS.Framework.AppRef
        AppContext.MxApplication = app
        Dim pMap As New AnyUidMap
        Dim pLayer As New ESRI.ArcGIS.Carto.FeatureLayer With {.Name = "gw_in", .FeatureClass = pFC}
        pMap.AddLayer(pLayer)
        CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap = pMap
        Dim sKml As String = Path.Combine(m_Folder, "gw.kml")
        ' bLoseData clears the layer's feature class between Next and Finish, so only the export
        ' step meets the missing data. The class is restored after the wizard is disposed, so the
        ' next run finds it again.
        Dim export = Sub(bLoseData As Boolean)
                         Using wiz As New JalneVik.ExportToGoogleWizard
                             wiz.Show()
                             wiz.NameBox.Text = "doc" : wiz.DescriptionBox.Text = "desc" : wiz.txtResult.Text = sKml : wiz.PrecisionBox.Text = "6"
                             wiz.AllOption.Checked = True
                             wiz.MainWizard.cmdNext.PerformClick()
                             If bLoseData Then pLayer.FeatureClass = Nothing
                             wiz.MainWizard.cmdFinish.PerformClick()
                         End Using
                         pLayer.FeatureClass = pFC
                     End Sub
        ' WhileModal closes any modal form that appears during the failed export, so the error
        ' message cannot block the test.
        JobData.WhileModal(Sub(f) f.Close(), Sub() export(True))
        ' The failed export closed its file: what it wrote is a whole document, with no placemark.
        Assert.Equal(0, XDocument.Load(sKml).Descendants().Count(Function(e) e.Name.LocalName = "Placemark"))
        ' The second run writes to the same path. It can only succeed if the failed run released
        ' its file handle.
        JobData.WhileModal(Sub(f) f.Close(), Sub() export(False))
        Assert.Equal(2, XDocument.Load(sKml).Descendants().Count(Function(e) e.Name.LocalName = "Placemark"))
    End Sub

#Region "KML import"
    ''' <summary>
    ''' A KML document whose Schema carries only an id (valid KML), then a placemark: the traversal goes
    ''' on past the schema and reaches the placemark.
    ''' </summary>
    <Fact>
    Public Sub KmlImportGoesOnPastASchemaWithOnlyAnId()
        ' Element and attribute names, and the coordinate separator, as the import reads them.
        Dim R = Function(i As Integer) ResourceLoader.GetResString(i)
        Dim doc As New Xml.XmlDocument
        ' The document has an empty element with a single id attribute. After it comes a
        ' three-level nest whose innermost text is 10 and 50 joined by the resource separator.
        doc.LoadXml(String.Format("<kml><{0} {1}=""s1""/><{2}><{3}><{4}>10{5}50</{4}></{3}></{2}></kml>", R(75608), R(75428), R(75709), R(246551), R(247343), R(66455)))
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using wiz As New JalneVik.ImportFromGoogleWizard
            ' The name table and namespace as ImportFileAndLayers sets them before the traversal.
            wiz.GetType().GetField("m_xmlTable", flags).SetValue(wiz, doc.NameTable)
            ' TraverseNodes relies on these two fields being set first, as ImportFileAndLayers
            ' does before calling it.
            wiz.GetType().GetField("m_defaultNS", flags).SetValue(wiz, doc.DocumentElement.NamespaceURI)
            ' The traversal starts at the root and writes output classes into the test folder. It
            ' must return True rather than stop at the id-only element.
            Assert.True(CBool(wiz.GetType().GetMethod("TraverseNodes", flags).Invoke(wiz, New Object() {doc.DocumentElement, m_Folder, R(127645)})))
            ' The placemark got its output class, keyed by folder, geometry and style.
            Assert.Single(CType(wiz.GetType().GetField("m_Placemarks", flags).GetValue(wiz), Dictionary(Of String, IFeatureClass)))
        End Using
    End Sub

    ''' <summary>
    ''' A placemark's decimal value as KML writes it ("1.5") on a system whose locale has a comma decimal
    ''' mark: the import writes 1.5 into the double field.
    ''' </summary>
    <Fact>
    Public Sub KmlImportReadsADecimalValueWithItsPointUnderACommaLocale()
        ' The output class starts with no rows and one double field, so Single below sees only the
        ' inserted placemark.
        Dim pOut As IFeatureClass = MakeClass(Out("kml_dec"), Pt, "DVAL:D", False)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using wiz As New JalneVik.ImportFromGoogleWizard
            ' The point as the import reads a Point element: a collection of its coordinates.
            Dim pPoints As IPointCollection = New Multipoint
            pPoints.AddPoint(FeatureClassBuilder2.NewPoint(10, 50))
            ' The value, and its field typed double as CreateOutputFC leaves the schema's fields.
            Dim values As New Dictionary(Of String, String) From {{"depth", "1.5"}}
            ' The field spec combines two resource texts with the target field name DVAL.
            Dim fields As New Dictionary(Of String, String) From {{"depth", ResourceLoader.GetResString(76154) & ResourceLoader.GetResString(63065) & "DVAL"}}
            Dim previous As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            ' fr-FR uses a comma as its decimal mark, so parsing "1.5" under this culture would
            ' not give 1.5.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
            Try
                wiz.GetType().GetMethod("InsertPlacemark", flags).Invoke(wiz, New Object() {pOut, ResourceLoader.GetResString(16459), "p", "", pPoints, values, fields})
            Finally
                ' The thread's culture is restored even if the invoke throws, so later tests on
                ' the same thread are unaffected.
                Threading.Thread.CurrentThread.CurrentCulture = previous
            End Try
        End Using
        ' The stored value must be exactly 1.5, not 15 and not a failed conversion.
        Assert.Equal(1.5, CDbl(Val(Feats(pOut).Single(), "DVAL")))
    End Sub
#End Region

End Class
