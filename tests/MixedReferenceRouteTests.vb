Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The jobs on a second layer with the input in UTM zone 33N and the second layer in
''' WGS 84 over the same ground, each builder called as its wizard or API method calls it; and a
''' chosen reference handed to the stations' and routes' builders.
''' </summary>
Public Class MixedReferenceRouteTests

    ''' <summary>
    ''' Every shapefile these tests write goes under this folder through Out, so base names must
    ''' differ between tests.
    ''' </summary>
    Private ReadOnly m_Folder As String = NewFolder("mxr")

    Private Function Out(ByVal sName As String) As String
        ' Out turns a base name into a .shp path in the folder, and the tools and
        ' FieldHelper.GetFCFromPath are given these paths.
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    <Fact>
    Public Sub OverlayEventsBringsTheSecondLayerIntoTheInputsReference()
        ' The route layer is one 50 m line from x 500000 to 500050 along y 4649776.
        MakeClassIn(Utm33N, Out("ea"), Ln, "RID:S", False, Row({500000, 4649776, 500050, 4649776}, "r1"))
        ' The events in UTM run 50 m from x 500030 to 500080 and overlap the route's last 20 m.
        MakeClassIn(Utm33N, Out("ebu"), Ln, "EID:S", False, Row({500030, 4649776, 500080, 4649776}, "e1"))
        ' Its WGS 84 twin as gdal's ogr2ogr -t_srs writes it.
        FeatureClassBuilder2.WriteShapes(Out("ebw"), Ln, Wgs84, "EID:S", {New Object() {FeatureClassBuilder2.PolylineFrom({FeatureClassBuilder2.NewPoint(15.0003622417377, 41.9999979745568), FeatureClassBuilder2.NewPoint(15.0009659779672, 41.9999979710641)}), "e1"}})
        ' The overlay runs once with the UTM events (ebu) and once with their WGS 84 twin (ebw).
        ' Each result's vertex text is sorted, so the comparison does not depend on feature order.
        Dim sOut As String()() = {"u", "w"}.Select(Function(s)
                                                      Assert.True(RouteBuilder.spatialDeformationEvents(Out("ea"), Out("eb" & s), Out("ov" & s), False, "Deformation", Nothing))
                                                      Return Where(FieldHelper.GetFCFromPath(Out("ov" & s))).OrderBy(Function(x) x).ToArray()
                                                  End Function).ToArray()
        ' Worked: the route and event ends cut the combined extent at 500030 and 500050. That
        ' gives 500000–500030 from the route only, 500030–500050 from both and 500050–500080 from
        ' the event only, all in UTM coordinates.
        Assert.Equal({"500000 4649776, 500030 4649776", "500030 4649776, 500050 4649776", "500050 4649776, 500080 4649776"}, sOut(0))
        ' The WGS 84 events must give the same three pieces, in the same UTM coordinates.
        Assert.Equal(sOut(0), sOut(1))
    End Sub

    <Fact>
    Public Sub PerpendicularsReachTheReferenceInTheOtherSystem()
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("pp"), Pt, "NAME:S", False, Row({500010, 4649786}, "a"))
        ' The reference is the same ground as a UTM line along y 4649776, stored in WGS 84.
        Dim pRef As IFeatureClass = MakeClassIn(Wgs84, Out("pp_ref"), Ln, "NAME:S", False, Row({500000, 4649776, 500050, 4649776}, "r"))
        ' The point is 10 m north of the line at x 500010, so its perpendicular ends at (500010,
        ' 4649776).
        Dim pOut As IFeatureClass = OutputBuilder.PerpendicularsToPolylines(pIn, pRef, Out("pp_out"), 0)
        Assert.Equal({"500010 4649786, 500010 4649776"}, Where(pOut))
        ' DISTANCE is the perpendicular's length: 4649786 − 4649776 = 10, in the input's metres.
        Assert.Equal(10.0, CDbl(Val(Feats(pOut).Single(), "DISTANCE")), 3)
    End Sub

    <Fact>
    Public Sub LocatePointsFindsRoutesInTheOtherSystem()
        ' The wizard's first layer, the routes, gives the reference, where the tolerance is typed.
        MakeClassIn(Utm33N, Out("lr"), Ln, "RID:S", False, Row({500000, 4649776, 500100, 4649776}, "r1"))
        ' The point lies 3 m north of the route, 40 m from the route's start.
        MakeClassIn(Wgs84, Out("lp"), Pt, "NAME:S", False, Row({500040, 4649779}, "a"))
        ' The tolerance of 5.0 is typed in the routes' unit (metres), so the 3 m offset falls
        ' within it and the point is located.
        Assert.True(RouteBuilder.LocatePoints(Out("lr"), Out("lp"), "RID", Out("lo"), 5.0, "CONTAINED", Nothing))
        Dim pOut As IFeatureClass = FieldHelper.GetFCFromPath(Out("lo"))
        Dim f As IFeature = Feats(pOut).Single()
        Assert.Equal("r1", CStr(Val(f, "RID")))
        ' MEAS 40 is the distance along r1 from x 500000 to the point's foot at 500040, and
        ' DISTANCE 3 is the point's offset from the route.
        Assert.Equal({40.0, 3.0}, {Math.Round(CDbl(Val(f, "MEAS")), 3), Math.Round(CDbl(Val(f, "DISTANCE")), 3)})
        ' The output point keeps the input point's location, written in UTM.
        Assert.Equal({"500040 4649779"}, Where(pOut))
    End Sub

    <Fact>
    Public Sub FeaturesTo3DTakesZFromASurfaceInTheOtherSystem()
        ' The Z-enabled triangle, stored in WGS 84, has Z 0, 0 and 30 at its corners. Its plane is
        ' z = 0.1 × (x − 499900), with no change along y.
        MakeClassIn(Wgs84, Out("tin"), Pg, "NAME:S", True, Row({499900, 4649700, 0, 499900, 4649900, 0, 500200, 4649700, 30}, "t"))
        ' The line at y 4649720 lies inside that triangle for its whole length.
        MakeClassIn(Utm33N, Out("ln"), Ln, "NAME:S", False, Row({500000, 4649720, 500050, 4649720}, "a"))
        Dim sMessage As String = ""
        Assert.True(Interpolator.ConvertFeaturesTo3D(Out("ln"), Out("tin"), Out("ln3d"), m_Folder, Nothing, sMessage))
        ' Worked: at x 500000, z = 0.1 × 100 = 10, and at x 500050, z = 0.1 × 150 = 15. The
        ' expected text carries Z as a third value.
        Assert.Equal({"500000 4649720 10, 500050 4649720 15"}, Where(FieldHelper.GetFCFromPath(Out("ln3d")), True))
    End Sub

    <Fact>
    Public Sub StationPointsAreMeasuredAndWrittenInTheChosenReference()
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("st"), Ln, "NAME:S", False, Row({500000, 4649776, 500100, 4649776}, "a"))
        ' The wizard hands on the reference chosen; here WGS 84, on the layer's own geographic system.
        Dim pOut As IFeatureClass = OutputBuilder.PointStationProcessing(pIn, Out("st_out"), 0.0005, Wgs84)
        ' The output is written in the reference handed in, not in the input's UTM.
        Assert.Equal(Wgs84.Name, CType(pOut, IGeoDataset).SpatialReference.Name)
        ' The input line's end, projected to WGS 84, is where the last station must fall.
        Dim pEnd As IPoint = FeatureClassBuilder2.Vertices(GeometryHelper.Projected(Feats(pIn).Single().Shape, Wgs84)).Last()
        Dim l As List(Of IFeature) = Feats(pOut)
        ' The 100 m line at about latitude 42 is a little over 0.001 degree long. Stations every
        ' 0.0005 degree at 0, 0.0005 and 0.001, plus the end, make four.
        Assert.Equal(4, l.Count)
        Assert.Equal({Math.Round(pEnd.X, 9), Math.Round(pEnd.Y, 9)}, {Math.Round(CType(l.Last().Shape, IPoint).X, 9), Math.Round(CType(l.Last().Shape, IPoint).Y, 9)})
    End Sub

    ''' <summary>The reference button's dialog answered with the .prj of the WGS 84 class "wgs" of the folder.</summary>
    Private Sub PickWgs84(ByVal f As Form)
        ' The dialog's first TextBox gets the path of the .prj written beside the "wgs" shapefile,
        ' and OK closes the dialog as accepted.
        f.Controls.OfType(Of TextBox)().First().Text = Path.ChangeExtension(Out("wgs"), ".prj")
        f.DialogResult = DialogResult.OK
    End Sub

    <Fact>
    Public Sub CreateRoutesWizardGoesOnAfterAReferenceIsChosenAndWritesInIt()
        ' This class's .prj is the file PickWgs84 gives to the reference dialog.
        MakeClassIn(Wgs84, Out("wgs"), Pt, "NAME:S", False, Row({500000, 4649776}, "a"))
        ' The route layer is put in the map because the wizard picks it by name through cmbLay.
        ShowInMap(MakeClassIn(Utm33N, Out("cl"), Ln, "RID:S", False, Row({500000, 4649776, 500100, 4649776}, "r1")))
        Using wiz As New JalneVik.CreateRoutesWizard
            wiz.Show()
            wiz.cmbLay.SelectedItem = "cl"
            wiz.cmbIdField.SelectedItem = "RID"
            SetOutput(wiz, "outputClass", Out("cl_out"))
            wiz.txtResult.Text = Out("cl_out")
            ' The reference button opens a modal dialog, which PickWgs84 answers. The chosen
            ' reference is set before the wizard moves on.
            WhileModal(AddressOf PickWgs84, Sub() wiz.SpatialRefButton.PerformClick())
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.MethodNoneRadio.PerformClick()
            wiz.MainWizard.cmdNext.PerformClick()
            ' Finishing opens one more modal form, which is closed.
            WhileModal(Sub(f) f.Close(), Sub() wiz.MainWizard.cmdFinish.PerformClick())
        End Using
        Dim pOut As IFeatureClass = FieldHelper.GetFCFromPath(Out("cl_out"))
        Assert.NotNull(pOut)
        Assert.Equal(Wgs84.Name, CType(pOut, IGeoDataset).SpatialReference.Name)
        ' The first vertex, at easting 500000 in UTM 33N, lies on longitude 15, so the output is
        ' written in degrees.
        Assert.Equal(15.0, Math.Round(FeatureClassBuilder2.Vertices(Feats(pOut).Single().Shape).First().X, 6))
    End Sub

    <Fact>
    Public Sub CalibrateRoutesWizardGoesOnAfterAReferenceIsChosenAndWritesInIt()
        MakeClassIn(Wgs84, Out("wgs"), Pt, "NAME:S", False, Row({500000, 4649776}, "a"))
        ' The two calibration points lie 1 m north of the route's ends and carry the values 1000
        ' and 2000 in MV.
        ShowInMap(MakeClassIn(Utm33N, Out("cal"), Ln, "RID:S", False, Row({500000, 4649776, 500100, 4649776}, "r1")),
                  MakeClassIn(Utm33N, Out("calp"), Pt, "RID:S,MV:D", False, Row({500000, 4649777}, "r1", 1000.0), Row({500100, 4649777}, "r1", 2000.0)))
        Using wiz As New JalneVik.CalibrateRoutesWizard
            wiz.Show()
            wiz.LayerCombo.SelectedItem = "cal"
            wiz.cmbIdField.SelectedItem = "RID"
            SetOutput(wiz, "outputClass", Out("cal_out"))
            wiz.txtResult.Text = Out("cal_out")
            WhileModal(AddressOf PickWgs84, Sub() wiz.SRefButton.PerformClick())
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.RouteLayerCombo.SelectedItem = "calp"
            wiz.cmbPointId.SelectedItem = "RID"
            wiz.MeasureCombo.SelectedItem = "MV"
            ' The search distance for calibration points is typed as text into the wizard's box.
            wiz.DistanceTextBox.Text = "0.0001"
            wiz.MainWizard.cmdNext.PerformClick()
            WhileModal(Sub(f) f.Close(), Sub() wiz.MainWizard.cmdFinish.PerformClick())
        End Using
        Dim pOut As IFeatureClass = FieldHelper.GetFCFromPath(Out("cal_out"))
        Assert.NotNull(pOut)
        Assert.Equal(Wgs84.Name, CType(pOut, IGeoDataset).SpatialReference.Name)
        Dim pts As List(Of IPoint) = FeatureClassBuilder2.Vertices(Feats(pOut).Single().Shape)
        ' The first vertex lies on longitude 15, and its measures 1000 and 2000 come from the two
        ' calibration points.
        Assert.Equal({15.0, 1000.0, 2000.0}, {Math.Round(pts.First().X, 6), Math.Round(pts.First().M, 3), Math.Round(pts.Last().M, 3)})
    End Sub

End Class
