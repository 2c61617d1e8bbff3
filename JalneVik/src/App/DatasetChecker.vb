Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Adds geometry values as fields of a class: the Calculate tool's measures and ETGWCore.CalculateValues.</summary>
Friend Module DatasetChecker

    ''' <summary>X and Y of the point f takes from a shape.</summary>
    Private Function XY(ByVal f As Func(Of IGeometry, IPoint)) As Func(Of IGeometry, Object())
        Return Function(g)
                   Dim p As IPoint = f(g)
                   Return New Object() {p.X, p.Y}
               End Function
    End Function

    ''' <summary>
    ''' The Calculate tool's measures (by the id of their text) with the ids of the Double fields its
    ''' Validate adds for them and the values they hold: points X, Y (54860), Z (55207), M (55210);
    ''' lines and polygons the start (55136), middle (55110) and end (55125) X, Y and the length
    ''' (55185); polygons also the centroid (55153) and inside point (55170) X, Y and the area (55198).
    ''' </summary>
    Private ReadOnly Measures As New Dictionary(Of Integer, Tuple(Of Integer(), Func(Of IGeometry, Object()))) From {
        {54860, Tuple.Create({8131, 8140}, XY(Function(g) CType(g, IPoint)))},
        {55207, Tuple.Create({82652}, CType(Function(g) New Object() {CType(g, IPoint).Z}, Func(Of IGeometry, Object())))},
        {55210, Tuple.Create({82661}, CType(Function(g) New Object() {CType(g, IPoint).M}, Func(Of IGeometry, Object())))},
        {55136, Tuple.Create({82348, 82369}, XY(Function(g) CType(g, ICurve).FromPoint))},
        {55110, Tuple.Create({82390, 82409}, XY(Function(g)
                                                    Dim p As IPoint = New Point
                                                    CType(g, ICurve).QueryPoint(esriSegmentExtension.esriNoExtension, 0.5, True, p)
                                                    Return p
                                                End Function))},
        {55125, Tuple.Create({82428, 82443}, XY(Function(g) CType(g, ICurve).ToPoint))},
        {55185, Tuple.Create({82458}, CType(Function(g) New Object() {CType(g, ICurve).Length}, Func(Of IGeometry, Object())))},
        {55153, Tuple.Create({82518, 82539}, XY(Function(g) CType(g, IArea).Centroid))},
        {55170, Tuple.Create({82560, 82579}, XY(Function(g) CType(g, IArea).LabelPoint))},
        {55198, Tuple.Create({82598}, CType(Function(g) New Object() {Math.Abs(CType(g, IArea).Area)}, Func(Of IGeometry, Object())))}}

    ''' <summary>
    ''' Adds to the class the fields of measure sMeasure (a text of Measures, as the tool's list
    ''' gives it) and fills them for every feature. False for another text, a measure the shapes
    ''' don't have, or a failure.
    ''' </summary>
    Public Function CleanFCForProcessing(ByVal pFC As IFeatureClass, ByVal sMeasure As String) As Boolean
        If pFC Is Nothing Then Return False
        Try
            For Each m As KeyValuePair(Of Integer, Tuple(Of Integer(), Func(Of IGeometry, Object()))) In Measures
                If ResourceLoader.GetString(m.Key) <> sMeasure Then Continue For
                Dim sDefs As String = String.Join(",", m.Value.Item1.Select(Function(id) ResourceLoader.GetString(id) & ":D"))
                Return GeometryHelper.AddValues(pFC, sDefs, Function(f, k) If(f.Shape Is Nothing OrElse f.Shape.IsEmpty, Nothing, m.Value.Item2(f.Shape)))
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs task sTask of CalculateValues on the class: the geometry (points X and Y, lines
    ''' LENGTH, polygons AREA, PERIMETER, CIRCULAR), the XY coordinates (points, line ends,
    ''' polygon centroids) or a copy of the OID (ORIG_FID). The other tasks need values this call
    ''' does not carry: False, as for a failure.
    ''' </summary>
    Public Function CalculateValues(ByVal pFC As IFeatureClass, ByVal sTask As String) As Boolean
        If pFC Is Nothing Then Return False
        Dim sError As String = String.Empty
        Dim bPoint As Boolean = pFC.ShapeType = esriGeometryType.esriGeometryPoint
        Try
            If sTask = VelriVan.ETGlobals.csAddXYCoordinates OrElse (bPoint AndAlso sTask = VelriVan.ETGlobals.csCalculateGeometry) Then
                If bPoint Then Return LengthCalculator.DE_PointCoordinates(pFC, Nothing, Nothing, Nothing, sError)
                If pFC.ShapeType = esriGeometryType.esriGeometryPolygon Then Return LengthCalculator.WriteCoordinates(pFC, True, Nothing, Nothing, Nothing, sError)
                Return LengthCalculator.ConvertPolylineToPointCoordinates(pFC, Nothing, Nothing, Nothing, Nothing, sError)
            ElseIf sTask = VelriVan.ETGlobals.csCalculateGeometry Then
                Return PolygonGeneralizer.PolyStats(pFC, False, False, False, 15)
            ElseIf sTask = VelriVan.ETGlobals.csAddOIDCopyField Then
                Return GeometryHelper.AddValues(pFC, "ORIG_FID:I", Function(f, k) New Object() {f.OID})
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

End Module
End Namespace
