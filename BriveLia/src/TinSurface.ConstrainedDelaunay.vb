Partial Public Class TinSurface

    '****************************************************************************************************************************************
    'Constrained Delaunay triangulation
    '****************************************************************************************************************************************

    'Function walks from p1 towards q1 and collects the half edges of the segment p1-q1 into polyChainHeList
    'Edges crossed by the segment are split at the crossing point and the triangles around it are flipped
    'Return value 1 means success, 0 means error, -99 means an exception occurred
    Private Function CollectSegmentEdges _
                    (ByVal p1 As clsVertex, _
                     ByVal q1 As clsVertex, _
                     ByVal q2 As Integer, _
                     ByRef polyChainHeList As List(Of clsHEdge)) As Integer
        Dim arr1, arr2 As Double
        Dim visitedEdges As List(Of clsHEdge)
        Dim sameAngle As Boolean
        Dim prev2, next1 As clsHEdge
        Dim notVoid1, notVoid As Boolean
        Dim ret As Integer
        Dim triangulatedOK As Boolean = False
        sameAngle = False
        Dim curentTemp, currentTri As clsHEdge
        Dim x1, y1 As Double
        Dim reachedQ2 As Boolean = False

        currentTri = p1.he.twinHE
        curentTemp = p1.he.nextHE
        next1 = currentTri
        prev2 = curentTemp

        visitedEdges = New List(Of clsHEdge)

        x1 = p1.X
        y1 = p1.Y

        Dim deltaAlpha, dotProd As Double
        Dim x2, y2 As Double
        Dim x3, y3 As Double
        Dim x4, y4 As Double
        Dim vp3, vp4 As clsPoint
        Dim flipsDone As Boolean
        Dim m As clsHEdge
        Dim temp1 As clsHEdge
        Dim v3 As clsVertex
        Dim splitEdge As clsHEdge
        Dim temp2 As clsHEdge
        Dim t As clsTriangle
        Dim t1 As Integer
        Dim v As Double
        Dim i1 As Integer
        Dim sc As clsHEdge
        Dim t3 As Integer
        Dim ct As clsTriangle
        Dim t2 As Integer
        Dim kf, kfNext, mb, mbNext As clsHEdge

        Try
            'we need to take angle of the line containing segment p1-q1
            deltaAlpha = Math.Atan2(q1.Y - p1.Y, q1.X - p1.X)

            ' Each pass moves p1 forward along p1-q1, either to an existing vertex on the segment
            ' or to a newly inserted crossing vertex, until q1 is reached.
            Do

                ' Rotates the wedge next1/prev2 around p1 until q1 lies between them, using the
                ' sign of q1 against each edge.
                Do While Not reachedQ2

                    arr1 = OrientationPrecise(next1, q1.X, q1.Y)
                    arr2 = OrientationPrecise(prev2, q1.X, q1.Y)

                    notVoid = arr1 >= 0
                    notVoid1 = arr2 <= 0

                    If (notVoid And notVoid1) Then
                        reachedQ2 = True
                    ElseIf (notVoid And Not notVoid1) Then
                        next1 = prev2
                        prev2 = prev2.twinHE.nextHE
                    ElseIf (Not notVoid) Then
                        prev2 = next1
                        next1 = next1.nextHE.nextHE.twinHE
                    End If

                    'Condition for checking if triangles become identical by movement in one or both directions
                    If (Not reachedQ2 And next1 Is currentTri And prev2 Is curentTemp) Then
                        tCommon.ET_WriteLogEntry("clsTin.tinGetPolyChainTriangles() - trapped in a loop index out of range", tCommon.ET_GetVerString(), False)
                        Return 0
                    End If

                Loop

                'we are reached q2 point, so we compare the intersect value to zero
                If Math.Abs(arr1) = 0 Then
                    ' _vList is 1-based in DestinationVertex, so every lookup subtracts 1.
                    x2 = _vList(next1.DestinationVertex - 1).X
                    y2 = _vList(next1.DestinationVertex - 1).Y

                    'we reached end of poly line
                    If q1 Is _vList(next1.DestinationVertex - 1) Then
                        next1.index = q2
                        polyChainHeList.Add(next1)
                        visitedEdges.Add(next1)

                        triangulatedOK = True
                        GoTo cont1

                        'segment is not to be in polyChain more than once, returning error in order to stop triangulation
                    ElseIf (visitedEdges.Contains(next1) Or visitedEdges.Contains(next1.twinHE)) Then
                        tCommon.ET_WriteLogEntry("clsTin.tinGetPolyChainTriangles() - 2 vertices connected with 2 polyChain edges", tCommon.ET_GetVerString(), False)
                        Return 0
                    Else
                        'insert into polychain list
                        next1.index = q2
                        polyChainHeList.Add(next1)
                        visitedEdges.Add(next1)

                        p1 = _vList(next1.DestinationVertex - 1)
                        GoTo cont1
                    End If

                End If

                If (Math.Abs(arr2) = 0) Then
                    x3 = _vList(prev2.DestinationVertex - 1).X
                    y3 = _vList(prev2.DestinationVertex - 1).Y

                    'we reached end of poly line
                    If q1 Is _vList(prev2.DestinationVertex - 1) Then

                        prev2.index = q2
                        polyChainHeList.Add(prev2)
                        visitedEdges.Add(prev2)
                        triangulatedOK = True
                        GoTo cont1

                        'segment is not to be in polyChain more than once, returning error in order to stop triangulation
                    ElseIf (visitedEdges.Contains(prev2) Or visitedEdges.Contains(prev2.twinHE)) Then
                        tCommon.ET_WriteLogEntry("clsTin.tinGetPolyChainTriangles() - 2 vertices connected with 2 polyChain edges", tCommon.ET_GetVerString(), False)
                        Return 0
                    Else
                        'insert into polychain list
                        prev2.index = q2
                        polyChainHeList.Add(prev2)
                        visitedEdges.Add(prev2)

                        p1 = _vList(prev2.DestinationVertex - 1)
                        GoTo cont1
                    End If

                End If

                'Handling the cases when q points lie on a triangle edge( not on vertex , vertices are processed above)

                vp3 = New clsPoint(q1.X, q1.Y, q1.Z)

                ' The edge opposite p1 in the wedge triangle is the one the segment leaves
                ' through.
                vp4 = LineIntersection(p1, vp3, prev2.nextHE) 'Find segment intersecting the line of crossing segment

                x4 = _vList(next1.DestinationVertex - 1).X
                y4 = _vList(next1.DestinationVertex - 1).Y
                x3 = _vList(prev2.DestinationVertex - 1).X
                y3 = _vList(prev2.DestinationVertex - 1).Y

                sameAngle = False

                'If edge intersecting polychain angle is the same as polychain angle , then continue into the triangle - this is flipping prevention
                If Math.Abs(vp4.X - x4) < _epsilon And Math.Abs(vp4.Y - y4) < _epsilon Then

                    'reached the q1 , vertex
                    If q1 Is _vList(next1.DestinationVertex - 1) Then
                        next1.index = q2
                        polyChainHeList.Add(next1)
                        visitedEdges.Add(next1)

                        triangulatedOK = True
                        sameAngle = True
                        GoTo newTri
                    End If

                    dotProd = Math.Atan2(y4 - y1, x4 - x1)

                    ' The vertex is accepted only if its direction from the start point is within
                    ' 0.04 radians of the segment direction. Otherwise sameAngle stays False and
                    ' the edge is split at vp4 anyway.
                    If AngleDifference(deltaAlpha, dotProd) < 0.04 Then
                        'segment is not to be in polyChain more than once, returning error in order to stop triangulation
                        If (visitedEdges.Contains(next1) Or visitedEdges.Contains(next1.twinHE)) Then
                            tCommon.ET_WriteLogEntry("clsTin.tinGetPolyChainTriangles() - 2 vertices connected with 2 polyChain edges", tCommon.ET_GetVerString(), False)
                            Return 0
                        Else
                            next1.index = q2
                            polyChainHeList.Add(next1)
                            visitedEdges.Add(next1)
                            p1 = _vList(next1.DestinationVertex - 1)
                        End If
                        sameAngle = True

                    Else

                        sameAngle = False

                    End If

                ElseIf Math.Abs(vp4.X - x3) < _epsilon And Math.Abs(vp4.Y - y3) < _epsilon Then

                    If q1 Is _vList(prev2.DestinationVertex - 1) Then
                        prev2.index = q2
                        polyChainHeList.Add(prev2)
                        visitedEdges.Add(prev2)

                        triangulatedOK = True
                        sameAngle = True
                    Else

                        dotProd = Math.Atan2(y3 - y1, x3 - x1)

                        If AngleDifference(deltaAlpha, dotProd) < 0.04 Then

                            'segment is not to be in polyChain more than once, returning error in order to stop triangulation
                            If (visitedEdges.Contains(prev2) Or visitedEdges.Contains(prev2.twinHE)) Then
                                tCommon.ET_WriteLogEntry("clsTin.tinGetPolyChainTriangles() - 2 vertices connected with 2 polyChain edges", tCommon.ET_GetVerString(), False)
                                Return 0
                            Else
                                prev2.index = q2
                                polyChainHeList.Add(prev2)
                                visitedEdges.Add(prev2)
                                p1 = _vList(prev2.DestinationVertex - 1)
                            End If

                            sameAngle = True

                        Else

                            sameAngle = False

                        End If
                    End If
                End If
newTri:
                ' Once an existing vertex has been taken into the chain, no split is needed and
                ' the walk carries on from p1.
                If (sameAngle) Then GoTo cont1

                v3 = New clsVertex(vp4.X, vp4.Y, vp4.Z)

                'insert crossing point as vertex in tin
                splitEdge = prev2.nextHE
                m = SplitEdgeWithVertex(splitEdge, v3, q2, polyChainHeList)

                polyChainHeList.Add(m)
                visitedEdges.Add(m)

                'flipping the triangles around the inserted vertex
                flipsDone = False
                temp1 = _vList(_vList.Count - 1).he.twinHE
                m = temp1

                ' Walks the fan of triangles around the new vertex. temp1 moves on only when no
                ' flip happens, so after a flip the same position is tested again against its new
                ' opposite edge. The loop ends when temp1 comes back round to m.
                Do While Not flipsDone

                    temp2 = temp1.nextHE

                    ' Hull edges have no twin, so there is nothing to flip across.
                    If temp2.twinHE Is Nothing Then
                        temp1 = temp2.nextHE.twinHE
                        If temp1 Is m Then flipsDone = True
                        Continue Do
                    End If

                    'we are skipping triangle if something wrong
                    If (temp2.edgeType <> 0) Or (temp2.twinHE.edgeType <> 0) Then
                        temp1 = temp2.nextHE.twinHE
                        If temp1 Is m Then flipsDone = True
                        Continue Do
                    End If

                    If Not (temp2.index = 0) Or Not (temp2.twinHE.index = 0) Then
                        temp1 = temp2.nextHE.twinHE
                        If temp1 Is m Then flipsDone = True
                        Continue Do
                    End If

                    t = temp1.triangle
                    t3 = temp2.nextHE.nextHE.DestinationVertex
                    t1 = temp2.DestinationVertex
                    t2 = temp2.nextHE.DestinationVertex
                    sc = temp2.twinHE
                    ct = sc.triangle
                    ' i1 is the vertex across the shared edge temp2/sc, in the neighbouring
                    ' triangle ct.
                    i1 = temp2.twinHE.nextHE.DestinationVertex

                    v = InCirclePrecise(_vList(t3 - 1), _vList(t1 - 1), _vList(t2 - 1), _vList(i1 - 1))
                    If v < 0 Then 'do the flip
                        kf = temp2.nextHE
                        kfNext = kf.nextHE
                        mb = sc.nextHE
                        mbNext = mb.nextHE

                        'if vertices pointing to the flipped edges than we need to change
                        If _vList(temp2.DestinationVertex - 1).he Is temp2 Then
                            _vList(temp2.DestinationVertex - 1).he = temp2.nextHE.twinHE
                        End If

                        If _vList(sc.DestinationVertex - 1).he Is sc Then
                            _vList(sc.DestinationVertex - 1).he = sc.nextHE.twinHE
                        End If

                        ' The shared pair is turned so that it joins i1 and t2. The two cycles
                        ' become temp2-kfNext-mb and sc-mbNext-kf. kf and mb change triangle, and
                        ' t.he and ct.he are reset so that each triangle points into its own new
                        ' cycle.
                        temp2.DestinationVertex = t2

                        temp2.nextHE = kfNext
                        kfNext.nextHE = mb
                        mb.nextHE = temp2
                        mb.triangle = t
                        t.he = temp2

                        sc.DestinationVertex = i1
                        sc.nextHE = mbNext
                        mbNext.nextHE = kf
                        kf.nextHE = sc
                        kf.triangle = ct
                        ct.he = kf
                    Else
                        temp1 = temp2.nextHE.twinHE
                        If temp1 Is m Then flipsDone = True
                    End If
                Loop
                p1 = _vList(_vList.Count - 1)
cont1:
                'swap the halfedge links
                next1 = p1.he.twinHE
                prev2 = p1.he.nextHE
                currentTri = next1
                curentTemp = prev2
                reachedQ2 = False
            Loop Until triangulatedOK

            ' ret is 1 only when the outer loop ends with q1 reached. Early error exits return 0
            ' and exceptions give -99.
            ret = 1

        Catch e As Exception
            tCommon.ET_WriteLogEntry("clsTin.tinGetPolyChainTriangles " + e.Message + tCommon.ET_GetVerString(), tCommon.ET_GetVerString(), False)
            ret = -99
        End Try
        Return ret
    End Function


    'Function returns the intersection point of the line origin-target with the line of the given edge
    Private Function LineIntersection _
                     (ByRef origin As clsVertex, _
                      ByRef target As clsPoint, _
                      ByRef edge As clsHEdge) As clsPoint
        Try
            Dim p3 As clsPoint
            Dim uNum, uv, zt, vNum, td, x1, y1 As Double
            Dim z1 As Single
            Dim vt As Double
            ' The result is a point on the line origin-target at parameter vt. vt is not clamped,
            ' so the point can lie outside the segment. Example: origin (0,0), target (4,0), edge
            ' from (2,-1) to (2,1) gives uNum = -8 and vt = 0.5, so the point is (2,0).
            Dim du As Double = target.X - origin.X
            Dim dv As Double = target.Y - origin.Y
            vNum = _vList(edge.DestinationVertex - 1).X - _vList(edge.twinHE.DestinationVertex - 1).X
            td = _vList(edge.DestinationVertex - 1).Y - _vList(edge.twinHE.DestinationVertex - 1).Y
            uNum = dv * vNum - du * td

            'intersection of two lines
            uv = origin.X - _vList(edge.DestinationVertex - 1).X
            zt = origin.Y - _vList(edge.DestinationVertex - 1).Y
            ' For parallel lines uNum is 0, vt stays 0 and the origin itself comes back.
            If uNum <> 0 Then
                vt = (td * uv - vNum * zt) / uNum
            End If
            x1 = origin.X + vt * (target.X - origin.X)
            y1 = origin.Y + vt * (target.Y - origin.Y)
            ' Z is interpolated linearly along origin-target and narrowed to Single.
            z1 = CSng(origin.Z + vt * (target.Z - origin.Z))
            p3 = New clsPoint(x1, y1, z1)

            Return p3
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Function returns the intersection point of segment p1-q2 with the line p2-q1, clamped to the segment p1-q2
    Private Function SegmentIntersection(ByVal p1 As clsPoint, _
                                          ByVal q2 As clsPoint, _
                                          ByVal p2 As clsPoint, _
                                          ByVal q1 As clsPoint) As clsPoint
         Try

             Dim x1, y1 As Double

             Dim denom As Double = (q1.Y - p2.Y) * (q2.X - p1.X) - (q1.X - p2.X) * (q2.Y - p1.Y)

             'could not find any intersecting point
             If Math.Abs(denom) < Double.Epsilon Then
                 Return Nothing
             End If

             Dim uNum As Double = (q1.X - p2.X) * (p1.Y - p2.Y) - (q1.Y - p2.Y) * (p1.X - p2.X)
             Dim zNum As Double = (q2.X - p1.X) * (p1.Y - p2.Y) - (q2.Y - p1.Y) * (p1.X - p2.X)
             Dim uu As Double = uNum / denom
             Dim vv As Double = zNum / denom

             ' uu is the parameter along p1-q2. Values outside (0,1) are snapped to the nearer
             ' end, so a point is always returned unless the lines are parallel.
             If (uu > 0.0 And uu < 1.0) Then
                 x1 = p1.X + uu * (q2.X - p1.X)
                 y1 = p1.Y + uu * (q2.Y - p1.Y)
             ElseIf (uu <= 0.0) Then
                 x1 = p1.X
                 y1 = p1.Y
             ElseIf (uu >= 1.0) Then
                 x1 = q2.X
                 y1 = q2.Y
             End If

             ' Z is not interpolated here; every result carries DefaultZ.
             Return New clsPoint(x1, y1, DefaultZ)

         Catch e As Exception
             Return Nothing
         End Try
    End Function

    'Function returns the intersection point of segment q1-q2 with the current half edge
    'updates also the reference to the vertex the point snapped to (Nothing if it did not snap)
    Private Function EdgeIntersectionPoint _
                    (ByVal q1 As clsPoint, _
                     ByVal q2 As clsPoint, _
                     ByRef curTemp As clsHEdge, _
                     ByRef v1 As clsVertex) As clsPoint
        Dim ip2, ip3 As clsVertex
        Dim alfa, alfabeta As Double
        Dim snapVertex As clsVertex = Nothing
        Try
            ' In a triangle cycle the destination of nextHE.nextHE is the origin of curTemp, so
            ' ip2-ip3 is curTemp from tail to head.
            ip2 = _vList(curTemp.nextHE.nextHE.DestinationVertex - 1)
            ip3 = _vList(curTemp.DestinationVertex - 1)

            Dim result As clsPoint
            Dim nDblZ As Single

            'intersection of two segments:
            '1st ip2-ip3
            '2nd q1-q2
            Dim det As Double = (ip3.Y - ip2.Y) * (q2.X - q1.X) - (ip3.X - ip2.X) * (q2.Y - q1.Y)
            If Math.Abs(det) < Double.Epsilon Then
                Return Nothing
            End If
            Dim k11 As Double = (ip3.X - ip2.X) * (q1.Y - ip2.Y) - (ip3.Y - ip2.Y) * (q1.X - ip2.X)
            Dim k22 As Double = (q2.X - q1.X) * (q1.Y - ip2.Y) - (q2.Y - q1.Y) * (q1.X - ip2.X)
            Dim k1 As Double = k11 / det
            Dim k2 As Double = k22 / det

            'we check intersection between triangle edge and segment q1-q2
            If k1 >= 0 And k1 <= 1 Then
                If k2 >= 0 And k2 <= 1 Then
                    alfa = ip2.X + k2 * (ip3.X - ip2.X)
                    alfabeta = ip2.Y + k2 * (ip3.Y - ip2.Y)

                    'if we got anywhere near an existing vertex than stick to it
                    If Math.Abs(ip2.X - alfa) < _epsilon And Math.Abs(ip2.Y - alfabeta) < _epsilon Then
                        snapVertex = ip2
                        result = New clsPoint(ip2.X, ip2.Y, ip2.Z)
                    ElseIf Math.Abs(ip3.X - alfa) < _epsilon And Math.Abs(ip3.Y - alfabeta) < _epsilon Then
                        snapVertex = ip3
                        result = New clsPoint(ip3.X, ip3.Y, ip3.Z)
                    Else
                        'calculate actual z  = interpolate z value in the plane
                        nDblZ = InterpolateEdgeZ(curTemp, alfa, alfabeta)
                        result = New clsPoint(alfa, alfabeta, nDblZ)
                    End If
                Else
                    'segment not intersecting triangle edge
                    Return Nothing
                End If
            Else
                'segment not intersecting triangle edge
                Return Nothing
            End If

            ' v1 is written only on success, so when Nothing is returned the caller's v1 keeps its
            ' old value.
            v1 = snapVertex
            Return result

        Catch e As Exception
            Return Nothing
        End Try
    End Function

    Private Function Cross(ByVal x As Double, _
                           ByVal y As Double, _
                           ByVal vx As Double, _
                           ByVal vy As Double) As Double
        Try
            ' 2D cross product of (x,y) and (vx,vy). Example: (1,0) and (0,1) give 1.
            Return x * vy - vx * y
        Catch e As Exception
            Return 0
        End Try
    End Function

    'Function returns true if the ring of vertices is in clockwise order
    Private Function CheckRingOrientation(ByRef pList As List(Of clsVertex)) As Boolean
        Try

            Dim c As Integer
            Dim k, i, minimum As Integer
            Dim yMin As Double
            Dim p As clsVertex

            Dim area As Integer

            ' Obtain the index of the vertex with the largest y
            ' it is guaranteed that pList( minimum ) be a convex
            ' hull vertex
            yMin = pList(0).Y
            minimum = 0
            For i = 1 To pList.Count - 1
                p = pList(i)
                If (p.Y > yMin) Then
                    minimum = i
                    yMin = p.Y
                End If
            Next

            k = minimum - 1
            If (k < 0) Then k = pList.Count - 1
            c = minimum + 1
            If (c > (pList.Count - 1)) Then c = 0
            ' If both neighbours share the top Y, c moves forward until it finds a different Y or
            ' reaches k, so the turn is not taken across a flat run.
            If (pList(k).Y = pList(minimum).Y And _
                pList(c).Y = pList(minimum).Y) Then
                Do
                    c += 1
                    If (c > (pList.Count - 1)) Then c = 0
                Loop While (pList(minimum).Y = pList(c).Y And (c <> k))
            End If
            'Obtain the orientation of the triangle defined among the
            'previous-extreme-next vertices
            area = ringOrientation(pList(k), pList(minimum), pList(c))
            ' Only -1 counts as clockwise. A collinear result of 0, or an empty list caught as an
            ' exception, returns False.
            If (area = -1) Then
                Return True 'CH its in CW
            Else
                Return False 'CH its in CCW
            End If

        Catch e As Exception
            Return False
        End Try
    End Function

    'Function returns true if the ring of points is not in counter clockwise order
    Private Function CheckPointRingOrientation(ByRef pList As List(Of clsPoint)) As Boolean
        Try

            Dim c As Integer
            Dim k, i, minimum As Integer
            Dim yMin As Double
            Dim p As clsPoint

            Dim area As Integer

            ' Obtain the index of the point with the largest y
            ' it is guaranteed that pList( minimum ) be a convex
            ' hull vertex
            yMin = pList(0).Y
            minimum = 0
            For i = 1 To pList.Count - 1
                p = pList(i)
                If (p.Y > yMin) Then
                    minimum = i
                    yMin = p.Y
                End If
            Next

            'previous point with a different y
            k = minimum
            Do
                k -= 1
                If (k < 0) Then k = pList.Count - 1
            Loop While (pList(minimum).Y = pList(k).Y And (k <> minimum))

            'next point with a different y
            c = minimum
            Do
                c = (c + 1) Mod pList.Count
            Loop While (pList(minimum).Y = pList(c).Y And (c <> minimum))

            ' When both searches stop on the same point, c is stepped back one so that the
            ' triangle still has three entries.
            If (k = c) Then
                c -= 1
                If (c < 0) Then c = pList.Count - 1
            End If

            'Obtain the orientation of the triangle defined among the
            'previous-extreme-next points
            area = pntRingOrientation(pList(k), pList(minimum), pList(c))
            ' Any result other than +1, including collinear 0, is reported as True.
            If area = 1 Then
                Return False 'CH its in CCW
            Else
                Return True
            End If

        Catch e As Exception
            Return False
        End Try
    End Function

    Public Function ringOrientation(ByRef p1 As clsVertex, ByRef p2 As clsVertex, ByRef q As clsVertex) As Integer
        Try
            ' Edge vectors p1->p2 and p2->q, passed to Algorithms.detSign. Its sign gives the turn
            ' direction at p2.
            Dim c11 As Double = p2.X - p1.X
            Dim c21 As Double
            Dim c12 As Double = p2.Y - p1.Y
            c21 = q.X - p2.X
            Dim c22 As Double = q.Y - p2.Y
            Return Algorithms.detSign(c11, c12, c21, c22)
        Catch e As Exception
            Return 0
        End Try
    End Function

    Public Function pntRingOrientation(ByRef p1 As clsPoint, ByRef p2 As clsPoint, ByRef q As clsPoint) As Integer
        Try
            Dim c11 As Double = p2.X - p1.X
            Dim c21 As Double
            Dim c12 As Double = p2.Y - p1.Y
            c21 = q.X - p2.X
            Dim c22 As Double = q.Y - p2.Y
            Return Algorithms.detSign(c11, c12, c21, c22)
        Catch e As Exception
            Return 0
        End Try
    End Function

    'Function returns true if the vertex lies inside the polygon given by its half edges
    Private Function ContainsPoint(ByRef ip As clsVertex, ByRef p As List(Of clsHEdge)) As Boolean
        Dim xt As Double = ip.X
        Dim yt As Double = ip.Y
        Try

            Dim minX As Double
            Dim minY As Double
            Dim maxX As Double
            Dim maxY As Double

            Dim t As Boolean
            Dim vertP As clsVertex
            Dim minVp1 As clsVertex
            Dim maxVp2 As clsVertex

            minX = Double.MaxValue
            maxX = Double.MinValue
            minY = Double.MaxValue
            maxY = Double.MinValue

            ' The bounding box uses edge destinations only. For a closed ring of half edges that
            ' covers every vertex. An empty list leaves minX at MaxValue, so the result is False.
            For i As Integer = 0 To p.Count - 1
                vertP = _vList(p(i).DestinationVertex - 1)
                minX = Math.Min(minX, vertP.X)
                maxX = Math.Max(maxX, vertP.X)
                minY = Math.Min(minY, vertP.Y)
                maxY = Math.Max(maxY, vertP.Y)
            Next

            'outside of the bounding box
            If xt < minX Or xt > maxX Then Return False
            If yt < minY Or yt > maxY Then Return False

            t = False
            For ij As Integer = 0 To p.Count - 1
                'intersection with triangle edge and test ray
                minVp1 = _vList(p(ij).twinHE.DestinationVertex - 1)
                maxVp2 = _vList(p(ij).DestinationVertex - 1)

                'this test is used to check if the test ray crosses the current edge
                If (maxVp2.Y < yt And minVp1.Y >= yt) Or (minVp1.Y < yt And maxVp2.Y >= yt) Then
                    ' Even-odd rule with a ray toward -X: each crossing left of the point flips t.
                    If maxVp2.X + (yt - maxVp2.Y) / (minVp1.Y - maxVp2.Y) * (minVp1.X - maxVp2.X) < xt Then
                        t = Not t
                    End If
                End If
            Next

            ' If an exception is caught, the function falls through and returns the default False.
            Return t

        Catch e As Exception
        End Try
    End Function

End Class
