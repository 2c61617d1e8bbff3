' Partial Tin routines that thread a constraint segment through a half-edge triangulation, plus
' the 2D geometry helpers used for that work. WalkBoundary steps from one vertex toward another
' and tags each half-edge it follows with a segment index. Where the segment cuts an edge, it
' calls LineIntersection and SplitEdge to insert a vertex, then restores the in-circle property
' with local flips around that vertex. Vertices live in _vList, and half-edges refer to them by a
' 1-based TargetVertex, so every lookup subtracts one. The remaining functions are intersection,
' orientation and point-in-polygon helpers; each catches its own exceptions and signals failure
' with a sentinel (Nothing, 0, False or -99) instead of rethrowing.
Imports System.Math
Imports App

Namespace JalneVik
    Partial Public Class Tin

        ''' <summary>
        ''' Returns 1 when a chain of half-edges from fromVertex to toVertex has been appended to
        ''' edges with index set to edgeIndex. It returns 0 after a message when no wedge of a
        ''' vertex star contains the target or when an edge would be revisited, and -99 after a
        ''' message on an exception. fromVertex is reassigned as the walk advances, but it is ByVal,
        ''' so the caller keeps its reference; the triangulation itself is changed by splits and
        ''' flips.
        ''' </summary>
        Private Function WalkBoundary(ByVal fromVertex As clsVertex, ByVal toVertex As clsVertex, ByVal edgeIndex As Integer, ByRef edges As List(Of clsHEdge)) As Integer
            Dim rightCross As Double = 0
            Dim leftCross As Double = 0
            ' Holds every half-edge taken by this walk; meeting an edge or its twin a second time
            ' means the walk is cycling, so it stops with 0.
            Dim visited As List(Of clsHEdge)
            Dim onVertex As Boolean
            Dim rightEdge, leftEdge As clsHEdge
            Dim rightOk, leftOk As Boolean
            Dim reached As Boolean = False
            onVertex = False
            Dim startRight, startLeft As clsHEdge
            ' These keep the original start point for the whole walk, so the angle tests further
            ' down measure from there and not from the current fromVertex.
            Dim startX, startY As Double
            Dim found As Boolean = False
            Dim msg As String
            Dim caption As String
            Dim showLink As Boolean
            ' vertex.Edge is a half-edge ending at the vertex (the flip code below relies on
            ' this), so both its twin and its next start at fromVertex and bracket one triangle
            ' corner, which is the first wedge tried.
            startLeft = fromVertex.Edge.twinHE
            startRight = fromVertex.Edge.nextHE
            leftEdge = startLeft
            rightEdge = startRight
            visited = New List(Of clsHEdge)
            startX = fromVertex.X
            startY = fromVertex.Y
            Dim direction, leftX, leftY, rightX, rightY As Double
            Try
                ' Angle of the whole constraint segment, compared later against the angle to
                ' vertices the segment seems to pass through.
                direction = Atan2(toVertex.Y - fromVertex.Y, toVertex.X - fromVertex.X)
                Do While Not reached
                    Do While Not found
                        ' The target is inside the current wedge when leftCross is non-negative
                        ' and rightCross is non-positive; an exact zero means the target is
                        ' collinear with that edge, which is handled after the search.
                        leftCross = CrossProductPrecise(leftEdge, toVertex.X, toVertex.Y)
                        rightCross = CrossProductPrecise(rightEdge, toVertex.X, toVertex.Y)
                        leftOk = leftCross >= 0
                        rightOk = rightCross <= 0
                        If leftOk And rightOk Then
                            found = True
                        ElseIf leftOk And Not rightOk Then
                            ' Rotate one step around fromVertex: the old right edge becomes the
                            ' left edge, and twinHE.nextHE gives the next outgoing edge as the new
                            ' right.
                            leftEdge = rightEdge
                            rightEdge = rightEdge.twinHE.nextHE
                        ElseIf Not leftOk Then
                            ' Rotate the other way: the old left becomes right, and
                            ' leftEdge.nextHE.nextHE.twinHE is the previous outgoing edge around
                            ' the vertex.
                            rightEdge = leftEdge
                            leftEdge = leftEdge.nextHE.nextHE.twinHE
                        End If
                        ' Coming back to the starting pair without a match means a full turn found
                        ' no wedge holding the target, so the walk gives up with 0.
                        If Not found And leftEdge Is startLeft And rightEdge Is startRight Then
                            msg = ResourceLoader.GetString(197735)
                            caption = ResourceLoader.GetString(197776)
                            showLink = False
                            DialogHelper.ShowMessageWithLink(msg, caption, showLink)
                            Return 0
                        End If
                    Loop

                    ' The target lies exactly on the line of leftEdge, so the segment runs along
                    ' that edge and the edge itself joins the chain without any split.
                    If Abs(leftCross) = 0 Then
                        leftX = _vList(leftEdge.TargetVertex - 1).X
                        leftY = _vList(leftEdge.TargetVertex - 1).Y
                        If toVertex Is _vList(leftEdge.TargetVertex - 1) Then
                            leftEdge.index = edgeIndex
                            edges.Add(leftEdge)
                            visited.Add(leftEdge)
                            reached = True
                        Else
                            ' Taking an edge already in the chain, in either direction, would loop
                            ' forever, so the walk aborts instead.
                            If visited.Contains(leftEdge) Or visited.Contains(leftEdge.twinHE) Then
                                msg = ResourceLoader.GetString(197803)
                                caption = ResourceLoader.GetString(197776)
                                showLink = False
                                DialogHelper.ShowMessageWithLink(msg, caption, showLink)
                                Return 0
                            End If
                            leftEdge.index = edgeIndex
                            edges.Add(leftEdge)
                            visited.Add(leftEdge)
                            ' The walk continues from the far vertex of the collinear edge; the
                            ' wedge search restarts there.
                            fromVertex = _vList(leftEdge.TargetVertex - 1)
                        End If

                    ElseIf Abs(rightCross) = 0 Then
                        ' Mirrors the leftEdge case for a target collinear with rightEdge.
                        rightX = _vList(rightEdge.TargetVertex - 1).X
                        rightY = _vList(rightEdge.TargetVertex - 1).Y
                        If toVertex Is _vList(rightEdge.TargetVertex - 1) Then
                            rightEdge.index = edgeIndex
                            edges.Add(rightEdge)
                            visited.Add(rightEdge)
                            reached = True
                        Else
                            If visited.Contains(rightEdge) Or visited.Contains(rightEdge.twinHE) Then
                                msg = ResourceLoader.GetString(197803)
                                caption = ResourceLoader.GetString(197776)
                                showLink = False
                                DialogHelper.ShowMessageWithLink(msg, caption, showLink)
                                Return 0
                            End If
                            rightEdge.index = edgeIndex
                            edges.Add(rightEdge)
                            visited.Add(rightEdge)
                            fromVertex = _vList(rightEdge.TargetVertex - 1)
                        End If

                    Else
                        ' Neither wedge edge is collinear, so the segment leaves the triangle
                        ' through rightEdge.nextHE, the edge opposite fromVertex, and the crossing
                        ' point is needed.
                        Dim target As New clsPoint(toVertex.X, toVertex.Y, toVertex.Z)
                        ' LineIntersection works on infinite lines; because the target lies inside
                        ' the wedge, the crossing is expected on that opposite edge.
                        Dim intersection As clsPoint = LineIntersection(fromVertex, target, rightEdge.nextHE)
                        leftX = _vList(leftEdge.TargetVertex - 1).X
                        leftY = _vList(leftEdge.TargetVertex - 1).Y
                        rightX = _vList(rightEdge.TargetVertex - 1).X
                        rightY = _vList(rightEdge.TargetVertex - 1).Y
                        onVertex = False
                        ' A crossing within _epsilon of the left edge's far vertex is treated as
                        ' passing through that vertex, unless the angle test below rejects it.
                        If Abs(intersection.x - leftX) < _epsilon And Abs(intersection.y - leftY) < _epsilon Then
                            If toVertex Is _vList(leftEdge.TargetVertex - 1) Then
                                leftEdge.index = edgeIndex
                                edges.Add(leftEdge)
                                visited.Add(leftEdge)
                                reached = True
                                onVertex = True
                            Else
                                ' The vertex counts as lying on the segment only if AngleDiff
                                ' between its bearing from the original start and the segment
                                ' direction is below 0.04. Otherwise onVertex stays False and the
                                ' edge is split at the computed point, even though it is very
                                ' close to the vertex.
                                Dim leftAngle As Double = Atan2(leftY - startY, leftX - startX)
                                If AngleDiff(direction, leftAngle) < 0.04 Then
                                    If visited.Contains(leftEdge) Or visited.Contains(leftEdge.twinHE) Then
                                        msg = ResourceLoader.GetString(197803)
                                        caption = ResourceLoader.GetString(197776)
                                        showLink = False
                                        DialogHelper.ShowMessageWithLink(msg, caption, showLink)
                                        Return 0
                                    End If
                                    leftEdge.index = edgeIndex
                                    edges.Add(leftEdge)
                                    visited.Add(leftEdge)
                                    fromVertex = _vList(leftEdge.TargetVertex - 1)
                                    onVertex = True
                                Else
                                    onVertex = False
                                End If
                            End If
                        ElseIf Abs(intersection.x - rightX) < _epsilon And Abs(intersection.y - rightY) < _epsilon Then
                            ' Same snapping and angle test for the right edge's far vertex.
                            If toVertex Is _vList(rightEdge.TargetVertex - 1) Then
                                rightEdge.index = edgeIndex
                                edges.Add(rightEdge)
                                visited.Add(rightEdge)
                                reached = True
                                onVertex = True
                            Else
                                Dim rightAngle As Double = Atan2(rightY - startY, rightX - startX)
                                If AngleDiff(direction, rightAngle) < 0.04 Then
                                    If visited.Contains(rightEdge) Or visited.Contains(rightEdge.twinHE) Then
                                        msg = ResourceLoader.GetString(197803)
                                        caption = ResourceLoader.GetString(197776)
                                        showLink = False
                                        DialogHelper.ShowMessageWithLink(msg, caption, showLink)
                                        Return 0
                                    End If
                                    rightEdge.index = edgeIndex
                                    edges.Add(rightEdge)
                                    visited.Add(rightEdge)
                                    fromVertex = _vList(rightEdge.TargetVertex - 1)
                                    onVertex = True
                                Else
                                    onVertex = False
                                End If
                            End If
                        End If

                        ' The crossing is strictly inside the opposite edge, so a new vertex is
                        ' inserted there and the edge is split.
                        If Not onVertex Then
                            Dim newVertex As New clsVertex(intersection.x, intersection.y, intersection.z)
                            Dim splitTarget As clsHEdge = rightEdge.nextHE
                            ' SplitEdge is given edgeIndex and edges as well; the half-edge it
                            ' returns is appended here and recorded as visited.
                            Dim newEdge As clsHEdge = SplitEdge(splitTarget, newVertex, edgeIndex, edges)
                            edges.Add(newEdge)
                            visited.Add(newEdge)
                            Dim loopDone As Boolean = False
                            ' The last vertex in _vList is treated as the one just inserted.
                            ' Circulating from its Edge.twinHE visits each triangle around it, and
                            ' nextEdge is the edge opposite the new vertex in that triangle.
                            Dim currentEdge As clsHEdge = _vList(_vList.Count - 1).Edge.twinHE
                            Dim firstEdge As clsHEdge = currentEdge
                            Do While Not loopDone
                                Dim nextEdge As clsHEdge = currentEdge.nextHE
                                ' Hull edges (no twin), constrained edges (edgeType other than
                                ' None on either side) and edges already tagged with a chain index
                                ' are never flipped; the circulation just moves on.
                                If nextEdge.twinHE Is Nothing Then
                                    ' nextEdge.nextHE ends at the new vertex, so its twin is the
                                    ' next outgoing half-edge around it; reaching firstEdge again
                                    ' ends the sweep.
                                    currentEdge = nextEdge.nextHE.twinHE
                                    If currentEdge Is firstEdge Then
                                        loopDone = True
                                    End If
                                ElseIf nextEdge.edgeType <> clsHEdge.enumHEdgeType3.None Or nextEdge.twinHE.edgeType <> clsHEdge.enumHEdgeType3.None Then
                                    currentEdge = nextEdge.nextHE.twinHE
                                    If currentEdge Is firstEdge Then
                                        loopDone = True
                                    End If
                                ElseIf nextEdge.index <> 0 Or nextEdge.twinHE.index <> 0 Then
                                    currentEdge = nextEdge.nextHE.twinHE
                                    If currentEdge Is firstEdge Then
                                        loopDone = True
                                    End If
                                Else
                                    Dim leftTriangle As clsTriangle = currentEdge.triangle
                                    ' Given triangles of three half-edges, apex is nextEdge's
                                    ' start vertex, edgeEnd its end, oppositeOwn the inserted
                                    ' vertex and oppositeTwin the vertex across nextEdge, so the
                                    ' test asks whether the edge should be flipped.
                                    Dim apex As Integer = nextEdge.nextHE.nextHE.TargetVertex
                                    Dim edgeEnd As Integer = nextEdge.TargetVertex
                                    Dim oppositeOwn As Integer = nextEdge.nextHE.TargetVertex
                                    Dim twinEdge As clsHEdge = nextEdge.twinHE
                                    Dim rightTriangle As clsTriangle = twinEdge.triangle
                                    Dim oppositeTwin As Integer = nextEdge.twinHE.nextHE.TargetVertex
                                    Dim newDet As Double = InCirclePrecise(_vList(apex - 1), _vList(edgeEnd - 1), _vList(oppositeOwn - 1), _vList(oppositeTwin - 1))
                                    ' A negative result triggers a flip. currentEdge is not
                                    ' advanced after a flip, so the new opposite edge is tested
                                    ' again; the loop only ends when the circulation returns to
                                    ' firstEdge.
                                    If newDet < 0 Then
                                        Dim edgeA1, edgeA2, edgeB1, edgeB2 As clsHEdge
                                        edgeA1 = nextEdge.nextHE
                                        edgeA2 = edgeA1.nextHE
                                        edgeB1 = twinEdge.nextHE
                                        edgeB2 = edgeB1.nextHE
                                        If _vList(nextEdge.TargetVertex - 1).Edge Is nextEdge Then
                                            _vList(nextEdge.TargetVertex - 1).Edge = nextEdge.nextHE.twinHE
                                        End If
                                        If _vList(twinEdge.TargetVertex - 1).Edge Is twinEdge Then
                                            _vList(twinEdge.TargetVertex - 1).Edge = twinEdge.nextHE.twinHE
                                        End If
                                        ' flip the shared edge of the two triangles
                                        nextEdge.TargetVertex = oppositeOwn
                                        ' Rewiring makes nextEdge run from the far vertex to the
                                        ' inserted vertex, forming the triangle far, new, apex.
                                        ' twinEdge runs the other way, forming new, far, edgeEnd.
                                        ' Each triangle object keeps its identity, and only the
                                        ' half-edge that moved to it gets its triangle reference
                                        ' updated.
                                        nextEdge.nextHE = edgeA2
                                        edgeA2.nextHE = edgeB1
                                        edgeB1.nextHE = nextEdge
                                        edgeB1.triangle = leftTriangle
                                        leftTriangle.Edge = nextEdge
                                        twinEdge.TargetVertex = oppositeTwin
                                        twinEdge.nextHE = edgeB2
                                        edgeB2.nextHE = edgeA1
                                        edgeA1.nextHE = twinEdge
                                        edgeA1.triangle = rightTriangle
                                        rightTriangle.Edge = edgeA1
                                    Else
                                        currentEdge = nextEdge.nextHE.twinHE
                                        If currentEdge Is firstEdge Then
                                            loopDone = True
                                        End If
                                    End If
                                End If
                            Loop
                            ' After the local flips, the walk resumes from the inserted vertex.
                            fromVertex = _vList(_vList.Count - 1)
                        End If
                    End If

                    ' Rebuild the starting wedge around the current fromVertex for the next leg of
                    ' the walk.
                    startLeft = fromVertex.Edge.twinHE
                    startRight = fromVertex.Edge.nextHE
                    leftEdge = startLeft
                    rightEdge = startRight
                    found = False
                Loop
                Return 1
            Catch ex As Exception
                ' Any exception ends the walk with -99 after showing the exception text together
                ' with NativeMethods.GetErrorInfo.
                msg = ResourceLoader.GetString(62936) & ex.Message & NativeMethods.GetErrorInfo()
                caption = ResourceLoader.GetString(197776)
                showLink = False
                DialogHelper.ShowMessageWithLink(msg, caption, showLink)
                Return -99
            End Try
        End Function

        ''' <summary>
        ''' Intersects the infinite line startVertex to endPoint with the line of edge, which runs
        ''' from twinHE's target to edge's target, so the edge must have a twin. Z is interpolated
        ''' along the first line and narrowed to Single. If the lines are parallel, param stays 0
        ''' and the start point itself comes back; an exception returns Nothing.
        ''' </summary>
        Private Function LineIntersection(ByRef startVertex As clsVertex, ByRef endPoint As clsPoint, ByRef edge As clsHEdge) As clsPoint
            Dim param As Double = 0
            Try
                Dim dx, dy, edgeDx, edgeDy, denom, offX, offY As Double
                dx = endPoint.x - startVertex.X
                dy = endPoint.y - startVertex.Y
                edgeDx = _vList(edge.TargetVertex - 1).X - _vList(edge.twinHE.TargetVertex - 1).X
                edgeDy = _vList(edge.TargetVertex - 1).Y - _vList(edge.twinHE.TargetVertex - 1).Y
                denom = dy * edgeDx - dx * edgeDy
                offX = startVertex.X - _vList(edge.TargetVertex - 1).X
                offY = startVertex.Y - _vList(edge.TargetVertex - 1).Y
                ' A zero denominator means parallel lines; only a debug message is printed.
                If denom = 0 Then
                    Debug.Print(ResourceLoader.GetString(197844))
                Else
                    ' parameter of the intersection along the line
                    param = (edgeDy * offX - edgeDx * offY) / denom
                End If
                ' calculation of intersection point coordinates
                Dim x, y As Double
                Dim z As Single
                ' Example: start (0,0), end (10,0), edge from (5,-1) to (5,1). Then dx=10, dy=0,
                ' edgeDx=0, edgeDy=2, denom=-20, offX=-5, offY=-1, param=(2*-5-0)/-20=0.5, giving
                ' the point (5,0).
                x = startVertex.X + param * (endPoint.x - startVertex.X)
                y = startVertex.Y + param * (endPoint.y - startVertex.Y)
                z = CSng(startVertex.Z + param * (endPoint.z - startVertex.Z))
                Return New clsPoint(x, y, z)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Intersects the infinite line lineStart to lineEnd with the segment segStart to segEnd
        ''' and clamps the result to the segment's end points. It returns Nothing when the lines are
        ''' parallel or on an exception, and Z is always NoDataZ.
        ''' </summary>
        Private Function ClosestPointOnSegment(ByVal segStart As clsPoint, ByVal segEnd As clsPoint, ByVal lineStart As clsPoint, ByVal lineEnd As clsPoint) As clsPoint
            Dim xInter As Double = 0
            Dim yInter As Double = 0
            Try
                Dim denom As Double = (lineEnd.y - lineStart.y) * (segEnd.x - segStart.x) - (lineEnd.x - lineStart.x) * (segEnd.y - segStart.y)
                ' Check whether the lines (not segments) intersect
                If (Abs(denom) < [Double].Epsilon) Then
                    Return Nothing
                End If

                ' long_segment is the position of the crossing along segStart to segEnd. Example:
                ' segment (0,0)-(4,0) with line (1,-1)-(1,1) gives denom 8 and long_num 2, so 0.25
                ' and the point (1,0); a line at x=6 gives 1.5 and clamps to (4,0).
                Dim long_num As Double = ((lineEnd.x - lineStart.x) * (segStart.y - lineStart.y) - (lineEnd.y - lineStart.y) * (segStart.x - lineStart.x))
                Dim line_num As Double = ((segEnd.x - segStart.x) * (segStart.y - lineStart.y)) - ((segEnd.y - segStart.y) * (segStart.x - lineStart.x))
                Dim long_segment As Double = long_num / denom
                Dim line_segment As Double = line_num / denom
                ' If long_segment is between 0 and 1 the intersection lies on the first segment,
                ' otherwise the nearer end point of the first segment is taken.
                If (long_segment > 0.0 And long_segment < 1.0) Then
                    'intersection on segment
                    xInter = segStart.x + long_segment * (segEnd.x - segStart.x)
                    yInter = segStart.y + long_segment * (segEnd.y - segStart.y)
                ElseIf (long_segment <= 0.0) Then
                    'intersection is before the segment start
                    xInter = segStart.x
                    yInter = segStart.y
                ElseIf (long_segment >= 1.0) Then
                    'intersection is after the segment end
                    xInter = segEnd.x
                    yInter = segEnd.y
                End If
                ' Exactly 0 or 1 falls into the clamping branches, which give the same end points
                ' interpolation would.
                Return New clsPoint(xInter, yInter, NoDataZ)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Intersects segment lineStart to lineEnd with edge's segment and returns the point only
        ''' when both parameters lie in [0,1], end points included. A hit within _epsilon of an edge
        ''' end snaps to that vertex and returns it through hitVertex; an interior hit sets
        ''' hitVertex to Nothing. On parallel lines, misses or exceptions it returns Nothing and
        ''' leaves hitVertex untouched.
        ''' </summary>
        Private Function FindEdgeIntersection(ByVal lineStart As clsPoint, ByVal lineEnd As clsPoint, ByRef edge As clsHEdge, ByRef hitVertex As clsVertex) As clsPoint
            Dim edgeStart, edgeEnd As clsVertex
            Dim inV As clsVertex = Nothing
            Dim a, b As Double
            Dim r As clsPoint

            Dim denom As Double
            Dim long_num As Double
            Dim edge_num As Double
            Dim long_segment As Double
            Dim edge_segment As Double
            Dim inPoint As clsPoint = Nothing
            Try
                ' The edge's start is read through nextHE.nextHE rather than twinHE, so hull edges
                ' without a twin work too, given triangles of three half-edges.
                edgeStart = _vList(edge.nextHE.nextHE.TargetVertex - 1)
                edgeEnd = _vList(edge.TargetVertex - 1)
                denom = (edgeEnd.Y - edgeStart.Y) * (lineEnd.x - lineStart.x) - (edgeEnd.X - edgeStart.X) * (lineEnd.y - lineStart.y)
                ' Check whether the lines (not segments) intersect
                If (Abs(denom) < [Double].Epsilon) Then
                    Return Nothing
                End If
                ' long_segment is the position along the input line and edge_segment the position
                ' along the edge. Example: line (0,0)-(2,2) and edge (0,2)-(2,0) give denom -8,
                ' and both numerators -4, so both are 0.5 and the hit is (1,1).
                long_num = (edgeEnd.X - edgeStart.X) * (lineStart.y - edgeStart.Y) - (edgeEnd.Y - edgeStart.Y) * (lineStart.x - edgeStart.X)
                edge_num = (lineEnd.x - lineStart.x) * (lineStart.y - edgeStart.Y) - (lineEnd.y - lineStart.y) * (lineStart.x - edgeStart.X)
                long_segment = long_num / denom
                edge_segment = edge_num / denom
                ' long_segment is the position along the line; edge_segment is the position along
                ' the edge.
                If (long_segment >= 0.0 And long_segment <= 1.0) Then
                    If (edge_segment >= 0.0 And edge_segment <= 1.0) Then
                        a = edgeStart.X + edge_segment * (edgeEnd.X - edgeStart.X)
                        b = edgeStart.Y + edge_segment * (edgeEnd.Y - edgeStart.Y)
                        If ((Abs(edgeStart.X - a) < _epsilon And Abs(edgeStart.Y - b) < _epsilon)) Then
                            inV = edgeStart
                            inPoint = New clsPoint(edgeStart.X, edgeStart.Y, edgeStart.Z)
                        ElseIf ((Abs(edgeEnd.X - a) < _epsilon And Abs(edgeEnd.Y - b) < _epsilon)) Then
                            inV = edgeEnd
                            inPoint = New clsPoint(edgeEnd.X, edgeEnd.Y, edgeEnd.Z)
                        Else
                            ' An interior hit takes its Z from the edge via InterpolateEdgeZ
                            ' rather than from the input line.
                            Dim intersectionZVal As Single = InterpolateEdgeZ(edge, a, b)
                            inPoint = New clsPoint(a, b, intersectionZVal)
                        End If
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
                hitVertex = inV
                r = inPoint
                Return r
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Z component of the 2D cross product of (x1,y1) and (x2,y2); for example (1,0) and (0,1)
        ''' give 1, and swapping them gives -1.
        ''' </summary>
        Private Function CrossProduct(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
            Try
                Return x1 * y2 - x2 * y1
            Catch ex As Exception
                Return 0.0
            End Try
        End Function

        ''' <summary>
        ''' Decides the ring's winding from the turn at its topmost vertex, where the turn sign
        ''' matches the polygon's orientation. Returns True only when OrientationSign is -1; 0 or 1
        ''' give False, as does an exception, including on an empty ring.
        ''' </summary>
        Private Function OrientRing(ByRef ring As List(Of clsVertex)) As Boolean
            Try
                Dim prev_y As Double = ring(0).Y
                Dim v1 As Integer = 0
                ' Strict > keeps the first vertex reached at the maximum Y.
                For v2 As Integer = 1 To ring.Count - 1
                    If ring(v2).Y > prev_y Then
                        v1 = v2
                        prev_y = ring(v2).Y
                    End If
                Next
                Dim v3 As Integer = v1 - 1
                If v3 < 0 Then v3 = ring.Count - 1
                Dim v4 As Integer = v1 + 1
                If v4 > ring.Count - 1 Then v4 = 0
                ' When both neighbours are level with the top vertex, the next neighbour moves
                ' forward until its Y differs or it wraps round to the previous neighbour, so the
                ' turn is not measured along a flat run.
                If ring(v3).Y = ring(v1).Y And ring(v4).Y = ring(v1).Y Then
                    Do
                        v4 = v4 + 1
                        If v4 > ring.Count - 1 Then v4 = 0
                    Loop While ring(v1).Y = ring(v4).Y And (v4 <> v3)
                End If
                Dim res_det As Integer = OrientationSign(ring(v3), ring(v1), ring(v4))
                If res_det = -1 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same topmost-vertex test for a ring of clsPoint, but it skips level neighbours in both
        ''' directions. It returns False only when the sign is 1, so a collinear result of 0 gives
        ''' True here, unlike OrientRing.
        ''' </summary>
        Private Function OrientPointRing(ByRef ring As List(Of clsPoint)) As Boolean
            Try
                Dim prev_y As Double = ring(0).y
                Dim v1 As Integer = 0
                For v2 As Integer = 1 To ring.Count - 1
                    If ring(v2).y > prev_y Then
                        v1 = v2
                        prev_y = ring(v2).y
                    End If
                Next
                Dim v3 As Integer = v1
                Do
                    v3 = v3 - 1
                    If v3 < 0 Then v3 = ring.Count - 1
                Loop While (ring(v1).y = ring(v3).y) And (v3 <> v1)
                Dim v4 As Integer = v1
                Do
                    v4 = (v4 + 1) Mod ring.Count
                Loop While (ring(v1).y = ring(v4).y) And (v4 <> v1)
                ' When every other point shares the top Y, both searches can land on the same
                ' index, so v4 steps back one to get two distinct neighbours where possible.
                If v3 = v4 Then
                    v4 = v4 - 1
                    If v4 < 0 Then v4 = ring.Count - 1
                End If
                Dim res_det As Integer = OrientationSign(ring(v3), ring(v1), ring(v4))
                If res_det = 1 Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Passes detSign the vectors p1 to p2 and p2 to p3, so the result is the turn direction at
        ''' p2. If an exception is caught, the function falls off its end and returns 0, the Integer
        ''' default.
        ''' </summary>
        Friend Function OrientationSign(ByRef p1 As clsVertex, ByRef p2 As clsVertex, ByRef p3 As clsVertex) As Integer
            Try
                Dim x1 As Double = p2.X - p1.X
                Dim x2 As Double = p2.Y - p1.Y
                Dim x3 As Double = p3.X - p2.X
                Dim x4 As Double = p3.Y - p2.Y
                Return Algorithms.detSign(x1, x2, x3, x4)
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' clsPoint overload with the same arithmetic and the same fall-through to 0 on an
        ''' exception.
        ''' </summary>
        Friend Function OrientationSign(ByRef p1 As clsPoint, ByRef p2 As clsPoint, ByRef p3 As clsPoint) As Integer
            Try
                Dim x1 As Double = p2.x - p1.x
                Dim x2 As Double = p2.y - p1.y
                Dim x3 As Double = p3.x - p2.x
                Dim x4 As Double = p3.y - p2.y
                Return Algorithms.detSign(x1, x2, x3, x4)
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Point-in-polygon test by crossing count, using the half-edges as a closed ring in order.
        ''' It counts edges that pass strictly below the point at its X, and an odd count means
        ''' inside. Example: square (0,0),(4,0),(4,4),(0,4) and point (2,1): only the bottom edge
        ''' lies below, so h=1 and the result is True.
        ''' </summary>
        Private Function ContainsPoint(ByRef vertex As clsVertex, ByRef hedges As List(Of clsHEdge)) As Boolean
            Dim x, px, py As Double
            Dim py_smaller, py_larger As Boolean
            px = vertex.X
            py = vertex.Y
            Dim h As Integer = 0 'intersections with contour counter
            Dim xMin As Double
            Dim xMax As Double
            Dim ip1 As clsVertex
            Dim ip2 As clsVertex
            Try
                For index As Integer = 0 To hedges.Count - 1
                    Dim ptp1 As clsHEdge = hedges(index)
                    ip1 = _vList(ptp1.twinHE.TargetVertex - 1)
                    ip2 = _vList(ptp1.TargetVertex - 1)
                    ' Only edges whose X range strictly contains px take the main branch, so
                    ' vertical edges never reach the division below.
                    xMin = Min(ip1.X, ip2.X)
                    xMax = Max(ip1.X, ip2.X)
                    'If x within segment
                    If px > xMin And px < xMax Then
                        ' True when the whole edge lies below the point, so it is counted without
                        ' interpolation.
                        py_smaller = py > Max(ip1.Y, ip2.Y)
                        If py_smaller = True Then
                            h = h + 1
                            Continue For
                        End If
                        py_larger = py < Min(ip1.Y, ip2.Y)
                        If py_larger = True Then
                            Continue For
                        End If
                        ' Despite its name, x holds the edge's Y at px; the edge is counted when
                        ' that Y is below the point.
                        x = ip1.Y + (px - ip1.X) * (ip1.Y - ip2.Y) / (ip1.X - ip2.X)
                        If x < py Then h = h + 1
                    ElseIf px = ip2.X Then  'edge case: the ray passes through the edge vertex
                        ' The ray meets the edge's end vertex exactly. This counts as one crossing
                        ' only if the vertex is below the point and the previous and next vertices
                        ' lie on opposite sides of px, so a touching vertex adds nothing and a
                        ' crossing vertex is not counted twice.
                        If ip2.Y < py Then
                            If index < (hedges.Count - 1) Then
                                ' The following half-edge in the list, wrapping to the first,
                                ' supplies the X of the vertex after ip2, which assumes
                                ' consecutive edges share ends.
                                xMax = _vList(hedges(index + 1).TargetVertex - 1).X
                            Else
                                xMax = _vList(hedges(0).TargetVertex - 1).X
                            End If
                            If (px < xMax) And (px > ip1.X) Then
                                h = h + 1
                                Continue For
                            End If
                            If (px > xMax) And (px < ip1.X) Then
                                h = h + 1
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    End If
                Next

                ' An odd count means the point is inside; points exactly on the boundary can land
                ' either way.
                If h Mod 2 = 1 Then 'Point inside of polygon
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Namespace
