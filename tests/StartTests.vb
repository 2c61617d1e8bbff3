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

    ''' <summary>
    ''' The start's main window: an event of a control that throws, raised by the message loop (a focus
    ''' message), shows the error in a message, and the window stays open.
    ''' </summary>
    <Fact>
    Public Sub AnErrorInAFormsEventIsShownAndTheStartKeepsRunning()
        Dim shown As New List(Of String)
        Dim stillOpen As Boolean
        Dim box As New TextBox
        AddHandler box.GotFocus, Sub() Throw New InvalidCastException("an edit that fails")
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                        shown.Add(f.Text) : f.Close()
                                    Next
                                End Sub
        Dim script As New Timer With {.Interval = 300}
        AddHandler script.Tick, Sub()
                                    script.Stop()
                                    Dim win = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Visible AndAlso Not f.Modal AndAlso f.Text = "ArcMap")
                                    win.Controls.Add(box)
                                    box.Focus()
                                    stillOpen = Not win.IsDisposed AndAlso win.Visible
                                    If win.IsDisposed Then Return
                                    ' The embedded panel is the extension's one, which later tests embed again: kept out of the closing.
                                    Dim bar = win.Controls.OfType(Of FlowLayoutPanel)().Single()
                                    For Each c In bar.Controls.Cast(Of Control)().Where(Function(k) Not TypeOf k Is Button AndAlso Not TypeOf k Is Label).ToList()
                                        bar.Controls.Remove(c)
                                    Next
                                    win.Close()
                                End Sub
        answer.Start() : script.Start()
        Try
            Assert.Equal(0, ArcMap.Program.Main({}))
        Finally
            answer.Stop()
            RemoveHandler Application.ThreadException, AddressOf ArcMap.Program.ShowError
        End Try
        Assert.Equal("ArcMap", Assert.Single(shown.Distinct()))
        Assert.True(stillOpen)
    End Sub
End Class
