Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Surface jobs over a TIN stored as polygonZ triangles: Z of features, contours, points on contours, slope and aspect.</summary>
Friend Module Interpolator

    ''' <summary>The first three vertices (x, y, z) of every triangle of the class (projected into vTo's reference when given).</summary>
    Private Function Triangles(ByVal pTinFC As IFeatureClass, Optional ByVal vTo As Object = Nothing) As List(Of IPoint())
        ' Each TIN feature becomes an array of its first three vertices, read after FeatureList
        ' has projected it into vTo's reference when vTo is given. The Where drops any shape that
        ' yields fewer than three vertices, so every array that ZAt indexes has exactly three
        ' points and t(2) always exists.
        Return GeometryHelper.FeatureList(pTinFC, vTo).Select(Function(f) FeatureClassBuilder2.Vertices(f.Shape).Take(3).ToArray()).Where(Function(t) t.Length = 3).ToList()
    End Function

    ''' <summary>Z at (x, y) on the plane of the triangle that holds the point; NaN outside every triangle.</summary>
    Friend Function ZAt(ByVal tris As List(Of IPoint()), ByVal x As Double, ByVal y As Double) As Double
        ' Triangles are tried in list order and the first one that holds the point wins. A point
        ' on an edge shared by two triangles therefore takes its Z from whichever comes first;
        ' both planes pass through the edge's two end vertices, so where those ends match the two
        ' answers agree.
        For Each t As IPoint() In tris
            ' d is the determinant of the triangle's plan-view edges, twice its signed area. It is
            ' the common denominator of the barycentric weights below and is zero when the three
            ' corners are collinear in XY.
            Dim d As Double = (t(1).Y - t(2).Y) * (t(0).X - t(2).X) + (t(2).X - t(1).X) * (t(0).Y - t(2).Y)
            ' A triangle with no plan area gives no weights to solve for, since the division below
            ' would be by zero, so it is skipped rather than tested.
            If d = 0 Then Continue For
            ' a is the barycentric weight of t(0), b that of t(1) and 1 - a - b that of t(2).
            ' Example: corners (0,0) Z 0, (1,0) Z 10 and (0,1) Z 20 give d = 1; at (0.25, 0.25), a
            ' = -0.25 + 0.75 = 0.5 and b = 0.25, so Z = 0.5*0 + 0.25*10 + 0.25*20 = 7.5.
            Dim a As Double = ((t(1).Y - t(2).Y) * (x - t(2).X) + (t(2).X - t(1).X) * (y - t(2).Y)) / d
            Dim b As Double = ((t(2).Y - t(0).Y) * (x - t(2).X) + (t(0).X - t(2).X) * (y - t(2).Y)) / d
            ' The point is inside when all three weights are non-negative. The 1e-9 slack admits
            ' points that lie exactly on an edge or a vertex despite rounding, so an input vertex
            ' on a TIN edge still gets a Z.
            If a >= -0.000000001 AndAlso b >= -0.000000001 AndAlso a + b <= 1.000000001 Then Return a * t(0).Z + b * t(1).Z + (1 - a - b) * t(2).Z
        Next
        ' NaN is the only "outside every triangle" signal. Callers must test it with Double.IsNaN,
        ' because NaN never compares equal to itself.
        Return Double.NaN
    End Function

    ''' <summary>The input's features with Z from the TIN at every vertex; features with a vertex off the TIN are left out.</summary>
    Public Function InterpolateZ(ByVal vIn As Object, ByVal vTin As Object, ByVal sOutFName As String) As IFeatureClass
        ' pInFC is passed as vTo, so the triangles come back in the input class's reference and
        ' each input vertex's XY can be compared with them directly.
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn), tris As List(Of IPoint()) = Triangles(GeometryHelper.AsClass(vTin), pInFC)
        ' Without an input class or any usable triangle there is nothing to interpolate, and the
        ' caller gets Nothing rather than an empty output class.
        If pInFC Is Nothing OrElse tris.Count = 0 Then Return Nothing
        ' The callback returns each feature's geometry as an array. One element keeps the feature
        ' with that shape; an empty array leaves the feature out of the output.
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(f As IFeature, g As IGeometry)
                                                                                       ' A single point has no point collection to update,
                                                                                       ' so it is rebuilt as a new point at the same XY
                                                                                       ' with the surface Z.
                                                                                       If TypeOf g Is IPoint Then
                                                                                           Dim z As Double = ZAt(tris, CType(g, IPoint).X, CType(g, IPoint).Y)
                                                                                           Return If(Double.IsNaN(z), New IGeometry() {}, New IGeometry() {FeatureClassBuilder2.NewPoint(CType(g, IPoint).X, CType(g, IPoint).Y, z)})
                                                                                       End If
                                                                                       ' The geometry is made Z-aware before its vertices
                                                                                       ' are given Z values.
                                                                                       CType(g, IZAware).ZAware = True
                                                                                       Dim pColl As IPointCollection = CType(g, IPointCollection)
                                                                                       For i As Integer = 0 To pColl.PointCount - 1
                                                                                           Dim p As IPoint = pColl.Point(i), z As Double = ZAt(tris, p.X, p.Y)
                                                                                           ' One vertex outside every triangle ends the loop
                                                                                           ' and leaves the whole feature out, so no output
                                                                                           ' shape mixes interpolated and missing Z values.
                                                                                           If Double.IsNaN(z) Then Return New IGeometry() {}
                                                                                           ' Each vertex is replaced by a new point with the
                                                                                           ' same X and Y and the surface Z, so the shape's
                                                                                           ' plan position never changes.
                                                                                           pColl.UpdatePoint(i, FeatureClassBuilder2.NewPoint(p.X, p.Y, z))
                                                                                       Next
                                                                                       Return New IGeometry() {g}
                                                                                   End Function, 1)
    End Function
    ''' <summary>
    ''' Points need no separate path, because InterpolateZ already rebuilds point geometry with its
    ''' Z; this name passes straight through.
    ''' </summary>
    Public Function InterpolateZforPoints(ByVal vIn As Object, ByVal vTin As Object, ByVal sOutFName As String) As IFeatureClass
        Return InterpolateZ(vIn, vTin, sOutFName)
    End Function

    ''' <summary>Layer to 3D: the features of the first layer with Z from the TIN of the second, written to sOutFName (in the folder sWs when not a full path).</summary>
    Public Function ConvertFeaturesTo3D(ByVal vIn As Object, ByVal vTin As Object, ByVal sOutFName As String, ByVal sWs As Object, ByVal pMap As Object, ByRef sMessage As String) As Boolean
        ' A rooted sOutFName is used as it is, and so is any name when sWs is not a String.
        ' Otherwise OutPath builds the path from the folder and the name; for example, sWs "out"
        ' with sOutFName "dem3d" gives OutPath("out", "dem3d").
        Dim sOut As String = If(IO.Path.IsPathRooted(sOutFName) OrElse Not TypeOf sWs Is String, sOutFName, GeometryHelper.OutPath(CStr(sWs), sOutFName))
        ' pMap lets AsClass resolve the two arguments, which may be map layers rather than
        ' classes. Success means only that InterpolateZ returned a class; sMessage is not set
        ' here.
        Return InterpolateZ(GeometryHelper.AsClass(vIn, pMap), GeometryHelper.AsClass(vTin, pMap), sOut) IsNot Nothing
    End Function

    ''' <summary>Contour lines of the TIN every dInterval from dBase, merged a level at a time, with field CONTOUR (and Z when bZ).</summary>
    Public Function InterpolateContours(ByVal pTinFC As IFeatureClass, ByVal sOutFName As String, ByVal dBase As Double, ByVal dInterval As Double, ByVal bZ As Object) As IFeatureClass
        ' Triangles is called without vTo, so the contours are computed in the TIN's own
        ' reference, which is also the one handed to WriteShapes at the end.
        Dim tris As List(Of IPoint()) = Triangles(pTinFC)
        ' The level loop below steps by dInterval, so only a positive interval moves it upward
        ' from zMin to zMax. Zero or a negative value returns Nothing before any work is done.
        If tris.Count = 0 OrElse dInterval <= 0 Then Return Nothing
        Dim fac As New NetTopologySuite.Geometries.GeometryFactory()
        ' levels maps each contour level to its segments, and because it is sorted the output rows
        ' come out in ascending level. seen holds one text key per level and segment, so a segment
        ' reached from two triangles is added once.
        Dim levels As New SortedDictionary(Of Double, List(Of NetTopologySuite.Geometries.Geometry)), seen As New HashSet(Of String)
        For Each t As IPoint() In tris
            Dim zMin As Double = t.Min(Function(p) p.Z), zMax As Double = t.Max(Function(p) p.Z)
            ' The first level cut is the lowest dBase + k*dInterval at or above the triangle's
            ' lowest Z. Example: dBase 0, dInterval 10 and corner Z values 12, 27 and 35 give
            ' Ceiling(1.2) = 2, so levels 20 and 30 are cut. A triangle spanning 12 to 18 gets no
            ' level at all.
            For L As Double = dBase + Math.Ceiling((zMin - dBase) / dInterval) * dInterval To zMax Step dInterval
                ' lv is a copy of L made for each pass, and it is what the lambdas below capture.
                Dim lv As Double = L
                ' The vertices on the level and the crossings of the other edges: an edge on the level is a contour too, kept once where two triangles share it.
                Dim cuts = t.Where(Function(p) p.Z = lv).Select(Function(p) New NetTopologySuite.Geometries.Coordinate(p.X, p.Y)).Concat(Enumerable.Range(0, 3).Select(Function(i) New With {.A = t(i), .B = t((i + 1) Mod 3)}).Where(Function(e) (e.A.Z - lv) * (e.B.Z - lv) < 0).Select(Function(e)
                                                                                                                                                                                                                                                                     ' r is the fraction of the way from A to B at which
                                                                                                                                                                                                                                                                     ' the level lies. Example: A at Z 12 and B at Z 27
                                                                                                                                                                                                                                                                     ' with level 20 give r = 8/15, so the crossing is
                                                                                                                                                                                                                                                                     ' 8/15 of the way from A's XY to B's XY.
                                                                                                                                                                                                                                                                     Dim r As Double = (lv - e.A.Z) / (e.B.Z - e.A.Z)
                                                                                                                                                                                                                                                                     Return New NetTopologySuite.Geometries.Coordinate(e.A.X + r * (e.B.X - e.A.X), e.A.Y + r * (e.B.Y - e.A.Y))
                                                                                                                                                                                                                                                                 End Function)).OrderBy(Function(c) c.X).ThenBy(Function(c) c.Y).ToList()
                ' Only two distinct points make a segment. A triangle touching the level at one
                ' corner gives one point and a triangle lying flat on the level gives three, so
                ' both are skipped. seen.Add returns False for a repeated key, which skips the
                ' second copy of a shared edge.
                If cuts.Count <> 2 OrElse cuts(0).Equals2D(cuts(1)) OrElse Not seen.Add(lv & " " & cuts(0).ToString() & cuts(1).ToString()) Then Continue For
                If Not levels.ContainsKey(lv) Then levels(lv) = New List(Of NetTopologySuite.Geometries.Geometry)
                levels(lv).Add(fac.CreateLineString({cuts(0), cuts(1)}))
            Next
        Next
        Dim rows As New List(Of Object())
        For Each kv In levels
            ' A new LineMerger is made for each level, so it joins only segments of that level
            ' that meet end to end. Pieces of different levels are never joined together.
            Dim merger As New NetTopologySuite.Operation.Linemerge.LineMerger()
            merger.Add(kv.Value)
            For Each pLine As NetTopologySuite.Geometries.Geometry In merger.GetMergedLineStrings()
                Dim pOut As IGeometry = GeometryHelper.FromNts(pLine, esriGeometryType.esriGeometryPolyline)
                ' With bZ, the polyline goes through MovePoints with an identity (x, y) mapping,
                ' and then SetZ gives every vertex the level as its Z.
                If CBool(bZ) Then pOut = GeometryHelper.MovePoints(pOut, Function(x, y) New Double() {x, y}) : SetZ(pOut, kv.Key)
                ' Each row holds the shape followed by its level, in the order of the field list
                ' "CONTOUR:D".
                rows.Add(New Object() {pOut, kv.Key})
            Next
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, CType(pTinFC, IGeoDataset).SpatialReference, "CONTOUR:D", rows, CBool(bZ))
    End Function
    ''' <summary>
    ''' SetZ works on g in place. It makes g Z-aware and rewrites each vertex with its own X and Y
    ''' and the given z, so every vertex of a contour line ends up at the same height.
    ''' </summary>
    Private Sub SetZ(ByVal g As IGeometry, ByVal z As Double)
        CType(g, IZAware).ZAware = True
        Dim pColl As IPointCollection = CType(g, IPointCollection)
        For i As Integer = 0 To pColl.PointCount - 1
            pColl.UpdatePoint(i, FeatureClassBuilder2.NewPoint(pColl.Point(i).X, pColl.Point(i).Y, z))
        Next
    End Sub

    ''' <summary>
    ''' Points every dSpacing along each contour line, the first dDist from the line's start, with its
    ''' CONTOUR value (the first vertex's Z without that field) as Z; with bAngle also ANGLE, the line's
    ''' direction there (degrees counterclockwise from east), and LENGTH, the distance along the line.
    ''' </summary>
    Public Function CreatePointsOnContourLines(ByVal vIn As Object, ByVal sOutFName As String, ByVal dSpacing As Double, ByVal dDist As Object, ByVal bAngle As Object) As IFeatureClass
        Dim pInFC As IFeatureClass = GeometryHelper.AsClass(vIn)
        ' A zero or negative spacing would keep the distance loop from moving along the line, so
        ' Nothing is returned.
        If pInFC Is Nothing OrElse dSpacing <= 0 Then Return Nothing
        ' If(bAngle, False) turns a missing flag into False before CBool, so passing Nothing means
        ' no ANGLE or LENGTH fields.
        Dim bAL As Boolean = CBool(If(bAngle, False))
        Dim rows As New List(Of Object())
        For Each f As IFeature In GeometryHelper.FeatureList(pInFC)
            Dim pCurve As ICurve = CType(f.Shape, ICurve)
            ' NumberOr takes the CONTOUR field when the feature has one and otherwise the first
            ' vertex's Z. That fallback vertex is read in either case, since it is an argument.
            Dim z As Double = FeatureClassBuilder2.NumberOr(f, "CONTOUR", FeatureClassBuilder2.Vertices(f.Shape)(0).Z)
            ' Distances run from dDist (0 when dDist is not numeric) up to and including the
            ' line's length. Example: a length of 250 with dSpacing 100 and dDist 30 gives points
            ' at 30, 130 and 230.
            For d As Double = If(IsNumeric(dDist), CDbl(dDist), 0) To pCurve.Length Step dSpacing
                ' e is one millionth of the line's length, the half-width of the short chord that
                ' measures the line's direction at d.
                Dim p As IPoint = New Point, pA As IPoint = New Point, pB As IPoint = New Point, e As Double = pCurve.Length * 0.000001
                pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, d, False, p)
                ' The chord ends are clamped to the line, so at d = 0 pA is the start and the
                ' direction comes from the stretch just after it; at the far end pB is clamped the
                ' same way.
                pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, Math.Max(0, d - e), False, pA)
                pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, Math.Min(pCurve.Length, d + e), False, pB)
                ' Atan2 in degrees lies between -180 and 180, and adding 360 then taking Mod 360
                ' maps it to 0 up to 360. For example, a line heading south gives -90, which
                ' becomes 270. A NaN level is written as 0 in both the point's Z and CONTOUR.
                rows.Add(New Object() {FeatureClassBuilder2.NewPoint(p.X, p.Y, If(Double.IsNaN(z), 0, z)), If(Double.IsNaN(z), 0, z), (Math.Atan2(pB.Y - pA.Y, pB.X - pA.X) * 180 / Math.PI + 360) Mod 360, d})
            Next
        Next
        ' The field list names ANGLE and LENGTH only when bAngle is set, while every row carries
        ' all four values. The final True writes the points with Z.
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPoint, CType(pInFC, IGeoDataset).SpatialReference, "CONTOUR:D" & If(bAL, ",ANGLE:D,LENGTH:D", ""), rows, True)
    End Function

    ''' <summary>
    ''' The TIN's triangles with ELEV (mean Z), SLOPE (degrees), ASPECT (degrees clockwise from
    ''' north, downhill; -1 when flat), HILLSHADE (0-255 lit from dAzimuth and dAltitude) and AREA,
    ''' each only when its flag (b1, b2, b3, b4, b5 in that order) is on.
    ''' </summary>
    Public Function AnalyzeTIN(ByVal pTinFC As IFeatureClass, ByVal sOutFName As String, ByVal b1 As Object, ByVal b2 As Object, ByVal b3 As Object, ByVal b4 As Object, ByVal dAzimuth As Double, ByVal dAltitude As Double, ByVal b5 As Object, ByVal o6 As Object, ByVal b7 As Object) As IFeatureClass
        If pTinFC Is Nothing Then Return Nothing
        ' dAzimuth counts clockwise from north, and 90 - dAzimuth turns it into the
        ' counterclockwise-from-east angle that Cos and Sin expect below. Example: an azimuth of
        ' 315 gives -225 degrees, the same direction as 135.
        Dim az As Double = (90 - dAzimuth) * Math.PI / 180, alt As Double = dAltitude * Math.PI / 180
        ' The five flags, with Nothing read as False, follow field order. The same array filters
        ' the field names here and the values in each row, so names and values stay aligned.
        Dim bOn As Boolean() = {b1, b2, b3, b4, b5}.Select(Function(b) CBool(If(b, False))).ToArray()
        Return GeometryHelper.EmitWith(pTinFC, sOutFName, esriGeometryType.esriGeometryPolygon, String.Join(",", {"ELEV:D", "SLOPE:D", "ASPECT:D", "HILLSHADE:D", "AREA:D"}.Where(Function(n, i) bOn(i))), GeometryHelper.FeatureList(pTinFC).Select(Function(f)
                                                                                                                                                                                          Dim t As IPoint() = FeatureClassBuilder2.Vertices(f.Shape).Take(3).ToArray()
                                                                                                                                                                                          ' A shape with fewer than three vertices yields a
                                                                                                                                                                                          ' row whose only item is Nothing.
                                                                                                                                                                                          If t.Length < 3 Then Return New Object() {Nothing}
                                                                                                                                                                                          Dim ux As Double = t(1).X - t(0).X, uy As Double = t(1).Y - t(0).Y, uz As Double = t(1).Z - t(0).Z
                                                                                                                                                                                          Dim vx As Double = t(2).X - t(0).X, vy As Double = t(2).Y - t(0).Y, vz As Double = t(2).Z - t(0).Z
                                                                                                                                                                                          ' n is the cross product u x v, a normal to the
                                                                                                                                                                                          ' triangle's plane. nz equals twice the signed plan
                                                                                                                                                                                          ' area, and its sign follows the winding order of
                                                                                                                                                                                          ' the corners.
                                                                                                                                                                                          Dim nx As Double = uy * vz - uz * vy, ny As Double = uz * vx - ux * vz, nz As Double = ux * vy - uy * vx
                                                                                                                                                                                          ' Flipping the normal so that it points upward makes
                                                                                                                                                                                          ' slope, aspect and shade independent of whether the
                                                                                                                                                                                          ' corners run clockwise or counterclockwise.
                                                                                                                                                                                          If nz < 0 Then nx = -nx : ny = -ny : nz = -nz
                                                                                                                                                                                          Dim nl As Double = Math.Sqrt(nx * nx + ny * ny + nz * nz)
                                                                                                                                                                                          ' Slope is the angle between the normal and the
                                                                                                                                                                                          ' vertical. Example: corners (0,0,0), (10,0,0) and
                                                                                                                                                                                          ' (0,10,10) give n = (0, -100, 100) and a slope of
                                                                                                                                                                                          ' atan2(100, 100) = 45 degrees.
                                                                                                                                                                                          Dim slope As Double = Math.Atan2(Math.Sqrt(nx * nx + ny * ny), nz)
                                                                                                                                                                                          ' The horizontal part of the upward normal points
                                                                                                                                                                                          ' downhill, and Atan2(nx, ny) measures it clockwise
                                                                                                                                                                                          ' from north. In the example, n = (0, -100, 100)
                                                                                                                                                                                          ' gives 180, south, the direction in which the plane
                                                                                                                                                                                          ' z = y falls. A level triangle has no horizontal
                                                                                                                                                                                          ' part and gets -1.
                                                                                                                                                                                          Dim aspect As Double = If(nx = 0 AndAlso ny = 0, -1, (Math.Atan2(nx, ny) * 180 / Math.PI + 360) Mod 360)
                                                                                                                                                                                          ' The shade is 255 times the cosine between the unit
                                                                                                                                                                                          ' normal and the sun direction (cos alt cos az, cos
                                                                                                                                                                                          ' alt sin az, sin alt). Faces turned away from the
                                                                                                                                                                                          ' sun are raised to 0. Example: a level triangle
                                                                                                                                                                                          ' under a sun at altitude 45 gets 255 * sin 45 ≈
                                                                                                                                                                                          ' 180.3.
                                                                                                                                                                                          Dim shade As Double = Math.Max(0, 255 * (nx * Math.Cos(alt) * Math.Cos(az) + ny * Math.Cos(alt) * Math.Sin(az) + nz * Math.Sin(alt)) / nl)
                                                                                                                                                                                          ' The row is a copy of the shape, then the source
                                                                                                                                                                                          ' feature, then the flagged values in field order.
                                                                                                                                                                                          ' ELEV is the mean of the three Z values (10, 20 and
                                                                                                                                                                                          ' 30 give 20), and Abs(nz)/2 is the plan area, 50 in
                                                                                                                                                                                          ' the slope example.
                                                                                                                                                                                          Return New Object() {f.ShapeCopy, f}.Concat(New Object() {t.Average(Function(p) p.Z), slope * 180 / Math.PI, aspect, shade, Math.Abs(nz) / 2}.Where(Function(v, i) bOn(i))).ToArray()
                                                                                                                                                                                      End Function))
    End Function
End Module
End Namespace
