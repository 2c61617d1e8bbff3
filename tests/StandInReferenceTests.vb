Imports System.IO
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Xunit

''' <summary>
''' The host stand-in's references as the jobs meet them: a system chosen from a .prj in the
''' reference chooser or given as a tool's coordinate-system value, and the default XY tolerance.
''' </summary>
Public Class StandInReferenceTests

    Private ReadOnly m_Folder As String = NewFolder("sir")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>Five points about 10 m apart in WGS 84 triangulate: the tolerance is 0.001 m in degrees, not 0.001 degrees.</summary>
    <Fact>
    Public Sub BuildPolygonZTinTriangulatesPointsTenMetresApartInWgs84()
        Dim pIn As IFeatureClass = MakeClassIn(Wgs84, Out("pts"), Pt, "VAL:D", True, Row({500000, 4649776, 1}, 1.0), Row({500010, 4649776, 2}, 2.0),
                                               Row({500010, 4649786, 3}, 3.0), Row({500000, 4649786, 4}, 4.0), Row({500005, 4649781, 5}, 5.0))
        Dim sMsg As String = ""
        ' The builder the wizard and the tool call (BuildPolyTIN_Tool_Execute_GP_Version, MakeTinPolygons).
        Dim pOut As IFeatureClass = AppPaths.BuildPolygonZTIN(pIn, Out("tin"), "VAL", 315, 45, sMsg)
        Assert.True(pOut IsNot Nothing, sMsg)
        Assert.Equal(4, Feats(pOut).Count)
    End Sub

    ''' <summary>PointGrid's chooser answered with a UTM .prj: the WGS 84 layer's extent is converted and the grid written in UTM with that .prj.</summary>
    <Fact>
    Public Sub PointGridWritesItsGridInTheSystemOfAPrjImportedInTheChooser()
        Dim app As New AppRef
        AppContext.MxApplication = app
        CType(app.Document, IMxDocument).FocusMap.AddLayer(New FeatureLayer With {.Name = "area", .FeatureClass = MakeClassIn(Wgs84, Out("area"), Pg, "ID:I", False, Row({500000, 4649776, 500000, 4650776, 501000, 4650776, 501000, 4649776, 500000, 4649776}, 1))})
        Dim sPrj As String = Path.ChangeExtension(Out("utm"), ".prj")
        MakeClassIn(Utm33N, Out("utm"), Pt, "ID:I", False, Row({500000, 4649776}, 1))
        Dim info As New AppContext.DatasetNameInfo
        Assert.True(AppContext.SetDatasetName(Out("grid"), info))
        WhileModal(Sub(f)
                       ' The chooser: the .prj typed in its box (as Import... fills it), then OK; any other form closed.
                       Dim box As TextBox = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                       If box IsNot Nothing Then box.Text = sPrj
                       If f.Text = "Spatial Reference Properties" Then f.DialogResult = DialogResult.OK Else f.Close()
                   End Sub,
                   Sub()
                       Using wiz As New JalneVik.PointGridWizard
                           wiz.Show()
                           GetType(JalneVik.PointGridWizard).GetField("pGxDSFull", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(wiz, info)
                           wiz.txtResult.Text = info.fullName
                           wiz.cmbLay.SelectedItem = "area"
                           wiz.MainWizard.cmdNext.PerformClick()
                           wiz.OutputCsButton.PerformClick()
                           ' The extent in the chosen system's unit, as the output option shows it.
                           wiz.OutputOption.PerformClick()
                           wiz.XMinTextBox.Text = "500000" : wiz.XMaxTextBox.Text = "501000"
                           wiz.YMinTextBox.Text = "4649776" : wiz.YMaxTextBox.Text = "4650776"
                           wiz.CellXTextBox.Text = "500"
                           wiz.MainWizard.cmdNext.PerformClick()
                           wiz.MainWizard.cmdFinish.PerformClick()
                       End Using
                   End Sub)
        Dim pGrid As IFeatureClass = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass("grid")
        Assert.Equal(File.ReadAllText(sPrj), File.ReadAllText(Path.ChangeExtension(Out("grid"), ".prj")))
        Dim pts = Feats(pGrid).Select(Function(g) CType(g.Shape, IPoint)).ToList()
        Assert.NotEmpty(pts)
        Assert.All(pts, Sub(p) Assert.True(Math.Abs(p.X - 500500) < 600 AndAlso Math.Abs(p.Y - 4650276) < 600, p.X & " " & p.Y))
    End Sub

    ''' <summary>
    ''' CalculateLength from the start with a .prj path as its coordinate system: UTM over a WGS 84 layer passes its check and
    ''' measures in metres; a mistyped path or a system's name is refused by name and nothing is measured.
    ''' </summary>
    <Fact>
    Public Sub CalculateLengthTakesAPrjPathAsItsCoordinateSystem()
        MakeClassIn(Wgs84, Out("l"), Ln, "ID:I", False, Row({500000, 4649776, 500800, 4649776}, 1))
        MakeClassIn(Utm33N, Out("u"), Pt, "ID:I", False, Row({500000, 4649776}, 1))
        Dim run = Function(sSR As String, sField As String) As String()
                      Dim sw As New StringWriter(), previous = Console.Out
                      Console.SetOut(sw)
                      Try
                          ArcMap.Program.Main({"tool", "CalculateLength", Out("l"), sSR, "", sField})
                      Finally
                          Console.SetOut(previous)
                      End Try
                      Return sw.ToString().Trim().Split(ControlChars.Lf).Select(Function(x) x.Trim()).ToArray()
                  End Function
        Assert.Equal("Succeeded.", run(Path.ChangeExtension(Out("u"), ".prj"), "LEN").Last())
        ' The 800 m line is measured in UTM, not in the layer's degrees.
        Assert.Equal(800.0, CDbl(Val(Feats(FieldHelper.GetFCFromPath(Out("l"))).Single(), "LEN")), 2)
        For Each sBad In {Path.ChangeExtension(Out("v"), ".prj"), "WGS 1984 UTM Zone 33N"}
            Dim lines As String() = run(sBad, "LEN2")
            Assert.Contains(lines, Function(x) x.StartsWith("ERROR") AndAlso x.EndsWith(sBad))
            Assert.Equal("Failed to execute (CalculateLength).", lines.Last())
        Next
        Assert.True(FieldHelper.GetFCFromPath(Out("l")).FindField("LEN2") < 0)
    End Sub

End Class
