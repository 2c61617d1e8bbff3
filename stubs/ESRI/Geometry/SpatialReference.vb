' Stand-in for the host's spatial references (ESRI.ArcGIS.Geometry): plain objects holding what is set on them; a
' known definition (WGS 1984, a projected system read from a .prj) converts coordinates through ProjNET.
Imports ESRI.ArcGIS.esriSystem
Imports Proj = ProjNet.CoordinateSystems

Namespace ESRI.ArcGIS.Geometry

    Public Interface ISpatialReference
        Property Name As String
        ReadOnly Property FactoryCode As Integer
        ReadOnly Property HasXYPrecision As Boolean
        ReadOnly Property HasZPrecision As Boolean
        ReadOnly Property HasMPrecision As Boolean
        Sub SetDomain(XMin As Double, XMax As Double, YMin As Double, YMax As Double)
        Sub SetZDomain(outZMin As Double, outZMax As Double)
        Sub SetMDomain(outMMin As Double, outMMax As Double)
        Sub SetFalseOriginAndUnits(falseX As Double, falseY As Double, xyUnits As Double)
    End Interface

    Public Interface ISpatialReference2 : Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReferenceTolerance
        Property XYTolerance As Double
    End Interface

    Public Interface IProjectedCoordinateSystem : Inherits ISpatialReference
        ReadOnly Property CoordinateUnit As ILinearUnit
        ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem
    End Interface

    Public Interface IGeographicCoordinateSystem : Inherits ISpatialReference
        ReadOnly Property CoordinateUnit As IAngularUnit
    End Interface

    Public Interface ILinearUnit
        ReadOnly Property Name As String
    End Interface

    Public Interface IAngularUnit
        ReadOnly Property Name As String
    End Interface

    ''' <summary>A named unit of length or angle.</summary>
    Friend Class Unit
        Implements ILinearUnit, IAngularUnit
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String Implements ILinearUnit.Name, IAngularUnit.Name
    End Class

    Public Interface IUnknownCoordinateSystem : Inherits ISpatialReference
    End Interface

    ''' <summary>A datum transformation between two spatial references.</summary>
    Public Interface IGeoTransformation
    End Interface

    Public Interface ISpatialReferenceFactory
        Function CreateGeographicCoordinateSystem(gcsType As Integer) As IGeographicCoordinateSystem
        Function CreateProjectedCoordinateSystem(pcsType As Integer) As IProjectedCoordinateSystem
    End Interface

    ''' <summary>Common holder of a spatial reference's name, code, domains, origin and units.</summary>
    Public MustInherit Class SpatialReferenceBase
        Implements ISpatialReference2, ISpatialReferenceTolerance, IClone
        Protected _code As Integer
        ''' <summary>The system's definition in ProjNET, when known: what coordinates are converted through.</summary>
        Friend Definition As Proj.CoordinateSystem
        Private _xyUnits As Double, _falseX As Double, _falseY As Double
        Private _xMin As Double = Double.NaN, _xMax As Double = Double.NaN, _yMin As Double = Double.NaN, _yMax As Double = Double.NaN
        Private _zMin As Double = Double.NaN, _zMax As Double = Double.NaN, _mMin As Double = Double.NaN, _mMax As Double = Double.NaN

        Public Property Name As String = "" Implements ISpatialReference.Name
        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
            Get
                Return _code
            End Get
        End Property
        Public ReadOnly Property HasXYPrecision As Boolean Implements ISpatialReference.HasXYPrecision
            Get
                Return _xyUnits > 0 OrElse Not Double.IsNaN(_xMin)
            End Get
        End Property
        Public ReadOnly Property HasZPrecision As Boolean Implements ISpatialReference.HasZPrecision
            Get
                Return Not Double.IsNaN(_zMin)
            End Get
        End Property
        Public ReadOnly Property HasMPrecision As Boolean Implements ISpatialReference.HasMPrecision
            Get
                Return Not Double.IsNaN(_mMin)
            End Get
        End Property
        Public Sub SetDomain(XMin As Double, XMax As Double, YMin As Double, YMax As Double) Implements ISpatialReference.SetDomain
            _xMin = XMin : _xMax = XMax : _yMin = YMin : _yMax = YMax
        End Sub
        Public Sub SetZDomain(outZMin As Double, outZMax As Double) Implements ISpatialReference.SetZDomain
            _zMin = outZMin : _zMax = outZMax
        End Sub
        Public Sub SetMDomain(outMMin As Double, outMMax As Double) Implements ISpatialReference.SetMDomain
            _mMin = outMMin : _mMax = outMMax
        End Sub
        Public Sub SetFalseOriginAndUnits(falseX As Double, falseY As Double, xyUnits As Double) Implements ISpatialReference.SetFalseOriginAndUnits
            _falseX = falseX : _falseY = falseY : _xyUnits = xyUnits
        End Sub

        Private _xyTolerance As Double = Double.NaN
        ''' <summary>
        ''' The XY tolerance starts at the host's default, 0.001 m in the system's unit: in a geographic system
        ''' that length in its angle on the ellipsoid's semi-major axis (WGS 1984's when unknown), in a projected
        ''' one in its linear unit; 0.001 in an unknown system. A value set stays.
        ''' </summary>
        Public Property XYTolerance As Double Implements ISpatialReferenceTolerance.XYTolerance
            Get
                If Not Double.IsNaN(_xyTolerance) Then Return _xyTolerance
                Dim g = TryCast(Definition, Proj.GeographicCoordinateSystem), p = TryCast(Definition, Proj.ProjectedCoordinateSystem)
                If TypeOf Me Is IGeographicCoordinateSystem Then
                    If g Is Nothing Then Return 0.001 / (6378137 * Math.PI / 180)
                    Return 0.001 / (g.HorizontalDatum.Ellipsoid.SemiMajorAxis * g.HorizontalDatum.Ellipsoid.AxisUnit.MetersPerUnit * g.AngularUnit.RadiansPerUnit)
                End If
                If TypeOf Me Is IProjectedCoordinateSystem AndAlso p IsNot Nothing Then Return 0.001 / p.LinearUnit.MetersPerUnit
                Return 0.001
            End Get
            Set(v As Double)
                _xyTolerance = v
            End Set
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Return DirectCast(MemberwiseClone(), IClone)
        End Function
        Public Sub Assign(src As IClone) Implements IClone.Assign
            Dim s = DirectCast(src, SpatialReferenceBase)
            For Each f In GetType(SpatialReferenceBase).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                f.SetValue(Me, f.GetValue(s))
            Next
        End Sub
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim s = TryCast(other, SpatialReferenceBase)
            Return s IsNot Nothing AndAlso s.GetType() Is Me.GetType() AndAlso s._code = _code AndAlso s.Name = Name
        End Function
        Public Function IsIdentical(other As IClone) As Boolean Implements IClone.IsIdentical
            Return other Is Me
        End Function

        ''' <summary>
        ''' Converts the points (X, Y; Z and M kept) from one reference to another when both have a known
        ''' definition and the two differ; true when they were converted.
        ''' </summary>
        Friend Shared Function Convert(source As ISpatialReference, target As ISpatialReference, points As IEnumerable(Of Point)) As Boolean
            Dim a = TryCast(source, SpatialReferenceBase)?.Definition, b = TryCast(target, SpatialReferenceBase)?.Definition
            If a Is Nothing OrElse b Is Nothing OrElse a.EqualParams(b) Then Return False
            Dim t = New Proj.Transformations.CoordinateTransformationFactory().CreateFromCoordinateSystems(a, b).MathTransform
            For Each p In points
                Dim xy = t.Transform(New Double() {p.X, p.Y})
                p.X = xy(0) : p.Y = xy(1)
            Next
            Return True
        End Function
    End Class

    Public Class UnknownCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IUnknownCoordinateSystem
        Public Sub New()
            Name = "Unknown"
        End Sub
    End Class
    Public Class UnknownCoordinateSystemClass : Inherits UnknownCoordinateSystem
    End Class

    Public Class GeographicCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IGeographicCoordinateSystem
        Friend Sub New(code As Integer, name As String, Optional unitName As String = "Degree")
            _code = code : Me.Name = name : CoordinateUnit = New Unit(unitName)
        End Sub
        Public ReadOnly Property CoordinateUnit As IAngularUnit Implements IGeographicCoordinateSystem.CoordinateUnit
    End Class

    Public Class ProjectedCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IProjectedCoordinateSystem
        Friend Sub New(code As Integer, name As String, gcs As IGeographicCoordinateSystem, Optional unitName As String = "Meter")
            _code = code : Me.Name = name : GeographicCoordinateSystem = gcs : CoordinateUnit = New Unit(unitName)
        End Sub
        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
        Public ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem Implements IProjectedCoordinateSystem.GeographicCoordinateSystem

        ''' <summary>
        ''' The projected system a .prj's PROJCS text defines, on its GEOGCS (WGS 1984 as the factory makes
        ''' it); Nothing when the text is no projected system ProjNET can read.
        ''' </summary>
        Friend Shared Function FromWkt(wkt As String) As ProjectedCoordinateSystem
            Dim pcs As Proj.ProjectedCoordinateSystem
            Try
                pcs = TryCast(New Proj.CoordinateSystemFactory().CreateFromWkt(wkt), Proj.ProjectedCoordinateSystem)
            Catch ex As Exception
                Return Nothing
            End Try
            If pcs Is Nothing Then Return Nothing
            Dim g = pcs.GeographicCoordinateSystem
            Dim gcs = If(g.EqualParams(Proj.GeographicCoordinateSystem.WGS84),
                         New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984),
                         New GeographicCoordinateSystem(CInt(Math.Max(0, g.AuthorityCode)), g.Name, g.AngularUnit.Name) With {.Definition = g})
            Return New ProjectedCoordinateSystem(CInt(Math.Max(0, pcs.AuthorityCode)), pcs.Name, gcs, pcs.LinearUnit.Name) With {.Definition = pcs}
        End Function
    End Class

    ''' <summary>Creates spatial references by their factory code.</summary>
    Public Class SpatialReferenceEnvironment
        Implements ISpatialReferenceFactory
        ''' <summary>
        ''' Only WGS 1984 gets a ProjNET definition and a real name here. Any other code yields a
        ''' system named GCS_ plus the code, in degrees, with no definition to convert through.
        ''' ArcObjects builds the full definition for a known code and raises an error for an
        ''' unknown one.
        ''' </summary>
        Public Function CreateGeographicCoordinateSystem(gcsType As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory.CreateGeographicCoordinateSystem
            If gcsType = esriSRGeoCSType.esriSRGeoCS_WGS1984 Then Return New GeographicCoordinateSystem(gcsType, "GCS_WGS_1984") With {.Definition = Proj.GeographicCoordinateSystem.WGS84}
            Return New GeographicCoordinateSystem(gcsType, "GCS_" & gcsType)
        End Function
        ''' <summary>A projected system by its code: a WGS 1984 UTM zone (32601-32660 north, 32701-32760 south) defined through ProjNET; any other code undefined.</summary>
        Public Function CreateProjectedCoordinateSystem(pcsType As Integer) As IProjectedCoordinateSystem Implements ISpatialReferenceFactory.CreateProjectedCoordinateSystem
            ' Codes outside the UTM ranges still succeed here: they give an undefined system named
            ' PCS_ plus the code, in meters, on WGS 1984. ArcObjects builds the full definition
            ' for any known code and raises an error for an unknown one.
            Dim zone As Integer = pcsType Mod 100, gcs = CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            If (pcsType \ 100 = 326 OrElse pcsType \ 100 = 327) AndAlso zone >= 1 AndAlso zone <= 60 Then Return New ProjectedCoordinateSystem(pcsType, "WGS_1984_UTM_Zone_" & zone & If(pcsType \ 100 = 326, "N", "S"), gcs) With {.Definition = Proj.ProjectedCoordinateSystem.WGS84_UTM(zone, pcsType \ 100 = 326)}
            Return New ProjectedCoordinateSystem(pcsType, "PCS_" & pcsType, gcs)
        End Function
    End Class
    Public Class SpatialReferenceEnvironmentClass : Inherits SpatialReferenceEnvironment
    End Class

End Namespace
