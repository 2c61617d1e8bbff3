Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' Jobs that rest on the host's geometry, called behind their licence gates: convex polygons
''' around features and densified polylines, on shapefiles in a temp folder.
''' </summary>
Public Class GeometryTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "geo_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>A class holding one feature whose shape runs through the given X,Y pairs.</summary>
    Private Function OneShapeClass(ByVal sName As String, ByVal sType As String, ByVal pShape As IGeometry, ByVal coords As Double()) As IFeatureClass
        Dim pFC As IFeatureClass = FieldHelper.CreateFCUsingSchema(Path.Combine(m_Folder, sName & ".shp"), "FID", sType, New UnknownCoordinateSystem, "Shape")
        Dim pColl As IPointCollection = CType(pShape, IPointCollection)
        For i As Integer = 0 To coords.Length - 1 Step 2
            Dim pt As IPoint = New Point
            pt.PutCoords(coords(i), coords(i + 1))
            pColl.AddPoint(pt)
        Next
        Dim pCursor As IFeatureCursor = pFC.Insert(True)
        Dim pBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
        pBuffer.Shape = pShape
        pCursor.InsertFeature(pBuffer)
        pCursor.Flush()
        Return pFC
    End Function

    Private Function FirstShape(ByVal pFC As IFeatureClass) As IGeometry
        Return pFC.Search(Nothing, False).NextFeature.Shape
    End Function

    <Fact>
    Public Sub ConvexPolygonsCloseTheNotchOfAnLShapedPolygon()
        Dim pPolygon As IPolygon = New Polygon
        Dim pIn As IFeatureClass = OneShapeClass("ell", "POLYGON", pPolygon, {0, 0, 0, 10, 5, 10, 5, 5, 10, 5, 10, 0, 0, 0})
        ' What CYVOVOCore.FeaturesToConvexPolygons runs once its licence checks pass.
        Dim pOut As IFeatureClass = FeatureClassBuilder2.CreateFeatureClass(pIn, Path.Combine(m_Folder, "hull.shp"), ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(55559), ResourceLoader.GetMessage(55550), 0)
        Assert.NotNull(pOut)
        Assert.Equal(esriGeometryType.esriGeometryPolygon, pOut.ShapeType)
        Dim pHull As IGeometry = FirstShape(pOut)
        Assert.Equal(87.5, CType(pHull, IArea).Area, 6)
        Dim pColl As IPointCollection = CType(pHull, IPointCollection)
        Dim corners As New HashSet(Of String)
        For i As Integer = 0 To pColl.PointCount - 1
            corners.Add(pColl.Point(i).X & ";" & pColl.Point(i).Y)
        Next
        ' The notch corner (5, 5) is gone; the hull cuts from (5, 10) to (10, 5).
        Assert.Equal(New HashSet(Of String) From {"0;0", "0;10", "5;10", "10;5", "10;0"}, corners)
    End Sub

    <Fact>
    Public Sub DensifyPutsEvenlySpacedVerticesOnEachLongSegment()
        Dim pLine As IPolyline = New Polyline
        Dim pIn As IFeatureClass = OneShapeClass("line", "POLYLINE", pLine, {0, 0, 9, 0, 9, 2})
        ' What the Densify job runs once its licence checks pass.
        Dim pOut As IFeatureClass = FeatureClassBuilder.Densify(pIn, Path.Combine(m_Folder, "dense.shp"), 4)
        Dim pColl As IPointCollection = CType(FirstShape(pOut), IPointCollection)
        Dim xs As New List(Of Double), ys As New List(Of Double)
        For i As Integer = 0 To pColl.PointCount - 1
            xs.Add(pColl.Point(i).X) : ys.Add(pColl.Point(i).Y)
        Next
        ' The 9 long segment is split in three pieces of 3; the 2 long one stays whole.
        Assert.Equal(New Double() {0, 3, 6, 9, 9}, xs.ToArray())
        Assert.Equal(New Double() {0, 0, 0, 0, 2}, ys.ToArray())
        Assert.Equal(11.0, CType(FirstShape(pOut), ICurve).Length, 9)
    End Sub

    ''' <summary>
    ''' The Densify wizard while the spacing is being typed: a lone decimal separator keeps Finish
    ''' off without an error, and the finished number turns it on.
    ''' </summary>
    <Fact>
    Public Sub DensifyWizardTakesASpacingBeingTyped()
        Dim pLine As IPolyline = New Polyline
        Dim pIn As IFeatureClass = OneShapeClass("typed", "POLYLINE", pLine, {0, 0, 9, 0})
        JobData.ShowInMap(pIn)
        Using wiz As New JalneVik.DensifyWizard
            wiz.Show()
            wiz.txtResult.Text = Path.Combine(m_Folder, "typed_out.shp")
            wiz.cmbLay.SelectedItem = "typed"
            wiz.MainWizard.cmdNext.PerformClick()
            wiz.DeviationBox.Text = "1"
            wiz.ToleranceBox.Text = NativeMethods.GetSepSmbl()
            Assert.False(wiz.MainWizard.CurrentPage.FinishEnabled)
            wiz.ToleranceBox.Text = NativeMethods.GetSepSmbl() & "5"
            Assert.True(wiz.MainWizard.CurrentPage.FinishEnabled)
        End Using
    End Sub

End Class
