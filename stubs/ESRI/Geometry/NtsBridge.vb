' Stand-in helper for the host's geometry engine (ESRI.ArcGIS.Geometry): converts geometries to and from NetTopologySuite.
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>Conversion between the stand-in's geometries and NetTopologySuite's (also used to read and write shapefiles).</summary>
    Friend Module NtsBridge

        Private ReadOnly Factory As New Nts.GeometryFactory()

        Private Function Coord(p As Point) As Nts.Coordinate
            If Double.IsNaN(p.Z) AndAlso Double.IsNaN(p.M) Then Return New Nts.Coordinate(p.X, p.Y)
            Return New Nts.CoordinateZM(p.X, p.Y, p.Z, p.M)
        End Function
        Private Function Coords(pts As IEnumerable(Of Point), Optional close As Boolean = False) As Nts.Coordinate()
            Dim l = pts.Select(AddressOf Coord).ToList()
            If close AndAlso l.Count > 0 AndAlso Not l(0).Equals2D(l(l.Count - 1)) Then l.Add(l(0).Copy())
            Return l.ToArray()
        End Function
        Private Function LineOf(pts As List(Of Point)) As Nts.LineString
            If pts.Count = 1 Then Return Factory.CreateLineString(Coords({pts(0), pts(0)}))
            Return Factory.CreateLineString(Coords(pts))
        End Function
        Private Function RingOf(pts As List(Of Point)) As Nts.LinearRing
            Dim c = Coords(pts, True)
            While c.Length > 0 AndAlso c.Length < 4
                c = c.Concat({c(c.Length - 1)}).ToArray()
            End While
            Return Factory.CreateLinearRing(c)
        End Function

        ''' <summary>The NetTopologySuite geometry with the same coordinates. Polygon rings are grouped: each hole goes to the smallest exterior ring around it.</summary>
        Friend Function ToNts(g As IGeometry) As Nts.Geometry
            Select Case True
                Case g Is Nothing
                    Return Factory.CreateGeometryCollection()
                Case TypeOf g Is Point
                    Dim p = DirectCast(g, Point)
                    Return If(p.IsEmpty, Factory.CreatePoint(), Factory.CreatePoint(Coord(p)))
                Case TypeOf g Is Envelope
                    Dim e = DirectCast(g, Envelope)
                    If e.IsEmpty Then Return Factory.CreatePolygon()
                    If e.Width = 0 OrElse e.Height = 0 Then Return Factory.CreateLineString({New Nts.Coordinate(e.XMin, e.YMin), New Nts.Coordinate(e.XMax, e.YMax)})
                    Return Factory.ToGeometry(New Nts.Envelope(e.XMin, e.XMax, e.YMin, e.YMax))
                Case TypeOf g Is Multipoint
                    Return Factory.CreateMultiPoint(DirectCast(g, Multipoint).Pts.Select(Function(p) Factory.CreatePoint(Coord(p))).ToArray())
                Case TypeOf g Is Ring
                    Dim r = DirectCast(g, Ring)
                    Return If(r.IsEmpty, Factory.CreatePolygon(), Factory.CreatePolygon(RingOf(r.Pts)))
                Case TypeOf g Is CurveSequence
                    Dim c = DirectCast(g, CurveSequence)
                    Return If(c.IsEmpty, Factory.CreateLineString(), LineOf(c.Pts))
                Case TypeOf g Is Polyline
                    Dim lines = DirectCast(g, Polyline).Parts.Where(Function(p) p.Pts.Count > 0).Select(Function(p) LineOf(p.Pts)).ToArray()
                    Return If(lines.Length = 1, CType(lines(0), Nts.Geometry), Factory.CreateMultiLineString(lines))
                Case TypeOf g Is Polygon
                    Return PolygonToNts(DirectCast(g, Polygon))
                Case TypeOf g Is GeometryBag
                    Return Factory.CreateGeometryCollection(DirectCast(g, GeometryBag).Items.Select(AddressOf ToNts).ToArray())
            End Select
            Throw New NotSupportedException(g.GetType().Name)
        End Function

        Private Function PolygonToNts(g As Polygon) As Nts.Geometry
            Dim rings = g.Parts.Where(Function(p) p.Pts.Count > 0).Select(Function(p) New With {.Ring = RingOf(p.Pts), .Exterior = DirectCast(p, Ring).IsExterior}).ToList()
            ' With no clockwise ring (an unsimplified polygon drawn the other way) every ring counts as exterior.
            If Not rings.Any(Function(r) r.Exterior) Then rings = rings.Select(Function(r) New With {r.Ring, .Exterior = True}).ToList()
            Dim shells = rings.Where(Function(r) r.Exterior).Select(Function(r) r.Ring).ToList()
            Dim holes = shells.Select(Function(s) New List(Of Nts.LinearRing)).ToList()
            For Each h In rings.Where(Function(r) Not r.Exterior)
                Dim best = -1
                For i = 0 To shells.Count - 1
                    Dim sp = Factory.CreatePolygon(shells(i))
                    If sp.Covers(h.Ring) AndAlso (best < 0 OrElse sp.Area < Factory.CreatePolygon(shells(best)).Area) Then best = i
                Next
                ' A hole that no exterior ring covers is dropped here and is missing from the
                ' converted geometry. The host's polygon keeps every ring it was given.
                If best >= 0 Then holes(best).Add(h.Ring)
            Next
            Dim polys = shells.Select(Function(s, i) Factory.CreatePolygon(s, holes(i).ToArray())).ToArray()
            Return If(polys.Length = 1, CType(polys(0), Nts.Geometry), Factory.CreateMultiPolygon(polys))
        End Function

        Private Function Pt(c As Nts.Coordinate, hasZ As Boolean, hasM As Boolean) As Point
            Return New Point(c.X, c.Y, If(hasZ, c.Z, Double.NaN), If(hasM, c.M, Double.NaN))
        End Function
        Private Function Pts(cs As IEnumerable(Of Nts.Coordinate), hasZ As Boolean, hasM As Boolean) As List(Of Point)
            Return cs.Select(Function(c) Pt(c, hasZ, hasM)).ToList()
        End Function
        ''' <summary>The members of a geometry, collections flattened.</summary>
        Private Iterator Function Flatten(g As Nts.Geometry) As IEnumerable(Of Nts.Geometry)
            If TypeOf g Is Nts.GeometryCollection Then
                For i = 0 To g.NumGeometries - 1
                    For Each m In Flatten(g.GetGeometryN(i)) : Yield m : Next
                Next
            ElseIf Not g.IsEmpty Then
                Yield g
            End If
        End Function

        ''' <summary>The stand-in geometry for an NTS geometry: points, multipoints, polylines (line parts) and polygons (exterior rings clockwise, holes counter-clockwise).</summary>
        Friend Function FromNts(g As Nts.Geometry, Optional hasZ As Boolean = False, Optional hasM As Boolean = False) As IGeometry
            Dim t As esriGeometryType
            Select Case g.Dimension
                Case Nts.Dimension.Point : t = If(TypeOf g Is Nts.Point, esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryMultipoint)
                Case Nts.Dimension.Curve : t = esriGeometryType.esriGeometryPolyline
                Case Nts.Dimension.Surface : t = esriGeometryType.esriGeometryPolygon
                Case Else : t = esriGeometryType.esriGeometryPolygon
            End Select
            Return FromNts(g, hasZ, hasM, t)
        End Function

        ''' <summary>As FromNts, into the given type; members of other dimensions are left out (an empty geometry when none fits).</summary>
        Friend Function FromNts(g As Nts.Geometry, hasZ As Boolean, hasM As Boolean, type As esriGeometryType) As IGeometry
            If type = esriGeometryType.esriGeometryNull Then Return FromNts(g, hasZ, hasM)
            Dim members = Flatten(g).ToList()
            Dim r As GeometryBase
            Select Case type
                Case esriGeometryType.esriGeometryPoint
                    Dim p = members.OfType(Of Nts.Point)().FirstOrDefault()
                    r = If(p Is Nothing, New Point(), Pt(p.Coordinate, hasZ, hasM))
                Case esriGeometryType.esriGeometryMultipoint
                    r = New Multipoint With {.Pts = Pts(members.Where(Function(m) m.Dimension = Nts.Dimension.Point).SelectMany(Function(m) m.Coordinates), hasZ, hasM)}
                Case esriGeometryType.esriGeometryPolyline
                    Dim l As New Polyline
                    For Each m In members.OfType(Of Nts.LineString)()
                        l.Parts.Add(New Path With {.Pts = Pts(m.Coordinates, hasZ, hasM)})
                    Next
                    r = l
                Case Else
                    Dim pg As New Polygon
                    For Each m In members.OfType(Of Nts.Polygon)()
                        pg.Parts.Add(OrientedRing(m.Shell, True, hasZ, hasM))
                        For Each h In m.Holes : pg.Parts.Add(OrientedRing(h, False, hasZ, hasM)) : Next
                    Next
                    r = pg
            End Select
            r.ZAware = hasZ : r.MAware = hasM
            Return r
        End Function

        Private Function OrientedRing(r As Nts.LineString, exterior As Boolean, hasZ As Boolean, hasM As Boolean) As Ring
            Dim ring As New Ring With {.Pts = Pts(r.Coordinates, hasZ, hasM)}
            If ring.IsExterior <> exterior Then ring.Pts.Reverse()
            Return ring
        End Function

        ''' <summary>Which side of a line a coordinate lies on, from the nearest segment: positive left, negative right.</summary>
        Friend Function SideOf(line As Nts.Geometry, c As Nts.Coordinate) As Integer
            Dim best = Double.MaxValue, side = 0
            For Each m In Flatten(line).OfType(Of Nts.LineString)()
                Dim cs = m.Coordinates
                For i = 1 To cs.Length - 1
                    Dim seg As New Nts.LineSegment(cs(i - 1), cs(i))
                    Dim d = seg.Distance(c)
                    If d < best Then best = d : side = seg.OrientationIndex(c)
                Next
            Next
            Return side
        End Function
    End Module

End Namespace
