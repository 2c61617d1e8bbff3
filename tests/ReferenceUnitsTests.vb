Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The reference a job is handed and the layer's own unit: named units on a layer in
''' US feet and on the ground on a layer in degrees, and a grid over an extent from a layer in another system;
''' each builder called with the arguments its tool's Execute or API method passes.
''' </summary>
Public Class ReferenceUnitsTests

    Private ReadOnly m_Folder As String = NewFolder("rut")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>A class of one w by h rectangle at (984250, 200000) on EPSG:2263.</summary>
    Private Function Rectangle(ByVal sName As String, ByVal w As Double, ByVal h As Double) As IFeatureClass
        Return FeatureClassBuilder2.WriteShapes(Out(sName), Pg, LongIsland, "ID:I", {New Object() {FeatureClassFactory.Cell(984250, 200000, w, h), 1}})
    End Function

    <Fact>
    Public Sub CalculateAreaInSquareMetersOnALayerInFeet()
        Dim pIn As IFeatureClass = Rectangle("ar", 10, 20)
        Dim sErr As String = ""
        ' The tool hands on the layer's own reference when none is chosen.
        Assert.True(LengthCalculator.pCalculatorArea(pIn, CType(pIn, IGeoDataset).SpatialReference, "Square Meters", "AREA_M", sErr), sErr)
        Assert.Equal(18.58, Math.Round(CDbl(Val(Feats(pIn).Single(), "AREA_M")), 2))
    End Sub

    <Fact>
    Public Sub SquareGridsInPolygonsTakesMetresOnALayerInFeet()
        Dim pOut As IFeatureClass = FeatureClassFactory.CreateSquareGridFromPolygon(Rectangle("sq", 10, 10), Out("sq_g"), "ID", 1, "Meters", 0, Nothing, False)
        ' 1 m cells over a 10 ft square: 4 by 4, the whole ones 10.76 square feet.
        Assert.Equal(16, Feats(pOut).Count)
        Assert.Equal(10.76, Feats(pOut).Max(Function(f) Math.Round(Math.Abs(CType(f.Shape, IArea).Area), 2)))
    End Sub

    <Fact>
    Public Sub PieRadiusTakesItsUnitAgainstTheLayersFeetAndOnTheGroundInDegrees()
        Dim pFeet As IFeatureClass = FeatureClassBuilder2.WriteShapes(Out("pf"), Pt, LongIsland, "DIR:D,ANG:D,DIST:D", {New Object() {FeatureClassBuilder2.NewPoint(984250, 200000), 0.0, 360.0, 10.0}})
        Dim pWgs As IFeatureClass = MakeClassIn(Wgs84, Out("pw"), Pt, "DIR:D,ANG:D,DIST:D", False, Row({500000, 4649776}, 0.0, 360.0, 10.0))
        ' The tool: direction, angle and radius fields, its radius unit, degrees; a whole circle's half width and height in pSR.
        Dim radii = Function(pIn As IFeatureClass, sUnit As String, pSR As ISpatialReference, sName As String)
                        Dim pEnv As IEnvelope = GeometryHelper.Projected(Feats(FeatureClassBuilder2.PointTableToPointFromZAFPRUs(pIn, Out(sName), "DIR", "ANG", "DIST", sUnit, ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Dec_Degrees)).Single().Shape, pSR).Envelope
                        Return {Math.Round(pEnv.Width / 2, 2), Math.Round(pEnv.Height / 2, 2)}
                    End Function
        Assert.Equal({32.81, 32.81}, radii(pFeet, ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Meters, Nothing, "pf_m"))
        Assert.Equal({10.0, 10.0}, radii(pFeet, ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Feet, Nothing, "pf_f"))
        Assert.Equal({10.0, 10.0}, radii(pWgs, ETGWCommon.ETGeoWizDBBase.rsDomain_SourceUnits_Meters, Utm33N, "pw_m"))
    End Sub

    <Fact>
    Public Sub SquareGridsInPolygonsTakesMetresOnTheGroundOnALayerInDegrees()
        Dim pIn As IFeatureClass = MakeClassIn(Wgs84, Out("sqw"), Pg, "ID:I", False, Row({500000, 4649776, 500000, 4649786, 500010, 4649786, 500010, 4649776}, 1))
        ' 1 m cells over a 10 m square, measured in UTM 33N: 10 by 10, each 1 m by 1 m.
        Dim envs = Feats(FeatureClassFactory.CreateSquareGridFromPolygon(pIn, Out("sqw_g"), "ID", 1, "Meters", 0, Nothing, False)).Select(Function(f) GeometryHelper.Projected(f.Shape, Utm33N).Envelope).ToList()
        Assert.Equal(100, envs.Count)
        Assert.Equal({1.0, 1.0}, {envs.Max(Function(e) Math.Round(e.Width, 2)), envs.Max(Function(e) Math.Round(e.Height, 2))})
    End Sub

    <Fact>
    Public Sub GridOverAnExtentOfALayerInAnotherSystem()
        Dim pUtm As IFeatureClass = MakeClassIn(Utm33N, Out("ge_u"), Ln, "ID:I", False, Row({500000, 4649776, 501000, 4650776}, 1))
        ' The vector grid tool: a 1 km extent from the UTM layer, cells of 100 in the WGS 84 output's degrees: one cell from its corner.
        Dim pOut As IFeatureClass = FeatureClassFactory.CreateGrid(Out("ge_w"), CType(pUtm, IGeoDataset).Extent, Wgs84, ResourceLoader.GetString(9171), 100, 100)
        Dim pEnv As IEnvelope = Feats(pOut).Single().Shape.Envelope
        Assert.Equal({15.0, 42.0}, {Math.Round(pEnv.XMin, 3), Math.Round(pEnv.YMin, 3)})
    End Sub
End Class
