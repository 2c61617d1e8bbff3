' Stand-in for the host's Polyline, Polygon and GeometryBag co-classes (ESRI.ArcGIS.Geometry).
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>A polyline or polygon: parts (paths or rings) of vertices. Point and segment indices run over all parts in order.</summary>
    Public MustInherit Class Polycurve
        Inherits GeometryBase
        Implements IPolycurve2, IPointCollection, ISegmentCollection, IGeometryCollection

        Friend Parts As New List(Of CurveSequence)
        Friend MustOverride Function NewPart() As CurveSequence

        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return Parts.SelectMany(Function(p) p.Pts)
        End Function
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Parts.All(Function(p) p.Pts.Count = 0)
            End Get
        End Property
        Public Overrides Sub SetEmpty()
            Parts.Clear()
        End Sub
        Protected Overrides Function CopyGeometry() As GeometryBase
            Dim c = DirectCast(Activator.CreateInstance(Me.GetType()), Polycurve)
            c.Parts = Parts.Select(Function(p) DirectCast(p.Clone(), CurveSequence)).ToList()
            Return c
        End Function
        Friend Overrides Sub AssignFrom(g As GeometryBase)
            Parts = DirectCast(g, Polycurve).Parts
        End Sub
        ''' <summary>The part and the index in it of an overall vertex index.</summary>
        Private Function Locate(i As Integer, ByRef k As Integer) As CurveSequence
            For Each p In Parts
                If i < p.Pts.Count Then k = i : Return p
                i -= p.Pts.Count
            Next
            Throw New ArgumentOutOfRangeException(NameOf(i))
        End Function
        Private Function LastPart() As CurveSequence
            If Parts.Count = 0 Then Parts.Add(NewPart())
            Return Parts(Parts.Count - 1)
        End Function

#Region "ICurve, IPolycurve2"
        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return Parts.Sum(Function(p) p.Length)
            End Get
        End Property
        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return If(IsEmpty, New Point(), Parts(0).FromPoint)
            End Get
            Set(value As IPoint)
                If Parts.Count = 0 Then Parts.Add(NewPart())
                Parts(0).FromPoint = value
            End Set
        End Property
        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return If(IsEmpty, New Point(), LastPart().ToPoint)
            End Get
            Set(value As IPoint)
                LastPart().ToPoint = value
            End Set
        End Property
        ''' <summary>Reverses the vertex order of every part.</summary>
        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            For Each p In Parts : p.ReverseOrientation() : Next
        End Sub
        ''' <summary>The point at a distance along the parts taken one after another.</summary>
        Public Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            Dim d = If(asRatio, distanceAlongCurve * Length, distanceAlongCurve)
            For i = 0 To Parts.Count - 1
                Dim l = Parts(i).Length
                If d <= l OrElse i = Parts.Count - 1 Then
                    Dim ext = extension
                    If i > 0 Then ext = ext And Not esriSegmentExtension.esriExtendTangentAtFrom
                    GeometryConvert.CopyCoords(CurveMath.PointAt(Parts(i).Pts, d, ext), outPoint)
                    outPoint.SpatialReference = SpatialReference
                    Return
                End If
                d -= l
            Next
            outPoint.SetEmpty()
        End Sub
        ''' <summary>The piece between two distances as a polyline (the parts it runs over).</summary>
        Public Sub GetSubcurve(fromDistance As Double, toDistance As Double, asRatio As Boolean, ByRef outSubcurve As ICurve) Implements ICurve.GetSubcurve
            Dim f = If(asRatio, Length, 1.0), d0 = fromDistance * f, d1 = toDistance * f, run = 0.0
            Dim r As New Polyline With {.SpatialReference = SpatialReference, .ZAware = ZAware, .MAware = MAware}
            For Each p In Parts
                Dim l = p.Length
                If d1 >= run AndAlso d0 <= run + l Then r.Parts.Add(New Path With {.Pts = CurveMath.SubCurve(p.Pts, Math.Max(0, d0 - run), Math.Min(l, d1 - run))})
                run += l
            Next
            outSubcurve = r
        End Sub
        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            Dim run = 0.0, bestOff = Double.MaxValue
            For Each p In Parts
                Dim along As Double, off As Double, right As Boolean
                Dim q = CurveMath.Nearest(p.Pts, inPoint, along, off, right)
                If off < bestOff Then
                    bestOff = off : distanceAlongCurve = run + along : distanceFromCurve = off : bRightSide = right
                    GeometryConvert.CopyCoords(q, outPoint)
                End If
                run += p.Length
            Next
            If asRatio AndAlso run > 0 Then distanceAlongCurve /= run
        End Sub
        ''' <summary>Adds vertices so that no segment is longer than maxSegmentLength (segments are straight, so maxDeviation changes nothing).</summary>
        Public Sub Densify(maxSegmentLength As Double, maxDeviation As Double) Implements IPolycurve.Densify
            For Each p In Parts : p.Pts = CurveMath.Densify(p.Pts, maxSegmentLength) : Next
        End Sub
        ''' <summary>Straight segments have no arcs to densify by angle: only the length limit applies.</summary>
        Public Sub DensifyByAngle(maxSegmentLength As Double, maxAngle As Double) Implements IPolycurve2.DensifyByAngle
            Densify(maxSegmentLength, 0)
        End Sub
        Public Sub Generalize(maxAllowableOffset As Double) Implements IPolycurve.Generalize
            For Each p In Parts : p.Pts = CurveMath.Generalize(p.Pts, maxAllowableOffset) : Next
            If GeometryType = esriGeometryType.esriGeometryPolygon Then Parts.RemoveAll(Function(p) p.Pts.Count < 4)
        End Sub
        ''' <summary>Puts a vertex at the distance; with createPart the part is split there into two.</summary>
        Public Sub SplitAtDistance(distance As Double, asRatio As Boolean, createPart As Boolean, ByRef SplitHappened As Boolean, ByRef newPartIndex As Integer, ByRef newSegmentIndex As Integer) Implements IPolycurve.SplitAtDistance
            Dim d = If(asRatio, distance * Length, distance)
            SplitHappened = False
            For i = 0 To Parts.Count - 1
                Dim p = Parts(i), l = p.Length
                If d > 0 AndAlso d < l Then
                    Dim head = CurveMath.SubCurve(p.Pts, 0, d), tail = CurveMath.SubCurve(p.Pts, d, l)
                    SplitHappened = True
                    If createPart Then
                        p.Pts = head
                        Dim q = NewPart()
                        q.Pts = tail
                        Parts.Insert(i + 1, q)
                        newPartIndex = i + 1 : newSegmentIndex = 0
                    Else
                        newPartIndex = i : newSegmentIndex = head.Count - 1
                        head.AddRange(tail.Skip(1))
                        p.Pts = head
                    End If
                    Return
                End If
                d -= l
            Next
        End Sub
#End Region

#Region "IPointCollection"
        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Parts.Sum(Function(p) p.Pts.Count)
            End Get
        End Property
        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Dim k As Integer
                Return Locate(i, k).Point(k)
            End Get
        End Property
        ''' <summary>Adds a vertex to the last part (or before/after an overall index).</summary>
        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            Dim k As Integer
            If GeometryConvert.IsGiven(before) Then
                Locate(CInt(before), k).AddPoint(inPoint, k)
            ElseIf GeometryConvert.IsGiven(after) Then
                Locate(CInt(after), k).AddPoint(inPoint, Nothing, k)
            Else
                LastPart().AddPoint(inPoint)
            End If
        End Sub
        Public Sub QueryPoint(i As Integer, outPoint As IPoint) Implements IPointCollection.QueryPoint
            Dim k As Integer
            Locate(i, k).QueryPoint(k, outPoint)
        End Sub
        Public Sub UpdatePoint(i As Integer, p As IPoint) Implements IPointCollection.UpdatePoint
            Dim k As Integer
            Locate(i, k).UpdatePoint(k, p)
        End Sub
#End Region

#Region "ISegmentCollection"
        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return Parts.Sum(Function(p) p.SegmentCount)
            End Get
        End Property
        Public ReadOnly Property Segment(i As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                For Each p In Parts
                    If i < p.SegmentCount Then Return p.Segment(i)
                    i -= p.SegmentCount
                Next
                Throw New ArgumentOutOfRangeException(NameOf(i))
            End Get
        End Property
        ''' <summary>Appends to the last part; a segment that does not start where that part ends begins a new part.</summary>
        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            ' The before and after arguments are ignored here, so the segment always goes at the
            ' end. ArcObjects inserts it before or after the given segment index when one is
            ' passed.
            Dim last = LastPart(), f = inSegment.FromPoint
            If last.Pts.Count > 0 Then
                Dim e = last.Pts(last.Pts.Count - 1)
                If e.X <> f.X OrElse e.Y <> f.Y Then
                    last = NewPart()
                    Parts.Add(last)
                End If
            End If
            last.AddSegment(inSegment)
        End Sub
#End Region

#Region "IGeometryCollection"
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property
        ''' <summary>The part itself (changes to it change this geometry).</summary>
        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Parts(index).SpatialReference = SpatialReference
                Return Parts(index)
            End Get
        End Property
        ''' <summary>Adds a path, ring, line or point sequence as a new part (as a copy).</summary>
        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Dim q = NewPart()
            q.Pts = DirectCast(inGeometry, GeometryBase).AllPoints().Select(Function(p) p.Copy()).ToList()
            GeometryConvert.InsertAt(Parts, q, before, after)
        End Sub
        ''' <summary>
        ''' The count argument is ignored here, so only the one geometry passed in is added.
        ''' ArcObjects instead takes newGeometries as the first of count array elements and adds all
        ''' of them.
        ''' </summary>
        Public Sub AddGeometries(count As Integer, ByRef newGeometries As IGeometry) Implements IGeometryCollection.AddGeometries
            AddGeometry(newGeometries)
        End Sub
#End Region
    End Class

    Public Class Polyline
        Inherits Polycurve
        Implements IPolyline
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property
        Friend Overrides Function NewPart() As CurveSequence
            Return New Path()
        End Function
        ''' <summary>Drops repeated vertices and parts with no length.</summary>
        Public Overrides Sub Simplify()
            For Each p In Parts
                p.Pts = p.Pts.Where(Function(v, i) i = 0 OrElse v.X <> p.Pts(i - 1).X OrElse v.Y <> p.Pts(i - 1).Y).ToList()
            Next
            Parts.RemoveAll(Function(p) p.Pts.Count < 2)
            MyBase.Simplify()
        End Sub
    End Class
    Public Class PolylineClass : Inherits Polyline
    End Class

    ''' <summary>Rings: exterior rings clockwise, holes counter-clockwise.</summary>
    Public Class Polygon
        Inherits Polycurve
        Implements IPolygon, IArea
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property
        Friend Overrides Function NewPart() As CurveSequence
            Return New Ring()
        End Function
        Public ReadOnly Property ExteriorRingCount As Integer Implements IPolygon.ExteriorRingCount
            Get
                Return Parts.Where(Function(r) DirectCast(r, Ring).IsExterior).Count()
            End Get
        End Property
        Public Sub Close() Implements IPolygon.Close
            For Each r In Parts : DirectCast(r, Ring).Close() : Next
        End Sub
        ''' <summary>Rebuilds the rings valid (NetTopologySuite), exterior rings clockwise.</summary>
        Public Overrides Sub Simplify()
            Dim g = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(NtsBridge.ToNts(Me))
            Dim r = DirectCast(NtsBridge.FromNts(g, ZAware, MAware, esriGeometryType.esriGeometryPolygon), Polygon)
            Parts = r.Parts
            MyBase.Simplify()
        End Sub
        ''' <summary>Area with clockwise rings counted positive and counter-clockwise ones negative.</summary>
        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Return -Parts.Sum(Function(r) CurveMath.SignedArea2(r.Pts)) / 2
            End Get
        End Property
        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Dim p As New Point With {.SpatialReference = SpatialReference}
                QueryCentroid(p)
                Return p
            End Get
        End Property
        Public ReadOnly Property LabelPoint As IPoint Implements IArea.LabelPoint
            Get
                Dim p As New Point With {.SpatialReference = SpatialReference}
                QueryLabelPoint(p)
                Return p
            End Get
        End Property
        Friend Sub QueryCentroid(outPoint As IPoint)
            Dim c = NtsBridge.ToNts(Me).Centroid
            If c.IsEmpty Then outPoint.SetEmpty() Else outPoint.PutCoords(c.X, c.Y)
        End Sub
        ''' <summary>A point inside the polygon.</summary>
        Friend Sub QueryLabelPoint(outPoint As IPoint)
            Dim c = NtsBridge.ToNts(Me).InteriorPoint
            If c.IsEmpty Then outPoint.SetEmpty() Else outPoint.PutCoords(c.X, c.Y)
        End Sub
    End Class
    Public Class PolygonClass : Inherits Polygon
    End Class

    ''' <summary>A collection of geometries of any kinds.</summary>
    Public Class GeometryBag
        Inherits GeometryBase
        Implements IGeometryCollection

        Friend Items As New List(Of IGeometry)

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Items.Count = 0
            End Get
        End Property
        Public Overrides Sub SetEmpty()
            Items.Clear()
        End Sub
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return Items.SelectMany(Function(g) DirectCast(g, GeometryBase).AllPoints())
        End Function
        Protected Overrides Function CopyGeometry() As GeometryBase
            Return New GeometryBag With {.Items = Items.Select(Function(g) DirectCast(DirectCast(g, IClone).Clone(), IGeometry)).ToList()}
        End Function
        Friend Overrides Sub AssignFrom(g As GeometryBase)
            Items = DirectCast(g, GeometryBag).Items
        End Sub
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Items.Count
            End Get
        End Property
        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Items(index)
            End Get
        End Property
        ''' <summary>Adds the geometry itself (a bag holds references).</summary>
        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            GeometryConvert.InsertAt(Items, inGeometry, before, after)

        End Sub
        ''' <summary>
        ''' As in the polycurve stub, count is ignored and only the single geometry given is added.
        ''' ArcObjects adds count geometries from the array that newGeometries begins.
        ''' </summary>
        Public Sub AddGeometries(count As Integer, ByRef newGeometries As IGeometry) Implements IGeometryCollection.AddGeometries
            AddGeometry(newGeometries)
        End Sub
    End Class
    Public Class GeometryBagClass : Inherits GeometryBag
    End Class

End Namespace
