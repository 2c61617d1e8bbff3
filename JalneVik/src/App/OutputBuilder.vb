Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto

Namespace App
''' <summary>
''' Builds point and polygon outputs from points and lines (jobs named by the API methods and
''' tools): cleaning, thinning and dispersing points, stations along lines, perpendiculars, angles
''' and intersections against a reference class, rectangles and regular polygons around points.
''' Each public name maps its callers' arguments onto one engine.
''' </summary>
Friend Module OutputBuilder

    ''' <summary>The feature class of a class, a layer or a path.</summary>
    Private Function ClassOf(ByVal v As Object) As IFeatureClass
        If TypeOf v Is IFeatureClass Then Return CType(v, IFeatureClass)
        If TypeOf v Is IFeatureLayer Then Return CType(v, IFeatureLayer).FeatureClass
        If TypeOf v Is String Then Return FieldHelper.GetFCFromPath(CStr(v))
        Return Nothing
    End Function

    ''' <summary>A number from a value, or dDefault.</summary>
    Private Function Num(ByVal v As Object, ByVal dDefault As Double) As Double
        Return If(v IsNot Nothing AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v), CDbl(v), dDefault)
    End Function

    Private Function Dist(ByVal a As IPoint, ByVal b As IPoint) As Double
        Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
    End Function

#Region "Points: clean, thin, disperse"
    ''' <summary>
    ''' Keeps the first of points closer than dTol (0: at the same place), in the order of field
    ''' sPriorityField (highest first) when given, else as stored; with bDropped the others instead.
    ''' </summary>
    Friend Function KeepApart(ByVal vIn As Object, ByVal sOutFName As String, ByVal dTol As Double, Optional ByVal sPriorityField As Object = Nothing, Optional ByVal bDropped As Boolean = False) As IFeatureClass
        Dim pInFC As IFeatureClass = ClassOf(vIn)
        If pInFC Is Nothing Then Return Nothing
        Dim kept As New List(Of IPoint), keep As New HashSet(Of Integer)
        For Each f As IFeature In FeatureClassBuilder2.Features(pInFC).OrderByDescending(Function(x) FeatureClassBuilder2.NumberOr(x, sPriorityField, 0))
            Dim p As IPoint = CType(f.Shape, IPoint)
            If kept.All(Function(q) Dist(p, q) > dTol) Then kept.Add(p) : keep.Add(f.OID)
        Next
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f As IFeature, g As IGeometry) New IGeometry() {If(keep.Contains(f.OID) Xor bDropped, g, Nothing)})
    End Function

    ''' <summary>
    ''' Keeps one of points at the same place (or within the precision vPrec). With vFlag set and a
    ''' class name in vPrec (the wizard's and the API's duplicates class), the points dropped are
    ''' written to that class, handed back in pOther.
    ''' </summary>
    Public Function CleanPoints(ByVal vIn As Object, ByVal sOutFName As Object, ByVal vFlag As Object, ByVal vPrec As Object, ByRef pOther As Object) As IFeatureClass
        If CBool(If(vFlag, False)) AndAlso TypeOf vPrec Is String AndAlso Not IsNumeric(vPrec) AndAlso Trim(CStr(vPrec)) <> "" Then pOther = KeepApart(vIn, CStr(vPrec), 0, bDropped:=True)
        Return KeepApart(vIn, CStr(sOutFName), Num(vPrec, 0))
    End Function
    Public Function ThinPoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal dTol As Double, ByVal bFlag As Object, ByVal sField As Object) As IFeatureClass
        Return KeepApart(vIn, sOutFName, dTol, sField)
    End Function
    Public Function after10231_CreateThinPoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal dTol As Double, ByVal bFlag As Object, ByVal sField As Object) As IFeatureClass
        Return KeepApart(vIn, sOutFName, dTol, sField)
    End Function
    Public Function ThinPointsByPriority(ByVal vIn As Object, ByVal sOutFName As String, ByVal dTol As Double, ByVal bUsePriority As Object, ByVal sField As Object) As IFeatureClass
        Return KeepApart(vIn, sOutFName, dTol, If(CBool(If(bUsePriority, False)), sField, Nothing))
    End Function

    ''' <summary>
    ''' Points at the same place spread around it, lone points staying: evenly on a circle of radius
    ''' dDist, or with bRandom each at a random place within dDist. With bGeodesic, on geographic
    ''' coordinates, dDist is in metres on the earth.
    ''' </summary>
    Friend Function Disperse(ByVal vIn As Object, ByVal sOutFName As String, ByVal dDist As Double, Optional ByVal bRandom As Boolean = False, Optional ByVal bGeodesic As Boolean = False) As IFeatureClass
        Dim pInFC As IFeatureClass = ClassOf(vIn)
        If pInFC Is Nothing Then Return Nothing
        Dim groups = FeatureClassBuilder2.Features(pInFC).GroupBy(Function(f) CType(f.Shape, IPoint).X & " " & CType(f.Shape, IPoint).Y).Select(Function(gr) gr.Select(Function(f) f.OID).ToList()).ToList()
        Dim slot As New Dictionary(Of Integer, Integer()), i As Integer
        For Each gr As List(Of Integer) In groups
            For i = 0 To gr.Count - 1
                slot(gr(i)) = New Integer() {i, gr.Count}
            Next
        Next
        Dim rnd As New Random, bDeg As Boolean = bGeodesic AndAlso TypeOf CType(pInFC, IGeoDataset).SpatialReference Is IGeographicCoordinateSystem
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f As IFeature, g As IGeometry)
                                                                                                              Dim s As Integer() = slot(f.OID), p As IPoint = CType(g, IPoint)
                                                                                                              If s(1) < 2 Then Return New IGeometry() {g}
                                                                                                              Dim r As Double = If(bRandom, dDist * Math.Sqrt(rnd.NextDouble()), dDist), t As Double = 2 * Math.PI * If(bRandom, rnd.NextDouble(), s(0) / s(1))
                                                                                                              Dim k As Double = If(bDeg, 180 / Math.PI / 6371008.8, 1)
                                                                                                              Return New IGeometry() {FeatureClassBuilder2.NewPoint(p.X + k * r * Math.Cos(t) / If(bDeg, Math.Cos(p.Y * Math.PI / 180), 1), p.Y + k * r * Math.Sin(t))}
                                                                                                          End Function)
    End Function
    ''' <summary>The tool: vFlag True for its geodesic distance method.</summary>
    Public Function DisperseFC(ByVal vIn As Object, ByVal sOutFName As String, ByVal dDist As Double, ByVal vFlag As Object) As IFeatureClass
        Return Disperse(vIn, sOutFName, dDist, bGeodesic:=CBool(vFlag))
    End Function
    ''' <summary>The API: vFlag True for its second method (random), False (its first and its fallback) for regular.</summary>
    Public Function DispersePoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal dDist As Double, ByVal vFlag As Object) As IFeatureClass
        Return Disperse(vIn, sOutFName, dDist, CBool(vFlag))
    End Function
    ''' <summary>The wizard: vFlag True for Regular, False for Random.</summary>
    Public Function createDispersedPointLayer(ByVal vIn As Object, ByVal sOutFName As String, ByVal dDist As Double, ByVal vFlag As Object) As IFeatureClass
        Return Disperse(vIn, sOutFName, dDist, Not CBool(vFlag))
    End Function
#End Region

#Region "Points along lines"
    ''' <summary>
    ''' Points every dStep along each line from its start (and its end), set off dOffset to the
    ''' left, or to the right when sSide is 55829 (both sides when it is 55840), each with
    ''' its distance along the line in STATION; with pSR measured and written in that reference.
    ''' </summary>
    Friend Function Stations(ByVal vIn As Object, ByVal sOutFName As String, ByVal dStep As Double, Optional ByVal dOffset As Double = 0, Optional ByVal sSide As Object = "", Optional ByVal pSR As ISpatialReference = Nothing) As IFeatureClass
        Dim pInFC As IFeatureClass = ClassOf(vIn)
        If pInFC Is Nothing OrElse dStep <= 0 Then Return Nothing
        Dim s As String = CStr(If(TypeOf sSide Is String, sSide, ""))
        Dim sides As Double() = If(dOffset = 0, {0.0}, If(s = ResourceLoader.GetString(55840), {1.0, -1.0}, {If(s = ResourceLoader.GetString(55829), -1.0, 1.0)}))
        Dim rows As New List(Of Object())
        For Each f As IFeature In GeometryHelper.FeatureList(pInFC, pSR)
            Dim pCurve As ICurve = CType(f.Shape, ICurve)
            Dim stops As New List(Of Double)
            Dim d As Double = 0
            Do While d < pCurve.Length
                stops.Add(d) : d += dStep
            Loop
            stops.Add(pCurve.Length)
            For Each d In stops
                Dim p As IPoint = FeatureClassFactory.PointAlong(pCurve, d)
                Dim q As IPoint = FeatureClassFactory.PointAlong(pCurve, Math.Min(d + dStep / 100, pCurve.Length))
                Dim r As IPoint = FeatureClassFactory.PointAlong(pCurve, Math.Max(d - dStep / 100, 0))
                Dim a As Double = Math.Atan2(q.Y - r.Y, q.X - r.X)
                For Each k As Double In sides
                    rows.Add(New Object() {FeatureClassBuilder2.NewPoint(p.X - k * dOffset * Math.Sin(a), p.Y + k * dOffset * Math.Cos(a)), f.OID, d})
                Next
            Next
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPoint, If(pSR, CType(pInFC, IGeoDataset).SpatialReference), "SOURCE_ID:I,STATION:D", rows)
    End Function

    Public Function CreateStationPoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal dStep As Double, Optional ByVal pSR As Object = Nothing) As IFeatureClass
        Return Stations(vIn, sOutFName, dStep, pSR:=TryCast(pSR, ISpatialReference))
    End Function
    Public Function PointStationProcessing(ByVal vIn As Object, ByVal sOutFName As String, ByVal dStep As Double, ByVal pSR As Object) As IFeatureClass
        Return Stations(vIn, sOutFName, dStep, pSR:=TryCast(pSR, ISpatialReference))
    End Function
    Public Function PointsAlongPolylinesAtDefinedDistanceAndOffset(ByVal vIn As Object, ByVal sOutFName As String, ByVal dStep As Double, ByVal sSide As Object, ByVal dOffset As Double) As IFeatureClass
        Return Stations(vIn, sOutFName, dStep, dOffset, sSide)
    End Function
    Public Function GetPointsAlongLinesFC(ByVal vIn As Object, ByVal sOutFName As String, ByVal dStep As Double, ByVal sSide As Object, ByVal dOffset As Double) As IFeatureClass
        Return Stations(vIn, sOutFName, dStep, dOffset, sSide)
    End Function
    Public Function PointsAlongLinesWithOffset(ByVal vIn As Object, ByVal sOutFName As String, ByVal dOffset As Double, ByVal sSide As Object, ByVal dStep As Double) As IFeatureClass
        Return Stations(vIn, sOutFName, dStep, dOffset, sSide)
    End Function
#End Region

#Region "Points against a reference class"
    ''' <summary>
    ''' For each point of vIn (of a line or polygon: its point nearest the reference), the closest
    ''' shape of vRef within dTol (any distance when dTol is 0):
    ''' iMode 0 writes the perpendicular line from the point to it; iMode 1 the point with the
    ''' DISTANCE, the ANGLE (degrees, arithmetic) of the reference line there and its SIDE (1 left,
    ''' -1 right).
    ''' </summary>
    Friend Function AgainstReference(ByVal vIn As Object, ByVal vRef As Object, ByVal sOutFName As String, ByVal dTol As Double, ByVal iMode As Integer) As IFeatureClass
        Dim pInFC As IFeatureClass = ClassOf(vIn), pRefFC As IFeatureClass = ClassOf(vRef)
        If pInFC Is Nothing OrElse pRefFC Is Nothing Then Return Nothing
        Dim refs As List(Of IGeometry) = GeometryHelper.FeatureList(pRefFC, pInFC).Select(Function(f) f.ShapeCopy).ToList()
        Dim rows As New List(Of Object())
        For Each f As IFeature In FeatureClassBuilder2.Features(pInFC)
            Dim best As IGeometry = refs.OrderBy(Function(g) CType(g, IProximityOperator).ReturnDistance(f.Shape)).FirstOrDefault()
            If best Is Nothing Then Continue For
            Dim c As NetTopologySuite.Geometries.Coordinate = NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(GeometryHelper.ToNts(f.Shape), GeometryHelper.ToNts(best))(0)
            Dim p As IPoint = If(TypeOf f.Shape Is IPoint, CType(f.Shape, IPoint), FeatureClassBuilder2.NewPoint(c.X, c.Y))
            Dim n As IPoint = CType(best, IProximityOperator).ReturnNearestPoint(p, esriSegmentExtension.esriNoExtension)
            Dim d As Double = Dist(p, n)
            If dTol > 0 AndAlso d > dTol Then Continue For
            If iMode = 0 Then
                rows.Add(New Object() {FeatureClassBuilder2.PolylineFrom({p, n}), f.OID, d})
            Else
                Dim dAlong As Double = 0, dFrom As Double = 0, bRight As Boolean = False
                Dim pCurve As ICurve = CType(If(TypeOf best Is IPolygon, CType(best, ITopologicalOperator).Boundary, best), ICurve)
                pCurve.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, p, False, New Point, dAlong, dFrom, bRight)
                Dim q As IPoint = FeatureClassFactory.PointAlong(pCurve, Math.Min(dAlong + 0.001, pCurve.Length)), r As IPoint = FeatureClassFactory.PointAlong(pCurve, Math.Max(dAlong - 0.001, 0))
                rows.Add(New Object() {FeatureClassBuilder2.NewPoint(p.X, p.Y), f.OID, d, Math.Atan2(q.Y - r.Y, q.X - r.X) * 180 / Math.PI, If(bRight, -1, 1)})
            End If
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, If(iMode = 0, esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPoint), CType(pInFC, IGeoDataset).SpatialReference, "SOURCE_ID:I,DISTANCE:D" & If(iMode = 0, "", ",ANGLE:D,SIDE:I"), rows)
    End Function

    Public Function PerpendicularsToPolylines(ByVal vIn As Object, ByVal vRef As Object, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return AgainstReference(vIn, vRef, sOutFName, dTol, 0)
    End Function
    Public Function CreatePerpendiculars(ByVal vIn As Object, ByVal vRef As Object, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return AgainstReference(vIn, vRef, sOutFName, dTol, 0)
    End Function
    Public Function makeEdgeFeatures(ByVal vIn As Object, ByVal vRef As Object, ByVal sOutFName As String, ByVal dTol As Object) As IFeatureClass
        Return AgainstReference(vIn, vRef, sOutFName, Num(dTol, 0), 0)
    End Function
    Public Function PointAngleAndPosition(ByVal vIn As Object, ByVal vRef As Object, ByVal sOutFName As String, ByVal dTol As Double) As IFeatureClass
        Return AgainstReference(vIn, vRef, sOutFName, dTol, 1)
    End Function

    ''' <summary>The points where the lines of vIn cross or touch those of vRef (the outlines of polygons), each once.</summary>
    Public Function PointIntersection(ByVal vIn As Object, ByVal vRef As Object, ByVal sOutFName As Object, ByVal dTol As Double) As IFeatureClass
        Dim pInFC As IFeatureClass = ClassOf(vIn), pRefFC As IFeatureClass = ClassOf(vRef)
        If pInFC Is Nothing OrElse pRefFC Is Nothing Then Return Nothing
        Dim seen As New HashSet(Of String), rows As New List(Of Object())
        Dim refs As List(Of IGeometry) = GeometryHelper.FeatureList(pRefFC, pInFC).Select(Function(f) If(TypeOf f.Shape Is IPolygon, CType(f.Shape, ITopologicalOperator).Boundary, f.ShapeCopy)).ToList()
        For Each f As IFeature In FeatureClassBuilder2.Features(pInFC)
            For Each g As IGeometry In refs
                If CType(f.Shape, IRelationalOperator).Disjoint(g) Then Continue For
                Dim pCut As IGeometry = CType(f.Shape, ITopologicalOperator).Intersect(g, esriGeometryDimension.esriGeometry0Dimension)
                If pCut Is Nothing OrElse pCut.IsEmpty Then Continue For
                For Each p As IPoint In FeatureClassBuilder2.Vertices(pCut)
                    If seen.Add(p.X & " " & p.Y) Then rows.Add(New Object() {FeatureClassBuilder2.NewPoint(p.X, p.Y), f.OID})
                Next
            Next
        Next
        Return FeatureClassBuilder2.WriteShapes(If(TypeOf sOutFName Is String, CStr(sOutFName), ""), esriGeometryType.esriGeometryPoint, CType(pInFC, IGeoDataset).SpatialReference, "SOURCE_ID:I", rows)
    End Function
    Public Function gp_aETFeature_Erzeugen(ByVal vIn As Object, ByVal vRef As Object, ByVal sOutFName As Object, ByVal dTol As Double) As IFeatureClass
        Return PointIntersection(vIn, vRef, sOutFName, dTol)
    End Function

    ''' <summary>
    ''' For each point of vIn, the values of the chosen fields of the closest feature of vLocator
    ''' within dTol, each written with the point in a text field of its name (the stand-in for a
    ''' locator on the project's data). sField is one field name or the wizard's Dictionary whose
    ''' keys are the chosen field names.
    ''' </summary>
    Public Function ReverseGeocodeWin(ByVal vIn As Object, ByVal vLocator As Object, ByVal sOutFName As String, ByVal dTol As Double, ByVal vFields As Object, ByVal sField As Object, ByVal sMatch As Object) As IFeatureClass
        Dim pInFC As IFeatureClass = ClassOf(vIn), pLoc As IFeatureClass = ClassOf(vLocator)
        If pInFC Is Nothing OrElse pLoc Is Nothing Then Return Nothing
        Dim names As String() = If(TypeOf sField Is IDictionary(Of String, String), CType(sField, IDictionary(Of String, String)).Keys.ToArray(), {CStr(If(sField, ""))}).Where(Function(n) pLoc.FindField(n) >= 0).ToArray()
        Dim locs As List(Of IFeature) = GeometryHelper.FeatureList(pLoc, pInFC)
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPoint, CType(pInFC, IGeoDataset).SpatialReference, "SOURCE_ID:I" & String.Concat(names.Select(Function(n) "," & n & ":S")), FeatureClassBuilder2.Features(pInFC).Select(Function(f)
                                                                                                                                                                                                                          Dim best As IFeature = locs.OrderBy(Function(l) CType(l.Shape, IProximityOperator).ReturnDistance(f.Shape)).FirstOrDefault()
                                                                                                                                                                                                                          Dim bHit As Boolean = best IsNot Nothing AndAlso (dTol <= 0 OrElse CType(best.Shape, IProximityOperator).ReturnDistance(f.Shape) <= dTol)
                                                                                                                                                                                                                          Return New Object() {f.ShapeCopy, f.OID}.Concat(names.Select(Function(n) If(bHit, Convert.ToString(best.Value(pLoc.FindField(n))), ""))).ToArray()
                                                                                                                                                                                                                      End Function))
    End Function
#End Region

#Region "Shapes around points"
    ''' <summary>
    ''' Around each point, a regular polygon of iSides (a rectangle of width by height when iSides
    ''' is 0) turned by the angle; each size or angle is the value of the field of that name or
    ''' the number given. A rectangle is centred on the point unless sLocation names a corner (CornerOf).
    ''' A polygon's size is its radius, or what fRadius makes a radius of. With eType polyline the outlines are written.
    ''' </summary>
    Friend Function ShapesAroundPoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal iSides As Integer, ByVal vSize As Object, ByVal vHeight As Object, ByVal vAngle As Object, Optional ByVal sLocation As Object = "", Optional ByVal fRadius As Func(Of Double, Double) = Nothing, Optional ByVal eType As esriGeometryType = esriGeometryType.esriGeometryPolygon) As IFeatureClass
        Dim pInFC As IFeatureClass = ClassOf(vIn)
        If pInFC Is Nothing Then Return Nothing
        Dim iCorner As Integer = CornerOf(sLocation)
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, eType, Function(f As IFeature, g As IGeometry)
                                                                                                                Dim p As IPoint = CType(g, IPoint)
                                                                                                                Dim w As Double = FeatureClassBuilder2.NumberOr(f, vSize, Num(vSize, 0)), h As Double = FeatureClassBuilder2.NumberOr(f, vHeight, Num(vHeight, w)), a As Double = FeatureClassBuilder2.NumberOr(f, vAngle, Num(vAngle, 0))
                                                                                                                If w <= 0 OrElse h <= 0 Then Return New IGeometry() {}
                                                                                                                If iSides = 0 Then Return New IGeometry() {FeatureClassFactory.Cell(p.X - If(iCorner < 0, w / 2, If(iCorner >= 2, w, 0)), p.Y - If(iCorner < 0, h / 2, If(iCorner = 1 OrElse iCorner = 2, h, 0)), w, h, a, p.X, p.Y)}
                                                                                                                Dim r As Double = If(fRadius Is Nothing, w, fRadius(w))
                                                                                                                Dim pPolygon As IPolygon = FeatureClassBuilder2.PolygonFrom(Enumerable.Range(0, iSides).Select(Function(k) New Double() {p.X + r * Math.Cos(a * Math.PI / 180 + k * 2 * Math.PI / iSides), p.Y + r * Math.Sin(a * Math.PI / 180 + k * 2 * Math.PI / iSides)}), Nothing)
                                                                                                                Return New IGeometry() {If(eType = esriGeometryType.esriGeometryPolyline, CType(pPolygon, ITopologicalOperator).Boundary, pPolygon)}
                                                                                                            End Function)
    End Function

    ''' <summary>The radius of a regular polygon of n sides whose area is d.</summary>
    Private Function RadiusOfArea(ByVal n As Integer, ByVal d As Double) As Double
        Return Math.Sqrt(2 * d / n / Math.Sin(2 * Math.PI / n))
    End Function

    ''' <summary>
    ''' The rectangle corner a point stands at: 0 lower left, 1 upper left, 2 upper right, 3 lower
    ''' right, in the order the wizard's captions, the tool's codes (63444...) and the API's options
    ''' (57565...) list them; -1 (the centre) for any other value.
    ''' </summary>
    Private Function CornerOf(ByVal vLocation As Object) As Integer
        Dim s As String = CStr(If(TypeOf vLocation Is String, vLocation, ""))
        For k As Integer = 0 To 3
            If s = {"LL", "UL", "UR", "LR"}(k) OrElse s = ResourceLoader.GetString({63444, 63449, 63454, 63459}(k)) OrElse s = ResourceLoader.GetString({57565, 57584, 57603, 57624}(k)) Then Return k
        Next
        Return -1
    End Function

    ''' <summary>The API and (in the same order) the tool: each size a field name or the number.</summary>
    Public Function PointsToRectangles(ByVal vIn As Object, ByVal sOutFName As String, ByVal dW As Object, ByVal b1 As Object, ByVal sWField As Object, ByVal dH As Object, ByVal b2 As Object, ByVal sHField As Object, ByVal dA As Object, ByVal b3 As Object, ByVal sAField As Object, ByVal sLocation As Object) As IFeatureClass
        Return ShapesAroundPoints(vIn, sOutFName, 0, If(CStr(If(sWField, "")) <> "", sWField, dW), If(CStr(If(sHField, "")) <> "", sHField, dH), If(CStr(If(sAField, "")) <> "", sAField, dA), sLocation)
    End Function
    ''' <summary>The wizard: each size the field named when its flag is set, else the number.</summary>
    Public Function RectanglesAroundPoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal dW As Object, ByVal bWField As Object, ByVal sWMode As Object, ByVal dH As Object, ByVal bHField As Object, ByVal sHMode As Object, ByVal dA As Object, ByVal bAField As Object, ByVal sAMode As Object, ByVal sLocation As Object) As IFeatureClass
        Return ShapesAroundPoints(vIn, sOutFName, 0, If(CBool(bWField), sWMode, dW), If(CBool(bHField), sHMode, dH), If(CBool(bAField), sAMode, dA), sLocation)
    End Function
    Public Function CreateRectanglesFromPoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal dW As Object, ByVal b1 As Object, ByVal sWField As Object, ByVal dH As Object, ByVal b2 As Object, ByVal sHField As Object, ByVal dA As Object, ByVal b3 As Object, ByVal sAField As Object, ByVal sLocation As Object) As IFeatureClass
        Return PointsToRectangles(vIn, sOutFName, dW, b1, sWField, dH, b2, sHField, dA, b3, sAField, sLocation)
    End Function
    ''' <summary>The API: sSizeRepresents 57645 the edge length, 57664 the diameter, 57685 the area (in the order its doc lists them).</summary>
    Public Function CreateRegularPolygonsFC(ByVal vIn As Object, ByVal sOutFName As String, ByVal iSides As Integer, ByVal sSizeRepresents As Object, ByVal dSize As Double, ByVal bGeometric As Object, ByVal sSizeField As Object, ByVal dAngle As Double) As IFeatureClass
        Dim n As Integer = Math.Max(3, iSides), s As String = CStr(If(sSizeRepresents, ""))
        Return ShapesAroundPoints(vIn, sOutFName, n, If(CStr(If(sSizeField, "")) <> "", sSizeField, dSize), Nothing, dAngle, fRadius:=Function(d) If(s = ResourceLoader.GetString(57645), d / 2 / Math.Sin(Math.PI / n), If(s = ResourceLoader.GetString(57664), d / 2, If(s = ResourceLoader.GetString(57685), RadiusOfArea(n, d), d))))
    End Function
    ''' <summary>The tool: sField names its area field, else dSize is the distance to the corners (Apex, Vertex) or to the edge midpoints (Midpoint).</summary>
    Public Function RegularFeaturesPolygon(ByVal vIn As Object, ByVal sOutFName As String, ByVal iSides As Integer, ByVal vEdge As Object, ByVal dAngle As Double, ByVal bDouble As Object, ByVal sField As Object, ByVal dSize As Double) As IFeatureClass
        Dim n As Integer = Math.Max(3, iSides), bMid As Boolean = CStr(If(vEdge, "")) = "Midpoint", bArea As Boolean = CStr(If(sField, "")) <> ""
        Return ShapesAroundPoints(vIn, sOutFName, n, If(bArea, sField, dSize), Nothing, dAngle, fRadius:=Function(d) If(bArea, RadiusOfArea(n, d), d / If(bMid, Math.Cos(Math.PI / n), 1)))
    End Function
    ''' <summary>The wizard: dSize (or the field's value) the maximum width; sType ESRIGEOMETRYPOLYLINE writes the outlines.</summary>
    Public Function RegularPolygonsAroundPoints(ByVal vIn As Object, ByVal sOutFName As String, ByVal iSides As Integer, ByVal sType As Object, ByVal dSize As Double, ByVal bUseField As Object, ByVal sField As Object, ByVal dAngle As Double) As IFeatureClass
        Dim n As Integer = Math.Max(3, iSides)
        Return ShapesAroundPoints(vIn, sOutFName, n, If(CBool(If(bUseField, False)), sField, dSize), Nothing, dAngle, fRadius:=Function(d) d / 2 / Math.Sin(Math.PI * (n \ 2) / n), eType:=If(CStr(If(sType, "")) = "ESRIGEOMETRYPOLYLINE", esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon))
    End Function
#End Region
End Module
End Namespace
