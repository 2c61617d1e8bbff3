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
''' The wizards PointGrid to ZMToPlain through their own forms, on a map as the host hands it over.
''' </summary>
Public Class WizardsPZTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "wpz_" & Guid.NewGuid().ToString("N"))

    ''' <summary>An application whose map shows one polygon layer, 50 wide and 40 high.</summary>
    Public Sub New()
        Directory.CreateDirectory(m_Folder)
        Dim options As New Shapefiles.Writers.ShapefileWriterOptions(ShapeType.Polygon, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfCharacterField("NAME", 10)})
        Using writer = Shapefile.OpenWrite(Path.Combine(m_Folder, "parcels.shp"), options)
            writer.Geometry = New NetTopologySuite.IO.WKTReader().Read("POLYGON((0 0, 0 40, 50 40, 50 0, 0 0))")
            writer.Fields(0).Value = "a"
            writer.Write()
        End Using
        Dim pFC As IFeatureClass = CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass("parcels")
        Dim app As New AppRef
        AppContext.MxApplication = app
        CType(app.Document, IMxDocument).FocusMap.AddLayer(New FeatureLayer With {.Name = "parcels", .FeatureClass = pFC})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub PointGridFinishesOnlyWhenTheSpacingIsSmallerThanTheExtentWidth()
        Using wiz As New JalneVik.PointGridWizard
            ' Shown (not modal), so that its buttons can be clicked.
            wiz.Show()
            ' The first entry stands for the view's extent; the layer follows it.
            Assert.Equal("parcels", wiz.cmbLay.Items(1))
            ' The output box is filled as the output dialog fills it.
            wiz.txtResult.Text = Path.Combine(m_Folder, "grid.shp")
            wiz.cmbLay.SelectedIndex = 1
            wiz.XMinTextBox.Text = "0" : wiz.XMaxTextBox.Text = "50"
            wiz.YMinTextBox.Text = "0" : wiz.YMaxTextBox.Text = "40"
            wiz.CellXTextBox.Text = "50"
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.MainWizard.cmdNext.PerformClick()
            Assert.Same(wiz.FinalPage, wiz.MainWizard.CurrentPage)
            Assert.False(wiz.MainWizard.cmdFinish.Enabled)
            wiz.CellXTextBox.Text = "45"
            Assert.True(wiz.MainWizard.cmdFinish.Enabled)
            ' Rectangles check their own Y spacing against the height as well.
            wiz.RectangleOption.Checked = True
            wiz.CellYTextBox.Text = "40"
            Assert.False(wiz.MainWizard.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TransferPolygonAttributesEnablesNextWhenTheSecondLayerIsPickedLast()
        Dim map = CType(AppContext.MxApplication.Document, IMxDocument).FocusMap
        map.AddLayer(New FeatureLayer With {.Name = "blocks", .FeatureClass = CType(map.Layer(0), IFeatureLayer).FeatureClass})
        Using wiz As New JalneVik.TransferPolygonAttributesWizard
            wiz.Show()
            wiz.FirstLayerCombo.SelectedItem = "parcels"
            ' The output box is filled as the output dialog fills it, before the second layer.
            wiz.txtResult.Text = Path.Combine(m_Folder, "moved.shp")
            wiz.SecondLayerCombo.SelectedItem = "blocks"
            Assert.True(wiz.MainWizard.cmdNext.Enabled)
        End Using
    End Sub

    ''' <summary>A sides value past the Integer range turns Next off, as any value over 100 does.</summary>
    <Fact>
    Public Sub RegularPolygonsTurnNextOffForASidesValuePastTheIntegerRange()
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(m_Folder, "wells.shp"), JobData.Pt, "NAME:S", False, JobData.Row({1.0, 1.0}, "w")))
        Using wiz As New JalneVik.PointsToRegularPolygonsWizard
            wiz.Show()
            wiz.cmbLay.SelectedIndex = 0
            wiz.txtResult.Text = Path.Combine(m_Folder, "hex.shp")
            wiz.SidesTextBox.Text = "99999999999"
            Assert.False(wiz.WizardControl.cmdNext.Enabled)
        End Using
    End Sub

    ''' <summary>A Z field picked, then unticked again, gives the lines no Z values.</summary>
    <Fact>
    Public Sub PointsToLinesLeaveOutAZFieldUntickedAgain()
        JobData.ShowInMap(JobData.MakeClass(Path.Combine(m_Folder, "wells.shp"), JobData.Pt, "GRP:I,H:D", False, JobData.Row({0.0, 0.0}, 1, 5.5), JobData.Row({10.0, 0.0}, 1, 6.5)))
        Using wiz As New JalneVik.PointsToPolylinesZMWizard("PointsToLine")
            wiz.Show()
            JobData.SetOutput(wiz, "m_Wizard", Path.Combine(m_Folder, "lines.shp"))
            wiz.txtResult.Text = Path.Combine(m_Folder, "lines.shp")
            wiz.cmbLay.SelectedIndex = 0
            wiz.ZCheckBox.Checked = True
            wiz.cmbZ.SelectedItem = "H"
            wiz.ZCheckBox.Checked = False
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.cmbID.SelectedItem = "GRP"
            JobData.WhileModal(Sub(f) f.Close(), Sub() wiz.MainWizard.cmdFinish.PerformClick())
        End Using
        Assert.False(NativeMethods.hasZ(CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass("lines")))
    End Sub

    ''' <summary>An output reference other than the layer's, with the extent left in the layer's coordinates: the grid lies where the layer lies.</summary>
    <Fact>
    Public Sub PointGridProjectsTheLayersExtentIntoTheOutputReference()
        Dim folder As String = JobData.NewFolder("wzpg")
        JobData.ShowInMap(JobData.MakeClassIn(JobData.Utm33N, Path.Combine(folder, "field.shp"), JobData.Pg, "NAME:S", False, JobData.Row(JobData.Rect(500000, 5000000, 501000, 5001000), "f")))
        Using wiz As New JalneVik.PointGridWizard
            wiz.Show()
            ' The output and the output reference (UTM zone 32N), as their dialogs set them.
            JobData.SetOutput(wiz, "pGxDSFull", Path.Combine(folder, "grid.shp"))
            wiz.txtResult.Text = Path.Combine(folder, "grid.shp")
            wiz.cmbLay.SelectedItem = "field"
            wiz.GetType().GetField("pSpatialRefOut", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(wiz, New ESRI.ArcGIS.Geometry.SpatialReferenceEnvironment().CreateProjectedCoordinateSystem(32632))
            ' The layer's own extent, as the input option shows it.
            wiz.XMinTextBox.Text = "500000" : wiz.XMaxTextBox.Text = "501000"
            wiz.YMinTextBox.Text = "5000000" : wiz.YMaxTextBox.Text = "5001000"
            wiz.CellXTextBox.Text = "500"
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.MainWizard.cmdNext.PerformClick()
            JobData.WhileModal(Sub(f) f.Close(), Sub() wiz.MainWizard.cmdFinish.PerformClick())
        End Using
        ' In zone 32 the field lies some 470 km east of the 500 km false easting.
        Dim pFC As IFeatureClass = CType(New ShapefileWorkspaceFactory().OpenFromFile(folder, 0), IFeatureWorkspace).OpenFeatureClass("grid")
        Dim l As List(Of IFeature) = JobData.Feats(pFC)
        Assert.NotEmpty(l)
        Assert.All(l, Sub(f) Assert.InRange(CType(f.Shape, ESRI.ArcGIS.Geometry.IPoint).X, 960000, 985000))
    End Sub

    ''' <summary>Only selected polylines ticked: the selected line alone is split and written.</summary>
    <Fact>
    Public Sub SplitPolylinesSplitOnlyTheSelectedLinesWhenSoTicked()
        Dim folder As String = JobData.NewFolder("wzsp")
        Dim pFC As IFeatureClass = JobData.MakeClass(Path.Combine(folder, "roads.shp"), JobData.Ln, "NAME:S", False, JobData.Row({0.0, 0.0, 10.0, 0.0, 20.0, 0.0}, "a"), JobData.Row({0.0, 5.0, 10.0, 5.0, 20.0, 5.0}, "b"))
        JobData.ShowInMap(pFC)
        CType(LayerLookup.GrabLayer("roads"), IFeatureSelection).SelectionSet.Add(JobData.Feats(pFC)(1).OID)
        Using wiz As New JalneVik.SplitPolylineBasicWizard
            wiz.Show()
            JobData.SetOutput(wiz, "pFLayerpaired", Path.Combine(folder, "split.shp"))
            wiz.txtResult.Text = Path.Combine(folder, "split.shp")
            wiz.cmbLay.SelectedItem = "roads"
            wiz.MainWizard.cmdNext.PerformClick()
            ' Split at every vertex, the default choice.
            wiz.SelectionCheck.Checked = True
            wiz.MainWizard.cmdNext.PerformClick()
            JobData.WhileModal(Sub(f) f.Close(), Sub() wiz.MainWizard.cmdFinish.PerformClick())
        End Using
        Dim pOut As IFeatureClass = CType(New ShapefileWorkspaceFactory().OpenFromFile(folder, 0), IFeatureWorkspace).OpenFeatureClass("split")
        Assert.Equal({"b", "b"}, JobData.Feats(pOut).Select(Function(f) CStr(JobData.Val(f, "NAME"))))
    End Sub

End Class
