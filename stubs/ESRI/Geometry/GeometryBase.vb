' Stand-in for the host's geometry objects (ESRI.ArcGIS.Geometry): what every geometry shares; topology, relations and proximity go to NetTopologySuite.
Imports ESRI.ArcGIS.esriSystem
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>Base of the geometry co-classes: spatial reference, Z/M awareness, clone, and the operators.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry2, IClone, IZAware, IMAware, ITopologicalOperator2, IRelationalOperator, IProximityOperator

        Private _sr As ISpatialReference
        Private _zAware As Boolean, _mAware As Boolean

        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public MustOverride ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
        Public MustOverride Sub SetEmpty() Implements IGeometry.SetEmpty
        ''' <summary>The points of the geometry, in order (what the envelope, Z and M checks walk).</summary>
        Friend MustOverride Function AllPoints() As IEnumerable(Of Point)
        ''' <summary>A deep copy of the coordinates, parts and awareness.</summary>
        Protected MustOverride Function CopyGeometry() As GeometryBase

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Select Case GeometryType
                    Case esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryMultipoint : Return esriGeometryDimension.esriGeometry0Dimension
                    Case esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryEnvelope, esriGeometryType.esriGeometryRing : Return esriGeometryDimension.esriGeometry2Dimension
                    Case esriGeometryType.esriGeometryBag, esriGeometryType.esriGeometryNull : Return esriGeometryDimension.esriGeometryNoDimension
                    Case Else : Return esriGeometryDimension.esriGeometry1Dimension
                End Select
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _sr
            End Get
            Set(value As ISpatialReference)
                _sr = value
            End Set
        End Property

        Public Overridable ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim e As New Envelope
                QueryEnvelope(e)
                Return e
            End Get
        End Property

        Public Overridable Sub QueryEnvelope(outEnvelope As IEnvelope) Implements IGeometry.QueryEnvelope
            Dim e = DirectCast(outEnvelope, Envelope)
            e.SetEmpty()
            For Each p In AllPoints()
                e.Include(p.X, p.Y, p.Z)
            Next
            e.SpatialReference = _sr
        End Sub

        ''' <summary>
        ''' Takes on the new reference; the coordinates are converted to it when both references have a known
        ''' definition (see SpatialReferenceBase.Convert), else they stay.
        ''' </summary>
        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Dim pts = AllPoints().ToList()
            If SpatialReferenceBase.Convert(_sr, newReferenceSystem, pts) AndAlso TypeOf Me Is Envelope Then
                ' An envelope hands out copies of its corners: it becomes the box around all four converted.
                Dim e = DirectCast(Me, Envelope), corners = {New Point(e.XMin, e.YMax, e.ZMax), New Point(e.XMax, e.YMin, e.ZMin)}
                SpatialReferenceBase.Convert(_sr, newReferenceSystem, corners)
                e.SetEmpty()
                For Each p In pts.Concat(corners)
                    e.Include(p.X, p.Y, p.Z)
                Next
            End If
            _sr = newReferenceSystem
        End Sub
        ''' <summary>As Project; no datum transformation is defined here, so the one given is not applied.</summary>
        Public Sub ProjectEx(newReferenceSystem As ISpatialReference, direction As esriTransformDirection, GeoTransformation As IGeoTransformation, bAngularDensify As Boolean, maxSegmentLength As Double, maxDeviation As Double) Implements IGeometry2.ProjectEx
            Project(newReferenceSystem)
        End Sub


#Region "IClone"
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c = CopyGeometry()
            c._sr = _sr : c._zAware = _zAware : c._mAware = _mAware
            Return c
        End Function
        ''' <summary>Takes over the coordinates, reference and awareness of a geometry of the same kind.</summary>
        Public Sub Assign(src As IClone) Implements IClone.Assign
            Dim g = DirectCast(src.Clone(), GeometryBase)
            AssignFrom(g)
            _sr = g._sr : _zAware = g._zAware : _mAware = g._mAware
        End Sub
        ''' <summary>Same type and the same coordinates, vertex for vertex.</summary>
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim g = TryCast(other, GeometryBase)
            If g Is Nothing OrElse g.GeometryType <> GeometryType Then Return False
            Dim a = AllPoints().ToList(), b = g.AllPoints().ToList()
            If a.Count <> b.Count Then Return False
            For i = 0 To a.Count - 1
                If a(i).X <> b(i).X OrElse a(i).Y <> b(i).Y Then Return False
            Next
            Return True
        End Function
        Public Function IsIdentical(other As IClone) As Boolean Implements IClone.IsIdentical
            Return other Is Me
        End Function
#End Region

#Region "IZAware, IMAware"
        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return _zAware
            End Get
            Set(value As Boolean)
                _zAware = value
            End Set
        End Property
        Public Sub DropZs() Implements IZAware.DropZs
            For Each p In AllPoints() : p.Z = Double.NaN : Next
        End Sub
        Public Property MAware As Boolean Implements IMAware.MAware
            Get
                Return _mAware
            End Get
            Set(value As Boolean)
                _mAware = value
            End Set
        End Property
        Public Sub DropMs() Implements IMAware.DropMs
            For Each p In AllPoints() : p.M = Double.NaN : Next
        End Sub
#End Region

#Region "ITopologicalOperator2"
        Private _knownSimple As Boolean

        ''' <summary>Turns an NTS result into a geometry of this one's kind of awareness and reference.</summary>
        Private Function Back(g As Nts.Geometry, Optional type As esriGeometryType = esriGeometryType.esriGeometryNull) As IGeometry
            Dim r = NtsBridge.FromNts(g, _zAware, _mAware, type)
            DirectCast(r, GeometryBase)._sr = _sr
            Return r
        End Function

        ''' <summary>The type a result of this geometry's own dimension has (a path or ring gives a polyline or polygon).</summary>
        Private Function OwnResultType() As esriGeometryType
            Select Case GeometryType
                Case esriGeometryType.esriGeometryEnvelope, esriGeometryType.esriGeometryRing : Return esriGeometryType.esriGeometryPolygon
                Case esriGeometryType.esriGeometryPath, esriGeometryType.esriGeometryLine : Return esriGeometryType.esriGeometryPolyline
                Case Else : Return GeometryType
            End Select
        End Function

        Public Property IsKnownSimple As Boolean Implements ITopologicalOperator.IsKnownSimple
            Get
                Return _knownSimple
            End Get
            Set(ByVal value As Boolean)
                _knownSimple = value
            End Set
        End Property

        ''' <summary>Boundary: a polygon's rings as a polyline, a polyline's end points as a multipoint.</summary>
        Public ReadOnly Property Boundary As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Return Back(NtsBridge.ToNts(Me).Boundary)
            End Get
        End Property

        ''' <summary>Makes the geometry topologically correct: polygons are rebuilt valid and oriented, repeated vertices go.</summary>
        Public Overridable Sub Simplify() Implements ITopologicalOperator.Simplify
            ' This base body only sets the flag and leaves the coordinates as they are, so any
            ' geometry that does not override it keeps repeated vertices and wrong ring
            ' orientation. ArcObjects' Simplify rewrites the geometry itself.
            _knownSimple = True
        End Sub

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return Back(NtsBridge.ToNts(Me).Buffer(distance), esriGeometryType.esriGeometryPolygon)
        End Function
        Public Function ConvexHull() As IGeometry Implements ITopologicalOperator.ConvexHull
            Return Back(NtsBridge.ToNts(Me).ConvexHull())
        End Function
        Public Sub Clip(clipperEnvelope As IEnvelope) Implements ITopologicalOperator.Clip
            Dim r = DirectCast(Back(NtsBridge.ToNts(Me).Intersection(NtsBridge.ToNts(clipperEnvelope)), OwnResultType()), GeometryBase)
            AssignFrom(r)
        End Sub
        ''' <summary>Takes over the coordinates of a geometry of the same kind (used by the in-place operations).</summary>
        Friend MustOverride Sub AssignFrom(g As GeometryBase)

        ''' <summary>Cuts a polyline or polygon with a polyline into the pieces left and right of it.</summary>
        Public Sub Cut(cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry) Implements ITopologicalOperator.Cut
            Dim pieces As IEnumerable(Of Nts.Geometry)
            Dim me1 = NtsBridge.ToNts(Me), c = NtsBridge.ToNts(cutter)
            If Dimension = esriGeometryDimension.esriGeometry2Dimension Then
                Dim poly As New NetTopologySuite.Operation.Polygonize.Polygonizer()
                poly.Add(me1.Boundary.Union(c))
                pieces = poly.GetPolygons().Where(Function(p) me1.Contains(p.InteriorPoint))
            Else
                Dim noded = me1.Union(c), near = me1.Buffer(0.000000001)
                pieces = Enumerable.Range(0, noded.NumGeometries).Select(Function(i) noded.GetGeometryN(i)).Where(Function(p) near.Covers(p)).ToList()
            End If
            Dim left As New List(Of Nts.Geometry), right As New List(Of Nts.Geometry)
            For Each p In pieces
                Dim ip = p.InteriorPoint.Coordinate
                If p.Dimension = NetTopologySuite.Geometries.Dimension.Curve AndAlso p.NumPoints >= 2 Then ip = New Nts.Coordinate((p.Coordinates(0).X + p.Coordinates(1).X) / 2, (p.Coordinates(0).Y + p.Coordinates(1).Y) / 2)
                If NtsBridge.SideOf(c, ip) > 0 Then left.Add(p) Else right.Add(p)
            Next
            Dim f = me1.Factory
            leftGeom = Back(f.BuildGeometry(left).Union(), OwnResultType())
            rightGeom = Back(f.BuildGeometry(right).Union(), OwnResultType())
        End Sub

        Public Function Difference(other As IGeometry) As IGeometry Implements ITopologicalOperator.Difference
            Return Back(NtsBridge.ToNts(Me).Difference(NtsBridge.ToNts(other)), OwnResultType())
        End Function
        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Dim t As esriGeometryType
            Select Case resultDimension
                Case esriGeometryDimension.esriGeometry0Dimension : t = esriGeometryType.esriGeometryMultipoint
                Case esriGeometryDimension.esriGeometry1Dimension : t = esriGeometryType.esriGeometryPolyline
                Case Else : t = esriGeometryType.esriGeometryPolygon
            End Select
            If resultDimension = esriGeometryDimension.esriGeometry0Dimension AndAlso GeometryType = esriGeometryType.esriGeometryPoint Then t = esriGeometryType.esriGeometryPoint
            Return Back(NtsBridge.ToNts(Me).Intersection(NtsBridge.ToNts(other)), t)
        End Function
        Public Function SymmetricDifference(other As IGeometry) As IGeometry Implements ITopologicalOperator.SymmetricDifference
            Return Back(NtsBridge.ToNts(Me).SymmetricDifference(NtsBridge.ToNts(other)), OwnResultType())
        End Function
        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Dim t = OwnResultType()
            If t = esriGeometryType.esriGeometryPoint Then t = esriGeometryType.esriGeometryMultipoint
            Return Back(NtsBridge.ToNts(Me).Union(NtsBridge.ToNts(other)), t)
        End Function
#End Region

#Region "IRelationalOperator"
        Public Function Contains(other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return NtsBridge.ToNts(Me).Contains(NtsBridge.ToNts(other))
        End Function
        Public Function Crosses(other As IGeometry) As Boolean Implements IRelationalOperator.Crosses
            Return NtsBridge.ToNts(Me).Crosses(NtsBridge.ToNts(other))
        End Function
        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Return NtsBridge.ToNts(Me).Disjoint(NtsBridge.ToNts(other))
        End Function
        Public Overloads Function Equals(other As IGeometry) As Boolean Implements IRelationalOperator.Equals
            Dim a = NtsBridge.ToNts(Me), b = NtsBridge.ToNts(other)
            Return (a.IsEmpty AndAlso b.IsEmpty) OrElse a.EqualsTopologically(b)
        End Function
        Public Function Overlaps(other As IGeometry) As Boolean Implements IRelationalOperator.Overlaps
            Return NtsBridge.ToNts(Me).Overlaps(NtsBridge.ToNts(other))
        End Function
        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Return NtsBridge.ToNts(Me).Touches(NtsBridge.ToNts(other))
        End Function
        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Return NtsBridge.ToNts(Me).Within(NtsBridge.ToNts(other))
        End Function
#End Region

#Region "IProximityOperator"
        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Return NtsBridge.ToNts(Me).Distance(NtsBridge.ToNts(other))
        End Function
        Public Function ReturnNearestPoint(p As IPoint, extension As esriSegmentExtension) As IPoint Implements IProximityOperator.ReturnNearestPoint
            ' The extension argument is ignored here, so the nearest point always lies on the
            ' geometry as it stands. ArcObjects can instead extend a curve's ends when the
            ' argument asks for it.
            Dim c = NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(NtsBridge.ToNts(Me), NtsBridge.ToNts(p))(0)
            Return New Point(c.X, c.Y) With {.SpatialReference = _sr}
        End Function
#End Region

    End Class

End Namespace
