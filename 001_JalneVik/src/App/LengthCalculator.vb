Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Adds lengths, areas and coordinates of the features as fields of their class.</summary>
Friend Module LengthCalculator

    ''' <summary>Map units (metres) in one unit named sUnits (kilometres, miles, feet, yards, hectares, acres); 1 for any other name. Squared for areas of length units.</summary>
    Friend Function UnitSize(ByVal sUnits As Object, ByVal bArea As Boolean) As Double
        Dim s As String = UCase(CStr(If(sUnits, "")))
        If bArea AndAlso s.Contains("HECT") Then Return 10000
        If bArea AndAlso s.Contains("ACRE") Then Return 4046.8564224
        Dim d As Double = If(s.Contains("KILOM"), 1000, If(s.Contains("MILE"), 1609.344, If(s.Contains("FEET") OrElse s.Contains("FOOT"), 0.3048, If(s.Contains("YARD"), 0.9144, 1))))
        Return If(bArea, d * d, d)
    End Function

    ''' <summary>Adds field sField (LENGTH, or AREA with bArea, when empty) holding each shape's length or area in sUnits.</summary>
    Friend Function AddMeasure(ByVal pFC As IFeatureClass, ByVal sUnits As Object, ByVal sField As Object, ByVal bArea As Boolean, ByRef sError As String) As Boolean
        Try
            Dim f0 As Double = UnitSize(sUnits, bArea)
            Dim sName As String = If(String.IsNullOrEmpty(CStr(If(sField, ""))), If(bArea, "AREA", "LENGTH"), CStr(sField))
            Return GeometryHelper.AddValues(pFC, sName & ":D", Function(f, k) If(f.Shape Is Nothing, Nothing, New Object() {If(bArea, Math.Abs(CType(f.Shape, IArea).Area), CType(f.Shape, ICurve).Length) / f0}))
        Catch ex As Exception
            sError = ex.Message
            Return False
        End Try
    End Function
    Public Function CalculateLength(ByVal pFC As IFeatureClass, ByVal pSR As Object, ByVal sUnits As Object, ByVal sField As Object, ByRef sError As String) As Boolean
        Return AddMeasure(pFC, sUnits, sField, False, sError)
    End Function
    Public Function dd(ByVal pFC As IFeatureClass, ByVal pSR As Object, ByVal sUnits As Object, ByVal sField As Object, ByRef sError As String) As Boolean
        Return AddMeasure(pFC, sUnits, sField, False, sError)
    End Function
    Public Function CalculateArea(ByVal pFC As IFeatureClass, ByVal pSR As Object, ByVal sUnits As Object, ByVal sField As Object, ByRef sError As String) As Boolean
        Return AddMeasure(pFC, sUnits, sField, True, sError)
    End Function
    Public Function pCalculatorArea(ByVal pFC As IFeatureClass, ByVal pSR As Object, ByVal sUnits As Object, ByVal sField As Object, ByRef sError As String) As Boolean
        Return AddMeasure(pFC, sUnits, sField, True, sError)
    End Function

    ''' <summary>Adds the fields sDefs filled with coordinates f gives for each shape.</summary>
    Friend Function AddCoordinates(ByVal pFC As IFeatureClass, ByVal sDefs As String, ByVal f As Func(Of IGeometry, Object()), ByRef sError As String) As Boolean
        Try
            Return GeometryHelper.AddValues(pFC, sDefs, Function(x, k) If(x.Shape Is Nothing OrElse x.Shape.IsEmpty, Nothing, f(x.Shape)))
        Catch ex As Exception
            sError = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>Points: X_COORD and Y_COORD (and Z_COORD for Z-aware points).</summary>
    Public Function DE_PointCoordinates(ByVal pFC As IFeatureClass, ByVal sParam As Object, ByVal bCOGO As Object, ByVal vSR As Object, ByRef sError As String) As Boolean
        Dim bZ As Boolean = GeometryHelper.FeatureList(pFC).Any(Function(f) GeometryHelper.HasZ(f.Shape, True))
        Return AddCoordinates(pFC, "X_COORD:D,Y_COORD:D" & If(bZ, ",Z_COORD:D", ""), Function(g) New Object() {CType(g, IPoint).X, CType(g, IPoint).Y, CType(g, IPoint).Z}, sError)
    End Function
    ''' <summary>Polygons: X_COORD and Y_COORD of the centroid (bCentroid) or of a point inside.</summary>
    Public Function WriteCoordinates(ByVal pFC As IFeatureClass, ByVal bCentroid As Boolean, ByVal sFormat As Object, ByVal b4 As Object, ByVal b5 As Object, ByRef sError As String) As Boolean
        Return AddCoordinates(pFC, "X_COORD:D,Y_COORD:D", Function(g)
                                                              Dim p As IPoint = If(bCentroid, CType(g, IArea).Centroid, CType(g, IArea).LabelPoint)
                                                              Return New Object() {p.X, p.Y}
                                                          End Function, sError)
    End Function
    ''' <summary>Polylines: the start (X_START, Y_START) and end (X_END, Y_END) coordinates.</summary>
    Public Function ConvertPolylineToPointCoordinates(ByVal pFC As IFeatureClass, ByVal v2 As Object, ByVal v3 As Object, ByVal bZ As Object, ByVal v5 As Object, ByRef sError As String) As Boolean
        Return AddCoordinates(pFC, "X_START:D,Y_START:D,X_END:D,Y_END:D", Function(g) New Object() {CType(g, ICurve).FromPoint.X, CType(g, ICurve).FromPoint.Y, CType(g, ICurve).ToPoint.X, CType(g, ICurve).ToPoint.Y}, sError)
    End Function
End Module
End Namespace
