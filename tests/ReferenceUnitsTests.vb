Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' The reference a job is handed and the layer's own unit (issues 39 and 40): named units on a layer in
''' US feet, and a grid over an extent from a layer in another system; each builder called with the arguments its tool's Execute or API method passes.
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
    Public Sub GridOverAnExtentOfALayerInAnotherSystem()
        Dim pUtm As IFeatureClass = MakeClassIn(Utm33N, Out("ge_u"), Ln, "ID:I", False, Row({500000, 4649776, 501000, 4650776}, 1))
        ' The vector grid tool: a 1 km extent from the UTM layer, cells of 100 in the WGS 84 output's degrees: one cell from its corner.
        Dim pOut As IFeatureClass = FeatureClassFactory.CreateGrid(Out("ge_w"), CType(pUtm, IGeoDataset).Extent, Wgs84, ResourceLoader.GetString(9171), 100, 100)
        Dim pEnv As IEnvelope = Feats(pOut).Single().Shape.Envelope
        Assert.Equal({15.0, 42.0}, {Math.Round(pEnv.XMin, 3), Math.Round(pEnv.YMin, 3)})
    End Sub
End Class
