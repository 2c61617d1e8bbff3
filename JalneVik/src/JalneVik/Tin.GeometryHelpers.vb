' Geometric helpers for a triangulated surface stored as half-edges, where each half-edge names
' its 1-based target vertex in _vList and its origin is taken as the target of nextHE.nextHE.
' LocateContainingTriangle picks a start edge from the nearest of a few candidate vertices, then
' walks across triangles using the orientation values of CrossProductPrecise. It finishes with
' FindNearestHalfEdge and DistanceToSegment to report a vertex, an edge or a triangle, and
' InterpolateTriangleZ and InterpolateEdgeZ turn triangles and edges into heights. ClipToBoundary
' cuts a polygon to a rectangle one side at a time through IsBeyondBoundary and
' IntersectSegmentWithLine, while IsPointInPolygon tests polygons against each other by ray
' casting. Many methods catch exceptions and either return a fixed fallback or show a message
' built from numbered resources.
Imports App

Namespace JalneVik
Partial Public Class Tin

    ''' <summary>
    ''' Picks, from three points near edge, the one whose direction from the path's last point is
    ''' closest to the path's heading, the heading being the direction from the second-last to the
    ''' last point. The options are the midpoint of edge, edge's target vertex and the midpoint of
    ''' edge.nextHE. Comparisons are strict, so ties keep the earlier option in that order.
    ''' </summary>
    Private Function FindCandidatePoint(ByRef edge As clsHEdge, ByRef path As List(Of clsPoint)) As clsPoint
        FindCandidatePoint = Nothing
        Try
            ' z is set to 0 here, and only x and y of the result are filled in below.
            Dim candidate As New clsPoint(0.0#, 0.0#, 0.0!)
            ' The edge's two ends are its target and its twin's target, so this is the midpoint of
            ' edge; twinHE must not be Nothing.
            Dim rMx As Double = (_vList(edge.TargetVertex - 1).X + _vList(edge.twinHE.TargetVertex - 1).X) / 2
            Dim rMy As Double = (_vList(edge.TargetVertex - 1).Y + _vList(edge.twinHE.TargetVertex - 1).Y) / 2
            Dim rV2x As Double = _vList(edge.TargetVertex - 1).X
            Dim rV2y As Double = _vList(edge.TargetVertex - 1).Y
            ' Midpoint of the following half-edge of the same triangle, which starts at edge's
            ' target vertex.
            Dim rVxnext As Double = (_vList(edge.nextHE.TargetVertex - 1).X + _vList(edge.nextHE.twinHE.TargetVertex - 1).X) / 2
            Dim rVynext As Double = (_vList(edge.nextHE.TargetVertex - 1).Y + _vList(edge.nextHE.twinHE.TargetVertex - 1).Y) / 2
            Dim pc As clsPoint = path(path.Count - 1)
            ' Angles are shifted into [0, 2π). The differences below wrap around the circle,
            ' so 0.1 and 6.2 radians count as close together.
            Dim ang1 As Double = Math.Atan2(rMy - pc.y, rMx - pc.x)
            If ang1 < 0.0# Then ang1 = ang1 + 2.0# * Pi
            Dim ang2 As Double = Math.Atan2(rV2y - pc.y, rV2x - pc.x)
            If ang2 < 0.0# Then ang2 = ang2 + 2.0# * Pi
            Dim ang3 As Double = Math.Atan2(rVynext - pc.y, rVxnext - pc.x)
            If ang3 < 0.0# Then ang3 = ang3 + 2.0# * Pi
            ' Needs at least two points; with only one, path(-1) throws, and the Catch returns
            ' Nothing.
            Dim rVxprevious As Double = path(path.Count - 2).x
            Dim rVyprevious As Double = path(path.Count - 2).y
            ' Heading of the last path step. Example: previous (0,0) and last (1,1) give π/4.
            Dim angDir As Double = Math.Atan2(pc.y - rVyprevious, pc.x - rVxprevious)
            If angDir < 0.0# Then angDir = angDir + 2.0# * Pi
            Dim rDiff12 As Double
            rDiff12 = AngleDiff(angDir, ang1)
            ' Worked case: if the three differences came out as 0.3, 0.1 and 0.2, the vertex would
            ' win, because 0.1 beats 0.3 and 0.2 does not beat 0.1.
            If AngleDiff(angDir, ang2) < rDiff12 Then
                rDiff12 = AngleDiff(angDir, ang2)
                If AngleDiff(angDir, ang3) < rDiff12 Then
                    candidate.x = rVxnext
                    candidate.y = rVynext
                Else
                    candidate.x = rV2x
                    candidate.y = rV2y
                End If
            Else
                If AngleDiff(angDir, ang3) < rDiff12 Then
                    candidate.x = rVxnext
                    candidate.y = rVynext
                Else
                    candidate.x = rMx
                    candidate.y = rMy
                End If
            End If
            FindCandidatePoint = candidate
        Catch ex As Exception
            FindCandidatePoint = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sums straight segment lengths in the x–y plane; z is ignored. An empty or single-point list
    ''' gives 0, since the loop does not run. Example: (0,0), (3,4), (3,10) gives 5 + 6 = 11.
    ''' </summary>
    Private Function PolylineLength(ByRef points As List(Of clsPoint)) As Double
        Dim rLength As Double = 0.0#
        Try
            Dim rX1, rY1, rX2, rY2 As Double
            For i As Integer = 1 To points.Count - 1
                rX1 = points(i - 1).x
                rY1 = points(i - 1).y
                rX2 = points(i).x
                rY2 = points(i).y
                rLength = rLength + Math.Sqrt((rX2 - rX1) * (rX2 - rX1) + (rY2 - rY1) * (rY2 - rY1))
            Next
            PolylineLength = rLength
        Catch ex As Exception
            PolylineLength = 0.0#
        End Try
    End Function

    ''' <summary>
    ''' Returns twice the signed area of the triangle formed by the point and the edge's origin and
    ''' target. Positive means the point lies left of the edge going from origin to target, negative
    ''' right, and zero on its line. Example: edge (0,0)→(1,0) with point (0,1) gives 1. Nothing is
    ''' caught here, so a bad vertex index throws to the caller.
    ''' </summary>
    Private Function CrossProductSign(ByRef edge As clsHEdge, ByRef px As Double, ByRef py As Double) As Double
        Dim rSide1, rSide2 As Double
        Dim rV1x As Integer = edge.nextHE.nextHE.TargetVertex
        Dim rV2x As Integer = edge.TargetVertex
        rSide1 = (_vList(rV1x - 1).X - px) * (_vList(rV2x - 1).Y - py)
        rSide2 = (_vList(rV1x - 1).Y - py) * (_vList(rV2x - 1).X - px)
        Dim rSide As Double = rSide1 - rSide2
        Dim rResult As Double
        If rSide = 0.0# Then
            rResult = rSide
        Else
            rResult = rSide
        End If
        CrossProductSign = rResult
    End Function

    ''' <summary>
    ''' Gives the same orientation value as CrossProductSign. Any nonzero Double result is
    ''' recomputed in Decimal, whose 28 to 29 significant digits decide the sign when the two Double
    ''' products nearly cancel. Coordinates outside the Decimal range make CDec throw
    ''' OverflowException, which is not caught here.
    ''' </summary>
    Private Function CrossProductPrecise(ByRef edge As clsHEdge, ByRef px As Double, ByRef py As Double) As Double
        Dim rSide1, rSide2 As Double
        Dim dSide1, dSide2 As Decimal
        Dim rResult As Double
        Dim rV1x As Integer = edge.nextHE.nextHE.TargetVertex
        Dim rV2x As Integer = edge.TargetVertex
        rSide1 = (_vList(rV1x - 1).X - px) * (_vList(rV2x - 1).Y - py)
        rSide2 = (_vList(rV1x - 1).Y - py) * (_vList(rV2x - 1).X - px)
        Dim rSide As Double = rSide1 - rSide2
        ' A Double zero skips the Decimal pass, so collinear results found in Double are returned
        ' without a second check.
        If rSide = 0.0# Then
            rResult = rSide
        Else
            dSide1 = (CDec(_vList(rV1x - 1).X) - CDec(px)) * (CDec(_vList(rV2x - 1).Y) - CDec(py))
            dSide2 = (CDec(_vList(rV1x - 1).Y) - CDec(py)) * (CDec(_vList(rV2x - 1).X) - CDec(px))
            rResult = CDbl(dSide1 - dSide2)
        End If
        CrossProductPrecise = rResult
    End Function

    ''' <summary>
    ''' Returns True when pt is strictly on the kept side of one limit: side 0 keeps x above it, 1
    ''' keeps y below, 2 keeps x below, 3 keeps y above. Points exactly on the limit give False, and
    ''' any other side value leaves the default False. With bounds {0, 10, 10, 0}, (5,5) gives True
    ''' for all four sides.
    ''' </summary>
    Private Function IsBeyondBoundary(ByVal side As Integer, ByVal limit As Double, ByRef pt As clsPoint) As Boolean
        If side = 0 Then
            IsBeyondBoundary = pt.x > limit
        ElseIf side = 1 Then
            IsBeyondBoundary = pt.y < limit
        ElseIf side = 2 Then
            IsBeyondBoundary = pt.x < limit
        ElseIf side = 3 Then
            IsBeyondBoundary = pt.y > limit
        End If
    End Function

    ''' <summary>
    ''' The return type depends on where the point falls: a clsVertex within _epsilon of a vertex, a
    ''' clsHEdge when the point lies on (or within _epsilon of) an edge, a clsTriangle when it lies inside one, or the
    ''' Integer 1000099 after an error. Callers must test the type before use.
    ''' </summary>
    Private Function LocateContainingTriangle(ByVal px As Double, ByVal py As Double) As Object
        Try
            ' Starting from the first vertex's edge, this turns around that edge's target through
            ' twinHE.nextHE.nextHE, which keeps the same target, and stops at the first half-edge
            ' there with no twin.
            Dim he As clsHEdge = _vList(0).Edge
            While he.twinHE IsNot Nothing
                he = he.twinHE.nextHE.nextHE
            End While
            ' The sample count grows with the triangle count and is never lowered while there are
            ' at least 100 triangles. Example with _sampleFactor 1 and 1000 triangles, starting
            ' from 0: 32·3³ = 864 is below 1000 but 32·4³ = 2048 is not, so _samples ends at 4.
            ' Under 100 triangles no sampling runs.
            If _tList.Count >= 100 Then
                While _sampleFactor * _samples * _samples * _samples * 32 < _tList.Count
                    _samples = _samples + 1
                End While
            Else
                _samples = 0
            End If
            Dim n As Double
            ' Squared distances are compared throughout; they order candidates the same way as
            ' true distances without a square root.
            Dim rOldDist As Double = (px - _vList(he.TargetVertex - 1).X) * (px - _vList(he.TargetVertex - 1).X) + (py - _vList(he.TargetVertex - 1).Y) * (py - _vList(he.TargetVertex - 1).Y)
            ' The edge of _lastTriangle replaces the start when its target is nearer, so queries
            ' close to that triangle begin near their answer.
            If _lastTriangle IsNot Nothing Then
                n = (px - _vList(_lastTriangle.Edge.TargetVertex - 1).X) * (px - _vList(_lastTriangle.Edge.TargetVertex - 1).X) + (py - _vList(_lastTriangle.Edge.TargetVertex - 1).Y) * (py - _vList(_lastTriangle.Edge.TargetVertex - 1).Y)
                If n < rOldDist Then
                    rOldDist = n
                    he = _lastTriangle.Edge
                End If
            End If
            Dim l As Integer
            Dim m As New Random()
            For l = 0 To _samples - 1
                ' Random.Next excludes its upper bound, so j runs from index 4 to _vList.Count -
                ' 1, and the first four vertices are never sampled.
                Dim j As Integer = m.[Next](4, _vList.Count)
                n = (px - _vList(j).X) * (px - _vList(j).X) + (py - _vList(j).Y) * (py - _vList(j).Y)
                If n < rOldDist Then
                    rOldDist = n
                    he = _vList(j).Edge
                End If
            Next l

            ' rV1 is he's origin and rV2 its target.
            Dim rV1, rV2, rVnext As clsVertex
            Dim r12 As Double
            rV1 = _vList(he.nextHE.nextHE.TargetVertex - 1)
            rV2 = _vList(he.TargetVertex - 1)
            ' The vertex match is a box of half-width _epsilon on each axis, not a circle.
            If Math.Abs(rV1.X - px) < _epsilon And Math.Abs(rV1.Y - py) < _epsilon Then
                LocateContainingTriangle = rV1
                Exit Function
            ElseIf Math.Abs(rV2.X - px) < _epsilon And Math.Abs(rV2.Y - py) < _epsilon Then
                LocateContainingTriangle = rV2
                Exit Function
            Else
                ' Positive means the point is left of he, so the walk swaps to the twin, which
                ' faces the point. Zero counts as a hit only when the point also lies between the
                ' ends.
                r12 = CrossProductPrecise(he, px, py)
                If r12 = 0 Then
                    ' Each paired comparison is True when the coordinate lies between the two end
                    ' values in either order, including when both ends equal it, so a vertical
                    ' edge passes the X test. Example: ends x = 4 and 2 with px = 3 give False =
                    ' False, which is True.
                    If (rV1.X < px) = (px < rV2.X) And (rV1.Y < py) = (py < rV2.Y) Then
                        LocateContainingTriangle = he
                        Exit Function
                    End If
                ElseIf r12 > 0.0# Then
                    he = he.twinHE
                End If
            End If
            Dim rDone As Boolean = False
            Dim connec As clsHEdge
            Dim locT As clsTriangle
            Dim r12next As Double
            connec = he
            locT = Nothing
            ' Each pass looks at connec's triangle: rV1 and rV2 are connec's ends and rVnext the
            ' third vertex. The point is already on the right of connec, from the check above or
            ' because connec is the twin of the edge just crossed, so only edges rV2→rVnext and
            ' rVnext→rV1 are tested.
            While Not rDone
                rV1 = _vList(connec.nextHE.nextHE.TargetVertex - 1)
                rV2 = _vList(connec.TargetVertex - 1)
                rVnext = _vList(connec.nextHE.TargetVertex - 1)
                If Math.Abs(rVnext.X - px) < _epsilon And Math.Abs(rVnext.Y - py) < _epsilon Then
                    LocateContainingTriangle = rVnext
                    Exit Function
                End If
                r12 = CrossProductPrecise(connec.nextHE, px, py)
                r12next = CrossProductPrecise(connec.nextHE.nextHE, px, py)
                ' On-line cases return the half-edge the point sits on. The second and third tests
                ' handle exactly vertical or horizontal edges, where the point's coordinate only
                ' has to be within _epsilon of the constant one.
                If r12 = 0.0# Then
                    If (rV2.X < px) = (px < rVnext.X) And (rV2.Y < py) = (py < rVnext.Y) Then
                        LocateContainingTriangle = connec.nextHE
                        Exit Function
                    ElseIf rV2.X = rVnext.X And Math.Abs(rVnext.X - px) < _epsilon And (rV2.Y < py) = (py < rVnext.Y) Then
                        LocateContainingTriangle = connec.nextHE
                        Exit Function
                    ElseIf rV2.Y = rVnext.Y And Math.Abs(rVnext.Y - py) < _epsilon And (rV2.X < px) = (px < rVnext.X) Then
                        LocateContainingTriangle = connec.nextHE
                        Exit Function
                    End If
                ElseIf r12next = 0.0# Then
                    If (rVnext.X < px) = (px < rV1.X) And (rVnext.Y < py) = (py < rV1.Y) Then
                        LocateContainingTriangle = connec.nextHE.nextHE
                        Exit Function
                    ElseIf rVnext.X = rV1.X And Math.Abs(rVnext.X - px) < _epsilon And (rVnext.Y < py) = (py < rV1.Y) Then
                        LocateContainingTriangle = connec.nextHE.nextHE
                        Exit Function
                    ElseIf rVnext.Y = rV1.Y And Math.Abs(rVnext.Y - py) < _epsilon And (rVnext.X < px) = (px < rV1.X) Then
                        LocateContainingTriangle = connec.nextHE.nextHE
                        Exit Function
                    End If
                End If
                Dim goNext As Boolean
                ' Left of both remaining edges puts the point in the wedge beyond rVnext, and the
                ' sign of (rVnext − p)·(rV2 − rV1) chooses which edge to cross. Left of only one
                ' edge crosses that edge.
                If r12 > 0.0# Then
                    If r12next > 0.0# Then
                        goNext = (rVnext.X - px) * (rV2.X - rV1.X) + (rVnext.Y - py) * (rV2.Y - rV1.Y) > 0.0#
                    Else
                        goNext = True
                    End If
                ElseIf r12next > 0.0# Then
                    goNext = False
                Else
                    ' The point is on the right of, or on, all three edges, so connec's triangle
                    ' contains it. connec still advances once more, but locT already holds the
                    ' result.
                    rDone = True
                    locT = connec.triangle
                End If
                ' goNext crosses rV2→rVnext into the neighbouring triangle through its twin;
                ' otherwise rVnext→rV1 is crossed. A Nothing twin makes the next pass throw, and
                ' the Catch handles it.
                If goNext Then
                    connec = connec.nextHE.twinHE
                Else
                    connec = connec.nextHE.nextHE.twinHE
                End If
            End While
            ' A point within _epsilon of an edge of its triangle lies on that edge, slanted or not.
            LocateContainingTriangle = If(CType(FindNearestHalfEdge(New clsPoint(px, py, 0), locT), Object), locT)
        Catch ex As Exception
            Dim msg As String = ResourceLoader.GetString(62936) + ex.Message + NativeMethods.GetNewLine()
            Dim caption As String = ResourceLoader.GetString(198149)
            Dim bOption As Boolean = False
            DialogHelper.ShowMessage(msg, caption, bOption)
            LocateContainingTriangle = 1000099
        End Try
    End Function

    ''' <summary>
    ''' Computes the 3×3 in-circle determinant with v4 moved to the origin; each row holds one
    ''' vertex's offset from v4 and its squared length. The value is positive when v4 is inside the
    ''' circle through v1, v2, v3 taken counterclockwise, with the sign flipped for clockwise, and
    ''' zero when all four are cocircular. Example: v1 (1,0), v2 (0,1), v3 (−1,0), v4 (0,0) give 1 +
    ''' 0 + 1 = 2.
    ''' </summary>
    Private Function InCircleDeterminant(ByRef v1 As clsVertex, ByRef v2 As clsVertex, ByRef v3 As clsVertex, ByRef v4 As clsVertex) As Double
        Try
            Dim rX1 As Double = v1.X - v4.X
            Dim rX2 As Double = v2.X - v4.X
            Dim rX3 As Double = v3.X - v4.X
            Dim rY1 As Double = v1.Y - v4.Y
            Dim rY2 As Double = v2.Y - v4.Y
            Dim rY3 As Double = v3.Y - v4.Y
            Dim n123, n231 As Double
            n123 = rX2 * rY3
            n231 = rX3 * rY2
            Dim rSum1 As Double = rX1 * rX1 + rY1 * rY1
            Dim n311 As Double = rX3 * rY1
            Dim n121 As Double = rX1 * rY3
            Dim rSum2 As Double = rX2 * rX2 + rY2 * rY2
            Dim n112 As Double = rX1 * rY2
            Dim n212 As Double = rX2 * rY1
            Dim rSum3 As Double = rX3 * rX3 + rY3 * rY3
            Dim rResult As Double = rSum1 * (n123 - n231) + rSum2 * (n311 - n121) + rSum3 * (n112 - n212)
            InCircleDeterminant = rResult
        Catch ex As Exception
            Dim msg As String = ResourceLoader.GetString(62936) + ex.Message + NativeMethods.GetNewLine()
            Dim caption As String = ResourceLoader.GetString(198172)
            Dim bOption As Boolean = False
            Dim showError As Boolean = DialogHelper.ShowMessage(msg, caption, bOption)
        End Try
    End Function

    ''' <summary>
    ''' Computes the same determinant in Decimal. When the smallest squared length exceeds 1, all
    ''' three are divided by it, which scales the whole value by a positive factor, so only the sign
    ''' is kept, not the size. Example: squared lengths 4, 9 and 16 become 1, 2.25 and 4, and the
    ''' result is a quarter of the unscaled one. A Decimal overflow is caught, shown and returns 0.
    ''' </summary>
    Private Function InCirclePrecise(ByRef v1 As clsVertex, ByRef v2 As clsVertex, ByRef v3 As clsVertex, ByRef v4 As clsVertex) As Double
        Try
            Dim rX1 As Decimal
            Dim rX2 As Decimal
            Dim rX3 As Decimal
            Dim rY1 As Decimal
            Dim rY2 As Decimal
            Dim rY3 As Decimal
            Dim n123 As Decimal
            Dim n231 As Decimal
            Dim rSum1 As Decimal
            Dim n311 As Decimal
            Dim n121 As Decimal
            Dim rSum2 As Decimal
            Dim n112 As Decimal
            Dim n212 As Decimal
            Dim rSum3 As Decimal
            Dim rMin As Decimal
            Dim rResult As Double
            Dim bNormalize As Boolean = False
            rX1 = CDec(v1.X) - CDec(v4.X)
            rX2 = CDec(v2.X) - CDec(v4.X)
            rX3 = CDec(v3.X) - CDec(v4.X)
            rY1 = CDec(v1.Y) - CDec(v4.Y)
            rY2 = CDec(v2.Y) - CDec(v4.Y)
            rY3 = CDec(v3.Y) - CDec(v4.Y)
            n123 = rX2 * rY3
            n231 = rX3 * rY2
            rSum1 = rX1 * rX1 + rY1 * rY1
            n311 = rX3 * rY1
            n121 = rX1 * rY3
            rSum2 = rX2 * rX2 + rY2 * rY2
            n112 = rX1 * rY2
            n212 = rX2 * rY1
            rSum3 = rX3 * rX3 + rY3 * rY3
            ' Dividing before the last multiplications keeps those final products smaller in
            ' magnitude.
            rMin = Math.Min(rSum1, rSum2)
            rMin = Math.Min(rMin, rSum3)
            If rMin > 1D Then
                rSum1 = rSum1 / rMin
                rSum2 = rSum2 / rMin
                rSum3 = rSum3 / rMin
            End If
            rResult = CDbl(rSum1 * (n123 - n231) + rSum2 * (n311 - n121) + rSum3 * (n112 - n212))
            InCirclePrecise = rResult
        Catch ex As Exception
            Dim msg As String = ResourceLoader.GetString(62936) + ex.Message + NativeMethods.GetNewLine()
            Dim caption As String = ResourceLoader.GetString(198172)
            Dim bOption As Boolean = False
            Dim showError As Boolean = DialogHelper.ShowMessage(msg, caption, bOption)
            InCirclePrecise = 0.0#
        End Try
    End Function

    ''' <summary>
    ''' Measures the distance between the edge's target and its twin's target, so a half-edge with
    ''' no twin ends in the message branch.
    ''' </summary>
    Private Function EdgeLength(ByRef edge As clsHEdge) As Double
        Try
            Dim rX1, rY1, rX2, rY2 As Double
            rX1 = _vList(edge.TargetVertex - 1).X
            rY1 = _vList(edge.TargetVertex - 1).Y
            rX2 = _vList(edge.twinHE.TargetVertex - 1).X
            rY2 = _vList(edge.twinHE.TargetVertex - 1).Y
            EdgeLength = Math.Sqrt((rX1 - rX2) * (rX1 - rX2) + (rY1 - rY2) * (rY1 - rY2))
        Catch ex As Exception
            Dim msg As String = ResourceLoader.GetString(62936) + ex.Message + NativeMethods.GetNewLine()
            Dim caption As String = ResourceLoader.GetString(198189)
            Dim bOption As Boolean = False
            Dim showError As Boolean = DialogHelper.ShowMessage(msg, caption, bOption)
        End Try
    End Function

    ''' <summary>
    ''' Clips polygon against four limits, one pass per side 0 to 3, each pass rebuilding polygon in
    ''' place from a copy of the previous result. For each edge rPoint1→rPoint2: both kept adds
    ''' rPoint2, entering adds the crossing then rPoint2, leaving adds only the crossing, and both
    ''' outside adds nothing.
    ''' </summary>
    Private Sub ClipToBoundary(ByRef polygon As List(Of clsPoint), ByRef bounds As List(Of Double))
        Dim rCopy As New List(Of clsPoint)()
        Try
            Dim side, i As Integer
            side = 0
            While side <= 3
                Dim rPoint1, rPoint, rPoint2 As clsPoint
                ' polygon is the caller's list and is rewritten in place, so rCopy holds this
                ' pass's input.
                rCopy.Clear()
                For Each rPoint In polygon
                    rCopy.Add(rPoint)
                Next rPoint
                polygon.Clear()
                ' Starting from the last point makes the closing edge, from last to first, the
                ' first one examined. An empty list, at the start or after a pass removes every
                ' point, makes this index throw; the message is shown and polygon stays empty.
                rPoint1 = rCopy(rCopy.Count - 1)
                For i = 0 To rCopy.Count - 1
                    rPoint2 = rCopy(i)
                    ' Example for side 0 with limit 0: edge (−2,0)→(2,4) enters the kept side,
                    ' adding (0,2) and then (2,4).
                    If IsBeyondBoundary(side, bounds(side), rPoint2) Then
                        If Not IsBeyondBoundary(side, bounds(side), rPoint1) Then
                            ' Called only when the two ends lie on opposite sides, so the divisor
                            ' in IntersectSegmentWithLine is never zero here.
                            polygon.Add(IntersectSegmentWithLine(side, bounds(side), rPoint1, rPoint2))
                        End If
                        polygon.Add(rPoint2)
                    ElseIf IsBeyondBoundary(side, bounds(side), rPoint1) Then
                        polygon.Add(IntersectSegmentWithLine(side, bounds(side), rPoint1, rPoint2))
                    End If
                    rPoint1 = rPoint2
                Next i
                side = side + 1
            End While
        Catch ex As Exception
            Dim msg As String = ResourceLoader.GetString(62936) + ex.Message + NativeMethods.GetNewLine()
            Dim caption As String = ResourceLoader.GetString(198210)
            Dim bOption As Boolean = False
            Dim showError As Boolean = DialogHelper.ShowMessage(msg, caption, bOption)
        End Try
    End Sub

    ''' <summary>
    ''' Takes one vertex of edge's polygon and tests it against every other polygon in the
    ''' dictionary with an even-odd ray cast, returning True as soon as one contains it. The vertex
    ''' starts as the first; when it is shared with the polygon under test, the next unshared vertex
    ''' is used instead, or the last if all are shared, and that choice carries over to later
    ''' polygons. A missing key or an empty list throws, and the result is False.
    ''' </summary>
    Private Function IsPointInPolygon(ByRef edge As clsHEdge, ByRef polygons As Dictionary(Of clsHEdge, List(Of clsVertex))) As Boolean
        Dim bInside As Boolean = False
        Try
            Dim numCurVert, Jprevious As Integer
            Dim rEdge As clsHEdge
            Dim rVertex2List, rVertexList As List(Of clsVertex)
            Dim rVertex As clsVertex
            rVertexList = polygons(edge)
            rVertex = rVertexList(numCurVert)
            For Each rEdge In polygons.Keys
                If rEdge IsNot edge Then
                    rVertex2List = polygons(rEdge)
                    numCurVert = 0
                    Dim bFound As Boolean = False
                    If rVertex2List.Contains(rVertex) Then
                        Do While rVertex2List.Contains(rVertex)
                            numCurVert = numCurVert + 1
                            If numCurVert < rVertexList.Count Then
                                rVertex = rVertexList(numCurVert)
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        bFound = True
                    End If
                    ' bInside reaches the next polygon only while False, so each polygon's count
                    ' effectively starts from outside.
                    Jprevious = rVertex2List.Count - 1
                    For J As Integer = 0 To rVertex2List.Count - 1
                        ' The half-open test counts an edge when one end is below the vertex's Y
                        ' and the other at or above it. A polygon corner on the ray is then
                        ' counted once, and the two ends never share a Y, so the division below is
                        ' defined.
                        If ((rVertex2List(J).Y < rVertex.Y And rVertex2List(Jprevious).Y >= rVertex.Y) Or (rVertex2List(Jprevious).Y < rVertex.Y And rVertex2List(J).Y >= rVertex.Y)) Then
                            ' Computes the x where the edge meets the horizontal line through the
                            ' vertex; a crossing left of the vertex flips the parity. Example:
                            ' vertex (1,1) and square (0,0), (2,0), (2,2), (0,2): only the edge at
                            ' x = 0 crosses to the left, so the vertex is inside.
                            If rVertex2List(J).X + (rVertex.Y - rVertex2List(J).Y) / (rVertex2List(Jprevious).Y - rVertex2List(J).Y) * (rVertex2List(Jprevious).X - rVertex2List(J).X) < rVertex.X Then
                                bInside = Not bInside
                            End If
                        End If
                        Jprevious = J
                    Next J
                End If
                If bInside Then
                    Exit For
                End If
            Next rEdge
            IsPointInPolygon = bInside
        Catch ex As Exception
            IsPointInPolygon = False
        End Try
    End Function

    ''' <summary>
    ''' Sides 0 and 2 are vertical lines x = limit, and 1 and 3 horizontal lines y = limit. The
    ''' other coordinate comes from linear interpolation between p1 and p2, and z is 0. Example:
    ''' side 0, limit 0, p1 (−2,0), p2 (2,4) gives (0,2).
    ''' </summary>
    Private Function IntersectSegmentWithLine(ByVal side As Integer, ByVal limit As Double, ByVal p1 As clsPoint, ByVal p2 As clsPoint) As clsPoint
        Try
            If side = 0 Or side = 2 Then
                IntersectSegmentWithLine = New clsPoint(limit, p1.y + (limit - p1.x) * (p2.y - p1.y) / (p2.x - p1.x), 0.0!)
            Else
                IntersectSegmentWithLine = New clsPoint(p1.x + (limit - p1.y) * (p2.x - p1.x) / (p2.y - p1.y), limit, 0.0!)
            End If
        Catch ex As Exception
            Dim msg As String = ResourceLoader.GetString(62936) + ex.Message + NativeMethods.GetNewLine()
            Dim caption As String = ResourceLoader.GetString(198233)
            Dim bOption As Boolean = False
            Dim showError As Boolean = DialogHelper.ShowMessage(msg, caption, bOption)
            IntersectSegmentWithLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Distances to the triangle's three half-edges are compared strictly, so on a tie the first of
    ''' Edge, Edge.nextHE and Edge.nextHE.nextHE wins. The closest is returned only when nearer than
    ''' _epsilon; otherwise, or on any exception such as a Nothing triangle, the result is Nothing.
    ''' </summary>
    Private Function FindNearestHalfEdge(ByRef pt As clsPoint, ByRef triangle As clsTriangle) As clsHEdge
        Try
            Dim he, connec, connecClosest As clsHEdge
            Dim rDistance, rClosestDistance As Double
            connec = triangle.Edge
            rDistance = DistanceToSegment(pt, connec)
            rClosestDistance = rDistance
            connecClosest = connec
            connec = connec.nextHE
            rDistance = DistanceToSegment(pt, connec)
            If rDistance < rClosestDistance Then
                rClosestDistance = rDistance
                connecClosest = connec
            End If
            connec = connec.nextHE
            rDistance = DistanceToSegment(pt, connec)
            If rDistance < rClosestDistance Then
                rClosestDistance = rDistance
                connecClosest = connec
            End If
            If rClosestDistance < _epsilon Then
                he = connecClosest
            Else
                he = Nothing
            End If
            FindNearestHalfEdge = he
        Catch ex As Exception
            FindNearestHalfEdge = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Measures along the segment from the edge's origin, the target of nextHE.nextHE, to its
    ''' target. The vertex lookups run before the Try, so an index error reaches the caller.
    ''' </summary>
    Private Function DistanceToSegment(ByRef pt As clsPoint, ByRef edge As clsHEdge) As Double
        Dim rX1, rY1, rX2, rY2, rP1P2, rP1P3X, rP1P3Y, r2 As Double
        rX1 = _vList(edge.nextHE.nextHE.TargetVertex - 1).X
        rY1 = _vList(edge.nextHE.nextHE.TargetVertex - 1).Y
        rX2 = _vList(edge.TargetVertex - 1).X
        rY2 = _vList(edge.TargetVertex - 1).Y
        Try
            rP1P3X = pt.x - rX1
            rP1P3Y = pt.y - rY1
            rP1P2 = rP1P3X * (rX2 - rX1) + rP1P3Y * (rY2 - rY1)
            r2 = (rX2 - rX1) * (rX2 - rX1) + (rY2 - rY1) * (rY2 - rY1)
            ' t is the projection parameter, clamped to the segment's ends. For example, an edge
            ' from (0,0) to (4,0) and a point at (2,3) give t = 8/16 = 0.5, a foot at (2,0), and
            ' a distance of 3. A zero-length edge makes r2 zero, and Double division then gives
            ' NaN or infinity without throwing.
            Dim t As Double = rP1P2 / r2
            Dim rX, rY As Double
            If t < 0.0# Then
                rX = rX1
                rY = rY1
            ElseIf t > 1.0# Then
                rX = rX2
                rY = rY2
            Else
                rX = rX1 + t * (rX2 - rX1)
                rY = rY1 + t * (rY2 - rY1)
            End If
            DistanceToSegment = Math.Sqrt((pt.x - rX) * (pt.x - rX) + (pt.y - rY) * (pt.y - rY))
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Interpolates barycentrically: rGamma, rBeta and rAlpha weight the targets of Edge,
    ''' Edge.nextHE and Edge.nextHE.nextHE and sum to 1, so points outside the triangle get negative
    ''' weights and an extrapolated height. Example: (1,0) z 10, (0,1) z 20, (0,0) z 0 and point
    ''' (0.5,0.5) give divisor 1, weights 0.5, 0.5 and 0, and z 15.
    ''' </summary>
    Private Function InterpolateTriangleZ(ByRef triangle As clsTriangle, ByVal px As Double, ByVal py As Double) As Single
        Try
            Dim rDivisor, rGamma, rBeta, rAlpha As Double
            Dim rV1, rV2, rV3 As clsVertex
            rV1 = _vList(triangle.Edge.TargetVertex - 1)
            rV2 = _vList(triangle.Edge.nextHE.TargetVertex - 1)
            rV3 = _vList(triangle.Edge.nextHE.nextHE.TargetVertex - 1)
            ' Any vertex without data makes the triangle return NoDataZ, as does any exception.
            If rV1.Z = NoDataZ Or rV2.Z = NoDataZ Or rV3.Z = NoDataZ Then
                InterpolateTriangleZ = NoDataZ
                Exit Function
            End If
            ' rDivisor is twice the triangle's signed area, so it is zero for a degenerate
            ' triangle.
            rDivisor = (rV2.Y - rV3.Y) * (rV1.X - rV3.X) + (rV3.X - rV2.X) * (rV1.Y - rV3.Y)
            rGamma = ((rV2.Y - rV3.Y) * (px - rV3.X) + (rV3.X - rV2.X) * (py - rV3.Y)) / rDivisor
            rBeta = ((rV3.Y - rV1.Y) * (px - rV3.X) + (rV1.X - rV3.X) * (py - rV3.Y)) / rDivisor
            rAlpha = 1.0# - rGamma - rBeta
            InterpolateTriangleZ = CSng(rGamma * rV1.Z + rBeta * rV2.Z + rAlpha * rV3.Z)
        Catch ex As Exception
            InterpolateTriangleZ = NoDataZ
        End Try
    End Function

    ''' <summary>
    ''' Interpolates linearly from the edge's target to its twin's target. The weight uses whichever
    ''' axis the edge spans more, so a nearly vertical edge is not divided by a tiny X difference;
    ''' the point is not projected, and only that coordinate counts. Example: (0,0) z 10, (4,1) z 30
    ''' and px 1 give weight 0.25 and z 15.
    ''' </summary>
    Private Function InterpolateEdgeZ(ByRef edge As clsHEdge, ByVal px As Double, ByVal py As Double) As Single
        Try
            Dim rZweight As Double
            Dim rV1, rV2 As clsVertex
            rV1 = _vList(edge.TargetVertex - 1)
            rV2 = _vList(edge.twinHE.TargetVertex - 1)
            ' A missing height at either end returns NoDataZ, as does any exception.
            If rV1.Z = NoDataZ Or rV2.Z = NoDataZ Then
                InterpolateEdgeZ = NoDataZ
                Exit Function
            End If
            If Math.Abs(rV2.X - rV1.X) > Math.Abs(rV2.Y - rV1.Y) Then
                rZweight = (px - rV1.X) / (rV2.X - rV1.X)
            Else
                rZweight = (py - rV1.Y) / (rV2.Y - rV1.Y)
            End If
            InterpolateEdgeZ = CSng(rV1.Z + (rV2.Z - rV1.Z) * rZweight)
        Catch ex As Exception
            InterpolateEdgeZ = NoDataZ
        End Try
    End Function

End Class
End Namespace
