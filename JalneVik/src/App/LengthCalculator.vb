Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Adds lengths, areas and coordinates of the features as fields of their class.</summary>
Friend Module LengthCalculator

    ''' <summary>
    ''' Map units (metres) in one unit named sUnits (kilometres, miles, feet, yards, hectares, ares, acres, or
    ''' the area unit texts of ETGlobals); 1 for any other name. Squared for areas of length units.
    ''' </summary>
    Friend Function UnitSize(ByVal sUnits As Object, ByVal bArea As Boolean) As Double
        Dim s As String = UCase(CStr(If(sUnits, "")))
        For Each u In {(VelriVan.ETGlobals.csHectares, "HECT"), (VelriVan.ETGlobals.csAcres, "ACRE"), (VelriVan.ETGlobals.csSquareKilometers, "KILOM"),
                       (VelriVan.ETGlobals.csSquareMiles, "MILE"), (VelriVan.ETGlobals.csSquareFeet, "FEET"), (VelriVan.ETGlobals.csSquareYards, "YARD")}
            If s = u.Item1 Then s = u.Item2
        Next
        If bArea AndAlso s.Contains("HECT") Then Return 10000
        If bArea AndAlso s.Contains("ACRE") Then Return 4046.8564224
        If bArea AndAlso s = "ARES" Then Return 100
        Dim d As Double = If(s.Contains("KILOM"), 1000, If(s.Contains("MILE"), 1609.344, If(s.Contains("FEET") OrElse s.Contains("FOOT"), 0.3048, If(s.Contains("YARD"), 0.9144, 1))))
        Return If(bArea, d * d, d)
    End Function

    ''' <summary>Metres in one unit of a reference: its projected system's coordinate unit (see UnitSize); 1 for any other.</summary>
    Friend Function MapUnit(ByVal pSR As ISpatialReference) As Double
        Return If(TypeOf pSR Is IProjectedCoordinateSystem, UnitSize(CType(pSR, IProjectedCoordinateSystem).CoordinateUnit.Name, False), 1)
    End Function

    ''' <summary>
    ''' The shapes f makes from shape g, with a length named in a unit (bNamed) laid on the ground: on a
    ''' geographic reference g is projected (in place) into the WGS 1984 UTM zone of its centre, where
    ''' MapUnit is a metre, and the shapes made are projected back; on any other reference as f makes them.
    ''' </summary>
    Friend Function OnGround(ByVal g As IGeometry, ByVal bNamed As Boolean, ByVal f As Func(Of IGeometry, IEnumerable(Of IGeometry))) As IEnumerable(Of IGeometry)
        Dim pSR As ISpatialReference = g?.SpatialReference
        If Not bNamed OrElse Not TypeOf pSR Is IGeographicCoordinateSystem OrElse g.IsEmpty Then Return f(g)
        Dim pEnv As IEnvelope = g.Envelope, iZone As Integer = Math.Min(60, CInt(Math.Floor(((pEnv.XMin + pEnv.XMax) / 2 + 180) / 6)) + 1)
        Dim pUtm As ISpatialReference = New SpatialReferenceEnvironment().CreateProjectedCoordinateSystem(If(pEnv.YMin + pEnv.YMax < 0, 32700, 32600) + iZone)
        Dim l As List(Of IGeometry) = f(GeometryHelper.Projected(g, pUtm, False)).ToList()
        For Each x As IGeometry In l.Where(Function(y) y IsNot Nothing)
            x.SpatialReference = pUtm : x.Project(pSR)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Adds field sField (LENGTH, or AREA with bArea, when empty) holding each shape's length or area in
    ''' sUnits, measured projected into pSR when one is given, in its unit or else the class's (see MapUnit).
    ''' </summary>
    Friend Function AddMeasure(ByVal pFC As IFeatureClass, ByVal sUnits As Object, ByVal sField As Object, ByVal bArea As Boolean, ByRef sError As String, Optional ByVal pSR As Object = Nothing) As Boolean
        Try
            Dim pTo As ISpatialReference = If(TryCast(pSR, ISpatialReference), CType(pFC, IGeoDataset).SpatialReference)
            Dim f0 As Double = UnitSize(sUnits, bArea) / MapUnit(pTo) ^ If(bArea, 2, 1)
            Dim sName As String = If(String.IsNullOrEmpty(CStr(If(sField, ""))), If(bArea, "AREA", "LENGTH"), CStr(sField))
            Return GeometryHelper.AddValues(pFC, sName & ":D", Function(f, k) If(f.Shape Is Nothing, Nothing, New Object() {If(bArea, Math.Abs(CType(GeometryHelper.Projected(f.Shape, pTo), IArea).Area), CType(GeometryHelper.Projected(f.Shape, pTo), ICurve).Length) / f0}))
        Catch ex As Exception
            sError = ex.Message
            Return False
        End Try
    End Function
    Public Function CalculateLength(ByVal pFC As IFeatureClass, ByVal pSR As Object, ByVal sUnits As Object, ByVal sField As Object, ByRef sError As String) As Boolean
        Return AddMeasure(pFC, sUnits, sField, False, sError, pSR)
    End Function
    Public Function CalculateArea(ByVal pFC As IFeatureClass, ByVal pSR As Object, ByVal sUnits As Object, ByVal sField As Object, ByRef sError As String) As Boolean
        Return AddMeasure(pFC, sUnits, sField, True, sError, pSR)
    End Function
    Public Function pCalculatorArea(ByVal pFC As IFeatureClass, ByVal pSR As Object, ByVal sUnits As Object, ByVal sField As Object, ByRef sError As String) As Boolean
        Return AddMeasure(pFC, sUnits, sField, True, sError, pSR)
    End Function

    ''' <summary>Adds the fields sDefs, named as the workspace stores them (a shapefile keeps 10 characters), filled with coordinates f gives for each shape.</summary>
    Friend Function AddCoordinates(ByVal pFC As IFeatureClass, ByVal sDefs As String, ByVal f As Func(Of IGeometry, Object()), ByRef sError As String) As Boolean
        Try
            Dim stored As New List(Of String)
            For Each sDef As String In sDefs.Split(","c)
                Dim sName As String = sDef.Split(":"c)(0), t As String = sDef.Split(":"c)(1), n As Integer = pFC.Fields.FieldCount
                If pFC.FindField(sName) < 0 AndAlso Not FieldHelper.AddField(pFC, sName, If(t = "S", esriFieldType.esriFieldTypeString, If(t = "I", esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble)), If(t = "S", 254, 0), GeometryHelper.Decimals(pFC, t)) AndAlso pFC.Fields.FieldCount > n Then sName = pFC.Fields.Field(n).Name
                stored.Add(sName & ":" & t)
            Next
            Return GeometryHelper.AddValues(pFC, String.Join(",", stored), Function(x, k) If(x.Shape Is Nothing OrElse x.Shape.IsEmpty, Nothing, f(x.Shape)))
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
    ''' <summary>
    ''' Polygons: the coordinates of the centroid (bCentroid) or of a point inside, rounded to iDecimals
    ''' decimals when given, in the fields the polygon coordinates tool declares: the point's kind (9158
    ''' or 9147) followed by 8683 and 8688 for the format 8011 (or blank), by 8693 and 8702 for the
    ''' other formats. Without a format, in X_COORD and Y_COORD.
    ''' </summary>
    Public Function WriteCoordinates(ByVal pFC As IFeatureClass, ByVal bCentroid As Boolean, ByVal sFormat As Object, ByVal b4 As Object, ByVal iDecimals As Object, ByRef sError As String) As Boolean
        Dim sKind As String = ResourceLoader.GetString(If(bCentroid, 9158, 9147)), sF As String = CStr(If(sFormat, ""))
        Dim ids As Integer() = If(sF = "" OrElse sF = ResourceLoader.GetString(8011), {8683, 8688}, {8693, 8702})
        Dim sDefs As String = If(sFormat Is Nothing, "X_COORD:D,Y_COORD:D", sKind & ResourceLoader.GetString(ids(0)) & ":D," & sKind & ResourceLoader.GetString(ids(1)) & ":D")
        Return AddCoordinates(pFC, sDefs, Function(g)
                                              Dim p As IPoint = If(bCentroid, CType(g, IArea).Centroid, CType(g, IArea).LabelPoint)
                                              Return If(IsNumeric(iDecimals), New Object() {Math.Round(p.X, CInt(iDecimals)), Math.Round(p.Y, CInt(iDecimals))}, New Object() {p.X, p.Y})
                                          End Function, sError)
    End Function
    ''' <summary>
    ''' Polylines: the coordinates of the point at dPos (0 to 1) of each line's length from its start
    ''' (the length counting Z when bZ), rounded to iDecimals decimals (2 when not given), in the fields
    ''' the polyline coordinates tool declares: strPolyline and the position in percent, followed by
    ''' strX1 and strY1 (content From1 or blank) or strX2 and strY2 (From2) as numbers, or by strXbis and
    ''' strYbis (FromELevation) as text. Without a position, the start (X_START, Y_START) and end
    ''' (X_END, Y_END) coordinates.
    ''' </summary>
    Public Function ConvertPolylineToPointCoordinates(ByVal pFC As IFeatureClass, ByVal dPos As Object, ByVal sContent As Object, ByVal bZ As Object, ByVal iDecimals As Object, ByRef sError As String) As Boolean
        If dPos Is Nothing Then Return AddCoordinates(pFC, "X_START:D,Y_START:D,X_END:D,Y_END:D", Function(g) New Object() {CType(g, ICurve).FromPoint.X, CType(g, ICurve).FromPoint.Y, CType(g, ICurve).ToPoint.X, CType(g, ICurve).ToPoint.Y}, sError)
        Dim sC As String = CStr(If(sContent, "")), iDec As Integer = If(IsNumeric(iDecimals), CInt(iDecimals), 2)
        Dim sName As String = ET_SpecialTools1019.PolylineCoordinatesTexts.strPolyline & CStr(Math.Round(CDbl(dPos) * 100))
        Dim bText As Boolean = sC = JalneVik.Resources.StringsRes.FromELevation, b2 As Boolean = sC = JalneVik.Resources.StringsRes.From2
        Dim sDefs As String = If(bText, sName & ET_SpecialTools1019.PolylineCoordinatesTexts.strXbis & ":S," & sName & ET_SpecialTools1019.PolylineCoordinatesTexts.strYbis & ":S",
                                 sName & If(b2, ET_SpecialTools1019.PolylineCoordinatesTexts.strX2, ET_SpecialTools1019.PolylineCoordinatesTexts.strX1) & ":D," & sName & If(b2, ET_SpecialTools1019.PolylineCoordinatesTexts.strY2, ET_SpecialTools1019.PolylineCoordinatesTexts.strY1) & ":D")
        Return AddCoordinates(pFC, sDefs, Function(g)
                                              Dim p As IPoint = FeatureClassBuilder2.PointAlong(FeatureClassBuilder2.Vertices(g), CDbl(dPos), CBool(If(bZ, False)))
                                              If bText Then Return New Object() {p.X.ToString("F" & iDec, Globalization.CultureInfo.InvariantCulture), p.Y.ToString("F" & iDec, Globalization.CultureInfo.InvariantCulture)}
                                              Return New Object() {Math.Round(p.X, iDec), Math.Round(p.Y, iDec)}
                                          End Function, sError)
    End Function
End Module
End Namespace
