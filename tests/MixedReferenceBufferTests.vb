Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The jobs of BufferBuilder on two layers in two coordinate systems, SpiderDiagram's
''' result reference and the buffer tool's unit on a layer in feet and in degrees:
''' each builder called as its tool's Execute (after the key check) or its API method calls it.
''' </summary>
Public Class MixedReferenceBufferTests

    Private ReadOnly m_Folder As String = NewFolder("mrb")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    <Fact>
    Public Sub NearFeatureProjectsTheNearLayer()
        Dim pts = {Row({500000, 4649776}, 1), Row({500100, 4649776}, 2), Row({500200, 4649776}, 3)}
        Dim near = {Row({500010, 4649790}, 1), Row({500190, 4649770}, 2)}
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("nf_in"), Pt, "ID:I", False, pts)
        Dim result = Function(pNear As IFeatureClass, sName As String) Feats(BufferBuilder.NearFeature(pIn, pNear, Out(sName), 0)).Select(Function(f) Val(f, "NEAR_FID") & " " & Math.Round(CDbl(Val(f, "NEAR_DIST")), 3)).ToList()
        Dim utm = result(MakeClassIn(Utm33N, Out("nf_u"), Pt, "ID:I", False, near), "nf_uu")
        Assert.Equal(utm, result(MakeClassIn(Wgs84, Out("nf_w"), Pt, "ID:I", False, near), "nf_uw"))
        Assert.NotEqual(utm(0).Split(" "c)(0), utm(2).Split(" "c)(0))
    End Sub

    <Fact>
    Public Sub MoveShapesTakesTheReferencePointInTheInputsReference()
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("mv_in"), Pg, "ID:I", False, Row({500000, 4649776, 500000, 4649876, 500100, 4649876, 500100, 4649776}, 1))
        Dim pTo = {Row({500500, 4650000}, 1)}
        ' The tool passes 0 offsets and the point layer itself.
        Dim utm = Where(BufferBuilder.ShapeMove(pIn, Out("mv_uu"), "", 0, 0, 0, 0, MakeClassIn(Utm33N, Out("mv_u"), Pt, "ID:I", False, pTo)))
        Assert.Equal("500450 4649950", utm(0).Split(","c)(0))
        Assert.Equal(utm, Where(BufferBuilder.ShapeMove(pIn, Out("mv_uw"), "", 0, 0, 0, 0, MakeClassIn(Wgs84, Out("mv_w"), Pt, "ID:I", False, pTo))))
    End Sub

    <Fact>
    Public Sub SpiderDiagramWritesInTheReferenceHandedToIt()
        Dim dests = {Row({500000, 4649776}, 1), Row({500300, 4649776}, 2)}
        Dim centres As IFeatureClass = MakeClassIn(Utm33N, Out("sd_c"), Pt, "ID:I", False, Row({500050, 4649800}, 1), Row({500250, 4649700}, 2))
        ' The tool hands on its coordinate system; the destinations come first, as it passes them.
        Dim run = Function(pDest As IFeatureClass, sName As String) BufferBuilder.ETSpiderDiagramGP(pDest, centres, Out(sName), 0, Utm33N)
        Dim utm As IFeatureClass = run(MakeClassIn(Utm33N, Out("sd_du"), Pt, "ID:I", False, dests), "sd_uu")
        Dim mixed As IFeatureClass = run(MakeClassIn(Wgs84, Out("sd_dw"), Pt, "ID:I", False, dests), "sd_uw")
        Assert.True(TypeOf CType(mixed, IGeoDataset).SpatialReference Is IProjectedCoordinateSystem)
        Assert.Equal(Where(utm), Where(mixed))
        Assert.Equal(Feats(utm).Select(Function(f) Math.Round(CDbl(Val(f, "DISTANCE")), 3)), Feats(mixed).Select(Function(f) Math.Round(CDbl(Val(f, "DISTANCE")), 3)))
        ' The API hands on no reference: the centres' is taken.
        Assert.Equal(Where(utm), Where(BufferBuilder.SpiderDiagram(MakeClassIn(Wgs84, Out("sd_dw2"), Pt, "ID:I", False, dests), centres, Out("sd_api"), 0, Nothing)))
    End Sub

    <Fact>
    Public Sub AllocateWritesTheLinksInTheFacilitiesReference()
        Dim custs = {Row({500000, 4649776}, 1), Row({500300, 4649776}, 2)}
        Dim pFac As IFeatureClass = MakeClassIn(Utm33N, Out("al_f"), Pt, "ID:I", False, Row({500050, 4649800}, 1), Row({500250, 4649700}, 2))
        ' As the wizard and the API call it: the facilities first, all of them chosen.
        Dim run = Function(pCust As IFeatureClass, sName As String) FacilityAllocator.Allocate(pFac, pCust, Out(sName), "", 0, "ID", "", "ID", 0.0)
        Dim utm As IFeatureClass = run(MakeClassIn(Utm33N, Out("al_cu"), Pt, "ID:I", False, custs), "al_uu")
        Dim mixed As IFeatureClass = run(MakeClassIn(Wgs84, Out("al_cw"), Pt, "ID:I", False, custs), "al_uw")
        Assert.True(NativeMethods.IsSameSpatialReference(CType(mixed, IGeoDataset).SpatialReference, Utm33N))
        Assert.Equal(Where(utm), Where(mixed))
    End Sub

    <Fact>
    Public Sub BufferToolsMetresAreTakenInTheLayersFeet()
        Dim pIn As IFeatureClass = FeatureClassBuilder2.WriteShapes(Out("bf_in"), Ln, LongIsland, "ID:I", {New Object() {FeatureClassBuilder2.PolylineFrom({FeatureClassBuilder2.NewPoint(1000000, 200000), FeatureClassBuilder2.NewPoint(1001000, 200000)}), 1}})
        ' The tool: its unit as the side, False for both sides, False for round ends; 100 METROS.
        Dim pEnv As IEnvelope = Feats(BufferBuilder.BufferPolylines(pIn, Out("bf_out"), "METROS", False, False, False, 100, "", "")).Single().Shape.Envelope
        Assert.Equal(328.08, Math.Round(pEnv.Height / 2, 2))
    End Sub

    <Fact>
    Public Sub BufferToolsMetresAreOnTheGroundOnALayerInDegrees()
        Dim pIn As IFeatureClass = MakeClassIn(Wgs84, Out("bw_in"), Ln, "ID:I", False, Row({500000, 4649776, 501000, 4649776}, 1))
        ' The tool, 100 METROS on both sides with round ends, on a 1 km line; measured in UTM 33N.
        Dim pEnv As IEnvelope = GeometryHelper.Projected(Feats(BufferBuilder.BufferPolylines(pIn, Out("bw_out"), "METROS", False, False, False, 100, "", "")).Single().Shape, Utm33N).Envelope
        Assert.Equal({1200.0, 200.0}, {Math.Round(pEnv.Width), Math.Round(pEnv.Height)})
    End Sub

End Class
