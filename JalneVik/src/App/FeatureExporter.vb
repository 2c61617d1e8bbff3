Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Explode multipart features: the job behind ETGWCore.ExplodeMultiPart and its tool.</summary>
Friend Module FeatureExporter

    ''' <summary>
    ''' Writes sOutFName with the input's fields and geometry type and, for each feature, one
    ''' feature a part (a polygon's outer ring with its holes, a polyline's path, a multipoint's
    ''' point), each with its feature's values. The job name, shape label, field rules and the
    ''' rest that the callers pass name the job: a part keeps its feature's values. Nothing on failure.
    ''' </summary>
    Public Function MultipartToSinglepart(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sJob As String, ByVal sShapeLabel As String, ByVal updateRules As IDictionary(Of String, String), ByVal newFields As IDictionary(Of String, String), ByVal sSumRule As String, ByVal b8 As Boolean, ByVal v9 As Object, ByVal b10 As Boolean, ByVal b11 As Boolean) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim eType As esriGeometryType = pInFC.ShapeType
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, eType, Function(g As IGeometry) SinglePartsOf(g, eType))
    End Function
    Public Function ETCSExplodeMultiPart(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sJob As String, ByVal sShapeLabel As String, ByVal updateRules As IDictionary(Of String, String), ByVal newFields As IDictionary(Of String, String), ByVal sSumRule As String, ByVal b8 As Boolean, ByVal v9 As Object, ByVal b10 As Boolean, ByVal b11 As Boolean) As IFeatureClass
        Return MultipartToSinglepart(pInFC, sOutFName, sJob, sShapeLabel, updateRules, newFields, sSumRule, b8, v9, b10, b11)
    End Function

    ''' <summary>The single parts of a shape of type eType, as shapes of that type (a point is its own part).</summary>
    Friend Function SinglePartsOf(ByVal g As IGeometry, ByVal eType As esriGeometryType) As IEnumerable(Of IGeometry)
        Select Case eType
            Case esriGeometryType.esriGeometryPolygon
                Dim n As NetTopologySuite.Geometries.Geometry = GeometryHelper.ToNts(g)
                Return Enumerable.Range(0, n.NumGeometries).Select(Function(i) GeometryHelper.FromNts(n.GetGeometryN(i), eType, g.SpatialReference)).ToList()
            Case esriGeometryType.esriGeometryPolyline
                Return FeatureClassBuilder.PartsOf(g).Where(Function(p) p.Count > 1).Select(Function(p) CType(FeatureClassBuilder2.PolylineFrom(p), IGeometry)).ToList()
            Case esriGeometryType.esriGeometryMultipoint
                Return FeatureClassBuilder2.Vertices(g).Select(Function(p)
                                                                   Dim m As IPointCollection = New Multipoint
                                                                   m.AddPoint(FeatureClassBuilder2.NewPoint(p.X, p.Y, p.Z))
                                                                   Return CType(m, IGeometry)
                                                               End Function).ToList()
        End Select
        Return {g}
    End Function

End Module
End Namespace
