Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Snapping of points, polyline ends and vertices, and polygon vertices to the features of a reference class.</summary>
Friend Module PolygonSnapper

    ''' <summary>
    ''' Every vertex (with bEndsOnly only the first and last of each part) within dTol of the
    ''' reference features moves to the nearest reference vertex, or, unless bVertexOnly, to the
    ''' nearest point of a reference feature when no vertex is that close. Attributes are kept.
    ''' </summary>
    Friend Function SnapTo(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertexOnly As Boolean, ByVal bEndsOnly As Boolean) As IFeatureClass
        If pInFC Is Nothing OrElse pRefFC Is Nothing Then Return Nothing
        Dim refs As List(Of IGeometry) = GeometryHelper.FeatureList(pRefFC).Select(Function(f) f.ShapeCopy).ToList()
        Dim verts As List(Of IPoint) = refs.SelectMany(Function(g) FeatureClassBuilder2.Vertices(g)).ToList()
        Dim snap = Function(p As IPoint) As IPoint
                       Dim best As IPoint = Nothing, dBest As Double = dTol
                       For Each v As IPoint In verts
                           Dim d As Double = Math.Sqrt((v.X - p.X) ^ 2 + (v.Y - p.Y) ^ 2)
                           If d <= dBest Then dBest = d : best = v
                       Next
                       If best Is Nothing AndAlso Not bVertexOnly Then
                           For Each g As IGeometry In refs
                               Dim q As IPoint = CType(g, IProximityOperator).ReturnNearestPoint(p, esriSegmentExtension.esriNoExtension)
                               Dim d As Double = Math.Sqrt((q.X - p.X) ^ 2 + (q.Y - p.Y) ^ 2)
                               If d <= dBest Then dBest = d : best = q
                           Next
                       End If
                       Return If(best Is Nothing, p, FeatureClassBuilder2.NewPoint(best.X, best.Y, p.Z))
                   End Function
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                       If TypeOf g Is IPoint Then Return New IGeometry() {snap(CType(g, IPoint))}
                                                                                       Dim pColl As IPointCollection = CType(g, IPointCollection), i0 As Integer = 0
                                                                                       Dim ends As New HashSet(Of Integer)
                                                                                       For k As Integer = 0 To CType(g, IGeometryCollection).GeometryCount - 1
                                                                                           Dim n As Integer = FeatureClassBuilder2.Vertices(CType(g, IGeometryCollection).Geometry(k)).Count
                                                                                           ends.Add(i0) : ends.Add(i0 + n - 1) : i0 += n
                                                                                       Next
                                                                                       For i As Integer = 0 To pColl.PointCount - 1
                                                                                           If Not bEndsOnly OrElse ends.Contains(i) Then pColl.UpdatePoint(i, snap(pColl.Point(i)))
                                                                                       Next
                                                                                       Return New IGeometry() {g}
                                                                                   End Function)
    End Function

    Public Function SnapPolygons(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bNearest As Object, ByVal b7 As Object, Optional ByVal s8 As Object = Nothing, Optional ByVal b9 As Object = Nothing) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, CBool(bVertex) AndAlso Not CBool(bNearest), False)
    End Function
    Public Function SnapPolygonBoundaries(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bNearest As Object, ByVal b7 As Object) As IFeatureClass
        Return SnapPolygons(pInFC, pRefFC, sOutFName, dTol, bVertex, bNearest, b7)
    End Function
    Public Function SnapPolygonsMultiPart(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bNearest As Object, ByVal b7 As Object, ByVal s8 As Object, ByVal b9 As Object) As IFeatureClass
        Return SnapPolygons(pInFC, pRefFC, sOutFName, dTol, bVertex, bNearest, b7)
    End Function
    Public Function Snap(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal b5 As Object, ByVal b6 As Object, ByVal b7 As Object, ByVal s8 As Object, ByVal b9 As Object) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, False, False)
    End Function
    Public Function SnapAppend(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal b5 As Object, ByVal b6 As Object, ByVal b7 As Object) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, False, False)
    End Function

    ''' <summary>Polylines snapped: only their ends when bEnds, to reference vertices only when bVertex.</summary>
    Public Function SnapPolylines(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bEnds As Object, ByVal bVertex As Object, ByVal o7 As Object, ByVal o8 As Object, ByVal o9 As Object) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, CBool(bVertex), CBool(bEnds))
    End Function
    Public Function FindEndsForPolylines(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bNearest As Object, ByVal o7 As Object, ByVal o8 As Object, ByVal o9 As Object) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, CBool(bVertex) AndAlso Not CBool(bNearest), True)
    End Function

    ''' <summary>Points snapped to the reference features (to their vertices only when bVertex and not bEdge).</summary>
    Public Function SnapPoints2Points(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bEdge As Object, ByVal bZ As Object) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, CBool(bVertex) AndAlso Not CBool(bEdge), False)
    End Function
    Public Function GPSnapPointsFunction(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bEdge As Object, ByVal bZ As Object) As IFeatureClass
        Return SnapPoints2Points(pInFC, pRefFC, sOutFName, dTol, bVertex, bEdge, bZ)
    End Function
    Public Function wy(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bEdge As Object, ByVal bZ As Object) As IFeatureClass
        Return SnapPoints2Points(pInFC, pRefFC, sOutFName, dTol, bVertex, bEdge, bZ)
    End Function
End Module
End Namespace
