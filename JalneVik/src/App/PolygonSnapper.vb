Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Snapping of points, polyline ends and vertices, and polygon vertices to the features of a reference class.</summary>
Friend Module PolygonSnapper

    ''' <summary>
    ''' Every vertex (with bEndsOnly only the first and last of each part; none whose "x y" is in
    ''' pSkip) within dTol of the reference features moves to the nearest reference vertex (with
    ''' bNodes only the first and last of each reference part), or, unless bVertexOnly, to the
    ''' nearest point of a reference feature when no vertex is that close; with bEdgeOnly straight to
    ''' that point. With bZ a moved vertex takes the reference's Z there; with bInsert the reference
    ''' vertices within dTol of a line's or outline's segments are inserted into it. Attributes are kept.
    ''' </summary>
    Friend Function SnapTo(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertexOnly As Boolean, ByVal bEndsOnly As Boolean, Optional ByVal bEdgeOnly As Boolean = False, Optional ByVal bZ As Boolean = False, Optional ByVal bNodes As Boolean = False, Optional ByVal bInsert As Boolean = False, Optional ByVal pSkip As HashSet(Of String) = Nothing) As IFeatureClass
        If pInFC Is Nothing OrElse pRefFC Is Nothing Then Return Nothing
        Dim refs As List(Of List(Of IPoint)) = GeometryHelper.FeatureList(pRefFC, pInFC).SelectMany(Function(f) PartsOf(f.ShapeCopy)).ToList()
        Dim verts As List(Of IPoint) = refs.SelectMany(Function(pts) If(bNodes, {pts.First(), pts.Last()}, pts.ToArray())).ToList()
        Dim snap = Function(p As IPoint) As IPoint
                       Dim best As IPoint = Nothing, dBest As Double = dTol
                       For Each v As IPoint In If(bEdgeOnly, New List(Of IPoint), verts)
                           If Dist(v, p) <= dBest Then dBest = Dist(v, p) : best = v
                       Next
                       If best Is Nothing AndAlso Not bVertexOnly Then
                           For Each pts As List(Of IPoint) In refs
                               For i As Integer = 0 To Math.Max(0, pts.Count - 2)
                                   Dim q As IPoint = Nearest(p, pts(i), pts(Math.Min(i + 1, pts.Count - 1)))
                                   If Dist(q, p) <= dBest Then dBest = Dist(q, p) : best = q
                               Next
                           Next
                       End If
                       If best Is Nothing OrElse (pSkip IsNot Nothing AndAlso pSkip.Contains(p.X & " " & p.Y)) Then Return p
                       Return FeatureClassBuilder2.NewPoint(best.X, best.Y, If(bZ AndAlso Not Double.IsNaN(best.Z), best.Z, p.Z))
                   End Function
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                       If TypeOf g Is IPoint Then Return New IGeometry() {snap(CType(g, IPoint))}
                                                                                       Dim pColl As IPointCollection = CType(g, IPointCollection), i0 As Integer = 0
                                                                                       Dim ends As New HashSet(Of Integer), lasts As New HashSet(Of Integer)
                                                                                       For Each pts As List(Of IPoint) In PartsOf(g)
                                                                                           ends.Add(i0) : ends.Add(i0 + pts.Count - 1) : lasts.Add(i0 + pts.Count - 1) : i0 += pts.Count
                                                                                       Next
                                                                                       For i As Integer = pColl.PointCount - 1 To 0 Step -1
                                                                                           If Not bEndsOnly OrElse ends.Contains(i) Then pColl.UpdatePoint(i, snap(pColl.Point(i)))
                                                                                           If Not bInsert OrElse lasts.Contains(i) Then Continue For
                                                                                           Dim a As IPoint = pColl.Point(i), b As IPoint = pColl.Point(i + 1)
                                                                                           For Each v In verts.Select(Function(x) New With {x, .q = Nearest(x, a, b)}).Where(Function(o) Dist(o.q, o.x) <= dTol AndAlso Dist(o.q, a) > 0 AndAlso Dist(o.q, b) > 0).OrderByDescending(Function(o) Dist(o.q, a)).ToList()
                                                                                               pColl.AddPoint(FeatureClassBuilder2.NewPoint(v.x.X, v.x.Y, If(bZ, v.x.Z, v.q.Z)), after:=i)
                                                                                           Next
                                                                                       Next
                                                                                       Return New IGeometry() {g}
                                                                                   End Function)
    End Function

    Private Function Dist(ByVal a As IPoint, ByVal b As IPoint) As Double
        Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
    End Function

    ''' <summary>The point of the segment a-b nearest p, with the Z between theirs.</summary>
    Private Function Nearest(ByVal p As IPoint, ByVal a As IPoint, ByVal b As IPoint) As IPoint
        Dim d2 As Double = (b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2
        Dim t As Double = If(d2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * (b.X - a.X) + (p.Y - a.Y) * (b.Y - a.Y)) / d2)))
        Return FeatureClassBuilder2.NewPoint(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), a.Z + t * (b.Z - a.Z))
    End Function

    ''' <summary>The vertices of each part of a shape (a point or a multipoint's point is a part of one).</summary>
    Private Function PartsOf(ByVal g As IGeometry) As List(Of List(Of IPoint))
        If Not TypeOf g Is IGeometryCollection Then Return New List(Of List(Of IPoint)) From {FeatureClassBuilder2.Vertices(g)}
        Return Enumerable.Range(0, CType(g, IGeometryCollection).GeometryCount).Select(Function(k) FeatureClassBuilder2.Vertices(CType(g, IGeometryCollection).Geometry(k))).ToList()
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

    ''' <summary>
    ''' Polyline ends snapped. The wizard passes its targets (o5 vertices, o6 edges, both: vertices
    ''' first), o7 to insert the reference vertices into the lines, o8 "EDGE_END" (Node: the
    ''' reference's part ends as its vertices) or "END", and o9 Snap Z. The tool passes IgnorePseudos
    ''' (o5) and IgnoreJunctions (o6), which leave the ends that two or more than two lines share,
    ''' its measurement base (o7, o8: only its fallback False, 54558 reaches here, see the README's
    ''' known limits) and Snap2Edge (o9): edges as well as vertices.
    ''' </summary>
    Public Function SnapPolylines(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal o5 As Object, ByVal o6 As Object, ByVal o7 As Object, ByVal o8 As Object, ByVal o9 As Object) As IFeatureClass
        Dim bV As Boolean = CBool(o5), bE As Boolean = CBool(o6), s8 As String = CStr(If(TypeOf o8 Is String, o8, ""))
        If s8 = "END" OrElse s8 = "EDGE_END" Then Return SnapTo(pInFC, pRefFC, sOutFName, dTol, bV AndAlso Not bE, True, bE AndAlso Not bV, CBool(o9), s8 = "EDGE_END", CBool(o7) AndAlso bV)
        If pInFC Is Nothing Then Return Nothing
        Dim deg = GeometryHelper.FeatureList(pInFC).SelectMany(Function(f) PartsOf(f.Shape).SelectMany(Function(pts) {pts.First(), pts.Last()})).GroupBy(Function(p) p.X & " " & p.Y).ToDictionary(Function(gr) gr.Key, Function(gr) gr.Count())
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, Not CBool(o9), True, pSkip:=New HashSet(Of String)(deg.Keys.Where(Function(k) (bV AndAlso deg(k) = 2) OrElse (bE AndAlso deg(k) > 2))))
    End Function
    ''' <summary>The API: o9 its Snap Z (o7, o8 its snap choice, only its fallback False, 54558 reaching here).</summary>
    Public Function FindEndsForPolylines(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bNearest As Object, ByVal o7 As Object, ByVal o8 As Object, ByVal o9 As Object) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, CBool(bVertex) AndAlso Not CBool(bNearest), True, bZ:=CBool(o9))
    End Function

    ''' <summary>
    ''' Points snapped to the reference features (the wizard and the API): to their vertices only when
    ''' bVertex alone, to the nearest point of their edges when bEdge alone, else vertices first; with
    ''' bZ taking the reference's Z.
    ''' </summary>
    Public Function SnapPoints2Points(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bVertex As Object, ByVal bEdge As Object, ByVal bZ As Object) As IFeatureClass
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, CBool(bVertex) AndAlso Not CBool(bEdge), False, CBool(bEdge) AndAlso Not CBool(bVertex), CBool(bZ))
    End Function
    ''' <summary>The tool: to the vertices only when the flag of the reference's kind (points, line vertices, polygon vertices) is set.</summary>
    Public Function GPSnapPointsFunction(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dTol As Double, ByVal bPoint As Object, ByVal bLine As Object, ByVal bPolygon As Object) As IFeatureClass
        If pRefFC Is Nothing Then Return Nothing
        Return SnapTo(pInFC, pRefFC, sOutFName, dTol, CBool(If(pRefFC.ShapeType = esriGeometryType.esriGeometryPolyline, bLine, If(pRefFC.ShapeType = esriGeometryType.esriGeometryPolygon, bPolygon, bPoint))), False)
    End Function
End Module
End Namespace
