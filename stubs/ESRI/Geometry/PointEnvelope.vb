' Stand-in for the host's Point and Envelope co-classes (ESRI.ArcGIS.Geometry).
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>A point with X, Y, Z, M and ID; new points are empty until given coordinates.</summary>
    Public Class Point
        Inherits GeometryBase
        Implements IPoint

        Private _x As Double = Double.NaN, _y As Double = Double.NaN
        Public Property Z As Double = Double.NaN Implements IPoint.Z
        Public Property M As Double = Double.NaN Implements IPoint.M
        Public Property ID As Integer Implements IPoint.ID

        Public Sub New()
        End Sub
        Friend Sub New(x As Double, y As Double, Optional z As Double = Double.NaN, Optional m As Double = Double.NaN)
            _x = x : _y = y : Me.Z = z : Me.M = m
        End Sub

        Public Property X As Double Implements IPoint.X
            Get
                Return _x
            End Get
            Set(value As Double)
                _x = value
            End Set
        End Property
        Public Property Y As Double Implements IPoint.Y
            Get
                Return _y
            End Get
            Set(value As Double)
                _y = value
            End Set
        End Property
        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            _x = X : _y = Y
        End Sub
        ''' <summary>Orders by X, then Y: -1, 0 or 1.</summary>
        Public Function Compare(otherPoint As IPoint) As Integer Implements IPoint.Compare
            Dim c = _x.CompareTo(otherPoint.X)
            If c = 0 Then c = _y.CompareTo(otherPoint.Y)
            Return Math.Sign(c)
        End Function

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(_x) OrElse Double.IsNaN(_y)
            End Get
        End Property
        Public Overrides Sub SetEmpty()
            _x = Double.NaN : _y = Double.NaN : Z = Double.NaN : M = Double.NaN
        End Sub
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return If(IsEmpty, New Point() {}, {Me})
        End Function
        Protected Overrides Function CopyGeometry() As GeometryBase
            Return New Point(_x, _y, Z, M) With {.ID = ID}
        End Function
        Friend Overrides Sub AssignFrom(g As GeometryBase)
            Dim p = DirectCast(g, Point)
            _x = p._x : _y = p._y : Z = p.Z : M = p.M
        End Sub
        ''' <summary>A copy of this point as a plain Point (what collections store and hand out).</summary>
        Friend Function Copy() As Point
            Return DirectCast(Clone(), Point)
        End Function
    End Class
    Public Class PointClass : Inherits Point
    End Class

    ''' <summary>An axis-parallel rectangle; empty until given coordinates.</summary>
    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope, IArea

        Public Property XMin As Double = Double.NaN Implements IEnvelope.XMin
        Public Property YMin As Double = Double.NaN Implements IEnvelope.YMin
        Public Property XMax As Double = Double.NaN Implements IEnvelope.XMax
        Public Property YMax As Double = Double.NaN Implements IEnvelope.YMax
        Friend Property ZMin As Double = Double.NaN
        Friend Property ZMax As Double = Double.NaN

        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return If(IsEmpty, 0, XMax - XMin)
            End Get
            Set(value As Double)
                XMax = XMin + value
            End Set
        End Property
        Public Property Height As Double Implements IEnvelope.Height
            Get
                Return If(IsEmpty, 0, YMax - YMin)
            End Get
            Set(value As Double)
                YMax = YMin + value
            End Set
        End Property
        Private Function Corner(x As Double, y As Double) As IPoint
            Return New Point(x, y) With {.SpatialReference = SpatialReference}
        End Function
        Public Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Return Corner(XMin, YMin)
            End Get
            Set(value As IPoint)
                XMin = value.X : YMin = value.Y
            End Set
        End Property
        Public Property UpperRight As IPoint Implements IEnvelope.UpperRight
            Get
                Return Corner(XMax, YMax)
            End Get
            Set(value As IPoint)
                XMax = value.X : YMax = value.Y
            End Set
        End Property

        Public Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = Math.Min(XMin, XMax) : Me.XMax = Math.Max(XMin, XMax)
            Me.YMin = Math.Min(YMin, YMax) : Me.YMax = Math.Max(YMin, YMax)
        End Sub
        ''' <summary>Grows to take in a point (Z too when it has one).</summary>
        Friend Sub Include(x As Double, y As Double, z As Double)
            If Double.IsNaN(x) OrElse Double.IsNaN(y) Then Return
            If IsEmpty Then
                XMin = x : XMax = x : YMin = y : YMax = y
            Else
                XMin = Math.Min(XMin, x) : XMax = Math.Max(XMax, x) : YMin = Math.Min(YMin, y) : YMax = Math.Max(YMax, y)
            End If
            If Not Double.IsNaN(z) Then
                ZMin = If(Double.IsNaN(ZMin), z, Math.Min(ZMin, z)) : ZMax = If(Double.IsNaN(ZMax), z, Math.Max(ZMax, z))
            End If
        End Sub
        Public Sub Union(inEnvelope As IEnvelope) Implements IEnvelope.Union
            If inEnvelope Is Nothing OrElse inEnvelope.IsEmpty Then Return
            Dim e = DirectCast(inEnvelope, Envelope)
            Include(e.XMin, e.YMin, e.ZMin)
            Include(e.XMax, e.YMax, e.ZMax)
        End Sub
        ''' <summary>Grows by dx, dy on each side, or scales about the centre when asRatio.</summary>
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                dx = (Width * dx - Width) / 2 : dy = (Height * dy - Height) / 2
            End If
            XMin -= dx : XMax += dx : YMin -= dy : YMax += dy
        End Sub

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Return Width * Height
            End Get
        End Property
        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Return Corner((XMin + XMax) / 2, (YMin + YMax) / 2)
            End Get
        End Property
        Public ReadOnly Property LabelPoint As IPoint Implements IArea.LabelPoint
            Get
                Return Centroid
            End Get
        End Property

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(XMin) OrElse Double.IsNaN(YMin) OrElse Double.IsNaN(XMax) OrElse Double.IsNaN(YMax)
            End Get
        End Property
        Public Overrides Sub SetEmpty()
            XMin = Double.NaN : YMin = Double.NaN : XMax = Double.NaN : YMax = Double.NaN : ZMin = Double.NaN : ZMax = Double.NaN
        End Sub
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            If IsEmpty Then Return New Point() {}
            Return {New Point(XMin, YMin, ZMin), New Point(XMax, YMax, ZMax)}
        End Function
        Public Overrides Sub QueryEnvelope(outEnvelope As IEnvelope)
            outEnvelope.SetEmpty()
            outEnvelope.Union(Me)
            outEnvelope.SpatialReference = SpatialReference
        End Sub
        Protected Overrides Function CopyGeometry() As GeometryBase
            Return New Envelope With {.XMin = XMin, .YMin = YMin, .XMax = XMax, .YMax = YMax, .ZMin = ZMin, .ZMax = ZMax}
        End Function
        Friend Overrides Sub AssignFrom(g As GeometryBase)
            SetEmpty()
            Union(g.Envelope)
        End Sub
    End Class
    Public Class EnvelopeClass : Inherits Envelope
    End Class

End Namespace
