Imports System.IO
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' The wizard forms AdvancedMergeWizard to PointAngleAndPositionWizard as they fill their pages from the map.
''' </summary>
Public Class WizardsAPTests

    <Fact>
    Public Sub PerpendicularsWizardOffersThePolygonLayersFirstAndTheLineLayersSecond()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wzap_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim app As New AppRef
        AppContext.MxApplication = app
        Dim pMap As IMap = CType(app.Document, IMxDocument).FocusMap
        For Each item In {("parcels", ShapeType.Polygon, "POLYGON((0 0, 0 10, 10 10, 10 0, 0 0))"), ("roads", ShapeType.PolyLine, "LINESTRING(0 0, 10 10)"),
                          ("lakes", ShapeType.Polygon, "POLYGON((20 0, 20 5, 25 5, 20 0))"), ("wells", ShapeType.Point, "POINT(3 3)")}
            Using writer = Shapefile.OpenWrite(Path.Combine(folder, item.Item1 & ".shp"), New Shapefiles.Writers.ShapefileWriterOptions(item.Item2, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfCharacterField("NAME", 10)}))
                writer.Geometry = New NetTopologySuite.IO.WKTReader().Read(item.Item3)
                writer.Fields(0).Value = item.Item1
                writer.Write()
            End Using
            Dim pFC As IFeatureClass = CType(New ShapefileWorkspaceFactory().OpenFromFile(folder, 0), IFeatureWorkspace).OpenFeatureClass(item.Item1)
            pMap.AddLayer(New FeatureLayer With {.Name = item.Item1, .FeatureClass = pFC})
        Next

        Using wiz As New JalneVik.PerpendicularsWizard
            Assert.Equal({"lakes", "parcels"}, wiz.cmbLay.Items.Cast(Of String)().ToArray())
            Assert.Equal({"roads"}, wiz.cmbLay1.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    ''' <summary>The target's XY tolerance (0.001) is offered, not rounded to 0; a tolerance of 0 turns Finish off on the last page.</summary>
    <Fact>
    Public Sub AdvancedMergeOffersTheTargetsToleranceAndFinishesOnlyWithAValidOne()
        Dim folder As String = JobData.NewFolder("wzam")
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(folder, "a.shp"), JobData.Pg, "NAME:S", False, JobData.Row(JobData.Rect(0, 0, 10, 10), "a")),
                  JobData.MakeClass(Path.Combine(folder, "b.shp"), JobData.Pg, "NAME:S", False, JobData.Row(JobData.Rect(5, 5, 15, 15), "b")))
        Using wiz As New JalneVik.AdvancedMergeWizard
            wiz.Show()
            wiz.txtResult.Text = Path.Combine(folder, "merged.shp")
            wiz.cmbLay.SelectedItem = "a"
            wiz.Wizard1.cmdNext.PerformClick()
            wiz._cmbLay2.SelectedItem = "b"
            Assert.Equal(0.001, CDbl(wiz._txtFuzzy.Text))
            Assert.True(wiz.Wizard1.cmdFinish.Enabled)
            wiz._txtFuzzy.Text = "0"
            Assert.False(wiz.Wizard1.cmdFinish.Enabled)
        End Using
    End Sub

    ''' <summary>Picking the line layer on the first page, before any output is chosen, leaves Finish off.</summary>
    <Fact>
    Public Sub BuildPolygonsKeepsFinishOffOnTheFirstPage()
        Dim folder As String = JobData.NewFolder("wzbp")
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(folder, "roads.shp"), JobData.Ln, "NAME:S", False, JobData.Row({0.0, 0.0, 10.0, 0.0}, "r")))
        Using wiz As New JalneVik.BuildPolygonsWizard
            wiz.Show()
            wiz.cmbLay.SelectedIndex = 0
            Assert.False(wiz.MainWizard.cmdFinish.Enabled)
        End Using
    End Sub

    ''' <summary>A class picked as the overlaps output, then left out by unticking overlaps, is not deleted by Finish.</summary>
    <Fact>
    Public Sub CleanPolylineLeavesAnOverlapsClassNoLongerAskedFor()
        Dim folder As String = JobData.NewFolder("wzcl")
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(folder, "roads.shp"), JobData.Ln, "NAME:S", False, JobData.Row({0.0, 0.0, 10.0, 0.0}, "r")))
        JobData.MakeClass(Path.Combine(folder, "over.shp"), JobData.Ln, "NAME:S", False, JobData.Row({0.0, 5.0, 10.0, 5.0}, "o"))
        Using wiz As New JalneVik.CleanPolylineWizard
            wiz.Show()
            SetOutput(wiz, "pOutFeatClass1", Path.Combine(folder, "clean.shp"))
            wiz.txtResult.Text = Path.Combine(folder, "clean.shp")
            wiz.cmbLay.SelectedIndex = 0
            wiz.Wizard1.cmdNext.PerformClick()
            wiz._txtFuzzy.Text = "0.01"
            wiz.Wizard1.cmdNext.PerformClick()
            wiz._chkOverlaps.Checked = True
            SetOutput(wiz, "pOutFeatClass2", Path.Combine(folder, "over.shp"))
            wiz._txtOverlaps.Text = Path.Combine(folder, "over.shp")
            wiz._chkOverlaps.Checked = False
            JobData.WhileModal(Sub(f) f.Close(), Sub() wiz.Wizard1.cmdFinish.PerformClick())
        End Using
        Assert.True(File.Exists(Path.Combine(folder, "clean.shp")))
        Assert.True(File.Exists(Path.Combine(folder, "over.shp")))
    End Sub

    ''' <summary>As for Clean Polylines: an overlaps class no longer asked for survives Finish.</summary>
    <Fact>
    Public Sub CleanPointLeavesAnOverlapsClassNoLongerAskedFor()
        Dim folder As String = JobData.NewFolder("wzcp")
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(folder, "wells.shp"), JobData.Pt, "NAME:S", False, JobData.Row({1.0, 1.0}, "w"), JobData.Row({1.0, 1.0}, "v")))
        JobData.MakeClass(Path.Combine(folder, "over.shp"), JobData.Pt, "NAME:S", False, JobData.Row({5.0, 5.0}, "o"))
        Using wiz As New JalneVik.CleanPointWizard
            wiz.Show()
            SetOutput(wiz, "m_outputFeatureClass", Path.Combine(folder, "clean.shp"))
            wiz.txtResult.Text = Path.Combine(folder, "clean.shp")
            wiz.LayerComboBox.SelectedIndex = 0
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.OverlapsCheckBox.Checked = True
            SetOutput(wiz, "fcResultTempFullName", Path.Combine(folder, "over.shp"))
            wiz.OverlapsTextBox.Text = Path.Combine(folder, "over.shp")
            wiz.OverlapsCheckBox.Checked = False
            JobData.WhileModal(Sub(f) f.Close(), Sub() wiz.MainWizard.cmdFinish.PerformClick())
        End Using
        Assert.True(File.Exists(Path.Combine(folder, "clean.shp")))
        Assert.True(File.Exists(Path.Combine(folder, "over.shp")))
    End Sub

    ''' <summary>
    ''' The layer's default tolerance (0.001) is offered, not rounded to 0: the tolerance page is reached,
    ''' Finish is on with it, goes off for a tolerance that fails the check and comes on again for a valid one.
    ''' </summary>
    <Fact>
    Public Sub ClipEraseReachesTheTolerancePageAndFinishesOnlyWithAValidTolerance()
        Dim folder As String = JobData.NewFolder("wzce")
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(folder, "a.shp"), JobData.Pg, "NAME:S", False, JobData.Row(JobData.Rect(0, 0, 10, 10), "a")),
                  JobData.MakeClass(Path.Combine(folder, "b.shp"), JobData.Pg, "NAME:S", False, JobData.Row(JobData.Rect(5, 5, 15, 15), "b")))
        Using wiz As New JalneVik.ClipEraseWizard(JalneVik.msVelriVan4_2)
            wiz.Show()
            wiz.txtResult.Text = Path.Combine(folder, "erased.shp")
            wiz.LayerComboBox.SelectedItem = "a"
            Assert.True(wiz.MainWizard.cmdNext.Enabled)
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.TargetLayerComboBox.SelectedItem = "b"
            Assert.NotEqual(0.0, CDbl(wiz.FuzzyTextBox.Text))
            Assert.True(wiz.MainWizard.cmdFinish.Enabled)
            wiz.FuzzyTextBox.Text = "0"
            Assert.False(wiz.MainWizard.cmdFinish.Enabled)
            wiz.FuzzyTextBox.Text = "0.5"
            Assert.True(wiz.MainWizard.cmdFinish.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The user picks the input layer and the output, then the height layer last: Finish comes on once
    ''' all three are set.
    ''' </summary>
    <Fact>
    Public Sub FeaturesTo3DWizardEnablesFinishWhenTheHeightLayerIsPickedLast()
        Dim folder As String = JobData.NewFolder("wz3d")
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(folder, "roads.shp"), JobData.Ln, "NAME:S", False, JobData.Row({0.0, 0.0, 10.0, 10.0}, "roads")),
                  JobData.MakeClass(Path.Combine(folder, "surface.shp"), JobData.Pg, "NAME:S", False, JobData.Row(JobData.Rect(0, 0, 10, 10), "surface")))
        Using wiz As New JalneVik.FeaturesTo3DWizard
            wiz.Show()
            ' The output box as the output dialog leaves it, then the input layer: the height is still missing.
            wiz.txtResult.Text = Path.Combine(folder, "roads3d.shp")
            wiz.cmbLay.SelectedItem = "roads"
            Assert.False(wiz.MainWizard.cmdFinish.Enabled)
            wiz.cmbLay1.SelectedItem = "surface"
            Assert.True(wiz.MainWizard.cmdFinish.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' A tolerance typed from its first character: a lone minus sign or decimal point keeps Finish off
    ''' (and the wizard open), a number turns it on.
    ''' </summary>
    <Fact>
    Public Sub GeneralizeWizardKeepsFinishOffWhileTheToleranceIsOnlyASignOrAPoint()
        Dim folder As String = JobData.NewFolder("wzgn")
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(folder, "roads.shp"), JobData.Ln, "NAME:S", False, JobData.Row({0.0, 0.0, 5.0, 1.0, 10.0, 0.0}, "roads")))
        Using wiz As New JalneVik.GeneralizeWizard
            wiz.Show()
            wiz.txtResult.Text = Path.Combine(folder, "roads_gen.shp")
            wiz.cmbLay.SelectedItem = "roads"
            wiz.MainWizard.cmdNext.PerformClick()
            For Each sPartial In {"-", "."}
                wiz.ToleranceBox.Text = sPartial
                Assert.False(wiz.MainWizard.cmdFinish.Enabled, sPartial)
            Next
            wiz.ToleranceBox.Text = "0.5"
            Assert.True(wiz.MainWizard.cmdFinish.Enabled)
        End Using
    End Sub

End Class
