' Geometric helpers for a triangulated surface stored as half-edges. They locate a point by a
' straight-line walk from a sampled start, compute orientation and in-circle determinants in
' Double and Decimal, clip polygons to a rectangle, test contours for containment, measure
' distances and interpolate Z linearly on triangles and edges. Lookups from a half-edge go through
' the shared _vList with DestinationVertex as a 1-based index. An edge's origin is read either as
' its twin's destination or as the destination two next steps on, which agree in triangular faces.
' LocatePoint walks with OrientationPrecise, reads _lastTriangle and _epsilon and updates
' _samples; ClipToBounds uses IsOnSide and IntersectBoundary once per side, and FindClosestEdge
' uses DistanceToEdge.
Imports System.Math

Partial Public Class TinSurface

    '
    ' Calculates the medial point of a HE in order of connection to the polygon
    '
    Private Function ChooseSnapPoint(ByRef he As clsHEdge, _
                                     ByRef poly As List(Of clsPoint)) As clsPoint

        ' The candidates are the midpoint of he, the destination of he and the midpoint of
        ' he.nextHE. The one whose direction from the polygon's last point is closest to the
        ' direction of the polygon's last segment is returned, measured as the difference of
        ' angles in [0, 2π) taken round the circle. A polygon with fewer than two points raises
        ' and gives Nothing.
        Try

            Dim pnt As New clsPoint(0, 0, 0)
            Dim foreAngle, rearAngle, betaAngle As Double
            Dim discriminant As Double
            Dim mX, mY As Double        ' Medial point coordinates
            Dim fX, fY As Double        ' Fore point coordinates
            Dim rX, rY As Double        ' Rear point coordinates
            Dim pX, pY As Double        ' Poly last two points coordinates
            Dim pnt2 As clsPoint    ' Poly last point

            ' Compute coordinates of viewed vertexes
            mX = (_vList.Item(he.DestinationVertex - 1).X + _vList.Item(he.twinHE.DestinationVertex - 1).X) / 2.0
            ' DestinationVertex is 1-based, hence the -1 on each lookup. The twin's destination is
            ' he's origin, so (mX, mY) is the midpoint of he, and (fX, fY), built the same way, is
            ' the midpoint of he.nextHE.
            mY = (_vList.Item(he.DestinationVertex - 1).Y + _vList.Item(he.twinHE.DestinationVertex - 1).Y) / 2.0
            rX = _vList.Item(he.DestinationVertex - 1).X
            rY = _vList.Item(he.DestinationVertex - 1).Y
            fX = (_vList.Item(he.nextHE.DestinationVertex - 1).X + _vList.Item(he.nextHE.twinHE.DestinationVertex - 1).X) / 2.0
            fY = (_vList.Item(he.nextHE.DestinationVertex - 1).Y + _vList.Item(he.nextHE.twinHE.DestinationVertex - 1).Y) / 2.0
            pnt2 = poly.Item(poly.Count - 1)

            ' Compute angle between positive direction on X axis of Cartesian system and each edge
            foreAngle = Atan2(mY - pnt2.Y, mX - pnt2.X)
            ' Headings are folded into [0, 2π) so AngleDifference compares like with like; for
            ' example an Atan2 result of -π/2 becomes 3π/2.
            If foreAngle < 0 Then foreAngle += 2 * Pi
            rearAngle = Atan2(rY - pnt2.Y, rX - pnt2.X)
            If rearAngle < 0 Then rearAngle += 2 * Pi
            betaAngle = Atan2(fY - pnt2.Y, fX - pnt2.X)
            If betaAngle < 0 Then betaAngle += 2 * Pi

            ' Compute angle of the last two point of the poly
            pX = poly.Item(poly.Count - 2).X
            pY = poly.Item(poly.Count - 2).Y
            discriminant = Atan2(pnt2.Y - pY, pnt2.X - pX)
            ' discriminant is the heading of the polygon's last segment, from its second-to-last
            ' point to its last point.
            If discriminant < 0 Then discriminant += 2 * Pi

            ' Compute the right point of view
            If AngleDifference(discriminant, rearAngle) < AngleDifference(discriminant, foreAngle) Then
                ' Rear beat medial, so the forward midpoint must beat rear to win. Ties go to the
                ' earlier candidate because the tests are strict. Example: segment heading 0, rear
                ' at 0.3, medial at 0.5 and forward at 0.1 rad gives the forward midpoint.
                If AngleDifference(discriminant, betaAngle) < AngleDifference(discriminant, rearAngle) Then
                    pnt.X = fX
                    pnt.Y = fY
                Else
                    pnt.X = rX
                    pnt.Y = rY
                End If
            Else
                ' Medial did at least as well as rear, so rear is dropped and the forward midpoint
                ' only has to beat medial.
                If AngleDifference(discriminant, betaAngle) < AngleDifference(discriminant, foreAngle) Then
                    pnt.X = fX
                    pnt.Y = fY
                Else
                    pnt.X = mX
                    pnt.Y = mY
                End If
            End If

            ' Only X and Y are set, so the returned point's Z stays 0.
            Return pnt

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Smallest angle between two headings in [0, 2π), always within [0, π]: a gap past π is
    ''' measured the other way round. For example a = 0.1 and b = 6.2 give 6.1, folded to about
    ''' 0.18.
    ''' </summary>
    Private Function AngleDifference(ByVal a As Double, ByVal b As Double) As Double
        Dim d As Double = Abs(a - b)
        If d > Pi Then d = 2 * Pi - d
        Return d
    End Function

    '
    ' Calculates the length of a polygon line
    '
    Private Function PolylineLength(ByRef inPoly As List(Of clsPoint)) As Double

        Dim length = 0.0
        Try

            Dim x1, y1, x2, y2 As Double
            ' Sums the 2D Euclidean lengths of consecutive segments and ignores Z. With zero or
            ' one point the loop never runs and the result is 0, and the polygon is not closed
            ' back to its first point.
            For i As Integer = 1 To inPoly.Count - 1
                x1 = inPoly.Item(i - 1).X
                y1 = inPoly.Item(i - 1).Y
                x2 = inPoly.Item(i).X
                y2 = inPoly.Item(i).Y
                length += Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1))
            Next i

            Return length

        Catch ex As Exception

            Return 0

        End Try

    End Function

    '
    ' Determines the orientation of a ray.
    ' This mimics the area of the triangle formed by (p, q, r)
    ' and is useful for lots of stuff in triangulation.
    ' The area is twice the area of the triangle.
    ' Positive area signifies a counterclockwise ordering of the vertices.
    ' Negative area signifies a clockwise ordering.
    ' A zero area signifies a collinear ordering.
    '
    Private Function OrientationSign(ByRef he As clsHEdge, _
                                     ByRef qx As Double, ByRef qy As Double) As Double
        ' Takes a as he's origin (the destination two next steps on) and b as its destination,
        ' then computes (a - q) × (b - q); a positive value means q lies left of a→b. Example: a =
        ' (0,0), b = (1,0), q = (0,1) gives 0·(-1) - (-1)·1 = 1.
        Dim orientation As Double
        Dim dxz, dxy As Double

        ' Compute the edge and the ray
        dxz = (_vList.Item(he.nextHE.nextHE.DestinationVertex - 1).X - qx) * (_vList.Item(he.DestinationVertex - 1).Y - qy)
        dxy = (_vList.Item(he.nextHE.nextHE.DestinationVertex - 1).Y - qy) * (_vList.Item(he.DestinationVertex - 1).X - qx)
        orientation = dxz - dxy

        If orientation = 0 Then
            ' It's on precisely
            Return orientation
        End If

        Return orientation

    End Function
    ''' <summary>
    ''' Computes the same cross product as OrientationSign, first in Double, and returns an exact
    ''' zero at once. Any other result is recomputed in Decimal, and that value, which may itself be
    ''' zero, is what comes back. A coordinate too large for Decimal makes the conversion throw, and
    ''' nothing here catches it.
    ''' </summary>
    Private Function OrientationPrecise(ByRef he As clsHEdge, _
                                        ByRef qx As Double, ByRef qy As Double) As Double
        Dim orientation As Double
        Dim dxy, dxx As Double
        Dim dyx, dyy As Decimal
        Dim eval As Decimal

        ' Compute the edge and the ray
        dxy = (_vList.Item(he.nextHE.nextHE.DestinationVertex - 1).X - qx) * (_vList.Item(he.DestinationVertex - 1).Y - qy)
        dxx = (_vList.Item(he.nextHE.nextHE.DestinationVertex - 1).Y - qy) * (_vList.Item(he.DestinationVertex - 1).X - qx)
        orientation = dxy - dxx
        If orientation = 0 Then
            Return orientation
        End If

        ' Recompute the products with decimal arithmetic
        dyx = (CType(_vList.Item(he.nextHE.nextHE.DestinationVertex - 1).X, Decimal) - CType(qx, Decimal)) * _
              (CType(_vList.Item(he.DestinationVertex - 1).Y, Decimal) - CType(qy, Decimal))
        dyy = (CType(_vList.Item(he.nextHE.nextHE.DestinationVertex - 1).Y, Decimal) - CType(qy, Decimal)) * _
              (CType(_vList.Item(he.DestinationVertex - 1).X, Decimal) - CType(qx, Decimal))
        eval = dyx - dyy

        Return CType(eval, Double)

    End Function

    '
    ' Checks if a point lies on the given side of an axis-aligned line
    '
    Private Function IsOnSide(ByVal dir As Integer, _
                              ByVal rOr As Double, _
                              ByRef y As clsPoint) As Boolean

        ' dir picks the side of an axis-aligned line at rOr: 0 keeps X > rOr, 1 keeps Y < rOr, 2
        ' keeps X < rOr, 3 keeps Y > rOr. The tests are strict, so a point exactly on the line is
        ' not on the side. Any other dir falls through the Select, giving the Boolean default
        ' False.
        Select Case dir
            Case 0 ' +X axis
                If y.X > rOr Then
                    Return True
                Else
                    Return False
                End If
            Case 1 ' -Y axis
                If y.Y < rOr Then
                    Return True
                Else
                    Return False
                End If
            Case 2 ' -X axis
                If y.X < rOr Then
                    Return True
                Else
                    Return False
                End If
            Case 3 ' +Y axis
                If y.Y > rOr Then
                    Return True
                Else
                    Return False
                End If
        End Select

    End Function

    '
    ' Locates the enclosing triangle of a given point
    '
    Private Function LocatePoint(ByVal px As Double, _
                                 ByVal py As Double) As Object

        ' Returns the clsVertex within _epsilon of the point, the clsHEdge the point lies on, or
        ' the clsTriangle containing it, so callers have to test the returned type.
        Try
            Dim goNext As Boolean
            Dim found As Boolean
            Dim locT As clsTriangle
            Dim heOrientation As Double
            Dim orienValue_x As Double
            Dim orienValue_y As Double
            Dim minDist As Double
            Dim distance As Double
            Dim sampler As Random
            Dim seed As Integer
            Dim he1 As clsHEdge
            Dim he As clsHEdge
            Dim v1 As clsVertex
            Dim v2 As clsVertex
            Dim v3 As clsVertex
            Dim i As Integer

            ' Get the start clsHEdge inside the main triangle
            he1 = _vList.Item(0).he
            ' Each step he1.twinHE.nextHE.nextHE ends at the same destination vertex, so this
            ' turns around that vertex until it meets a half-edge with no twin, one on the outer
            ' boundary.
            Do Until he1.twinHE Is Nothing
                he1 = he1.twinHE.nextHE.nextHE
            Loop

            ' Calculate tin number of samples
            If _tList.Count < 100 Then
                ' Below 100 triangles no vertices are sampled.
                _samples = 0
            Else
                ' _samples is a field and only grows here, so it reaches the smallest n with
                ' _sampleFactor·n³·32 ≥ triangle count, counting up from its previous value.
                ' Example: factor 1 and 1000 triangles: n = 3 gives 864 and n = 4 gives 2048, so 4
                ' samples.
                Do While _sampleFactor * _samples * _samples * _samples * 32 < _tList.Count
                    _samples += 1
                Loop
            End If

            ' Check if this point was done before
            minDist = (px - _vList.Item(he1.DestinationVertex - 1).X) * (px - _vList.Item(he1.DestinationVertex - 1).X) + _
                      (py - _vList.Item(he1.DestinationVertex - 1).Y) * (py - _vList.Item(he1.DestinationVertex - 1).Y)
            ' Distances are compared squared, which keeps their order without a square root. The
            ' last located triangle replaces the boundary start if its first half-edge's
            ' destination is nearer.
            If Not _lastTriangle Is Nothing Then
                distance = (px - _vList.Item(_lastTriangle.he.DestinationVertex - 1).X) * (px - _vList.Item(_lastTriangle.he.DestinationVertex - 1).X) + _
                           (py - _vList.Item(_lastTriangle.he.DestinationVertex - 1).Y) * (py - _vList.Item(_lastTriangle.he.DestinationVertex - 1).Y)
                If distance < minDist Then
                    minDist = distance
                    he1 = _lastTriangle.he
                End If
            End If

            ' This aren't really samples. They are vertex of the tin.
            sampler = New Random() ' Sample seeds using random numbers
            For i = 0 To _samples - 1
                seed = sampler.Next(4, _vList.Count)
                distance = (px - _vList.Item(seed).X) * (px - _vList.Item(seed).X) + _
                           (py - _vList.Item(seed).Y) * (py - _vList.Item(seed).Y)
                If distance < minDist Then
                    minDist = distance
                    he1 = _vList.Item(seed).he
                End If
            Next i

            ' Get information about he1
            v3 = _vList.Item(he1.nextHE.nextHE.DestinationVertex - 1)
            v2 = _vList.Item(he1.DestinationVertex - 1)
            If Abs(v3.X - px) < _epsilon And Abs(v3.Y - py) < _epsilon Then
                ' We have found a vertex
                Return v3
            End If
            If Abs(v2.X - px) < _epsilon And Abs(v2.Y - py) < _epsilon Then
                ' We have found a vertex
                Return v2
            End If
            ' A zero orientation puts the point on he1's line. It is returned as lying on he1 only
            ' if it also falls between the endpoints on both axes, e.g. v3 = (0,0), v2 = (2,2), p
            ' = (1,1); otherwise the walk starts from he1 unchanged.
            heOrientation = OrientationPrecise(he1, px, py)
            If heOrientation = 0 Then
                ' (px,py) is on he1
                If ((v3.X < px) = (px < v2.X)) And ((v3.Y < py) = (py < v2.Y)) Then
                    Return he1
                End If
            ElseIf heOrientation > 0 Then
                ' The walk treats a half-edge's face as the side where OrientationPrecise is
                ' negative. A positive value means the point is across he1, so the start moves to
                ' the twin.
                he1 = he1.twinHE
            End If

            ' Begin walk in a straight line (See: Flipping algorithm)
            he = he1
            locT = Nothing
            found = False
            Do Until found
                ' Each move crosses an edge the point lies beyond, and both ends of the new he
                ' come from the previous triangle, whose vertices were already compared with the
                ' point. So only the opposite vertex v1 needs the vertex test.
                v3 = _vList.Item(he.nextHE.nextHE.DestinationVertex - 1)
                v2 = _vList.Item(he.DestinationVertex - 1)
                v1 = _vList.Item(he.nextHE.DestinationVertex - 1)
                If Abs(v1.X - px) < _epsilon And Abs(v1.Y - py) < _epsilon Then
                    ' We have found a vertex
                    Return v1
                End If

                ' Compute orientation for the other two edges of the triangle
                orienValue_x = OrientationPrecise(he.nextHE, px, py)
                ' orienValue_x tests the edge v2→v1 and orienValue_y the edge v1→v3.
                orienValue_y = OrientationPrecise(he.nextHE.nextHE, px, py)

                ' Check if we have found an edge
                If orienValue_x = 0 Then
                    ' If the point is on the line of v2→v1, it is returned on that edge when it
                    ' lies between the endpoints on both axes. The two extra branches cover
                    ' vertical and horizontal edges, where the point need only be within _epsilon
                    ' of the line on the axis the endpoints share.
                    If ((v2.X < px) = (px < v1.X)) And ((v2.Y < py) = (py < v1.Y)) Then
                        Return he.nextHE
                    ElseIf v2.X = v1.X And Abs(v1.X - px) < _epsilon And ((v2.Y < py) = (py < v1.Y)) Then
                        Return he.nextHE
                    ElseIf v2.Y = v1.Y And Abs(v1.Y - py) < _epsilon And ((v2.X < px) = (px < v1.X)) Then
                        Return he.nextHE
                    End If
                ElseIf orienValue_y = 0 Then
                    ' Same tests for the edge v1→v3, reached only when the first edge's value was
                    ' not zero.
                    If ((v1.X < px) = (px < v3.X)) And ((v1.Y < py) = (py < v3.Y)) Then
                        Return he.nextHE.nextHE
                    ElseIf v1.X = v3.X And Abs(v1.X - px) < _epsilon And ((v1.Y < py) = (py < v3.Y)) Then
                        Return he.nextHE.nextHE
                    ElseIf v1.Y = v3.Y And Abs(v1.Y - py) < _epsilon And ((v1.X < px) = (px < v3.X)) Then
                        Return he.nextHE.nextHE
                    End If
                End If

                ' Choose the edge to cross
                If orienValue_x > 0 Then
                    ' The point is beyond both remaining edges. The dot product of (v1 - p) with
                    ' he's direction v3→v2 picks which one to cross; a positive value takes v2→v1.
                    If orienValue_y > 0 Then
                        goNext = ((v1.X - px) * (v2.X - v3.X) + (v1.Y - py) * (v2.Y - v3.Y) > 0)
                    Else
                        ' Beyond v2→v1 only, so that edge is crossed.
                        goNext = True
                    End If
                ElseIf orienValue_y > 0 Then
                    ' Beyond v1→v3 only, so that edge is crossed.
                    goNext = False
                Else
                    ' (x,y) is interior to he.triangle
                    found = True
                    ' No remaining edge has the point beyond it, so the walk ends in he's
                    ' triangle.
                    locT = he.triangle
                End If

                ' Moving to the twin of the crossed edge enters the neighbouring triangle, with
                ' that twin as the new he.
                If goNext Then
                    he = he.nextHE.twinHE
                Else
                    he = he.nextHE.nextHE.twinHE
                End If
            Loop

            Return locT

        Catch ex As Exception

            ' On any exception the error is logged and an Integer is returned in place of a mesh
            ' object.
            Call ET_WriteLogEntry("Error: " + ex.Message + ET_GetVerString(), "EXC_000", False)
            Return 1000099

        End Try

    End Function

    '
    ' Determinant of the in-circle test of vertex m against the triangle (a, b, c)
    '
    Private Function InCircleDeterminant(ByRef a As clsVertex, ByRef b As clsVertex, _
                                         ByRef c As clsVertex, ByRef m As clsVertex) As Double
        ' Shifts a, b and c so that m sits at the origin, then expands the 3×3 determinant of rows
        ' (sx, sy, sx² + sy²) along its last column. For counterclockwise a, b, c it is positive
        ' when m is inside their circumcircle, zero on it and negative outside; clockwise order
        ' flips the sign. Example: a = (1,0), b = (0,1), c = (-1,0), m = (0,0) gives 1 + 0 + 1 =
        ' 2.
        Dim sX1, sY1, sX2, sY2, sX3, sY3 As Double
        Dim p23, p32, p31, p13, p12, p21 As Double
        Dim l1, l2, l3 As Double
        Dim det As Double

        Try
            sX1 = a.X - m.X
            sX2 = b.X - m.X
            sX3 = c.X - m.X
            sY1 = a.Y - m.Y
            sY2 = b.Y - m.Y
            sY3 = c.Y - m.Y

            ' Precalculate products
            p23 = sX2 * sY3
            p32 = sX3 * sY2
            l1 = sX1 * sX1 + sY1 * sY1
            p31 = sX3 * sY1
            p13 = sX1 * sY3
            l2 = sX2 * sX2 + sY2 * sY2
            p12 = sX1 * sY2
            p21 = sX2 * sY1
            l3 = sX3 * sX3 + sY3 * sY3

            ' Calculate determinant
            det = l1 * (p23 - p32) + l2 * (p31 - p13) + l3 * (p12 - p21)

            Return det

        Catch ex As Exception

            Call ET_WriteLogEntry("Error: " + ex.Message + ET_GetVerString(), "EXC_000", False)

        End Try

    End Function
    ''' <summary>
    ''' Computes the same determinant in Decimal and returns it as Double. Its sign matches
    ''' InCircleDeterminant's, but the scaling below changes its magnitude. Any exception, such as a
    ''' Decimal overflow, is logged and yields 0, the same as the cocircular result.
    ''' </summary>
    Private Function InCirclePrecise(ByRef a As clsVertex, ByRef b As clsVertex, _
                                     ByRef c As clsVertex, ByRef m As clsVertex) As Double
        Try
            Dim sX1, sY1, sX2, sY2, sX3, sY3 As Decimal
            Dim p23, p32, p31, p13, p12, p21 As Decimal
            Dim l1, l2, l3 As Decimal
            Dim minL As Decimal
            Dim det As Double

            ' Arithmetic type of coordinates
            sX1 = CType(a.X, Decimal) - CType(m.X, Decimal)
            sX2 = CType(b.X, Decimal) - CType(m.X, Decimal)
            sX3 = CType(c.X, Decimal) - CType(m.X, Decimal)
            sY1 = CType(a.Y, Decimal) - CType(m.Y, Decimal)
            sY2 = CType(b.Y, Decimal) - CType(m.Y, Decimal)
            sY3 = CType(c.Y, Decimal) - CType(m.Y, Decimal)

            ' Precalculate products
            p23 = sX2 * sY3
            p32 = sX3 * sY2
            l1 = sX1 * sX1 + sY1 * sY1
            p31 = sX3 * sY1
            p13 = sX1 * sY3
            l2 = sX2 * sX2 + sY2 * sY2
            p12 = sX1 * sY2
            p21 = sX2 * sY1
            l3 = sX3 * sX3 + sY3 * sY3

            ' Increase stability
            minL = Min(l1, l2)
            ' Dividing all three lifted terms by the same positive minL divides the whole
            ' determinant by minL and keeps its sign; e.g. 4, 8 and 16 become 1, 2 and 4. The step
            ' is skipped when the smallest is at most 1, including 0 when m coincides with a
            ' vertex.
            minL = Min(minL, l3)
            If minL > 1 Then
                l1 = l1 / minL
                l2 = l2 / minL
                l3 = l3 / minL
            End If

            ' Calculate determinant
            det = CType(l1 * (p23 - p32) + l2 * (p31 - p13) + l3 * (p12 - p21), Double)
            Return det

        Catch ex As Exception

            Call ET_WriteLogEntry("Error: " + ex.Message + ET_GetVerString(), "EXC_000", False)
            Return 0

        End Try

    End Function

    '
    ' Calculates the length of a half edge
    '
    Private Function EdgeLength(ByRef he As clsHEdge) As Double

        ' Plane distance between he's destination and its twin's destination, its two endpoints. Z
        ' is not used, and a missing twin ends in the Catch.
        Try
            Dim x1, y1, x2, y2 As Double
            x1 = _vList.Item(he.DestinationVertex - 1).X
            y1 = _vList.Item(he.DestinationVertex - 1).Y
            x2 = _vList.Item(he.twinHE.DestinationVertex - 1).X
            y2 = _vList.Item(he.twinHE.DestinationVertex - 1).Y

            Return Sqrt((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2))

        Catch ex As Exception

            Call ET_WriteLogEntry("Error: " + ex.Message + ET_GetVerString(), MyHost.EmbeddedData.ah(6878), False)

        End Try

    End Function

    '
    ' Clips a polygon against the four sides of a rectangle
    '
    Private Sub ClipToBounds(ByRef poly As List(Of clsPoint), _
                             ByRef bounds As List(Of Double))

        ' Sutherland–Hodgman clipping: for each side in turn the current polygon is copied to
        ' inPoly and rebuilt into poly itself, so the caller's list holds the result. bounds is
        ' read by side index, which with IsOnSide means min X, max Y, max X, min Y in that order.
        Dim inPoly As New List(Of clsPoint)
        Dim prevPnt, curPnt As clsPoint
        Dim i As Integer
        Try
            For side As Integer = 0 To 3
                ' If a pass removes every point, the next pass fails on the empty list and the
                ' Catch logs it, leaving poly empty.
                inPoly.Clear()
                For Each pnt As clsPoint In poly
                    inPoly.Add(pnt)
                Next
                poly.Clear()

                ' Starting from the last point makes the first step test the closing segment. An
                ' inside point is kept, with the crossing added first when coming from outside;
                ' leaving the inside adds only the crossing. Example: square
                ' (0,0),(2,0),(2,2),(0,2) on side 2 with bound 1 yields (0,0),(1,0),(1,2),(0,2).
                prevPnt = inPoly.Item(inPoly.Count - 1)
                For i = 0 To inPoly.Count - 1
                    curPnt = inPoly.Item(i)
                    If IsOnSide(side, bounds.Item(side), curPnt) Then
                        If Not IsOnSide(side, bounds.Item(side), prevPnt) Then
                            poly.Add(IntersectBoundary(side, bounds.Item(side), prevPnt, curPnt))
                        End If
                        poly.Add(curPnt)
                    ElseIf IsOnSide(side, bounds.Item(side), prevPnt) Then
                        poly.Add(IntersectBoundary(side, bounds.Item(side), prevPnt, curPnt))
                    End If
                    prevPnt = curPnt
                Next i
            Next side

        Catch ex As Exception

            Call ET_WriteLogEntry("Error: " + ex.Message + ET_GetVerString(), MyHost.EmbeddedData.ah(6899), False)

        End Try

    End Sub

    '
    ' Checks if a contour lies inside one of the other contours
    '
    Private Function IsInsideContour(ByRef he As clsHEdge, _
                                     ByRef contours As Dictionary(Of clsHEdge, List(Of clsVertex))) As Boolean

        ' Takes a vertex of he's contour, skipping vertices the other contour also contains, and
        ' runs an even-odd crossing test against each other contour. It returns True as soon as
        ' one test lands inside, and False if none do or if he is not a key.
        Dim idx As Integer
        Dim inside As Boolean = False
        Dim notShared As Boolean
        Dim poly, contour As List(Of clsVertex)
        Dim vtx As clsVertex
        Dim j, k As Integer
        Try
            contour = contours.Item(he)
            vtx = contour.Item(idx)
            For Each kvp As KeyValuePair(Of clsHEdge, List(Of clsVertex)) In contours
                If kvp.Key IsNot he Then
                    poly = kvp.Value

                    ' Look for a vertex not shared with the other contour
                    idx = 0
                    notShared = False
                    If poly.Contains(vtx) Then
                        ' If every vertex is shared, the loop stops at the last index and the
                        ' contour's last vertex is tested.
                        Do While poly.Contains(vtx)
                            idx += 1
                            If idx >= contour.Count Then Exit Do
                            vtx = contour.Item(idx)
                        Loop
                    Else
                        notShared = True
                    End If

                    ' Point in polygon test
                    k = poly.Count - 1
                    For j = 0 To poly.Count - 1
                        ' Counts edges that cross the horizontal line through vtx at a point left
                        ' of it. The half-open test (one end below, the other at or above) counts
                        ' a polygon vertex on that line once and ensures the two Y values differ
                        ' before the division.
                        If (poly.Item(j).Y < vtx.Y And poly.Item(k).Y >= vtx.Y) Or _
                           (poly.Item(k).Y < vtx.Y And poly.Item(j).Y >= vtx.Y) Then
                            If poly.Item(j).X + (vtx.Y - poly.Item(j).Y) / (poly.Item(k).Y - poly.Item(j).Y) * _
                               (poly.Item(k).X - poly.Item(j).X) < vtx.X Then
                                inside = Not inside
                            End If
                        End If
                        k = j
                    Next j
                End If
                If inside Then Exit For
            Next

            Return inside

        Catch ex As Exception

            Return False

        End Try

    End Function

    '
    ' Calculates the intersection of a segment with a side of the rectangle
    '
    Private Function IntersectBoundary(ByVal side As Integer, ByVal bound As Double, _
                                       ByVal p1 As clsPoint, ByVal p2 As clsPoint) As clsPoint
        ' Finds where segment p1→p2 meets the line X = bound (sides 0 and 2) or Y = bound (sides 1
        ' and 3) by linear interpolation, with Z set to 0. ClipToBounds calls it only when p1 and
        ' p2 are on opposite sides, so the divisor is not zero. Example: p1 = (0,0), p2 = (2,2),
        ' side 2, bound 1 gives (1,1).
        Dim pnt As clsPoint
        Try
            If side = 0 Or side = 2 Then
                pnt = New clsPoint(bound, p1.Y + (bound - p1.X) * (p2.Y - p1.Y) / (p2.X - p1.X), 0)
            Else
                pnt = New clsPoint(p1.X + (bound - p1.Y) * (p2.X - p1.X) / (p2.Y - p1.Y), bound, 0)
            End If

            Return pnt

        Catch ex As Exception

            Call ET_WriteLogEntry("Error: " + ex.Message + ET_GetVerString(), MyHost.EmbeddedData.ah(6922), False)
            Return Nothing

        End Try

    End Function

    '
    ' Finds the edge of a triangle that lies closest to a point, within tolerance
    '
    Private Function FindClosestEdge(ByRef pnt As clsPoint, ByRef tri As clsTriangle) As clsHEdge
        ' Compares tri.he and the two half-edges after it, keeping a strictly smaller distance, so
        ' ties go to the earlier edge. The nearest is returned only if it is within _epsilon,
        ' otherwise Nothing.
        Dim closest As clsHEdge
        Dim minDist As Double
        Try
            Dim dist As Double
            Dim he As clsHEdge = tri.he
            dist = DistanceToEdge(pnt, he)
            minDist = dist
            closest = he
            he = he.nextHE
            dist = DistanceToEdge(pnt, he)
            If dist < minDist Then
                minDist = dist
                closest = he
            End If
            he = he.nextHE
            dist = DistanceToEdge(pnt, he)
            If dist < minDist Then
                minDist = dist
                closest = he
            End If

            If minDist < _epsilon Then
                Return closest
            End If

            Return Nothing

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    '
    ' Calculates the distance between a point and a half edge
    '
    Private Function DistanceToEdge(ByRef pnt As clsPoint, ByRef he As clsHEdge) As Double
        ' Projects the point onto the line from he's origin a (destination two next steps on) to
        ' its destination b. t is the projection's fraction along a→b, and values outside [0, 1]
        ' snap to the nearer end. Example: a = (0,0), b = (4,0), p = (1,3) gives t = 0.25, nearest
        ' (1,0), distance 3; p = (6,1) gives t = 1.5, so b and √5.
        Dim dist As Double
        Dim nX, nY As Double
        Dim aX As Double = _vList.Item(he.nextHE.nextHE.DestinationVertex - 1).X
        Dim aY As Double = _vList.Item(he.nextHE.nextHE.DestinationVertex - 1).Y
        Dim bX As Double = _vList.Item(he.DestinationVertex - 1).X
        Dim bY As Double = _vList.Item(he.DestinationVertex - 1).Y
        Try
            Dim dX As Double = pnt.X - aX
            Dim dY As Double = pnt.Y - aY
            Dim eX As Double = bX - aX
            Dim eY As Double = bY - aY
            Dim dot As Double = dX * eX + dY * eY
            Dim lenSq As Double = eX * eX + eY * eY
            Dim t As Double = dot / lenSq

            ' Nearest point on the edge
            If t < 0 Then
                nX = aX
                nY = aY
            ElseIf t > 1 Then
                nX = bX
                nY = bY
            Else
                nX = aX + t * eX
                nY = aY + t * eY
            End If

            dist = Sqrt((pnt.X - nX) * (pnt.X - nX) + (pnt.Y - nY) * (pnt.Y - nY))

        Catch ex As Exception

        End Try

        Return dist

    End Function

#Region "Interpolation Functions"
    '
    ' Interpolates the Z coordinate, given X and Y, within a triangle
    '
    Private Function InterpolateTriangleZ(ByRef ec As clsTriangle, _
                                          ByVal px As Double, _
                                          ByVal py As Double) As Single
        ' Barycentric interpolation: s is twice the signed area of triangle (n, p1, p2), and w1,
        ' w2, w3 weight n, p1 and p2, summing to 1. Example: n = (0,0) at Z 0, p1 = (1,0) at Z 10,
        ' p2 = (0,1) at Z 20 and point (0.25, 0.25) give s = 1, weights 0.5, 0.25, 0.25 and Z 7.5.
        ' A point outside the triangle gets a negative weight and so an extrapolated value.
        Dim z As Single
        Dim s, w1, w2, w3 As Double
        Dim n, p1, p2 As clsVertex
        Try
            n = _vList.Item(ec.he.DestinationVertex - 1)
            p1 = _vList.Item(ec.he.nextHE.DestinationVertex - 1)
            p2 = _vList.Item(ec.he.nextHE.nextHE.DestinationVertex - 1)

            ' A corner holding DefaultZ makes the result DefaultZ rather than a blend with it;
            ' exceptions also give DefaultZ.
            If n.Z = DefaultZ Or p1.Z = DefaultZ Or p2.Z = DefaultZ Then
                Return DefaultZ
            End If

            s = (p1.Y - p2.Y) * (n.X - p2.X) + (p2.X - p1.X) * (n.Y - p2.Y)
            w1 = ((p1.Y - p2.Y) * (px - p2.X) + (p2.X - p1.X) * (py - p2.Y)) / s
            w2 = ((p2.Y - n.Y) * (px - p2.X) + (n.X - p2.X) * (py - p2.Y)) / s
            w3 = 1 - w1 - w2
            z = CType(w1 * n.Z + w2 * p1.Z + w3 * p2.Z, Single)

            Return z

        Catch ex As Exception

            Return DefaultZ

        End Try

    End Function

    '
    ' Locally linear interpolation
    ' 
    Private Function InterpolateEdgeZ(ByRef he As clsHEdge, _
                                      ByVal px As Double, ByVal py As Double) As Single
        ' t is the point's fraction of the way from n (he's destination) to p (its twin's
        ' destination), measured on the axis where the edge spans more so the divisor is the
        ' larger difference; Z is then linear in t. Example: n = (0,0) at Z 5, p = (4,1) at Z 13
        ' and px = 1 give t = 0.25 and Z 7. DefaultZ at either end gives DefaultZ.
        Dim z As Single
        Dim t As Double
        Dim n As clsVertex
        Dim p As clsVertex
        Try

            n = _vList.Item(he.DestinationVertex - 1)
            p = _vList.Item(he.twinHE.DestinationVertex - 1)
            If n.Z = DefaultZ Or p.Z = DefaultZ Then
                Return DefaultZ
            End If
            If Abs(p.X - n.X) > Abs(p.Y - n.Y) Then
                t = (px - n.X) / (p.X - n.X)
            Else
                t = (py - n.Y) / (p.Y - n.Y)
            End If

            ' z = n.Z + t(p.Z - n.Z)
            z = CType(n.Z + (p.Z - n.Z) * t, Single)

            Return z

        Catch ex As Exception

            Return DefaultZ

        End Try

    End Function

#End Region

End Class
