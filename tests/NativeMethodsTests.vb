Imports System.IO
Imports System.Windows.Forms
Imports App
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' The NativeMethods answers the jobs rest on: the class type an API method checks its input
''' against, the default tolerance and the units a wizard shows, the spatial reference checks of the
''' tools, and the key filter of the wizards' number boxes.
''' </summary>
Public Class NativeMethodsTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so each test gets a fresh folder
    ''' under the temp directory.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "nmt_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The folder must exist before OpenClass writes into it.
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>Writes one shape as a shapefile named name (with the .prj text given) and opens it through the workspace factory.</summary>
    Private Function OpenClass(ByVal name As String, ByVal type As ShapeType, ByVal wkt As String, Optional ByVal prj As String = Nothing) As IFeatureClass
        ' The file gets one 10-character NAME field. When prj is given, it becomes the shapefile's
        ' projection text.
        Dim options As New Shapefiles.Writers.ShapefileWriterOptions(type, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfCharacterField("NAME", 10)}) With {.Projection = prj}
        Using writer = Shapefile.OpenWrite(Path.Combine(m_Folder, name & ".shp"), options)
            ' The geometry is read from WKT, so each test states its shape literally.
            writer.Geometry = New NetTopologySuite.IO.WKTReader().Read(wkt)
            writer.Fields(0).Value = name
            writer.Write()
        End Using
        ' Opening the folder through the ArcObjects shapefile factory gives the IFeatureClass the
        ' tested methods take. The class name is the file name without .shp.
        Return CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass(name)
    End Function

    ''' <summary>A projected system on a given geographic system, measured in the named unit.</summary>
    Private Class Projected
        Implements IProjectedCoordinateSystem, ILinearUnit
        ''' <summary>
        ''' The code, geographic system and unit name are set at construction and only read back
        ''' afterwards.
        ''' </summary>
        Private ReadOnly m_Gcs As IGeographicCoordinateSystem, m_Unit As String, m_Code As Integer
        Public Sub New(ByVal code As Integer, ByVal gcs As IGeographicCoordinateSystem, ByVal unit As String)
            m_Code = code : m_Gcs = gcs : m_Unit = unit
        End Sub
        ''' <summary>
        ''' The coordinate unit is this object itself, so a unit lookup reads UnitName.
        ''' </summary>
        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property UnitName As String Implements ILinearUnit.Name
            Get
                Return m_Unit
            End Get
        End Property
        Public ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem Implements IProjectedCoordinateSystem.GeographicCoordinateSystem
            Get
                Return m_Gcs
            End Get
        End Property
        ''' <summary>
        ''' Name defaults to "Projected" and can be set.
        ''' </summary>
        Public Property Name As String = "Projected" Implements ISpatialReference.Name
        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
            Get
                Return m_Code
            End Get
        End Property
        Public ReadOnly Property HasXYPrecision As Boolean = True Implements ISpatialReference.HasXYPrecision
        ''' <summary>
        ''' Z and M precision stay False, while XY precision is True.
        ''' </summary>
        Public ReadOnly Property HasZPrecision As Boolean Implements ISpatialReference.HasZPrecision
        Public ReadOnly Property HasMPrecision As Boolean Implements ISpatialReference.HasMPrecision
        ''' <summary>
        ''' These setters do nothing, so any domain or origin set on the stub is dropped.
        ''' </summary>
        Public Sub SetDomain(XMin As Double, XMax As Double, YMin As Double, YMax As Double) Implements ISpatialReference.SetDomain
        End Sub
        Public Sub SetZDomain(outZMin As Double, outZMax As Double) Implements ISpatialReference.SetZDomain
        End Sub
        Public Sub SetMDomain(outMMin As Double, outMMax As Double) Implements ISpatialReference.SetMDomain
        End Sub
        Public Sub SetFalseOriginAndUnits(falseX As Double, falseY As Double, xyUnits As Double) Implements ISpatialReference.SetFalseOriginAndUnits
        End Sub
    End Class

    <Fact>
    Public Sub ClassTypeNamesPointPolylineAndPolygonClassesByTheIdsTheApiMethodsCompare()
        Dim points = OpenClass("pts", ShapeType.Point, "POINT(1 2)")
        Dim lines = OpenClass("lns", ShapeType.PolyLine, "LINESTRING(0 0, 5 5)")
        Dim polygons = OpenClass("pgs", ShapeType.Polygon, "POLYGON((0 0, 0 4, 4 4, 0 0))")

        ' The three class-type methods each return a resource string for the geometry: point,
        ' polyline or polygon.
        Assert.Equal(ResourceLoader.GetString(16459), NativeMethods.GetClassType(points))
        Assert.Equal(ResourceLoader.GetString(9338), NativeMethods.GetFCType(lines))
        Assert.Equal(ResourceLoader.GetString(9171), NativeMethods.GeometryType(polygons))
        ' CYVOVOCore compares GetGeometryType with the esriGeometryType names.
        Assert.Equal("esriGeometryPolygon", NativeMethods.GetGeometryType(polygons))
        ' A line class counts as a polyline and not as a polygon.
        Assert.True(NativeMethods.IsPolyline(lines))
        Assert.False(NativeMethods.HasPolygonGeometry(lines))
    End Sub

    <Fact>
    Public Sub DefaultToleranceIsTheClassXYToleranceAndUnitsFollowTheCoordinateSystem()
        Dim polygons = OpenClass("tol", ShapeType.Polygon, "POLYGON((0 0, 0 4, 4 4, 0 0))")
        ' The tolerance is set on the class's own spatial reference, and both methods below read
        ' back 0.25 from there.
        CType(CType(polygons, IGeoDataset).SpatialReference, ISpatialReferenceTolerance).XYTolerance = 0.25
        Assert.Equal(0.25, NativeMethods.XYTolerance(polygons))
        Assert.Equal(0.25, NativeMethods.GetDefaultFuzzyTolerance(polygons))

        Dim wgs = New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
        ' The geographic system reports Degree. The stub's unit name passes through unchanged, and
        ' an unknown system gives an empty string.
        Assert.Equal("Degree", NativeMethods.GetUnits(wgs))
        Assert.Equal("Foot_US", NativeMethods.GetUnits(New Projected(2227, wgs, "Foot_US")))
        Assert.Equal(String.Empty, NativeMethods.GetUnits(New UnknownCoordinateSystem))
    End Sub

    <Fact>
    Public Sub SpatialReferencesCompareByCoordinateSystemAndProjectOnTheSameDatum()
        Dim env As New SpatialReferenceEnvironment()
        Dim wgs = env.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
        ' A second geographic system is built from another factory code.
        Dim otherGcs = env.CreateGeographicCoordinateSystem(4269)
        ' The stub projected system sits on the same geographic system as wgs.
        Dim utm As New Projected(32633, wgs, "Meter")

        ' Two systems built from the same type compare equal, even though they are separate
        ' objects.
        Assert.True(NativeMethods.CompareSpatialReferences(wgs, env.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)))
        Assert.False(NativeMethods.CompareSpatialReferences(wgs, otherGcs))
        ' A geographic system and a projected system built on it compare unequal.
        Assert.False(NativeMethods.CompareSpatialReferences(wgs, utm))
        Assert.False(NativeMethods.CompareSpatialReferences(wgs, New UnknownCoordinateSystem))
        ' Two unknown systems compare equal, while an unknown one and a known one do not.
        Assert.True(NativeMethods.CompareSpatialReferences(New UnknownCoordinateSystem, New UnknownCoordinateSystem))
        ' Projecting needs no datum transformation only on the same geographic system.
        Assert.True(NativeMethods.CanProject(utm, wgs))
        ' The projected stub cannot be projected to the other geographic system.
        Assert.False(NativeMethods.CanProject(utm, otherGcs))
    End Sub

    <Fact>
    Public Sub NumericKeyFilterRefusesLettersASecondSeparatorAndAMisplacedMinus()
        ' sep is the first character of the separator that GetSepSmbl returns.
        Dim sep As Char = NativeMethods.GetSepSmbl()(0)
        Using box As New TextBox With {.Text = "12"}
            ' The caret sits at the end of "12". The filter returns True for a key it refuses.
            box.SelectionStart = 2
            ' Worked: a letter is refused, while a digit, the backspace character (ChrW(8)) and
            ' the first separator pass. A minus at position 2 is refused even when negatives are
            ' allowed.
            Assert.True(NativeMethods.FilterNumericKey(box, "a"c, False))
            Assert.False(NativeMethods.FilterNumericKey(box, "3"c, False))
            Assert.False(NativeMethods.FilterNumericKey(box, ChrW(8), False))
            Assert.False(NativeMethods.FilterNumericKey(box, sep, False))
            Assert.True(NativeMethods.FilterNumericKey(box, "-"c, True))
            ' The text now holds one separator and the caret is at 0. A second separator is
            ' refused, and a minus at the start passes only when the last argument allows
            ' negatives.
            box.Text = "1" & sep & "5" : box.SelectionStart = 0
            Assert.True(NativeMethods.FilterNumericKey(box, sep, False))
            Assert.False(NativeMethods.FilterNumericKey(box, "-"c, True))
            Assert.True(NativeMethods.FilterNumericKey(box, "-"c, False))
            ' The integer filter refuses the separator outright.
            Assert.True(NativeMethods.FilterIntegerKey(box, sep))
        End Using
    End Sub

    <Fact>
    Public Sub KmlOfTheGoogleEarthToolGivesAPointLayerAnIconStyleItsPlacemarksName()
        Dim points = OpenClass("kp", ShapeType.Point, "POINT(10 50)")
        ' The point layer's settings as the tool's Execute builds them.
        Dim settings As New NativeMethods.LayerSettings With {.layerName = "kp", .layerType = JalneVik.LORBEVANGlobals88.kPoint_CV, .bLabel = True, .labelScale = 2, .styleDictionary = New Dictionary(Of String, String) From {
            {JalneVik.LORBEVANGlobals88.kDefault_CV, JalneVik.LORBEVANGlobals88.kProject_CV},
            {JalneVik.LORBEVANGlobals88.kProject_CV, "ffff0000" & JalneVik.LORBEVANGlobals88.kComma1 & "ff808080" & JalneVik.LORBEVANGlobals88.kComma1 & "1"}}}
        ' The .kml extension makes the writer produce plain KML.
        Dim sKml As String = Path.Combine(m_Folder, "kp.kml")
        ' bCreateKml is a private instance method, so it is reached through reflection. It is
        ' invoked on a new exporter with the class, the path, the settings and 6.
        Dim writer = GetType(JalneVik.LORBEVANExportToGoogleEarth).GetMethod("bCreateKml", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(CBool(writer.Invoke(New JalneVik.LORBEVANExportToGoogleEarth(), New Object() {points, sKml, settings, 6})))
        Dim kml = XDocument.Load(sKml).Descendants()
        ' A placemark's styleUrl must name each IconStyle's parent Style id, prefixed with #.
        ' Comparing the arrays checks both the count and the order.
        Dim iconStyles = kml.Where(Function(e) e.Name.LocalName = "IconStyle").Select(Function(e) "#" & e.Parent.Attribute("id").Value)
        Assert.Equal(iconStyles.ToArray(), kml.Where(Function(e) e.Name.LocalName = "styleUrl").Select(Function(e) e.Value).ToArray())
        ' The label box and scale reach the style the placemarks name.
        Assert.Equal("2", kml.Single(Function(e) e.Name.LocalName = "IconStyle").Parent.Elements().Single(Function(e) e.Name.LocalName = "LabelStyle").Value)
    End Sub

    ''' <summary>The tool's .kmz output is an archive holding the layer's KML, not a KML under that name.</summary>
    <Fact>
    Public Sub KmzOfTheGoogleEarthToolIsAnArchiveOfItsKml()
        Dim points = OpenClass("kz", ShapeType.Point, "POINT(10 50)")
        Dim settings As New NativeMethods.LayerSettings With {.layerName = "kz", .layerType = JalneVik.LORBEVANGlobals88.kPoint_CV}
        ' The .kmz extension makes the same writer produce an archive.
        Dim sKmz As String = Path.Combine(m_Folder, "kz.kmz")
        Dim writer = GetType(JalneVik.LORBEVANExportToGoogleEarth).GetMethod("bCreateKml", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(CBool(writer.Invoke(New JalneVik.LORBEVANExportToGoogleEarth(), New Object() {points, sKmz, settings, 6})))
        ' The archive is read with the ArcObjects ZipArchive. Its first entry is named after the
        ' layer, with an upper-case KML extension.
        Dim zip As New ESRI.ArcGIS.esriSystem.ZipArchive
        zip.OpenArchive(sKmz)
        Assert.Equal("kz.KML", zip.GetFileNames().Next())
        ' The archive is closed after reading so the file is released.
        zip.CloseArchive()
    End Sub

    ''' <summary>The tool's height relative to the ground from a field: each placemark is raised by its feature's value.</summary>
    <Fact>
    Public Sub KmlOfTheGoogleEarthToolTakesHeightsFromTheChosenField()
        ' A point at (10, 50) whose H field holds 12.
        Dim points = JobData.MakeClass(Path.Combine(m_Folder, "kh.shp"), ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint, "H:D", False, JobData.Row({10.0, 50.0}, 12.0))
        ' Z is taken from field H, and the altitude is relative to the ground.
        Dim settings As New NativeMethods.LayerSettings With {.layerName = "kh", .layerType = JalneVik.LORBEVANGlobals88.kPoint_CV, .layerZFrom = JalneVik.LORBEVANGlobals88.kRelativeC_CV, .layerZValue = "H", .settingAltitude = JalneVik.LORBEVANGlobals88.kRelativeToGround_CV}
        Dim sKml As String = Path.Combine(m_Folder, "kh.kml")
        Dim writer = GetType(JalneVik.LORBEVANExportToGoogleEarth).GetMethod("bCreateKml", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(CBool(writer.Invoke(New JalneVik.LORBEVANExportToGoogleEarth(), New Object() {points, sKml, settings, 6})))
        ' The coordinates hold longitude, latitude and the field's 12.
        Assert.Equal("10,50,12", XDocument.Load(sKml).Descendants().Single(Function(e) e.Name.LocalName = "coordinates").Value)
    End Sub

    ''' <summary>The tool's height unit: a KML altitude is in metres, so heights in feet are converted.</summary>
    <Fact>
    Public Sub KmlOfTheGoogleEarthToolWritesHeightsInFeetAsMetres()
        ' A Z-enabled point with its own Z of 100.
        Dim points = JobData.MakeClass(Path.Combine(m_Folder, "kf.shp"), ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint, "H:D", True, JobData.Row({10.0, 50.0, 100.0}, 0.0))
        Dim writer = GetType(JalneVik.LORBEVANExportToGoogleEarth).GetMethod("bCreateKml", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Worked: in feet, (100 + 10) × 0.3048 = 33.528 m. In metres, the sum 110 is written as it
        ' stands.
        For Each unitAndZ In {(JalneVik.LORBEVANGlobals88.kFt_CV, "10,50,33.528"), (JalneVik.LORBEVANGlobals88.kMeters_CV, "10,50,110")}
            ' The layer's own Z raised by a constant 10, in the unit chosen.
            Dim settings As New NativeMethods.LayerSettings With {.layerName = "kf", .layerType = JalneVik.LORBEVANGlobals88.kPoint_CV, .hasZ = True, .layerZFrom = JalneVik.LORBEVANGlobals88.kAbsoluteC_CV, .layerZValue = "10", .layerZUnits = unitAndZ.Item1, .settingAltitude = JalneVik.LORBEVANGlobals88.kAbsolute_CV}
            ' Both passes write the same file, and each is loaded and checked before the next pass
            ' overwrites it.
            Dim sKml As String = Path.Combine(m_Folder, "kf.kml")
            Assert.True(CBool(writer.Invoke(New JalneVik.LORBEVANExportToGoogleEarth(), New Object() {points, sKml, settings, 6})))
            Assert.Equal(unitAndZ.Item2, XDocument.Load(sKml).Descendants().Single(Function(e) e.Name.LocalName = "coordinates").Value)
        Next
    End Sub

    ''' <summary>A layer in a projected system (UTM 33N, as gdal writes its .prj) goes on to the KML in degrees.</summary>
    <Fact>
    Public Sub KmlOfTheGoogleEarthToolProjectsAProjectedLayerToGeographicCoordinates()
        ' The .prj text puts the central meridian at 15, with a false easting of 500000 and metres
        ' as the unit.
        Const utm As String = "PROJCS[""WGS_1984_UTM_Zone_33N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",15.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]"
        ' At easting 500000 the point sits on the central meridian.
        Dim points = OpenClass("ku", ShapeType.Point, "POINT(500000 4649776)", utm)
        Dim sr = CType(points, IGeoDataset).SpatialReference
        ' Execute goes on (not unknown) and projects on the same datum; layers sharing the .prj are one reference.
        Assert.IsAssignableFrom(Of IProjectedCoordinateSystem)(sr)
        ' PrjVerify is True for this projected reference against the geographic system built here.
        Assert.True(NativeMethods.PrjVerify(sr, New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(4326)))
        ' A second class written with the same .prj text gives a reference judged to be the same.
        Assert.True(NativeMethods.IsSameSpatialReference(sr, CType(OpenClass("ku2", ShapeType.Point, "POINT(0 0)", utm), IGeoDataset).SpatialReference))
        ' spatialReference together with kProject_CV has the writer project the layer before
        ' writing.
        Dim settings As New NativeMethods.LayerSettings With {.layerName = "ku", .layerType = JalneVik.LORBEVANGlobals88.kPoint_CV, .spatialReference = sr, .projectionType = JalneVik.LORBEVANGlobals88.kProject_CV}
        Dim sKml As String = Path.Combine(m_Folder, "ku.kml")
        Dim writer = GetType(JalneVik.LORBEVANExportToGoogleEarth).GetMethod("bCreateKml", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(CBool(writer.Invoke(New JalneVik.LORBEVANExportToGoogleEarth(), New Object() {points, sKml, settings, 6})))
        ' The values are parsed with the invariant culture because KML writes a point as the
        ' decimal mark, whatever the machine's locale.
        Dim xyz = XDocument.Load(sKml).Descendants().Single(Function(e) e.Name.LocalName = "coordinates").Value.Split(","c).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()
        ' Longitude 15 comes from the central meridian, and the northing 4649776 gives latitude 42
        ' to three decimals.
        Assert.Equal(15.0, xyz(0), 4)
        Assert.Equal(42.0, xyz(1), 3)
    End Sub

End Class
