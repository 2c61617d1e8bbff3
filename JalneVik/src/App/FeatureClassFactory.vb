Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>
''' Builds grid, tile, random-point and point-pattern outputs (jobs named by the API methods and
''' tools). Three engines do the work: GridFC (cells, lines or points in rows and columns), TilesFC
''' (squares, hexagons or diamonds) and PerPolygonFC / PerLineFC (points or cells for every input
''' feature); each public name maps its callers' arguments onto one of them.
''' </summary>
Friend Module FeatureClassFactory

    ''' <summary>
    ''' The geometry a grid type word gives: points (the point type 16459 or a word with "point"),
    ''' lines (9338 or a word with "line"), else polygons.
    ''' </summary>
    Friend Function GridKind(ByVal vType As Object) As esriGeometryType
        Dim s As String = CStr(If(vType, ""))
        If s = ResourceLoader.GetString(16459) OrElse s.IndexOf("point", StringComparison.OrdinalIgnoreCase) >= 0 Then Return esriGeometryType.esriGeometryPoint
        If s = ResourceLoader.GetString(9338) OrElse s.IndexOf("line", StringComparison.OrdinalIgnoreCase) >= 0 Then Return esriGeometryType.esriGeometryPolyline
        Return esriGeometryType.esriGeometryPolygon
    End Function

    ''' <summary>A point grid layout, as the point grid wizard and tools pass it: rectangle (55801), square (60890) or triangle (60903).</summary>
    Private Function IsLayout(ByVal s As String) As Boolean
        Return s = ResourceLoader.GetString(55801) OrElse s = ResourceLoader.GetString(60890) OrElse s = ResourceLoader.GetString(60903)
    End Function

    ''' <summary>The row spacing of a grid: dH, but dW for a square layout, or when dH is 0 in a point layout (the wizard passes 0 for square and triangle).</summary>
    Private Function RowStep(ByVal vType As Object, ByVal dW As Double, ByVal dH As Double) As Double
        Dim s As String = CStr(If(vType, ""))
        Return If(s = ResourceLoader.GetString(60890) OrElse (dH <= 0 AndAlso IsLayout(s)), dW, dH)
    End Function

    ''' <summary>A w by h rectangle with lower left x, y, turned by dAngle degrees around (cx, cy).</summary>
    Friend Function Cell(ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double, Optional ByVal dAngle As Double = 0, Optional ByVal cx As Double = 0, Optional ByVal cy As Double = 0) As IPolygon
        Return FeatureClassBuilder2.PolygonFrom({Turn(x, y, dAngle, cx, cy), Turn(x, y + h, dAngle, cx, cy), Turn(x + w, y + h, dAngle, cx, cy), Turn(x + w, y, dAngle, cx, cy)}, Nothing)
    End Function

    ''' <summary>x, y turned by dAngle degrees (counterclockwise) around (cx, cy).</summary>
    Friend Function Turn(ByVal x As Double, ByVal y As Double, ByVal dAngle As Double, ByVal cx As Double, ByVal cy As Double) As Double()
        Dim a As Double = dAngle * Math.PI / 180
        Return New Double() {cx + (x - cx) * Math.Cos(a) - (y - cy) * Math.Sin(a), cy + (x - cx) * Math.Sin(a) + (y - cy) * Math.Cos(a)}
    End Function

    ''' <summary>The shape of one grid cell as eType: its polygon, its outline or its centre.</summary>
    Private Function AsKind(ByVal pCell As IPolygon, ByVal eType As esriGeometryType) As IGeometry
        If eType = esriGeometryType.esriGeometryPoint Then Return CType(pCell, IArea).Centroid
        If eType = esriGeometryType.esriGeometryPolyline Then Return CType(pCell, ITopologicalOperator).Boundary
        Return pCell
    End Function

    ''' <summary>
    ''' The grid engine: iCols by iRows cells of dW by dH (see RowStep) from the lower left (x0, y0),
    ''' as polygons, outlines or centre points (see GridKind; a point layout, see IsLayout, gives
    ''' points), each with its ROW and COL. In the triangle layout (60903) every second row is set
    ''' off by half a step.
    ''' </summary>
    Friend Function GridFC(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal x0 As Double, ByVal y0 As Double, ByVal iCols As Integer, ByVal iRows As Integer, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        dH = RowStep(vType, dW, dH)
        If dW <= 0 OrElse dH <= 0 OrElse iCols < 1 OrElse iRows < 1 Then Return Nothing
        Dim eType As esriGeometryType = If(IsLayout(CStr(If(vType, ""))), esriGeometryType.esriGeometryPoint, GridKind(vType))
        Dim dShift As Double = If(CStr(If(vType, "")) = ResourceLoader.GetString(60903), dW / 2, 0)
        Return FeatureClassBuilder2.WriteShapes(sOutFName, eType, pSR, "ROW:I,COL:I", From r In Enumerable.Range(0, iRows) From c In Enumerable.Range(0, iCols) Select New Object() {AsKind(Cell(x0 + c * dW + (r Mod 2) * dShift, y0 + r * dH, dW, dH), eType), r + 1, c + 1})
    End Function

    ''' <summary>GridFC over an extent (projected into pSR): as many cells as cover it.</summary>
    Friend Function GridExtentFC(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        dH = RowStep(vType, dW, dH)
        If pExtent Is Nothing OrElse dW <= 0 OrElse dH <= 0 Then Return Nothing
        If pSR Is Nothing Then pSR = pExtent.SpatialReference
        pExtent = CType(GeometryHelper.Projected(pExtent, pSR), IEnvelope)
        Return GridFC(sOutFName, pSR, vType, pExtent.XMin, pExtent.YMin, Math.Max(1, CInt(Math.Ceiling(pExtent.Width / dW - 0.000000001))), Math.Max(1, CInt(Math.Ceiling(pExtent.Height / dH - 0.000000001))), dW, dH)
    End Function

    Public Function CreatePointGrid(ByVal sOutFName As String, ByVal pSR As Object, ByVal vType As Object, ByVal x0 As Object, ByVal y0 As Object, ByVal iCols As Object, Optional ByVal iRows As Integer = 0, Optional ByVal dW As Double = 0, Optional ByVal dH As Double = 0) As IFeatureClass
        ' The wizard passes (name, extent, spatial reference, type, cell width, cell height).
        If TypeOf pSR Is IEnvelope Then Return GridExtentFC(sOutFName, CType(pSR, IEnvelope), CType(vType, ISpatialReference), x0, CDbl(y0), CDbl(iCols))
        Return GridFC(sOutFName, CType(pSR, ISpatialReference), vType, CDbl(x0), CDbl(y0), CInt(iCols), iRows, dW, dH)
    End Function
    Public Function VectorGridOrigin(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal x0 As Double, ByVal y0 As Double, ByVal iCols As Integer, ByVal iRows As Integer, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        Return GridFC(sOutFName, pSR, vType, x0, y0, iCols, iRows, dW, dH)
    End Function
    Public Function CreateVectorGridOrigin(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal x0 As Double, ByVal y0 As Double, ByVal iRows As Integer, ByVal iCols As Integer, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        Return GridFC(sOutFName, pSR, vType, x0, y0, iCols, iRows, dW, dH)
    End Function
    Public Function CreateIndexGrid(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal dW As Double, ByVal dH As Double, ByVal iRows As Integer, ByVal iCols As Integer, ByVal x0 As Double, ByVal y0 As Double) As IFeatureClass
        Return GridFC(sOutFName, pSR, vType, x0, y0, iCols, iRows, dW, dH)
    End Function
    Public Function VectorGridExtent(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        Return GridExtentFC(sOutFName, pExtent, pSR, vType, dW, dH)
    End Function
    Public Function CreatePointGridExtent(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        Return GridExtentFC(sOutFName, pExtent, pSR, vType, dW, dH)
    End Function
    Public Function CreateRasterGrid(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        Return GridExtentFC(sOutFName, pExtent, pSR, vType, dW, dH)
    End Function
    Public Function CreateGrid(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal dW As Double, ByVal dH As Double) As IFeatureClass
        Return GridExtentFC(sOutFName, pExtent, pSR, vType, dW, dH)
    End Function

    ''' <summary>
    ''' The tile engine: iCols by iRows tiles from the origin (x0, y0), upwards, or downwards when
    ''' sOrientation is the upper left (see IsUpperLeft). sShape picks squares, hexagons or diamonds
    ''' (the tool's strOptionHexagon, strOptionDiamond; ETGWCore's layouts hexagon 60875, square 60890,
    ''' triangle 60903, triangles pointing up and down in turn); dSize is the spacing of tile centres
    ''' (a triangle's side), or, as sSizeRepresents says, the tile area (see IsArea), ETGWCore's edge
    ''' length (57645) or diameter (57664, corner to corner). vType as in GridKind. Given pClip,
    ''' the tiles cover that extent instead: those sharing some of its inside, from a tile before
    ''' its corner on.
    ''' </summary>
    Friend Function TilesFC(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal sShape As String, ByVal x0 As Double, ByVal y0 As Double, ByVal iCols As Integer, ByVal iRows As Integer, ByVal dSize As Double, ByVal sOrientation As String, ByVal sSizeRepresents As String, Optional ByVal pClip As IEnvelope = Nothing) As IFeatureClass
        If dSize <= 0 OrElse iCols < 1 OrElse iRows < 1 Then Return Nothing
        Dim iSides As Integer = If(String.Equals(sShape, JalneVik.ET_RES.strOptionHexagon, StringComparison.OrdinalIgnoreCase) OrElse sShape = ResourceLoader.GetString(60875), 6, If(String.Equals(sShape, JalneVik.ET_RES.strOptionDiamond, StringComparison.OrdinalIgnoreCase), 5, If(sShape = ResourceLoader.GetString(60903), 3, 4)))
        Dim bArea As Boolean = IsArea(sSizeRepresents)
        If sSizeRepresents = ResourceLoader.GetString(57645) AndAlso iSides = 6 Then dSize *= Math.Sqrt(3)
        If sSizeRepresents = ResourceLoader.GetString(57664) Then dSize *= If(iSides = 4, Math.Sqrt(0.5), Math.Sqrt(3) / 2)
        Dim dDown As Double = If(IsUpperLeft(sOrientation), -1, 1)
        ' d: spacing of centres in a row; dy: spacing of rows; r: centre to corner.
        Dim d As Double, dy As Double, r As Double
        Select Case iSides
            Case 6
                r = If(bArea, Math.Sqrt(2 * dSize / (3 * Math.Sqrt(3))), dSize / Math.Sqrt(3)) : d = r * Math.Sqrt(3) : dy = 1.5 * r
            Case 5
                d = If(bArea, Math.Sqrt(2 * dSize), dSize) : r = d / 2 : dy = d / 2
            Case 3
                d = If(bArea, Math.Sqrt(4 * dSize / Math.Sqrt(3)), dSize) / 2 : dy = d * Math.Sqrt(3)
            Case Else
                d = If(bArea, Math.Sqrt(dSize), dSize) : r = d / 2 : dy = d
        End Select
        Dim pArea As IRelationalOperator = Nothing
        If pClip IsNot Nothing Then
            x0 = pClip.XMin - d : y0 = If(dDown < 0, pClip.YMax, pClip.YMin) - dDown * dy
            iCols = CInt(Math.Ceiling(pClip.Width / d)) + 2 : iRows = CInt(Math.Ceiling(pClip.Height / dy)) + 2
            pArea = CType(Cell(pClip.XMin, pClip.YMin, pClip.Width, pClip.Height), IRelationalOperator)
        End If
        Dim eType As esriGeometryType = GridKind(vType)
        Dim rows As New List(Of Object())
        For iRow As Integer = 0 To iRows - 1
            For iCol As Integer = 0 To iCols - 1
                Dim cx As Double = x0 + d / 2 + iCol * d + If(iSides > 4 AndAlso iRow Mod 2 = 1, d / 2, 0)
                Dim cy As Double = y0 + dDown * (dy / 2 + iRow * dy)
                Dim pTile As IPolygon
                If iSides = 4 Then
                    pTile = Cell(cx - r, cy - r, d, d)
                ElseIf iSides = 3 Then
                    Dim bUp As Boolean = (iRow + iCol) Mod 2 = 0
                    pTile = FeatureClassBuilder2.PolygonFrom({New Double() {cx - d, cy + If(bUp, -dy, dy) / 2}, New Double() {cx, cy + If(bUp, dy, -dy) / 2}, New Double() {cx + d, cy + If(bUp, -dy, dy) / 2}}, Nothing)
                Else
                    Dim n As Integer = If(iSides = 6, 6, 4), a0 As Double = Math.PI / 2
                    pTile = FeatureClassBuilder2.PolygonFrom(Enumerable.Range(0, n).Select(Function(k) New Double() {cx + r * Math.Cos(a0 + k * 2 * Math.PI / n), cy + r * Math.Sin(a0 + k * 2 * Math.PI / n)}), Nothing)
                End If
                If pArea Is Nothing OrElse Not (pArea.Disjoint(pTile) OrElse pArea.Touches(pTile)) Then rows.Add(New Object() {AsKind(pTile, eType), iRow + 1, iCol + 1})
            Next
        Next
        ' Over an extent, the first row and column kept are numbered 1.
        If pArea IsNot Nothing AndAlso rows.Count > 0 Then
            Dim iRow0 As Integer = rows.Min(Function(x) CInt(x(1))) - 1, iCol0 As Integer = rows.Min(Function(x) CInt(x(2))) - 1
            rows = rows.Select(Function(x) New Object() {x(0), CInt(x(1)) - iRow0, CInt(x(2)) - iCol0}).ToList()
        End If
        Return FeatureClassBuilder2.WriteShapes(sOutFName, eType, pSR, "ROW:I,COL:I", rows)
    End Function

    ''' <summary>The size is an area: CYVOVOCore's g_ksillgridArea or ETGWCore's 57685 (after edge length 57645, diameter 57664).</summary>
    Private Function IsArea(ByVal sSizeRepresents As String) As Boolean
        Return sSizeRepresents = JalneVik.g_ksillgridArea OrElse sSizeRepresents = ResourceLoader.GetString(57685)
    End Function

    ''' <summary>The origin is the upper left: CYVOVOCore's g_kstillGridOriginUpperLEFT or ETGWCore's 61018 (59712 the lower left).</summary>
    Private Function IsUpperLeft(ByVal sOrientation As String) As Boolean
        Return sOrientation = JalneVik.g_kstillGridOriginUpperLEFT OrElse sOrientation = ResourceLoader.GetString(61018)
    End Function

    ''' <summary>TilesFC covering an extent (projected into pSR).</summary>
    Private Function TilesExtentFC(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal vType As Object, ByVal sShape As String, ByVal dSize As Double, ByVal sOrientation As String, ByVal sSizeRepresents As String) As IFeatureClass
        If pExtent Is Nothing OrElse dSize <= 0 Then Return Nothing
        If pSR Is Nothing Then pSR = pExtent.SpatialReference
        pExtent = CType(GeometryHelper.Projected(pExtent, pSR), IEnvelope)
        Return TilesFC(sOutFName, pSR, vType, sShape, 0, 0, 1, 1, dSize, sOrientation, sSizeRepresents, pExtent)
    End Function

    Public Function CreateTilesAtOrigin(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal sShapeType As String, ByVal x0 As Double, ByVal y0 As Double, ByVal iCols As Integer, ByVal iRows As Integer, ByVal sOrientation As String, ByVal dSize As Double, Optional ByVal sSizeRepresents As String = "") As IFeatureClass
        Return TilesFC(sOutFName, pSR, sShapeType, sShapeType, x0, y0, iCols, iRows, dSize, sOrientation, sSizeRepresents)
    End Function
    ''' <summary>
    ''' The tool's form: dSize is the tile's centre-to-side distance when sOrientation is
    ''' strInputOrientationTip1, else its side (as the tool's Execute works the tile out), in decimal
    ''' degrees when sSizeFormat is strOptionDecimalDegrees (taken at 111319.49 metres a degree on a
    ''' projected reference), else in map units.
    ''' </summary>
    Public Function CreateTileGridOrigin(ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal sShape As String, ByVal x0 As Double, ByVal y0 As Double, ByVal iCols As Integer, ByVal iRows As Integer, ByVal sSizeFormat As String, ByVal dSize As Double, Optional ByVal sOrientation As String = "") As IFeatureClass
        If sSizeFormat = JalneVik.ET_RES.strOptionDecimalDegrees AndAlso TypeOf pSR Is IProjectedCoordinateSystem Then dSize = dSize * 111319.49079327357 / LengthCalculator.MapUnit(pSR)
        Dim bHexagon As Boolean = String.Equals(sShape, JalneVik.ET_RES.strOptionHexagon, StringComparison.OrdinalIgnoreCase), bDiamond As Boolean = String.Equals(sShape, JalneVik.ET_RES.strOptionDiamond, StringComparison.OrdinalIgnoreCase)
        ' The spacing of centres TilesFC takes: twice the centre-to-side distance (twice that by the square root of 2 for a diamond), or the side times 1, the square root of 3 (hexagon) or of 2 (diamond).
        Dim d As Double = If(sOrientation = JalneVik.ET_RES.strInputOrientationTip1, 2 * dSize * If(bDiamond, Math.Sqrt(2), 1), dSize * If(bHexagon, Math.Sqrt(3), If(bDiamond, Math.Sqrt(2), 1)))
        Return TilesFC(sOutFName, pSR, "", sShape, x0, y0, iCols, iRows, d, "", "")
    End Function
    Public Function CreateTilesFCFromExtent(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal sShapeType As String, ByVal sOrientation As String, ByVal dSize As Double, ByVal sSizeRepresents As String) As IFeatureClass
        Return TilesExtentFC(sOutFName, pExtent, pSR, sShapeType, sShapeType, dSize, sOrientation, sSizeRepresents)
    End Function
    ''' <summary>The tool's form of CreateTilesFCFromExtent: its layout is the shape type, its units the orientation and its shape what the size represents (ETGWCore's codes).</summary>
    Public Function CreateTilesExtent(ByVal sOutFName As String, ByVal pExtent As IEnvelope, ByVal pSR As ISpatialReference, ByVal sLayout As String, ByVal sUnits As String, ByVal dSize As Double, ByVal sShape As String) As IFeatureClass
        Return CreateTilesFCFromExtent(sOutFName, pExtent, pSR, sLayout, sUnits, dSize, sShape)
    End Function

    ''' <summary>
    ''' The per-feature engine: for every input feature, the shapes fShapes makes of it (given the
    ''' feature and its shape), each written with the input's object id in SOURCE_ID, or the value
    ''' of its field sIdField when the caller names an ID field.
    ''' </summary>
    Friend Function PerFeatureFC(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal eType As esriGeometryType, ByVal fShapes As Func(Of IFeature, IEnumerable(Of IGeometry)), Optional ByVal sIdField As Object = Nothing) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Return FeatureClassBuilder2.WriteShapes(sOutFName, eType, CType(pInFC, IGeoDataset).SpatialReference, "SOURCE_ID:I", From f In FeatureClassBuilder2.Features(pInFC) From g In fShapes(f) Select New Object() {g, CInt(FeatureClassBuilder2.NumberOr(f, sIdField, f.OID))})
    End Function

    ''' <summary>
    ''' Square cells of dSize (or the value of sSizeField; dWidth wide when given) turned by the angle
    ''' (dAngle or sAngleField) around the polygon's centroid, over the polygon: those inside it when
    ''' bInside, else those sharing some of its interior (cut to the polygon when bClip), as polygons
    ''' or as centre points. sAngleFrom says how the angle is read (see AngleTurn).
    ''' </summary>
    Friend Function CellsInPolygon(ByVal pFeature As IFeature, ByVal sSizeField As Object, ByVal dSize As Double, ByVal sAngleFrom As Object, ByVal dAngle As Double, ByVal sAngleField As Object, ByVal bInside As Boolean, ByVal bPoints As Boolean, Optional ByVal dWidth As Double = 0, Optional ByVal bClip As Boolean = False) As IEnumerable(Of IGeometry)
        Dim pPoly As IGeometry = pFeature.ShapeCopy
        Dim d As Double = FeatureClassBuilder2.NumberOr(pFeature, sSizeField, dSize)
        Dim w As Double = If(dWidth > 0, dWidth, d)
        Dim a As Double = AngleTurn(sAngleFrom, FeatureClassBuilder2.NumberOr(pFeature, sAngleField, dAngle))
        Dim result As New List(Of IGeometry)
        If d <= 0 Then Return result
        Dim c As IPoint = CType(pPoly, IArea).Centroid
        Dim pEnv As IEnvelope = pPoly.Envelope
        Dim rMax As Double = Math.Sqrt(pEnv.Width ^ 2 + pEnv.Height ^ 2) / 2 + Math.Max(d, w)
        Dim n As Integer = CInt(Math.Ceiling(rMax / Math.Min(d, w)))
        For i As Integer = -n To n - 1
            For j As Integer = -n To n - 1
                Dim pCell As IPolygon = Cell(c.X + i * w, c.Y + j * d, w, d, a, c.X, c.Y)
                Dim pShape As IGeometry = If(bPoints, CType(CType(pCell, IArea).Centroid, IGeometry), pCell)
                Dim pRel As IRelationalOperator = CType(pPoly, IRelationalOperator)
                If Not If(bInside OrElse bPoints, pRel.Contains(pShape), Not pRel.Disjoint(pShape) AndAlso Not pRel.Touches(pShape)) Then Continue For
                ' A cut cell keeps more than a sliver that rounding leaves along a side it shares.
                If bClip Then pShape = CType(pPoly, ITopologicalOperator).Intersect(pShape, esriGeometryDimension.esriGeometry2Dimension)
                If Not bClip OrElse Math.Abs(CType(pShape, IArea).Area) > 0.000000001 * w * d Then result.Add(pShape)
            Next
        Next
        Return result
    End Function

    Private ReadOnly m_Rnd As New Random()

    ''' <summary>
    ''' The counterclockwise turn of a square grid for an angle read as sAngleFrom says: arithmetic
    ''' (g_ksillGridAngleArithmetic, or as given) counterclockwise from east; clockwise from north or
    ''' east (g_ksillGridAngleUpDown, g_ksillGridAngleLeftRight, ETGWCore's "Clockwise" options) turn
    ''' the other way (a square grid turned 90 degrees is the same grid); "Random" any angle.
    ''' </summary>
    Private Function AngleTurn(ByVal sAngleFrom As Object, ByVal dAngle As Double) As Double
        Dim s As String = CStr(If(sAngleFrom, ""))
        If s = "Random" Then Return m_Rnd.NextDouble() * 90
        If s = JalneVik.g_ksillGridAngleUpDown OrElse s = JalneVik.g_ksillGridAngleLeftRight OrElse s = "Fixed in degrees, Clockwise from North" OrElse s = "Fixed in degrees, Clockwise from East" Then Return -dAngle
        Return dAngle
    End Function

    Public Function CreatePointGridFromPolys(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistanceField As Object, ByVal dDistance As Double, ByVal sAngleFrom As Object, ByVal dAngle As Double, ByVal sAngleField As Object) As IFeatureClass
        Return PerFeatureFC(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f) CellsInPolygon(f, sDistanceField, dDistance, sAngleFrom, dAngle, sAngleField, True, True))
    End Function
    Public Function CreatePointGrids(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistanceField As Object, ByVal dDistance As Double, ByVal sAngleFrom As Object, ByVal dAngle As Double, ByVal sAngleField As Object) As IFeatureClass
        Return CreatePointGridFromPolys(pInFC, sOutFName, sDistanceField, dDistance, sAngleFrom, dAngle, sAngleField)
    End Function
    Public Function CreateGridPolygonOfExtents(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistanceField As Object, ByVal dDistance As Double, ByVal sAngleFrom As Object, ByVal dAngle As Double, ByVal sAngleField As Object) As IFeatureClass
        Return CreatePointGridFromPolys(pInFC, sOutFName, sDistanceField, dDistance, sAngleFrom, dAngle, sAngleField)
    End Function
    Public Function CreateSquareGridsInPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sCellSizeField As Object, ByVal dCellSize As Double, ByVal sAngleFrom As Object, ByVal dAngle As Double, ByVal sAngleField As Object, ByVal bInsideOnly As Boolean) As IFeatureClass
        Return PerFeatureFC(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(f) CellsInPolygon(f, sCellSizeField, dCellSize, sAngleFrom, dAngle, sAngleField, bInsideOnly, False))
    End Function
    ''' <summary>
    ''' The tool's form: cells dSize high and dWidth (or the value of sWidthField) wide, a side
    ''' standing for the other when one is 0, both in sUnits (see LengthCalculator.UnitSize) taken into
    ''' the layer's unit (see LengthCalculator.MapUnit), on the ground on a geographic layer (see
    ''' LengthCalculator.OnGround), cut to each polygon, turned along the long side
    ''' of its smallest-area rectangle when bRotated; SOURCE_ID holds the value of the ID field sIdField.
    ''' </summary>
    Public Function CreateSquareGridFromPolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As Object, ByVal dSize As Double, ByVal sUnits As Object, ByVal dWidth As Double, ByVal sWidthField As Object, ByVal bRotated As Boolean) As IFeatureClass
        Dim k As Double = LengthCalculator.UnitSize(sUnits, False) / LengthCalculator.MapUnit(TryCast(pInFC, IGeoDataset)?.SpatialReference)
        Return PerFeatureFC(pInFC, sOutFName, esriGeometryType.esriGeometryPolygon, Function(f) LengthCalculator.OnGround(f.Shape, True, Function(g)
                                                                                      Dim w As Double = FeatureClassBuilder2.NumberOr(f, sWidthField, dWidth) * k
                                                                                      Dim h As Double = If(dSize > 0, dSize * k, w)
                                                                                      Dim a As Double = 0
                                                                                      If bRotated Then
                                                                                          Dim pRect As IPointCollection = CType(FeatureClassBuilder2.MinimumAreaRectangle(FeatureClassBuilder2.Vertices(CType(g, ITopologicalOperator).ConvexHull()), Nothing), IPointCollection)
                                                                                          Dim p0 As IPoint = pRect.Point(0), p1 As IPoint = pRect.Point(1), p3 As IPoint = pRect.Point(3)
                                                                                          Dim pLong As IPoint = If((p3.X - p0.X) ^ 2 + (p3.Y - p0.Y) ^ 2 >= (p1.X - p0.X) ^ 2 + (p1.Y - p0.Y) ^ 2, p3, p1)
                                                                                          a = Math.Atan2(pLong.Y - p0.Y, pLong.X - p0.X) * 180 / Math.PI
                                                                                      End If
                                                                                      ' g is f's shape, projected in place, which CellsInPolygon reads.
                                                                                      Return CellsInPolygon(f, Nothing, h, Nothing, a, Nothing, False, False, w, True)
                                                                                  End Function), sIdField)
    End Function

    ''' <summary>
    ''' n points (n or the value of sNumberField) spread evenly over each polygon (see
    ''' UniformPoints): a grid turned by the angle, keeping points inside and at least
    ''' dMinToBoundary from the boundary.
    ''' </summary>
    Public Function UniformPointsInPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sNumberField As Object, ByVal iNumber As Double, ByVal sAngleFrom As Object, ByVal dAngle As Double, ByVal sAngleField As Object, ByVal dMinToBoundary As Double) As IFeatureClass
        Return PerFeatureFC(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f) UniformPoints(f, FeatureClassBuilder2.NumberOr(f, sNumberField, iNumber), sAngleFrom, dAngle, sAngleField, dMinToBoundary))
    End Function

    ''' <summary>
    ''' The points of UniformPointsInPolygons in one polygon: n of them from a grid of spacing d
    ''' turned by the angle around the centroid, square or staggered (every second point of a square
    ''' grid of spacing d / sqrt 2), with a cell corner or a point at the centroid. d shrinks from
    ''' sqrt(area / n) until one of the four holds n; the one holding fewest is taken and n picked
    ''' evenly along it, column by column, every second column the other way (fewer only when none
    ''' of 60 spacings holds n).
    ''' </summary>
    Private Function UniformPoints(ByVal f As IFeature, ByVal n As Double, ByVal sAngleFrom As Object, ByVal dAngle As Double, ByVal sAngleField As Object, ByVal dMinToBoundary As Double) As IEnumerable(Of IGeometry)
        If n < 1 Then Return New IGeometry() {}
        Dim pBoundary As IProximityOperator = CType(CType(f.Shape, ITopologicalOperator).Boundary, IProximityOperator), pRel As IRelationalOperator = CType(f.Shape, IRelationalOperator)
        Dim c As IPoint = CType(f.Shape, IArea).Centroid, pEnv As IEnvelope = f.Shape.Envelope
        Dim a As Double = AngleTurn(sAngleFrom, FeatureClassBuilder2.NumberOr(f, sAngleField, dAngle)), rMax As Double = Math.Sqrt(Math.Max(c.X - pEnv.XMin, pEnv.XMax - c.X) ^ 2 + Math.Max(c.Y - pEnv.YMin, pEnv.YMax - c.Y) ^ 2)
        Dim d As Double = Math.Sqrt(Math.Abs(CType(f.Shape, IArea).Area) / n), pts As List(Of IGeometry) = Nothing
        For i As Integer = 1 To 60
            Dim grids = From s In {d, d * Math.Sqrt(0.5)} From o In {0.5, 0.0} Let m = CInt(Math.Ceiling(rMax / s)) + 1
                        Select (From ix In Enumerable.Range(-m, 2 * m + 1) From iy In Enumerable.Range(-m, 2 * m + 1) Where s = d OrElse (ix + iy) Mod 2 = 0
                                Let xy = Turn(c.X + (ix + o) * s, c.Y + (If(ix Mod 2 = 0, iy, -iy) + o) * s, a, c.X, c.Y) Let p = CType(FeatureClassBuilder2.NewPoint(xy(0), xy(1)), IGeometry)
                                Where pRel.Contains(p) AndAlso pBoundary.ReturnDistance(p) >= dMinToBoundary Select p).ToList()
            pts = grids.OrderBy(Function(g) If(g.Count >= n, g.Count, Integer.MaxValue - g.Count)).First()
            If pts.Count >= n Then Exit For
            d *= 0.95
        Next
        Dim k As Integer = CInt(Math.Min(Math.Floor(n), pts.Count))
        Return Enumerable.Range(0, k).Select(Function(j) pts((2 * j + 1) * pts.Count \ (2 * k))).ToList()
    End Function

    ''' <summary>
    ''' The tool's form: iNumber points in each polygon, or, with a weight field sWeightField, as many
    ''' as sMethod makes of the weight w: MINMAX spreads the weights from dMinPOI to the maximum
    ''' (the value of the count field sCountField, else dMaxPOI), POI_SQRT, POI2_SQRT and POI3_SQRT
    ''' take the square root of w, w squared or w cubed; never fewer than dMinPOI nor, with a maximum
    ''' above 0, more than it.
    ''' </summary>
    Public Function CYVOVOUniformPointsinPolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sWeightField As Object, ByVal iNumber As Double, ByVal sMethod As Object, ByVal dMaxPOI As Double, ByVal sCountField As Object, ByVal dMinPOI As Double) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        Dim bWeight As Boolean = TypeOf sWeightField Is String AndAlso CStr(sWeightField) <> ""
        Dim weights As List(Of Double) = FeatureClassBuilder2.Features(pInFC).Select(Function(f) FeatureClassBuilder2.NumberOr(f, sWeightField, 0)).ToList()
        Dim wMin As Double = If(weights.Count > 0, weights.Min, 0), wMax As Double = If(weights.Count > 0, weights.Max, 0)
        Dim s As String = UCase(CStr(If(sMethod, "")))
        Return PerFeatureFC(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f)
                                                                                    Dim dMax As Double = FeatureClassBuilder2.NumberOr(f, sCountField, dMaxPOI), w As Double = FeatureClassBuilder2.NumberOr(f, sWeightField, 0)
                                                                                    Dim n As Double = iNumber
                                                                                    If bWeight Then
                                                                                        If s = "MINMAX" Then
                                                                                            n = If(wMax > wMin AndAlso dMax > dMinPOI, dMinPOI + (w - wMin) / (wMax - wMin) * (dMax - dMinPOI), w)
                                                                                        Else
                                                                                            n = Math.Sqrt(Math.Max(w, 0) ^ If(s = "POI3_SQRT", 3, If(s = "POI2_SQRT", 2, 1)))
                                                                                        End If
                                                                                        n = Math.Max(n, dMinPOI)
                                                                                        If dMax > 0 Then n = Math.Min(n, dMax)
                                                                                    End If
                                                                                    Return UniformPoints(f, Math.Round(n), Nothing, 0, Nothing, 0)
                                                                                End Function)
    End Function

    ''' <summary>
    ''' n random points (n or the value of sNumberField) in each polygon, at least dMinBetween apart
    ''' and dMinToBoundary from the boundary. Gives up on a polygon after 1000 tries a point. The
    ''' tool names its ID field (SOURCE_ID, see PerFeatureFC) and its seed: the same seed gives
    ''' the same points, no seed or 0 (the tools' empty seed) other points each run.
    ''' </summary>
    Public Function CreateRandomPointGrid(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sNumberField As Object, ByVal iNumber As Double, ByVal dMinBetween As Double, ByVal dMinToBoundary As Double, Optional ByVal iMax As Object = Nothing, Optional ByRef sMsg As Object = Nothing, Optional ByVal sIdField As Object = Nothing, Optional ByVal vSeed As Object = Nothing) As IFeatureClass
        Dim rnd As Random = If(vSeed Is Nothing OrElse CDbl(vSeed) = 0, m_Rnd, New Random(CInt(vSeed)))
        Return PerFeatureFC(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f)
                                                                                    Dim n As Integer = CInt(FeatureClassBuilder2.NumberOr(f, sNumberField, iNumber))
                                                                                    Dim pEnv As IEnvelope = f.Shape.Envelope
                                                                                    Dim pRel As IRelationalOperator = CType(f.Shape, IRelationalOperator)
                                                                                    Dim pBoundary As IProximityOperator = CType(CType(f.Shape, ITopologicalOperator).Boundary, IProximityOperator)
                                                                                    Dim pts As New List(Of IPoint)
                                                                                    Dim iTries As Integer = 0
                                                                                    Do While pts.Count < n AndAlso iTries < 1000 * Math.Max(n, 1)
                                                                                        iTries += 1
                                                                                        Dim pt As IPoint = FeatureClassBuilder2.NewPoint(pEnv.XMin + rnd.NextDouble * pEnv.Width, pEnv.YMin + rnd.NextDouble * pEnv.Height)
                                                                                        If pRel.Contains(pt) AndAlso pBoundary.ReturnDistance(pt) >= dMinToBoundary AndAlso pts.All(Function(q) Math.Sqrt((q.X - pt.X) ^ 2 + (q.Y - pt.Y) ^ 2) >= dMinBetween) Then pts.Add(pt)
                                                                                    Loop
                                                                                    Return pts
                                                                                End Function, sIdField)
    End Function
    Public Function CreateRandomPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sNumberField As Object, ByVal iNumber As Double, ByVal dMinBetween As Double, ByVal dMinToBoundary As Double, Optional ByVal iMax As Object = Nothing, Optional ByVal sMsg As Object = Nothing, Optional ByVal sIdField As Object = Nothing, Optional ByVal vSeed As Object = Nothing) As IFeatureClass
        Return CreateRandomPointGrid(pInFC, sOutFName, sNumberField, iNumber, dMinBetween, dMinToBoundary, sIdField:=sIdField, vSeed:=vSeed)
    End Function

    ''' <summary>n random points (n or the value of sNumberField) along each line, at least dMinToEnds from its ends; the ID field and seed as in CreateRandomPointGrid.</summary>
    Public Function CreateRandomPointsAlongLines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sNumberField As Object, ByVal iNumber As Double, ByVal dMinToEnds As Double, Optional ByVal iMax As Object = Nothing, Optional ByRef sMsg As Object = Nothing, Optional ByVal sIdField As Object = Nothing, Optional ByVal vSeed As Object = Nothing) As IFeatureClass
        Dim rnd As Random = If(vSeed Is Nothing OrElse CDbl(vSeed) = 0, m_Rnd, New Random(CInt(vSeed)))
        Return PerFeatureFC(pInFC, sOutFName, esriGeometryType.esriGeometryPoint, Function(f)
                                                                                    Dim pCurve As ICurve = CType(f.Shape, ICurve)
                                                                                    Dim dFree As Double = pCurve.Length - 2 * dMinToEnds
                                                                                    If dFree < 0 Then Return New IGeometry() {}
                                                                                    Return Enumerable.Range(0, CInt(FeatureClassBuilder2.NumberOr(f, sNumberField, iNumber))).Select(Function(k) CType(PointAlong(pCurve, dMinToEnds + rnd.NextDouble * dFree), IGeometry)).ToList()
                                                                                End Function, sIdField)
    End Function
    Public Function CreateRandomPointsOnPolyline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sNumberField As Object, ByVal iNumber As Double, ByVal dMinToEnds As Double, Optional ByVal iMax As Object = Nothing, Optional ByVal sMsg As Object = Nothing, Optional ByVal sIdField As Object = Nothing, Optional ByVal vSeed As Object = Nothing) As IFeatureClass
        Return CreateRandomPointsAlongLines(pInFC, sOutFName, sNumberField, iNumber, dMinToEnds, sIdField:=sIdField, vSeed:=vSeed)
    End Function

    ''' <summary>The point at distance d along a curve.</summary>
    Friend Function PointAlong(ByVal pCurve As ICurve, ByVal d As Double, Optional ByVal bRatio As Boolean = False) As IPoint
        Dim pt As IPoint = New Point
        pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, d, bRatio, pt)
        Return pt
    End Function
End Module
End Namespace
