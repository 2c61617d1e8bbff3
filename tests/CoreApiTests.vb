Imports System.IO
Imports App
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' The public API classes ETGWCore and CYVOVOCore: their input checks run before the licence gate,
''' and with no key the gate refuses, so no output is written.
''' </summary>
Public Class CoreApiTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "core_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
        ' The extension fills its start-up tables when it starts, so the key check is the gate.
        LookupTables.Initialize()
        LookupTables.acm()
    End Sub

    ''' <summary>Writes a one-feature shapefile of the given type and opens it as a feature class.</summary>
    Private Function InputClass(ByVal sName As String, ByVal type As ShapeType, ByVal sWkt As String) As IFeatureClass
        Dim options As New Shapefiles.Writers.ShapefileWriterOptions(type, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfCharacterField("NAME", 10)})
        Using writer = Shapefile.OpenWrite(Path.Combine(m_Folder, sName & ".shp"), options)
            writer.Geometry = New NetTopologySuite.IO.WKTReader().Read(sWkt)
            writer.Fields(0).Value = sName
            writer.Write()
        End Using
        Return CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass(sName)
    End Function

    ''' <summary>Runs the call and returns what it added to the run log.</summary>
    Private Function LogOf(ByVal run As Action) As String
        Dim lStart As Long = If(File.Exists(DialogHelper.LogPath), New FileInfo(DialogHelper.LogPath).Length, 0)
        run()
        Using reader As New StreamReader(DialogHelper.LogPath)
            reader.BaseStream.Seek(lStart, SeekOrigin.Begin)
            Return reader.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub GatedMethodAcceptsPolygonsThenRefusesWithNoKeyAndWritesNoOutput()
        Dim pInFC = InputClass("parcels", ShapeType.Polygon, "POLYGON((0 0, 0 10, 10 10, 10 0, 0 0))")
        Dim sOut = Path.Combine(m_Folder, "uniform.shp")
        Dim pOutFC As IFeatureClass = Nothing

        Dim sLog = LogOf(Sub() pOutFC = New JalneVik.ETGWCore().UniformPointsInPolygons(pInFC, sOut, "Random", 5))

        Assert.Null(pOutFC)
        Assert.False(File.Exists(sOut))
        Assert.DoesNotContain("geometry type must be Polygon", sLog)
        Assert.Contains("No license available.", sLog)
    End Sub

    <Fact>
    Public Sub ClipByAPointClassIsRefusedWithItsMessageBeforeTheGate()
        Dim pInFC = InputClass("roads", ShapeType.PolyLine, "LINESTRING(0 0, 10 10)")
        Dim pClipFC = InputClass("wells", ShapeType.Point, "POINT(5 5)")
        Dim pOutFC As IFeatureClass = Nothing

        Dim sLog = LogOf(Sub() pOutFC = New JalneVik.CYVOVOCore().ClipSingle(pInFC, pClipFC, Path.Combine(m_Folder, "clip.shp"), 0))

        Assert.Null(pOutFC)
        Assert.Contains(ResourceLoader.GetMessage(50250) & ": " & ResourceLoader.GetMessage(56249), sLog)
        Assert.DoesNotContain(ResourceLoader.GetMessage(54021), sLog)
    End Sub

    <Fact>
    Public Sub StationLinesOfAnUnknownModeFallBackToAFixedLengthThatMustBePositive()
        Dim pInFC = InputClass("streams", ShapeType.PolyLine, "LINESTRING(0 0, 10 0)")
        Dim sOut = Path.Combine(m_Folder, "stations.shp")
        Dim pOutFC As IFeatureClass = Nothing

        Dim sLog = LogOf(Sub() pOutFC = New JalneVik.CYVOVOCore().CreateStationLines(pInFC, sOut, 5, ResourceLoader.GetString(55820), "Along"))

        Assert.Null(pOutFC)
        Assert.False(File.Exists(sOut))
        Assert.Contains(ResourceLoader.GetString(56061), sLog)
        Assert.Contains("Invalid Offset Length", sLog)
        Assert.DoesNotContain(ResourceLoader.GetString(54021), sLog)
    End Sub

End Class
