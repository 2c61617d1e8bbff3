Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' Overlay, merge, transfer and snap jobs with the second layer in another system (issue 39): each
''' builder called as its API method or wizard calls it, with the input in UTM zone 33N and the second
''' layer in WGS 84 over the same ground, gives what it gives with both in UTM; SnapPolygons' check
''' refuses such a pair.
''' </summary>
Public Class MixedReferenceOverlayTests

    Private ReadOnly m_Folder As String = NewFolder("mro")

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(m_Folder, sName & ".shp")
    End Function

    ''' <summary>Each feature's attributes and vertices (to the millimetre) as text.</summary>
    Private Shared Function Shown(ByVal pFC As IFeatureClass) As List(Of String)
        Return Feats(pFC).Select(Function(f) String.Join(" ", Enumerable.Range(0, f.Fields.FieldCount).Where(Function(i) f.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry AndAlso f.Fields.Field(i).Type <> esriFieldType.esriFieldTypeOID).Select(Function(i) CStr(If(IsDBNull(f.Value(i)), "-", f.Value(i))))) & ": " &
                                                 String.Join(", ", FeatureClassBuilder2.Vertices(f.Shape).Select(Function(q) Math.Round(q.X, 3) & " " & Math.Round(q.Y, 3)))).ToList()
    End Function

    ''' <summary>
    ''' The job run on the input (a UTM class) with the second class made from rows in UTM 33N and
    ''' in WGS 84: the same output, in UTM 33N.
    ''' </summary>
    Private Sub SameAsInUtm(ByVal sName As String, ByVal eType As esriGeometryType, ByVal job As Func(Of IFeatureClass, String, IFeatureClass), ParamArray ByVal rows As Object()())
        Dim pUtm As IFeatureClass = MakeClassIn(Utm33N, Out(sName & "_u"), eType, "NAME:S", False, rows)
        Dim pWgs As IFeatureClass = MakeClassIn(Wgs84, Out(sName & "_w"), eType, "NAME:S", False, rows)
        Dim pOut As IFeatureClass = job(pWgs, Out(sName & "_wo"))
        Assert.True(NativeMethods.IsSameSpatialReference(CType(pOut, IGeoDataset).SpatialReference, Utm33N))
        Dim expected As List(Of String) = Shown(job(pUtm, Out(sName & "_uo")))
        Assert.NotEmpty(expected)
        Assert.Equal(expected, Shown(pOut))
    End Sub

    Private Function Square(ByVal sName As String) As IFeatureClass
        Return MakeClassIn(Utm33N, Out(sName), Pg, "NAME:S", False, Row({500000, 4649776, 500000, 4649876, 500100, 4649876, 500100, 4649776}, "in"))
    End Function

    <Fact>
    Public Sub ClipCutsToTheSecondLayerInAnotherSystem()
        ' As CYVOVOCore's Clip calls it.
        Dim pIn As IFeatureClass = Square("cl")
        SameAsInUtm("cl", Pg, Function(pClip, sOut) FeatureMerger.Clip(pIn, pClip, sOut, 0, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56417), ResourceLoader.GetMessage(56462)),
                    Row({500050, 4649700, 500050, 4649900, 500150, 4649900, 500150, 4649700}, "clip"))
    End Sub

    <Fact>
    Public Sub MergeWritesTheSecondLayerInTheFirstsSystem()
        ' As CYVOVOCore's Merge calls it.
        Dim pIn As IFeatureClass = Square("mg")
        SameAsInUtm("mg", Pg, Function(pMerge, sOut) FeatureMerger.MergeTwo(pIn, pMerge, sOut, ResourceLoader.GetMessage(56588), ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(56635)),
                    Row({500200, 4649776, 500200, 4649876, 500300, 4649876}, "m"))
    End Sub

    <Fact>
    Public Sub TransferPolygonAttributesFindsTheSourceInAnotherSystem()
        ' As the wizard calls it: the target, then the source, with the fields and their types.
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("tr"), Pg, "ID:I", False, Row({500010, 4649786, 500010, 4649796, 500020, 4649796, 500020, 4649786}, 1))
        SameAsInUtm("tr", Pg, Function(pSource, sOut) FeatureMerger.TransferPolygons(pIn, pSource, sOut, New Dictionary(Of String, String) From {{"NAME", "String"}}),
                    Row({500000, 4649776, 500000, 4649876, 500100, 4649876, 500100, 4649776}, "src"))
    End Sub

    <Fact>
    Public Sub SnapPointsSnapsToAReferenceInAnotherSystem()
        ' As the wizard calls it (wy): vertices only.
        Dim pIn As IFeatureClass = MakeClassIn(Utm33N, Out("sp"), Pt, "NAME:S", False, Row({500001, 4649777}, "p"))
        SameAsInUtm("sp", Ln, Function(pRef, sOut) PolygonSnapper.wy(pIn, pRef, sOut, 3, True, False, False),
                    Row({500000, 4649776, 500100, 4649876}, "r"))
    End Sub

    <Fact>
    Public Sub SnapPolygonsCheckRefusesLayersInTwoSystems()
        ' As the wizard calls it before snapping: one system passes, two give the tools' message.
        Dim sMsg As String = ""
        Assert.True(KeyTable.HaveSameSpatialReference(Square("sg_a"), sMsg, Square("sg_b")))
        Assert.False(KeyTable.HaveSameSpatialReference(Square("sg_c"), sMsg, MakeClassIn(Wgs84, Out("sg_w"), Pg, "NAME:S", False, Row({500000, 4649776, 500000, 4649876, 500100, 4649876}, "w"))))
        Assert.Equal(ResourceLoader.GetString(153277), sMsg)
    End Sub

End Class
