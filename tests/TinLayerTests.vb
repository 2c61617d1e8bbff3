Imports System.IO
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Xunit

''' <summary>
''' A host TIN (a folder) turned into 3D triangles: opened as the start opens a folder argument, through
''' the ESRITINToPolygonZ wizard and the EsriTINToPolygonZ tool behind its licence gate.
''' </summary>
Public Class TinLayerTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = JobData.NewFolder("tinlayer")
    Private ReadOnly m_Tin As String = Path.Combine(m_Folder, "square")

    ''' <summary>
    ''' The TIN folder "square": the corners of a 10 x 10 square on the plane z = x (slope 45, falling
    ''' to the west), two triangles sharing the diagonal, none masked. The files are written here in
    ''' the layout Tin.LoadWithProgress reads: big-endian, vertex ids from 1.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_Tin)
        ' Header: nodes, triangles, hull entries, 0, data triangles, data nodes, 0; z range, 0; x, y range; 8 ints.
        WriteBigEndian("tinn.adf", 4, 2, 4, 0, 2, 4, 0, 0.0F, 10.0F, 0.0F, 0.0, 0.0, 10.0, 10.0, 0, 0, 0, 0, 0, 0, 0, 0)
        WriteBigEndian("tinx.adf", 0.0, 0.0, 10.0, 0.0, 10.0, 10.0, 0.0, 10.0)
        WriteBigEndian("tinz.adf", 0.0F, 10.0F, 10.0F, 0.0F)
        WriteBigEndian("tript.adf", 1, 2, 3, 1, 3, 4)
        ' Each edge's twin half-edge (three a triangle, from 1); 0 on the hull.
        WriteBigEndian("trie.adf", 5, 0, 0, 0, 1, 0)
        ' Index and mask: a 25-int header, then the triangle record at word 56 (byte 112): one mask int for triangles 0 to 2, no bit set.
        Dim head As Object() = Enumerable.Repeat(Of Object)(0, 25).ToArray()
        WriteBigEndian("tinmsx.adf", head.Concat(New Object() {50, 6, 56, 10}).ToArray())
        WriteBigEndian("tinmsk.adf", head.Concat(New Object() {0, 2, 0, 0, 4, 1, 0, 2, 0}).ToArray())
        WriteBigEndian("hull.adf", 1, 2, 3, 4)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_Folder, True)
    End Sub

    Private Sub WriteBigEndian(ByVal sFile As String, ParamArray ByVal values As Object())
        Using w As New BinaryWriter(File.Create(Path.Combine(m_Tin, sFile)))
            For Each v As Object In values
                Dim b As Byte() = If(TypeOf v Is Double, BitConverter.GetBytes(CDbl(v)), If(TypeOf v Is Single, BitConverter.GetBytes(CSng(v)), BitConverter.GetBytes(CInt(v))))
                Array.Reverse(b)
                w.Write(b)
            Next
        End Using
    End Sub

    ''' <summary>Two triangles, each with slope 45, aspect 270 (west) and hillshade 218 under light from 315 at 45.</summary>
    Private Shared Sub AssertSquareTriangles(ByVal pFC As IFeatureClass)
        Dim fs = JobData.Feats(pFC)
        Assert.Equal(2, fs.Count)
        For Each f In fs
            Assert.True(CType(f.Shape, ESRI.ArcGIS.Geometry.IZAware).ZAware)
            Assert.Equal(45.0, CDbl(JobData.Val(f, "SLOPE")), 6)
            Assert.Equal(270.0, CDbl(JobData.Val(f, "ASPECT")), 6)
            Assert.Equal(218, CInt(JobData.Val(f, "HILLSHADE")))
        Next
    End Sub

    <Fact>
    Public Sub WizardListsTheStartsTinLayerAndItsFinishWritesTheTriangles()
        Dim app As New AppRef
        AppContext.MxApplication = app
        CType(app.Document, IMxDocument).FocusMap.AddLayer(ArcMap.Program.OpenLayer(m_Tin))
        ' The result form is modal; it is closed as soon as it shows.
        WhileModal(Sub(f) f.Close(),
                   Sub()
                       Using wiz As New JalneVik.ESRITINToPolygonZWizard
                           wiz.Show()
                           Assert.Equal({"square"}, wiz.cmbLay.Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                           wiz.cmbLay.SelectedIndex = 0
                           ' The output as the output button's dialog fills it.
                           Dim info As New AppContext.DatasetNameInfo
                           Assert.True(AppContext.SetDatasetName(Path.Combine(m_Folder, "tri.shp"), info))
                           GetType(JalneVik.ESRITINToPolygonZWizard).GetField("TinP", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(wiz, info)
                           wiz.txtResult.Text = info.fullName
                           wiz.Wizard1.cmdNext.PerformClick()
                           wiz.AzimuthBox.Text = "315"
                           wiz.AltitudeBox.Text = "45"
                           wiz.Wizard1.cmdFinish.PerformClick()
                       End Using
                   End Sub)
        AssertSquareTriangles(CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass("tri"))
    End Sub

    ''' <summary>
    ''' The tool validates a TIN layer value, made as the host makes it from its data type; then the work
    ''' its Execute does after the key check, with what it passes: the decoded layer's folder and defaults.
    ''' </summary>
    <Fact>
    Public Sub ToolTakesATinLayerAndItsWorkWritesTheTriangles()
        Dim tool As IGPFunction = New JalneVik.LORBEVANEsriTINToPolygonZ
        Dim params = tool.ParameterInfo
        Dim input = CType(params.Element(0), IGPParameter)
        CType(input, IGPParameterEdit).Value = input.DataType.CreateValue(m_Tin)
        CType(params.Element(1), IGPParameter).Value.SetAsText(Path.Combine(m_Folder, "tri.shp"))
        Dim messages = tool.Validate(params, True, New GPEnvironmentManager)
        For i = 0 To messages.Count - 1
            Assert.False(messages.GetMessage(i).IsError, messages.GetMessage(i).Description)
        Next

        Dim layer = CType(New GPUtilities().DecodeLayer(input.Value), ITinLayer)
        Dim ds = CType(layer.Dataset, IDataset)
        Dim sPath As String = String.Empty
        Dim pFC = AppPaths.CreateTinToPoly3D(Path.Combine(ds.Workspace.PathName, ds.BrowseName) & Path.DirectorySeparatorChar, CType(layer.Dataset, IGeoDataset).SpatialReference,
                                             Path.Combine(m_Folder, "tri.shp"), 315, 45, sPath)
        AssertSquareTriangles(pFC)
    End Sub

    ''' <summary>The square loaded by the engine and saved with Tin.writeTin in a folder of its own loads back from that folder, with the same triangles.</summary>
    <Fact>
    Public Sub ATinSavedByTheEngineLoadsBackFromItsFolder()
        Dim sCopy As String = Path.Combine(m_Folder, "copy") & Path.DirectorySeparatorChar
        Dim oTin As New JalneVik.Tin
        Assert.True(oTin.LoadWithProgress(m_Tin & Path.DirectorySeparatorChar, Nothing))
        Assert.Equal(-1, oTin.writeTin(sCopy, Nothing))
        ' The index file's name is hidden (resource 198990) and reads as a placeholder here, so it is given the name LoadWithProgress reads.
        File.Copy(sCopy & ResourceLoader.GetString(198990), sCopy & "tinmsx.adf")
        Dim sErr As String = String.Empty
        AssertSquareTriangles(AppPaths.CreateTinToPoly3D(sCopy, Nothing, Path.Combine(m_Folder, "tri.shp"), 315, 45, sErr))
    End Sub

    ''' <summary>The engine joins its file names to the TIN's name: the bare name (the browse name alone) finds no files.</summary>
    <Fact>
    Public Sub TheBareTinNameWritesNothing()
        Dim sErr As String = String.Empty
        Assert.Null(AppPaths.CreateTinToPoly3D("square", Nothing, Path.Combine(m_Folder, "tri.shp"), 315, 45, sErr))
        Assert.Equal("1000098", sErr)
        Assert.False(File.Exists(Path.Combine(m_Folder, "tri.shp")))
    End Sub

End Class
