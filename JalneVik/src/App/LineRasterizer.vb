' Rasterizes line segments onto an integer cell grid and uses that grid to place one point per
' polygon at the centre of its largest inscribed circle. ETR_ThickLine walks the cells a
' real-valued 3D segment passes through, interpolating z, while ETR_BrezLine steps between integer
' cells with Bresenham's rule. PolygonsToPoints reads each polygon and asks InscribedCentre for
' the inside cell farthest from the outline. It then measures the true distance from that point to
' the boundary and hands all rows to FeatureClassBuilder2.WriteShapes. The five public functions
' after it only forward to PolygonsToPoints, and each public function returns Nothing instead of
' throwing.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms
Imports JalneVik


Namespace App
Module LineRasterizer
    ''' <summary>
    ''' Returns the cells (floored x, y) visited from (x1,y1,z1) to (x2,y2,z2), each with a z
    ''' interpolated along the walk; separate branches handle a single column, a single row and a
    ''' sloped line.
    ''' </summary>
    Public Function ETR_ThickLine(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double) As Point3D()
        Dim xyzList As New List(Of Point3D)

        Try
            Dim xx As Double = x1
            Dim yy As Double = y1
            Dim zz As Double = z1
            Dim dx As Double = x2
            Dim dy As Double = y2
            Dim dz As Double = z2
            ' Swapping the endpoints makes xx <= dx, so the sloped branch only ever walks forward
            ' in x.
            If x1 > x2 Then
                xx = x2
                yy = y2
                zz = z2
                dx = x1
                dy = y1
                dz = z1
            End If


            If Floor(xx) = Floor(dx) Then
                ' line is vertical: avoid div by zero in sloping computation
                Dim ival As Integer = Floor(xx)
                Dim j0 As Integer = Floor(yy)
                Dim j1 As Integer = Floor(dy)
                Dim dj As Integer = j1 - j0
                Dim zDiff As Double
                ' With Option Strict Off a nonzero Integer counts as True, so when both ends share
                ' one cell zDiff stays 0 and a single point is added.
                If dj Then
                    zDiff = (dz - zz) / Abs(dj)
                Else
                    zDiff = 0.0
                End If
                Dim jMin As Integer
                jMin = 1
                If (yy > dy) Then
                    jMin = -1
                End If
                Dim lpz As Double = zz
                Dim j As Integer
                ' Example: y from 2.3 to 5.7 gives rows 2 to 5 with dj 3, so z rises by (dz -
                ' zz)/3 per row and reaches dz on the last row.
                For j = j0 To j1 Step jMin
                    xyzList.Add(New Point3D(ival, j, CSng(lpz)))
                    lpz += zDiff
                Next

            ElseIf Floor(yy) = Floor(dy) Then
                Dim jval As Integer = Floor(yy)
                Dim i0 As Integer = Floor(xx)
                Dim i1 As Integer = Floor(dx)
                Dim di As Integer = i1 - i0

                Dim zDiff As Double
                If di Then
                    zDiff = (dz - zz) / (di)
                Else
                    zDiff = 0
                End If
                Dim iMin As Integer
                iMin = 1
                If (xx > dx) Then
                    iMin = -1
                End If

                Dim lpz As Double = zz
                Dim i As Integer
                For i = i0 To i1 Step iMin
                    xyzList.Add(New Point3D(i, jval, CSng(lpz)))
                    lpz += zDiff
                Next

            Else

                ' delta is the change in y per unit x and de the change in z per unit x; the ends
                ' lie in different columns here, so dx - xx is nonzero.
                Dim delta As Double = dy - yy
                delta /= dx - xx
                Dim de As Double
                Dim stn As Double = zz
                Dim denom As Double = dx - xx
                If denom Then
                    de = (dz - zz) / (denom)
                Else
                    de = 0
                End If
                Dim i As Integer, j As Integer
                Dim ddy As Double
                Dim fx As Double, fxadj As Double
                Dim newx As Double, newy As Double
                ' Each pass records the cell holding (xx, yy), then advances to whichever grid
                ' line comes first, the next vertical one or the next horizontal one. Example
                ' (0.5,0.5) to (2.5,1.5) with delta 0.5 records cells (0,0), (1,0), (1,1), (2,1),
                ' and the loop stops once xx passes 2.5.
                Do While xx < dx 'is parametric, give min & max ranges for xx
                    i = Floor(xx)
                    j = Floor(yy)
                    xyzList.Add(New Point3D(i, j, CSng(stn)))

                    ' fx is the x distance to the next integer x, a full 1 when xx already sits on
                    ' one.
                    fx = Floor(xx + 1) - xx 'adjust
                    fxadj = fx * delta
                    'already the same cells?
                    If Int(Floor(yy + fxadj)) = j Then
                        xx += fx
                        yy += fxadj
                        stn += fx * de

                    ElseIf delta < 0 Then
                        ' Going down, the step ends on row line j; if yy is already on it, the
                        ' forced -1e-10 step moves it into row j-1 so the loop cannot stall.
                        fxadj = j - yy
                        If fxadj > -0.0000000001 Then
                            fxadj = -0.0000000001
                        End If
                        fx = fxadj / delta
                        xx += fx
                        yy += fxadj
                        stn += fx * de
                    Else
                        ' Going up, the step targets row line j+1; the 1e-10 minimum keeps
                        ' progress when rounding leaves yy just below that line.
                        fxadj = (j + 1) - yy
                        If fxadj < 0.0000000001 Then
                            fxadj = 0.0000000001
                        End If
                        fx = fxadj / delta
                        xx += fx
                        yy += fxadj
                        stn += fx * de
                    End If
                Loop
            End If
            ' Points come in walk order from the smaller-x end; any exception yields Nothing.
            Return xyzList.ToArray
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Bresenham walk between integer cells that includes both ends and returns max(|dx|,|dy|)+1
    ''' points with z fixed at 0; xInc/yInc form the diagonal step and xInc2/yInc2 the straight step
    ''' along the major axis.
    ''' </summary>
    Public Function ETR_BrezLine(ByVal x As Integer, ByVal y As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Point3D()
        Dim pt As Point3D
        Dim dx As Integer = x2 - x
        Dim dy As Integer = y2 - y
        Dim xInc As Integer = 0
        Dim yInc As Integer = 0
        Dim xInc2 As Integer = 0
        Dim yInc2 As Integer = 0
        Try
            'get directions of travel
            If dx < 0 Then
                xInc = -1
            ElseIf dx > 0 Then
                xInc = 1
            End If
            If dy < 0 Then
                yInc = -1
            ElseIf dy > 0 Then
                yInc = 1
            End If
            If dx < 0 Then
                xInc2 = -1
            ElseIf dx > 0 Then
                xInc2 = 1
            End If
            Dim a As Integer = Math.Abs(dx)
            Dim b As Integer = Math.Abs(dy)
            ' When y changes at least as much as x, the axes swap roles: a becomes the y extent
            ' and the straight step moves only in y. Equal endpoints give a = 0 and one point.
            If a <= b Then
                a = Math.Abs(dy)
                b = Math.Abs(dx)
                If dy < 0 Then
                    yInc2 = -1
                ElseIf dy > 0 Then
                    yInc2 = 1
                End If
                xInc2 = 0
            End If
            Dim pts(a) As Point3D
            Dim cnt As Integer = 0
            ' num starts at half the major extent so the diagonal steps are centred. Example:
            ' (0,0) to (4,2) gives a 4 and b 2, and yields (0,0), (1,1), (2,1), (3,2), (4,2).
            Dim num As Integer = a >> 1
            For cnt = 0 To a
                pt = New Point3D(x, y, 0)
                pts(cnt) = pt
                num += b
                If num >= a Then
                    num -= a
                    ' x and y are ByVal copies, so advancing them leaves the caller's values
                    ' unchanged.
                    x += xInc
                    y += yInc
                Else
                    x += xInc2
                    y += yInc2
                End If
            Next
            Return pts
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes, for each polygon of pInFC, the centre of its largest inscribed circle as a point with
    ''' the circle's RADIUS. The polygon's extent is cut into at most iMaxCells square cells, the
    ''' outline is rasterized into them (ETR_BrezLine), a chamfer distance from the outline cells is
    ''' taken and the inside cell farthest from the outline is the centre.
    ''' </summary>
    Public Function PolygonsToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, ByVal sTitle As String, Optional ByVal iMaxCells As Integer = 20000) As IFeatureClass
        Try
            Dim rows As New List(Of Object())
            Dim pCursor As IFeatureCursor = pInFC.Search(Nothing, False)
            Dim pF As IFeature = pCursor.NextFeature
            Do While pF IsNot Nothing
                Dim pPolygon As IPolygon = CType(pF.ShapeCopy, IPolygon)
                ' Null or empty shapes, and polygons where InscribedCentre finds no contained cell
                ' centre, add no row, so the output can hold fewer points than the input.
                If pPolygon IsNot Nothing AndAlso Not pPolygon.IsEmpty Then
                    ' Raising the budget to at least 4 keeps the divisor in InscribedCentre
                    ' positive.
                    Dim pCentre As IPoint = InscribedCentre(pPolygon, Math.Max(iMaxCells, 4))
                    If pCentre IsNot Nothing Then
                        Dim pBoundary As IGeometry = CType(pPolygon, ITopologicalOperator).Boundary
                        ' RADIUS is the exact distance from the chosen centre to the polygon
                        ' boundary, not the grid's chamfer value; the array order of shape, OID
                        ' and radius matches the field list given to WriteShapes.
                        rows.Add(New Object() {pCentre, pF.OID, CType(pBoundary, IProximityOperator).ReturnDistance(pCentre)})
                    End If
                End If
                pF = pCursor.NextFeature
            Loop
            ' The output uses the input's spatial reference; any failure yields Nothing.
            Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPoint, CType(pInFC, IGeoDataset).SpatialReference, "POLY_ID:I,RADIUS:D", rows)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' All five of these functions forward to PolygonsToPoints; those without iMaxCells use its
    ''' default of 20000 cells.
    ''' </summary>
    Public Function FeatureToPointExec(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, ByVal sTitle As String, Optional ByVal iMaxCells As Integer = 20000) As IFeatureClass
        Return PolygonsToPoints(pInFC, sOutFName, sOption, sTitle, iMaxCells)
    End Function
    Public Function fromPolysCentersIn2(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, ByVal sTitle As String, Optional ByVal iMaxCells As Integer = 20000) As IFeatureClass
        Return PolygonsToPoints(pInFC, sOutFName, sOption, sTitle, iMaxCells)
    End Function
    Public Function MaxInscribedCircleFromPolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, ByVal sTitle As String) As IFeatureClass
        Return PolygonsToPoints(pInFC, sOutFName, sOption, sTitle)
    End Function
    Public Function CreateInscribedCirclesPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, ByVal sTitle As String) As IFeatureClass
        Return PolygonsToPoints(pInFC, sOutFName, sOption, sTitle)
    End Function
    Public Function createFC(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, ByVal sTitle As String) As IFeatureClass
        Return PolygonsToPoints(pInFC, sOutFName, sOption, sTitle)
    End Function

    ''' <summary>The centre of the inside cell farthest (3-4 chamfer distance) from the rasterized outline, or Nothing.</summary>
    Private Function InscribedCentre(ByVal pPolygon As IPolygon, ByVal iMaxCells As Integer) As IPoint
        Dim pEnv As IEnvelope = pPolygon.Envelope
        ' The cell side makes width*height/cell² about iMaxCells; for example, a 100 by 50
        ' envelope with 20000 cells gives cell 0.5 and a 201 by 101 grid.
        Dim cell As Double = Math.Sqrt(pEnv.Width * pEnv.Height / iMaxCells)
        ' An envelope with zero area falls back to the longer side, and one with zero width and
        ' height returns Nothing.
        If cell <= 0 Then cell = Math.Max(pEnv.Width, pEnv.Height) / iMaxCells
        If cell <= 0 Then Return Nothing
        ' The extra column and row keep points lying exactly on XMax or YMax inside the grid,
        ' since their floored index can equal Ceiling(width/cell).
        Dim nx As Integer = CInt(Math.Ceiling(pEnv.Width / cell)) + 1, ny As Integer = CInt(Math.Ceiling(pEnv.Height / cell)) + 1
        Dim d(nx - 1, ny - 1) As Integer
        For i As Integer = 0 To nx - 1
            For j As Integer = 0 To ny - 1
                ' Half of Integer.MaxValue leaves room to add 3 or 4 without overflow while still
                ' reading as unreached.
                d(i, j) = Integer.MaxValue \ 2
            Next
        Next
        Dim pParts As IGeometryCollection = CType(pPolygon, IGeometryCollection)
        ' Every ring, holes included, is marked as zero-distance outline; rasterized cells that
        ' fall outside the grid are ignored.
        For r As Integer = 0 To pParts.GeometryCount - 1
            Dim pPts As IPointCollection = CType(pParts.Geometry(r), IPointCollection)
            For k As Integer = 1 To pPts.PointCount - 1
                Dim a As IPoint = pPts.Point(k - 1), b As IPoint = pPts.Point(k)
                For Each c As Point3D In ETR_BrezLine(CInt(Floor((a.X - pEnv.XMin) / cell)), CInt(Floor((a.Y - pEnv.YMin) / cell)), CInt(Floor((b.X - pEnv.XMin) / cell)), CInt(Floor((b.Y - pEnv.YMin) / cell)))
                    If c.X >= 0 AndAlso c.X < nx AndAlso c.Y >= 0 AndAlso c.Y < ny Then d(c.X, c.Y) = 0
                Next
            Next
        Next
        ' Forward and backward chamfer passes (3 straight, 4 diagonal).
        For pass As Integer = 0 To 1
            For jj As Integer = 0 To ny - 1
                For ii As Integer = 0 To nx - 1
                    ' The forward pass scans from the lower left and reads the left, lower,
                    ' lower-left and lower-right neighbours, which are already final for this
                    ' pass. The backward pass mirrors this from the upper right, so the two passes
                    ' give the full 3-4 chamfer distance, about three times the Euclidean distance
                    ' in cells.
                    Dim i As Integer = If(pass = 0, ii, nx - 1 - ii), j As Integer = If(pass = 0, jj, ny - 1 - jj), s As Integer = If(pass = 0, -1, 1)
                    For Each o As Integer() In {New Integer() {s, 0, 3}, New Integer() {0, s, 3}, New Integer() {s, s, 4}, New Integer() {-s, s, 4}}
                        Dim i2 As Integer = i + o(0), j2 As Integer = j + o(1)
                        If i2 >= 0 AndAlso i2 < nx AndAlso j2 >= 0 AndAlso j2 < ny Then d(i, j) = Math.Min(d(i, j), d(i2, j2) + o(2))
                    Next
                Next
            Next
        Next
        Dim pBest As IPoint = Nothing
        Dim iBest As Integer = -1
        For i As Integer = 0 To nx - 1
            For j As Integer = 0 To ny - 1
                ' Only cells strictly farther than the current best reach the Contains test, and
                ' ties keep the first cell in column-by-column order; starting iBest at -1 lets
                ' even a zero-distance cell win.
                If d(i, j) <= iBest Then Continue For
                Dim pt As IPoint = FeatureClassBuilder2.NewPoint(pEnv.XMin + (i + 0.5) * cell, pEnv.YMin + (j + 0.5) * cell)
                If CType(pPolygon, IRelationalOperator).Contains(pt) Then
                    pBest = pt
                    iBest = d(i, j)
                End If
            Next
        Next
        ' Nothing is returned when no cell centre lies inside the polygon.
        Return pBest
    End Function
End Module
End Namespace
