Imports System.IO
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' The start's tool path, as the host's toolbox runs it: `tools` lists the factory's tool names and
''' `tool NAME value...` runs one tool on the two shapefiles made for the start and prints its messages.
''' </summary>
Public Class StartTests

    ''' <summary>The two shapefiles the README's start command opens: three points and two polylines.</summary>
    Public Shared ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "arcmap-start")

    Private Shared Sub WriteStartData()
        Directory.CreateDirectory(DataFolder)
        Dim wkt As New NetTopologySuite.IO.WKTReader()
        For Each shape In {New With {.Name = "points", .Type = ShapeType.Point, .Wkt = {"POINT(0 0)", "POINT(10 0)", "POINT(5 8)"}},
                           New With {.Name = "lines", .Type = ShapeType.PolyLine, .Wkt = {"LINESTRING(0 0, 10 10)", "LINESTRING(0 10, 10 0)"}}}
            Dim options As New Shapefiles.Writers.ShapefileWriterOptions(shape.Type, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfNumericInt32Field("ID")})
            Using writer = Shapefile.OpenWrite(Path.Combine(DataFolder, shape.Name & ".shp"), options)
                For i = 0 To shape.Wkt.Length - 1
                    writer.Geometry = wkt.Read(shape.Wkt(i))
                    writer.Fields(0).Value = i + 1
                    writer.Write()
                Next
            End Using
        Next
    End Sub

    Private Shared Function Run(ByVal ParamArray args() As String) As String()
        Dim out As New StringWriter()
        Dim previous = Console.Out
        Console.SetOut(out)
        Try
            ArcMap.Program.Main(args)
        Finally
            Console.SetOut(previous)
        End Try
        Return out.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub ToolsListsTheFactoryToolsAndAToolRunPrintsItsMessages()
        WriteStartData()
        Dim names = Run("tools")
        Assert.Contains("PointCoordinates", names)
        Dim factory = CType(New JalneVik.LORBEVANFactory(), ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory)
        Assert.Equal(CType(factory.GetFunctionNames(), ESRI.ArcGIS.esriSystem.IArray).Count, names.Length)
        Dim copy = Path.Combine(DataFolder, "run_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(copy)
        For Each f In Directory.GetFiles(DataFolder, "points.*")
            File.Copy(f, Path.Combine(copy, Path.GetFileName(f)))
        Next
        Dim printed = Run("tool", "PointCoordinates", Path.Combine(copy, "points.shp"))
        Assert.Equal({"Executing: PointCoordinates " & Path.Combine(copy, "points.shp"), "Succeeded."}, {printed.First(), printed.Last()})
        Directory.Delete(copy, True)
    End Sub
End Class
