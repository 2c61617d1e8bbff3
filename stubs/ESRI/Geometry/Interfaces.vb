' Stand-in for the host's ESRI.ArcGIS.Geometry interfaces and enumerations.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>
    ''' The ArcObjects enumeration has further members, such as circular arcs, that are left out
    ''' here. Code that names one of them will not compile against this stub.
    ''' </summary>
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryBag = 17
    End Enum

    ''' <summary>How a point query treats distances beyond the curve's ends.</summary>
    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendTangentAtFrom = 1
        esriExtendTangentAtTo = 4
        esriExtendTangents = 5
    End Enum

    Public Enum esriGeometryDimension
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
        esriGeometry2Dimension = 4
        esriGeometryNoDimension = 0
    End Enum

    Public Enum esriTransformDirection
        esriTransformForward = 0
        esriTransformReverse = 1
    End Enum

    ''' <summary>
    ''' WGS 1984 is the only member here. ArcObjects lists many geographic coordinate systems in
    ''' this enumeration.
    ''' </summary>
    Public Enum esriSRGeoCSType
        esriSRGeoCS_WGS1984 = 4326
    End Enum

    ''' <summary>Imported by one file for its members; it names none of them.</summary>
    Public NotInheritable Class esriSpatialReferenceResolution
        Private Sub New()
        End Sub
    End Class

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property Dimension As esriGeometryDimension
        Property SpatialReference As ISpatialReference
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property Envelope As IEnvelope
        Sub SetEmpty()
        Sub QueryEnvelope(outEnvelope As IEnvelope)
        Sub Project(newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IGeometry2 : Inherits IGeometry
        Sub ProjectEx(newReferenceSystem As ISpatialReference, direction As esriTransformDirection, GeoTransformation As IGeoTransformation, bAngularDensify As Boolean, maxSegmentLength As Double, maxDeviation As Double)
    End Interface

    ''' <summary>
    ''' Only a subset of the ArcObjects IPoint members is declared here; QueryCoords, for one, is
    ''' missing. Calls to the other members will not compile against this stub.
    ''' </summary>
    Public Interface IPoint : Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property Z As Double
        Property M As Double
        Property ID As Integer
        Sub PutCoords(X As Double, Y As Double)
        Function Compare(otherPoint As IPoint) As Integer
    End Interface

    Public Interface IEnvelope : Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property XMax As Double
        Property YMax As Double
        Property Width As Double
        Property Height As Double
        Property LowerLeft As IPoint
        Property UpperRight As IPoint
        Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double)
        Sub Union(inEnvelope As IEnvelope)
        Sub Expand(dx As Double, dy As Double, asRatio As Boolean)
    End Interface

    Public Interface ICurve : Inherits IGeometry
        ReadOnly Property Length As Double
        Property FromPoint As IPoint
        Property ToPoint As IPoint
        Sub ReverseOrientation()
        Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint)
        Sub GetSubcurve(fromDistance As Double, toDistance As Double, asRatio As Boolean, ByRef outSubcurve As ICurve)
        Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
    End Interface

    Public Interface ISegment : Inherits ICurve
    End Interface

    Public Interface ILine : Inherits ISegment
        Sub PutCoords(from As IPoint, [to] As IPoint)
    End Interface

    Public Interface IPath : Inherits ICurve
    End Interface

    Public Interface IRing : Inherits ICurve
        ReadOnly Property IsExterior As Boolean
        Sub Close()
    End Interface

    Public Interface IPolycurve : Inherits ICurve
        Sub Densify(maxSegmentLength As Double, maxDeviation As Double)
        Sub Generalize(maxAllowableOffset As Double)
        Sub SplitAtDistance(distance As Double, asRatio As Boolean, createPart As Boolean, ByRef SplitHappened As Boolean, ByRef newPartIndex As Integer, ByRef newSegmentIndex As Integer)
    End Interface

    Public Interface IPolycurve2 : Inherits IPolycurve
        Sub DensifyByAngle(maxSegmentLength As Double, maxAngle As Double)
    End Interface

    Public Interface IPolyline : Inherits IPolycurve
    End Interface

    Public Interface IPolygon : Inherits IPolycurve
        ReadOnly Property ExteriorRingCount As Integer
        Sub Close()
    End Interface

    Public Interface IMultipoint : Inherits IGeometry
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount As Integer
        ReadOnly Property Point(i As Integer) As IPoint
        Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub QueryPoint(i As Integer, outPoint As IPoint)
        Sub UpdatePoint(i As Integer, p As IPoint)
    End Interface

    Public Interface ISegmentCollection
        ReadOnly Property SegmentCount As Integer
        ReadOnly Property Segment(i As Integer) As ISegment
        Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount As Integer
        ReadOnly Property Geometry(index As Integer) As IGeometry
        Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddGeometries(count As Integer, ByRef newGeometries As IGeometry)
    End Interface

    Public Interface IZAware
        Property ZAware As Boolean
        Sub DropZs()
    End Interface

    Public Interface IMAware
        Property MAware As Boolean
        Sub DropMs()
    End Interface

    Public Interface IArea
        ReadOnly Property Area As Double
        ReadOnly Property Centroid As IPoint
        ReadOnly Property LabelPoint As IPoint
    End Interface

    Public Interface ITopologicalOperator
        Property IsKnownSimple As Boolean
        ReadOnly Property Boundary As IGeometry
        Sub Simplify()
        Function Buffer(distance As Double) As IGeometry
        Function ConvexHull() As IGeometry
        Sub Clip(clipperEnvelope As IEnvelope)
        Sub Cut(cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry)
        Function Difference(other As IGeometry) As IGeometry
        Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry
        Function SymmetricDifference(other As IGeometry) As IGeometry
        Function Union(other As IGeometry) As IGeometry
    End Interface

    Public Interface ITopologicalOperator2 : Inherits ITopologicalOperator
    End Interface

    Public Interface IRelationalOperator
        Function Contains(other As IGeometry) As Boolean
        Function Crosses(other As IGeometry) As Boolean
        Function Disjoint(other As IGeometry) As Boolean
        Function Equals(other As IGeometry) As Boolean
        Function Overlaps(other As IGeometry) As Boolean
        Function Touches(other As IGeometry) As Boolean
        Function Within(other As IGeometry) As Boolean
    End Interface

    Public Interface IProximityOperator
        Function ReturnDistance(other As IGeometry) As Double
        Function ReturnNearestPoint(p As IPoint, extension As esriSegmentExtension) As IPoint
    End Interface

End Namespace
