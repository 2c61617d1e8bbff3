Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Removes features whose shape repeats another's.</summary>
Friend Module DuplicateRemover

    ''' <summary>
    ''' A copy of the class without the features whose shape equals an earlier feature's or, when
    ''' a reference class is given, a shape of that class.
    ''' </summary>
    Public Function RemoveDuplicates(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal vRef As Object) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim seen As List(Of IGeometry) = GeometryHelper.FeatureList(GeometryHelper.AsClass(vRef)).Select(Function(f) f.ShapeCopy).ToList()
        Dim rows As New List(Of Object())
        For Each f As IFeature In GeometryHelper.FeatureList(pInFC)
            Dim g As IGeometry = f.ShapeCopy
            If seen.Any(Function(s) s.GeometryType = g.GeometryType AndAlso CType(s, IRelationalOperator).Equals(g)) Then Continue For
            seen.Add(g)
            rows.Add(New Object() {g, f})
        Next
        Return GeometryHelper.Emit(pInFC, sOutFName, pInFC.ShapeType, rows)
    End Function
    Public Function RemoveDuplicate(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sLabel As Object, ByVal vRef As Object) As IFeatureClass
        Return RemoveDuplicates(pInFC, sOutFName, sLabel, vRef)
    End Function
End Module
End Namespace
