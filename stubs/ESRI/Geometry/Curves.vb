' Stand-in for the host's point sequences (ESRI.ArcGIS.Geometry): Path, Ring, Multipoint and Line co-classes and their curve arithmetic.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>Arithmetic on an ordered list of vertices joined by straight segments.</summary>
    Friend Module CurveMath
        Friend Function SegLen(a As Point, b As Point) As Double
            Return Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
        End Function
        Friend Function Length(pts As IList(Of Point)) As Double
            Dim s = 0.0
            For i = 1 To pts.Count - 1 : s += SegLen(pts(i - 1), pts(i)) : Next
            Return s
        End Function
        ''' <summary>The point at t (0..1) between a and b, Z and M interpolated.</summary>
        Friend Function Lerp(a As Point, b As Point, t As Double) As Point
            Return New Point(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t, a.Z + (b.Z - a.Z) * t, a.M + (b.M - a.M) * t)
        End Function
        ''' <summary>The point at a distance along the vertices; beyond the ends it is extended along the end segment when asked, else clamped.</summary>
        Friend Function PointAt(pts As IList(Of Point), d As Double, Optional extend As esriSegmentExtension = esriSegmentExtension.esriNoExtension) As Point
            If pts.Count = 0 Then Return New Point()
            If pts.Count = 1 Then Return pts(0).Copy()
            Dim total = Length(pts)
            If d <= 0 Then
                If d < 0 AndAlso (extend And esriSegmentExtension.esriExtendTangentAtFrom) <> 0 Then Return Lerp(pts(0), pts(1), d / SegLen(pts(0), pts(1)))
                Return pts(0).Copy()
            End If
            If d >= total Then
                Dim n = pts.Count - 1
                If d > total AndAlso (extend And esriSegmentExtension.esriExtendTangentAtTo) <> 0 Then Return Lerp(pts(n - 1), pts(n), 1 + (d - total) / SegLen(pts(n - 1), pts(n)))
                Return pts(n).Copy()
            End If
            Dim run = 0.0
            For i = 1 To pts.Count - 1
                Dim l = SegLen(pts(i - 1), pts(i))
                If run + l >= d AndAlso l > 0 Then Return Lerp(pts(i - 1), pts(i), (d - run) / l)
                run += l
            Next
            Return pts(pts.Count - 1).Copy()
        End Function
        ''' <summary>The vertices between two distances along the curve, end points interpolated.</summary>
        Friend Function SubCurve(pts As IList(Of Point), d0 As Double, d1 As Double) As List(Of Point)
            Dim r As New List(Of Point) From {PointAt(pts, d0)}
            Dim run = 0.0
            For i = 1 To pts.Count - 1
                run += SegLen(pts(i - 1), pts(i))
                If run > d0 AndAlso run < d1 Then r.Add(pts(i).Copy())
            Next
            r.Add(PointAt(pts, d1))
            Return r
        End Function
        ''' <summary>The nearest point on the vertices to p, with its distance along, its distance off and whether p lies on the right.</summary>
        Friend Function Nearest(pts As IList(Of Point), p As IPoint, ByRef along As Double, ByRef off As Double, ByRef right As Boolean) As Point
            Dim best As Point = If(pts.Count > 0, pts(0).Copy(), New Point()), run = 0.0
            off = If(pts.Count > 0, SegLen(pts(0), New Point(p.X, p.Y)), Double.NaN) : along = 0 : right = False
            For i = 1 To pts.Count - 1
                Dim a = pts(i - 1), b = pts(i), l = SegLen(a, b)
                Dim t = If(l = 0, 0, ((p.X - a.X) * (b.X - a.X) + (p.Y - a.Y) * (b.Y - a.Y)) / (l * l))
                t = Math.Max(0, Math.Min(1, t))
                Dim q = Lerp(a, b, t), dist = SegLen(q, New Point(p.X, p.Y))
                If dist < off Then
                    off = dist : best = q : along = run + t * l
                    right = ((b.X - a.X) * (p.Y - a.Y) - (b.Y - a.Y) * (p.X - a.X)) < 0
                End If
                run += l
            Next
            Return best
        End Function
        ''' <summary>Splits every segment longer than maxLen into equal pieces no longer than it.</summary>
        Friend Function Densify(pts As IList(Of Point), maxLen As Double) As List(Of Point)
            Dim r As New List(Of Point)
            For i = 0 To pts.Count - 1
                If i > 0 AndAlso maxLen > 0 Then
                    Dim n = CInt(Math.Ceiling(SegLen(pts(i - 1), pts(i)) / maxLen))
                    For k = 1 To n - 1 : r.Add(Lerp(pts(i - 1), pts(i), k / n)) : Next
                End If
                r.Add(pts(i))
            Next
            Return r
        End Function
        ''' <summary>Douglas-Peucker thinning by NetTopologySuite; the kept vertices keep their Z and M.</summary>
        Friend Function Generalize(pts As IList(Of Point), tolerance As Double) As List(Of Point)
            Dim coords = pts.Select(Function(p) New NetTopologySuite.Geometries.Coordinate(p.X, p.Y)).ToArray()
            Dim kept = NetTopologySuite.Simplify.DouglasPeuckerLineSimplifier.Simplify(coords, tolerance)
            Dim r As New List(Of Point), j = 0
            For Each c In kept
                While j < pts.Count AndAlso Not (pts(j).X = c.X AndAlso pts(j).Y = c.Y) : j += 1 : End While
                If j < pts.Count Then r.Add(pts(j)) : j += 1
            Next
            Return r
        End Function
        ''' <summary>Twice the signed area (positive when counter-clockwise).</summary>
        Friend Function SignedArea2(pts As IList(Of Point)) As Double
            Dim s = 0.0
            For i = 0 To pts.Count - 1
                Dim a = pts(i), b = pts((i + 1) Mod pts.Count)
                s += a.X * b.Y - b.X * a.Y
            Next
            Return s
        End Function
    End Module

    ''' <summary>A geometry made of one ordered list of vertices (path, ring, multipoint).</summary>
    Public MustInherit Class PointSequence
        Inherits GeometryBase
        Implements IPointCollection

        Friend Pts As New List(Of Point)

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Pts.Count
            End Get
        End Property
        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Dim p = Pts(i).Copy()
                p.SpatialReference = SpatialReference
                Return p
            End Get
        End Property
        ''' <summary>Adds a copy of the point, at the end or before/after the given index.</summary>
        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            GeometryConvert.InsertAt(Pts, GeometryConvert.Vertex(inPoint), before, after)

        End Sub
        Public Sub QueryPoint(i As Integer, outPoint As IPoint) Implements IPointCollection.QueryPoint
            GeometryConvert.CopyCoords(Pts(i), outPoint)
        End Sub
        Public Sub UpdatePoint(i As Integer, p As IPoint) Implements IPointCollection.UpdatePoint
            Pts(i) = GeometryConvert.Vertex(p)
        End Sub

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Pts.Count = 0
            End Get
        End Property
        Public Overrides Sub SetEmpty()
            Pts.Clear()
        End Sub
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return Pts
        End Function
        Protected Overrides Function CopyGeometry() As GeometryBase
            Dim c = DirectCast(Activator.CreateInstance(Me.GetType()), PointSequence)
            c.Pts = Pts.Select(Function(p) p.Copy()).ToList()
            Return c
        End Function
        Friend Overrides Sub AssignFrom(g As GeometryBase)
            Pts = g.AllPoints().Select(Function(p) p.Copy()).ToList()
        End Sub
    End Class

    ''' <summary>A path or ring: a curve of straight segments through its vertices.</summary>
    Public MustInherit Class CurveSequence
        Inherits PointSequence
        Implements ICurve, ISegmentCollection

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return CurveMath.Length(Pts)
            End Get
        End Property
        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return If(Pts.Count = 0, New Point(), Point(0))
            End Get
            Set(value As IPoint)
                If Pts.Count = 0 Then Pts.Add(GeometryConvert.Vertex(value)) Else Pts(0) = GeometryConvert.Vertex(value)
            End Set
        End Property
        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return If(Pts.Count = 0, New Point(), Point(Pts.Count - 1))
            End Get
            Set(value As IPoint)
                If Pts.Count < 2 Then Pts.Add(GeometryConvert.Vertex(value)) Else Pts(Pts.Count - 1) = GeometryConvert.Vertex(value)
            End Set
        End Property
        Friend ReadOnly Property IsClosed As Boolean
            Get
                Return Pts.Count > 1 AndAlso Pts(0).X = Pts(Pts.Count - 1).X AndAlso Pts(0).Y = Pts(Pts.Count - 1).Y
            End Get
        End Property
        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            Pts.Reverse()
        End Sub
        Public Overloads Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            GeometryConvert.CopyCoords(CurveMath.PointAt(Pts, If(asRatio, distanceAlongCurve * Length, distanceAlongCurve), extension), outPoint)
        End Sub
        Public Sub GetSubcurve(fromDistance As Double, toDistance As Double, asRatio As Boolean, ByRef outSubcurve As ICurve) Implements ICurve.GetSubcurve
            Dim l = If(asRatio, Length, 1.0)
            Dim p As New Path With {.Pts = CurveMath.SubCurve(Pts, fromDistance * l, toDistance * l), .SpatialReference = SpatialReference, .ZAware = ZAware, .MAware = MAware}
            outSubcurve = p
        End Sub
        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            ' The extension argument is ignored here, so the nearest point is only sought on the
            ' curve itself; the host can also look along the extended end segments.
            GeometryConvert.CopyCoords(CurveMath.Nearest(Pts, inPoint, distanceAlongCurve, distanceFromCurve, bRightSide), outPoint)
            If asRatio AndAlso Length > 0 Then distanceAlongCurve /= Length
        End Sub

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return Math.Max(0, Pts.Count - 1)
            End Get
        End Property
        Public ReadOnly Property Segment(i As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                ' Each call builds a new Line from vertex copies, so changing it leaves this
                ' sequence as it was; the host returns a reference to the segment held in the
                ' collection.
                Return New Line(Pts(i).Copy(), Pts(i + 1).Copy()) With {.SpatialReference = SpatialReference}
            End Get
        End Property
        ''' <summary>Appends the segment: its start when the sequence is empty, then its end.</summary>
        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            ' before and after are ignored and the segment is always appended, unlike the host,
            ' which inserts it at the given index.
            If Pts.Count = 0 Then Pts.Add(GeometryConvert.Vertex(inSegment.FromPoint))
            Pts.Add(GeometryConvert.Vertex(inSegment.ToPoint))
        End Sub
    End Class

    ''' <summary>A part of a polyline (Friend: the files name no Path class, and the name would clash with System.IO.Path).</summary>
    Friend Class Path
        Inherits CurveSequence
        Implements IPath
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property
    End Class

    ''' <summary>A closed path; exterior rings run clockwise.</summary>
    Public Class Ring
        Inherits CurveSequence
        Implements IRing
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property
        Public ReadOnly Property IsExterior As Boolean Implements IRing.IsExterior
            Get
                Return CurveMath.SignedArea2(Pts) < 0
            End Get
        End Property
        ''' <summary>Repeats the first vertex at the end when the ring is open.</summary>
        Public Sub Close() Implements IRing.Close
            If Pts.Count > 1 AndAlso Not IsClosed Then Pts.Add(Pts(0).Copy())
        End Sub
    End Class
    Public Class RingClass : Inherits Ring
    End Class

    ''' <summary>A set of points; each point is also a member geometry.</summary>
    Public Class Multipoint
        Inherits PointSequence
        Implements IMultipoint, IGeometryCollection
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Pts.Count
            End Get
        End Property
        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Point(index)
            End Get
        End Property
        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            AddPoint(DirectCast(inGeometry, IPoint), before, after)
        End Sub
        Public Sub AddGeometries(count As Integer, ByRef newGeometries As IGeometry) Implements IGeometryCollection.AddGeometries
            ' count is ignored and only the geometry passed is added; the host adds count
            ' geometries from the array that newGeometries begins.
            AddGeometry(newGeometries)
        End Sub
    End Class
    Public Class MultipointClass : Inherits Multipoint
    End Class

    ''' <summary>A straight segment between two points.</summary>
    Public Class Line
        Inherits CurveSequence
        Implements ILine
        Public Sub New()
        End Sub
        Friend Sub New(a As Point, b As Point)
            Pts.Add(a) : Pts.Add(b)
        End Sub
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property
        Public Overloads Sub PutCoords(from As IPoint, [to] As IPoint) Implements ILine.PutCoords
            Pts = New List(Of Point) From {GeometryConvert.Vertex(from), GeometryConvert.Vertex([to])}
        End Sub
    End Class
    Public Class LineClass : Inherits Line
    End Class

    ''' <summary>Vertex copies in and out of collections.</summary>
    Friend Module GeometryConvert
        Friend Function Vertex(p As IPoint) As Point
            Return New Point(p.X, p.Y, p.Z, p.M) With {.ID = p.ID}
        End Function
        Friend Sub CopyCoords(p As Point, target As IPoint)
            target.PutCoords(p.X, p.Y) : target.Z = p.Z : target.M = p.M : target.ID = p.ID
        End Sub
        ''' <summary>True for an index argument that was passed (not Nothing nor Missing).</summary>
        Friend Function IsGiven(index As Object) As Boolean
            Return index IsNot Nothing AndAlso Not TypeOf index Is Reflection.Missing
        End Function
        ''' <summary>Inserts item before or after the given index, else appends it (the collections' AddPoint, AddGeometry).</summary>
        Friend Sub InsertAt(Of T)(list As List(Of T), item As T, before As Object, after As Object)
            If IsGiven(before) Then
                list.Insert(CInt(before), item)
            ElseIf IsGiven(after) Then
                list.Insert(CInt(after) + 1, item)
            Else
                list.Add(item)
            End If
        End Sub
    End Module

End Namespace
