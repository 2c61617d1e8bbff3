' Works on a half-edge triangulation held in _vList and _tList, where a half-edge's
' DestinationVertex is a 1-based vertex id, so every vertex lookup reads _vList(id - 1).
' CollectLongEdges peels triangles off from the outer fans by repeatedly cutting the longest edge
' above a length limit, marking each removed triangle with inDA = -1 and each cut edge with
' edgeType 4. TraceHalfEdgeLoop and GetEdgeMidpoints then walk rings of half-edges, reading and
' rewriting those same edgeType and inDA marks. LocateElement and InsertVertex act on the
' triangle, half-edge or vertex that LocatePoint returns and keep _lastTriangle current.
' CollectNeighbourPoints walks a segment across triangles collecting its edge crossings, and
' SplitTriangle replaces one triangle with three around a new vertex.
Option Strict Off
Option Explicit On

Partial Public Class TinSurface

    ''' <summary>
    ''' Runs in two phases. First, for the vertices at _vList indexes 4 to 7, it rotates through
    ''' each fan and queues every edge opposite the fan's centre that has edgeType 0, both ends with
    ''' id 9 or more, and length above S_MAX_EDGE_LENGTH. Second, it keeps taking the longest queued
    ''' edge, cuts it, and queues qualifying edges of the triangle behind it, so removal spreads
    ''' inward only across long edges. Any exception is swallowed and leaves the marks made so far.
    ''' </summary>
    Private Sub CollectLongEdges(ByVal S_MAX_EDGE_LENGTH As Double)

        'S_MAX_EDGE_LENGTH=maximum length of streaming edges
        Dim outsideDTS As Boolean
        Dim elh As New List(Of clsHEdge)
        ' Queue of candidate edges, kept sorted by edgeLength in descending order so item 0 is
        ' always the longest.
        Dim elHSort As New List(Of clsEdge)
        Dim elen As Double

        outsideDTS = False

        Try
            Dim firstHE_GID As clsHEdge
            Dim hedge As clsHEdge
            Dim le As clsEdge
            Dim hedgeFromList As clsHEdge

            For GID As Integer = 4 To 7
                firstHE_GID = _vList(GID).he
                ' Each step hedge.twinHE.nextHE gives the next half-edge starting at the same
                ' point as hedge, so the loop turns through one fan of triangles and hedge.nextHE
                ' is the edge facing that point.
                hedge = firstHE_GID.nextHE
                outsideDTS = False
                Do Until (outsideDTS)

                    ' Both ends of hedge.nextHE must have id 9 or more; an edge touching any lower
                    ' id is never queued.
                    If (hedge.nextHE.DestinationVertex >= 9 And hedge.DestinationVertex >= 9) Then
                        If (hedge.nextHE.edgeType = 0) Then
                            hedgeFromList = hedge.nextHE
                            elen = hedgeFromList.edgeLength(_vList)
                            If (elen > S_MAX_EDGE_LENGTH) Then
                                le = New clsEdge(hedgeFromList)
                                le.edgeLength = elen
                                Dim inserted As Boolean = False
                                ' Insertion sort: le goes before the first strictly shorter edge.
                                ' For queued lengths 12, 8, 5, a new 9 lands at index 1; a new 5
                                ' finds no shorter edge and is appended after the existing 5.
                                For i As Integer = 0 To elHSort.Count - 1
                                    If (le.edgeLength > elHSort.Item(i).edgeLength) Then
                                        elHSort.Insert(i, le)
                                        inserted = True
                                        Exit For
                                    End If
                                Next
                                If (inserted = False) Then
                                    elHSort.Add(le)
                                End If
                            End If
                        End If
                    End If

                    ' The rotation stops once hedge's twin is the starting half-edge, after one
                    ' full turn; the fan must close for the loop to end.
                    If (hedge.twinHE Is firstHE_GID) Then
                        outsideDTS = True
                    Else
                        hedge = hedge.twinHE.nextHE
                    End If
                Loop
            Next

            ' Each pass pops the longest edge; the triangle on its twin's side, beyond the edge
            ' from where it was found, gets inDA = -1, and both halves get edgeType 4.
            Do Until (elHSort.Count <= 0)
                Dim firstHE As clsHEdge
                Dim oppHEdge As clsHEdge
                firstHE = elHSort.Item(0).hEdge
                firstHE.twinHE.triangle.inDA = -1
                firstHE.edgeType = 4
                firstHE.twinHE.edgeType = 4

                elHSort.RemoveAt(0)
                ' The other two edges of the triangle just removed are tested by the same id,
                ' edgeType and length rules; edgeType 0 is required, so an edge already cut to
                ' type 4 is never queued again and the removal cannot flow back across a cut.
                oppHEdge = firstHE.twinHE.nextHE
                ' Here the ids checked are the edge's destination and its twin's destination,
                ' which are the edge's two ends.
                If (oppHEdge.DestinationVertex >= 9 And oppHEdge.twinHE.DestinationVertex >= 9) Then
                    If (oppHEdge.edgeType = 0) Then
                        elen = oppHEdge.edgeLength(_vList)

                        If (elen > S_MAX_EDGE_LENGTH) Then
                            Dim oppLE As clsEdge = New clsEdge(oppHEdge)
                            oppLE.edgeLength = elen
                            Dim inserted As Boolean = False
                            For i As Integer = 0 To elHSort.Count - 1
                                If (oppLE.edgeLength > elHSort.Item(i).edgeLength) Then
                                    elHSort.Insert(i, oppLE)
                                    inserted = True
                                    Exit For
                                End If
                            Next
                            If (inserted = False) Then
                                elHSort.Add(oppLE)
                            End If
                        End If
                    End If
                End If
                ' Same test for the third edge of that triangle.
                oppHEdge = firstHE.twinHE.nextHE.nextHE
                If (oppHEdge.DestinationVertex >= 9 And oppHEdge.twinHE.DestinationVertex >= 9) Then
                    If (oppHEdge.edgeType = 0) Then
                        elen = oppHEdge.edgeLength(_vList)

                        If (elen > S_MAX_EDGE_LENGTH) Then
                            Dim oppLE As clsEdge = New clsEdge(oppHEdge)
                            oppLE.edgeLength = elen
                            Dim inserted As Boolean = False
                            For i As Integer = 0 To elHSort.Count - 1
                                If (oppLE.edgeLength > elHSort.Item(i).edgeLength) Then
                                    elHSort.Insert(i, oppLE)
                                    inserted = True
                                    Exit For
                                End If
                            Next
                            If (inserted = False) Then
                                elHSort.Add(oppLE)
                            End If
                        End If
                    End If
                End If
            Loop

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Walks from firstHE around a ring of half-edges, returning the edges kept on the ring. An
    ''' unmarked edge whose twin's triangle has inDA above 0 is kept and the walk moves to its
    ''' nextHE. An unmarked edge whose twin's triangle has inDA 0 or below gets both halves marked
    ''' 1, the walk crosses into that triangle and sets its inDA to 1, so the traced region grows.
    ''' Edges already marked 1 are also crossed; edges with other marks are passed along nextHE. An
    ''' exception returns Nothing.
    ''' </summary>
    Private Function TraceHalfEdgeLoop(ByRef firstHE As clsHEdge, ByRef stopAt As Boolean) As List(Of clsHEdge)
        'works on next and prev edges of firstHE.
        'Marks all edges that give down area edges -> in use/bounding hole area
        Dim exit1 As Boolean
        Dim hEdge As clsHEdge
        Dim hEges As New List(Of clsHEdge)
        exit1 = False

        Try
            ' stopAt stays True only if no crossing happened, so False tells the caller that a
            ' triangle was pulled in or a marked edge was crossed.
            stopAt = True
            firstHE.edgeType = 1
            hEges.Add(firstHE)
            hEdge = firstHE.nextHE
            Do Until (exit1)
                If ((hEdge.edgeType = 0) And (hEdge.twinHE.edgeType = 0)) Then
                    If (hEdge.twinHE.triangle.inDA > 0) Then
                        hEdge.edgeType = 1
                        hEges.Add(hEdge)
                        hEdge = hEdge.nextHE
                    Else
                        'fix bad edges
                        hEdge.edgeType = 1
                        hEdge.twinHE.edgeType = 1
                        hEdge = hEdge.twinHE.nextHE
                        hEdge.triangle.inDA = 1
                        stopAt = False
                    End If
                ElseIf (hEdge.edgeType = 1) Then
                    hEdge = hEdge.twinHE.nextHE
                    stopAt = False
                Else
                    hEdge = hEdge.nextHE
                End If

                ' The walk ends only on reaching firstHE itself again; the objects are compared,
                ' not their positions.
                If (hEdge Is firstHE) Then
                    exit1 = True
                End If
            Loop

            TraceHalfEdgeLoop = hEges

        Catch ex As Exception
            TraceHalfEdgeLoop = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Performs the same ring walk and marking as TraceHalfEdgeLoop, but returns the midpoints of
    ''' the kept edges, with z set to 0, instead of the half-edges, and reports nothing about
    ''' crossings. An exception returns Nothing.
    ''' </summary>
    Private Function GetEdgeMidpoints(ByRef firstHE As clsHEdge) As List(Of clsPoint)
        'works on next and previous hEdges. marks all pts that give down area edges -> in use/bounding hole area
        Dim exit1 As Boolean
        Dim hEdge As clsHEdge
        Dim hPts As New List(Of clsPoint)
        Dim badHE As New List(Of clsTriangle)

        exit1 = False

        Try
            ' An edge's two ends are its DestinationVertex and its twin's DestinationVertex; for
            ' ends (0, 0) and (4, 2) the stored point is (2, 1, 0).
            Dim x As Double = (_vList(firstHE.DestinationVertex - 1).X + _vList(firstHE.twinHE.DestinationVertex - 1).X) / 2
            Dim y As Double = (_vList(firstHE.DestinationVertex - 1).Y + _vList(firstHE.twinHE.DestinationVertex - 1).Y) / 2
            hPts.Add(New clsPoint(x, y, 0))       'a point on the bounding edge

            firstHE.edgeType = 1
            hEdge = firstHE.nextHE
            Do Until (exit1)

                If ((hEdge.edgeType = 0) And (hEdge.twinHE.edgeType = 0)) Then
                    If (hEdge.twinHE.triangle.inDA > 0) Then
                        x = (_vList(hEdge.DestinationVertex - 1).X + _vList(hEdge.twinHE.DestinationVertex - 1).X) / 2
                        y = (_vList(hEdge.DestinationVertex - 1).Y + _vList(hEdge.twinHE.DestinationVertex - 1).Y) / 2
                        hPts.Add(New clsPoint(x, y, 0))       'a point on the bounding edge
                        hEdge.edgeType = 1
                        hEdge = hEdge.nextHE
                    Else
                        'fix bad edges
                        hEdge.edgeType = 1
                        hEdge.twinHE.edgeType = 1
                        hEdge = hEdge.twinHE.nextHE
                        hEdge.triangle.inDA = 1
                    End If
                ElseIf (hEdge.edgeType = 1) Then
                    hEdge = hEdge.twinHE.nextHE
                Else
                    hEdge = hEdge.nextHE
                End If

                If (hEdge Is firstHE) Then
                    exit1 = True
                End If
            Loop

            GetEdgeMidpoints = hPts

        Catch ex As Exception
            GetEdgeMidpoints = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Adds a point at (x, y, z) unless it lands on an existing vertex. LocatePoint decides the
    ''' case: inside a triangle goes to InsertPointInTriangle, on an edge goes to InsertPointOnEdge.
    ''' On an existing vertex, that vertex is returned unchanged, its z not updated, and
    ''' _lastTriangle becomes the triangle of its he. A failed insertion, any other LocatePoint
    ''' result or an exception gives Nothing; exceptions are also logged.
    ''' </summary>
    Private Function InsertVertex(ByVal x As Double, ByVal y As Double, ByVal z As Single) As clsVertex
        Dim bc As Boolean
        Dim hp As clsPoint = Nothing
        Dim v As clsVertex = Nothing
        Try
            hp = New clsPoint(x, y, z)
            Dim found As Object
            Dim firstT As clsTriangle
            Dim lastHE As clsHEdge
            Dim lastV As clsVertex
            found = LocatePoint(x, y)
            firstT = Nothing
            lastHE = Nothing
            lastV = Nothing

            If (TypeOf found Is clsTriangle) Then
                firstT = CType(found, clsTriangle)

                If (firstT Is Nothing = False) Then
                    bc = InsertPointInTriangle(hp, firstT)
                    If (bc = False) Then
                        Return Nothing
                    End If
                End If
                ' The new vertex is read as the last entry of _vList, the position where
                ' SplitTriangle appends its vertex.
                v = _vList(_vList.Count - 1)

            ElseIf (TypeOf found Is clsHEdge) Then
                lastHE = CType(found, clsHEdge)

                If (lastHE Is Nothing = False) Then
                    bc = InsertPointOnEdge(hp, lastHE)
                    If (bc = False) Then
                        Return Nothing
                    End If
                End If
                v = _vList(_vList.Count - 1)

            ElseIf (TypeOf found Is clsVertex) Then
                lastV = CType(found, clsVertex)

                _lastTriangle = lastV.he.triangle
                v = lastV

            Else
                Return Nothing
            End If

            InsertVertex = v
        Catch ex As Exception
            Call ET_WriteLogEntry("Error in addNewPoints: " + ex.Message + ET_GetVerString(), "MEMORY", False)
            InsertVertex = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Finds what lies under (x, y) without changing the mesh and returns that triangle, half-edge
    ''' or vertex, or Nothing. All three arguments are ByRef outputs: in a triangle or on an edge, z
    ''' is interpolated there and x, y are kept; on a vertex, x, y and z are all snapped to the
    ''' vertex. _lastTriangle becomes the found triangle, the edge's own triangle, or the triangle
    ''' of the vertex's he. Exceptions are logged and give Nothing.
    ''' </summary>
    Private Function LocateElement(ByRef x As Double, ByRef y As Double, ByRef z As Single) As Object
        Try
            Dim found As Object
            Dim firstT As clsTriangle
            Dim lastHE As clsHEdge
            Dim lastV As clsVertex

            found = LocatePoint(x, y)
            firstT = Nothing
            lastHE = Nothing
            lastV = Nothing

            If (TypeOf found Is clsTriangle) Then
                firstT = CType(found, clsTriangle)
                If (firstT IsNot Nothing) Then
                    z = InterpolateTriangleZ(firstT, x, y)
                    _lastTriangle = firstT
                    LocateElement = found
                Else
                    LocateElement = Nothing
                End If
            ElseIf (TypeOf found Is clsHEdge) Then
                lastHE = CType(found, clsHEdge)
                If (lastHE IsNot Nothing) Then
                    z = InterpolateEdgeZ(lastHE, x, y)
                    _lastTriangle = lastHE.triangle
                    LocateElement = found
                Else
                    LocateElement = Nothing
                End If
            ElseIf (TypeOf found Is clsVertex) Then
                lastV = CType(found, clsVertex)
                x = lastV.x
                y = lastV.y
                z = lastV.z
                _lastTriangle = lastV.he.triangle
                LocateElement = found
            Else
                LocateElement = Nothing
            End If
        Catch ex As Exception
            Call ET_WriteLogEntry("Error in addNewPoint: " + ex.Message + ET_GetVerString(), "MEMORY", False)
            LocateElement = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Walks from the element startLocation holding segStart toward element endLocation along the segment segStart to segEnd.
    ''' Returns the points where that segment crosses edges on the way. An empty list means endLocation
    ''' already touches the start element. Nothing means no crossing was found or an exception
    ''' occurred. endLocation is compared by reference, so it may be a triangle, half-edge or vertex.
    ''' </summary>
    Private Function CollectNeighbourPoints(ByRef segStart As clsPoint, ByRef segEnd As clsPoint, ByRef startLocation As Object, ByRef endLocation As Object) As List(Of clsPoint)
        Dim stopAt As Boolean
        Dim hTmp As clsHEdge
        Dim vlist As New List(Of clsPoint)
        Dim hp As clsPoint
        hp = Nothing
        Dim hitV As clsVertex
        Dim startHE As clsHEdge = Nothing
        Dim t As clsTriangle
        Dim vtx As clsVertex = Nothing
        hTmp = Nothing
        hitV = Nothing
        Dim hv1 As clsVertex = Nothing
        Dim hv2 As clsVertex = Nothing
        Dim hv3 As clsVertex = Nothing
        stopAt = False

        Try
            Dim doneIt As Boolean
            Dim p1 As clsPoint

            ' Starting inside a triangle, endLocation counts as touching when it is one of the
            ' three half-edges, any of their twins, or any corner vertex.
            If (TypeOf startLocation Is clsTriangle) Then
                t = CType(startLocation, clsTriangle)
                hTmp = t.he

                If (endLocation Is hTmp Or endLocation Is hTmp.nextHE Or endLocation Is hTmp.nextHE.nextHE) Then
                    Return vlist
                End If
                If (endLocation Is hTmp.twinHE Or endLocation Is hTmp.nextHE.twinHE Or endLocation Is hTmp.nextHE.nextHE.twinHE) Then
                    Return vlist
                End If

                hv1 = _vList(hTmp.DestinationVertex - 1)
                hv2 = _vList(hTmp.nextHE.DestinationVertex - 1)
                hv3 = _vList(hTmp.nextHE.nextHE.DestinationVertex - 1)
                If (endLocation Is hv1 Or endLocation Is hv2 Or endLocation Is hv3) Then
                    Return vlist
                End If

                ' hitV is cleared before the edge tests because the main walk below branches on
                ' whether it is set. The three edges are tried in ring order and the first
                ' crossing wins.
                hitV = Nothing
                hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)

                If (hp Is Nothing) Then
                    hTmp = hTmp.nextHE
                    hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)
                    If (hp Is Nothing) Then
                        hTmp = hTmp.nextHE
                        hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)
                    End If
                End If

            ElseIf (TypeOf startLocation Is clsHEdge) Then

                startHE = CType(startLocation, clsHEdge)

                ' Starting on a half-edge, both triangles beside it form the neighbourhood: the
                ' early returns cover those two triangles, all their half-edges with twins, and
                ' all four corner vertices.
                If (endLocation Is startHE.triangle Or endLocation Is startHE.twinHE.triangle) Then
                    Return vlist
                End If
                If (endLocation Is startHE.twinHE) Then
                    Return vlist
                End If
                If (endLocation Is startHE.nextHE Or endLocation Is startHE.nextHE.twinHE) Then
                    Return vlist
                End If
                If (endLocation Is startHE.nextHE.nextHE Or endLocation Is startHE.nextHE.nextHE.twinHE) Then
                    Return vlist
                End If
                If (endLocation Is startHE.twinHE.nextHE Or endLocation Is startHE.twinHE.nextHE.twinHE) Then
                    Return vlist
                End If
                If (endLocation Is startHE.twinHE.nextHE.nextHE Or endLocation Is startHE.twinHE.nextHE.nextHE.twinHE) Then
                    Return vlist
                End If

                hv1 = _vList(startHE.DestinationVertex - 1)
                hv2 = _vList(startHE.nextHE.DestinationVertex - 1)
                hv3 = _vList(startHE.nextHE.nextHE.DestinationVertex - 1)
                If (endLocation Is hv1 Or endLocation Is hv2 Or endLocation Is hv3) Then
                    Return vlist
                End If

                ' hv3 is reused for the far corner of the twin's triangle, the only vertex not on
                ' startHE's own triangle.
                hv3 = _vList(startHE.twinHE.nextHE.DestinationVertex - 1)
                If (endLocation Is hv3) Then
                    Return vlist
                End If

                hitV = Nothing
                ' startHE itself is not tested since the start point lies on it; the other two
                ' edges of its triangle are tried, then the other two edges of the twin's
                ' triangle.
                hTmp = startHE.nextHE
                hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)

                If (hp Is Nothing) Then
                    hTmp = hTmp.nextHE
                    hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)
                    If (hp Is Nothing) Then
                        hTmp = startHE.twinHE.nextHE
                        hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)
                        If (hp Is Nothing) Then
                            hTmp = hTmp.nextHE
                            hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)
                        End If
                    End If
                End If

            ElseIf (TypeOf startLocation Is clsVertex) Then

                vtx = CType(startLocation, clsVertex)
                ' With vtx.he ending at vtx, as SplitTriangle sets it for new vertices, hTmp is
                ' the edge facing vtx in one fan triangle; stepping by nextHE.twinHE.nextHE moves
                ' to the edge facing vtx in the next fan triangle, so each facing edge is tested
                ' once per turn.
                startHE = vtx.he.twinHE.nextHE
                hTmp = startHE
                ' From a vertex, the segment is tested from the vertex's own coordinates, not from
                ' segStart.
                p1 = New clsPoint(vtx.x, vtx.y, vtx.z)
                doneIt = False
                Do Until (doneIt)
                    If (endLocation Is hTmp.triangle) Then
                        Return vlist
                    End If
                    If (endLocation Is hTmp Or endLocation Is hTmp.twinHE) Then
                        Return vlist
                    End If
                    If (endLocation Is hTmp.nextHE Or endLocation Is hTmp.nextHE.twinHE) Then
                        Return vlist
                    End If
                    If (endLocation Is hTmp.nextHE.nextHE Or endLocation Is hTmp.nextHE.nextHE.twinHE) Then
                        Return vlist
                    End If

                    hv1 = _vList(hTmp.DestinationVertex - 1)
                    hv2 = _vList(hTmp.nextHE.nextHE.DestinationVertex - 1)
                    If (endLocation Is hv1 Or endLocation Is hv2) Then
                        Return vlist
                    End If

                    ' A crossing on a facing edge ends the search; a full turn back to startHE
                    ' without one returns Nothing.
                    hp = EdgeIntersectionPoint(p1, segEnd, hTmp, hitV)

                    If (hp Is Nothing) Then
                        hTmp = hTmp.nextHE.twinHE.nextHE
                    Else
                        doneIt = True
                    End If

                    If (doneIt = False And hTmp Is startHE) Then
                        'no point found
                        Return Nothing
                    End If
                Loop

            End If

            ' Nothing from the triangle or half-edge cases means none of the tested edges was
            ' crossed.
            If (hp Is Nothing) Then
                Return Nothing
            End If

            vlist.Add(hp)

            ' Each pass advances one step, across the last crossed edge or around the vertex the
            ' segment passed through; stopAt turns True once endLocation is part of the triangle
            ' or fan being entered.
            Do Until (stopAt)

                ' No vertex was hit, so the walk crosses the last edge and tests the two other
                ' edges of the next triangle, unless that triangle, its far corner or its edges
                ' are already endLocation.
                If (hitV Is Nothing) Then
                    If (endLocation Is hTmp.twinHE.triangle) Then
                        stopAt = True
                    ElseIf (endLocation Is _vList(hTmp.twinHE.nextHE.DestinationVertex - 1)) Then
                        stopAt = True
                    ElseIf (endLocation Is hTmp.twinHE.nextHE Or endLocation Is hTmp.twinHE.nextHE.twinHE) Then
                        stopAt = True
                    ElseIf (endLocation Is hTmp.twinHE.nextHE.nextHE Or endLocation Is hTmp.twinHE.nextHE.nextHE.twinHE) Then
                        stopAt = True
                    Else
                        ' Only two edges of the next triangle need testing, since the third is the
                        ' one just crossed.
                        hTmp = hTmp.twinHE.nextHE
                        hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)
                        If (hp Is Nothing) Then
                            hTmp = hTmp.nextHE
                            hp = EdgeIntersectionPoint(segStart, segEnd, hTmp, hitV)
                        End If
                    End If

                Else
                    ' A vertex hit switches to the same fan rotation as the vertex start, now
                    ' around hitV, testing from the vertex position p2 so the facing edge behind
                    ' the vertex, which the segment came through, is not matched again.
                    vtx = hitV
                    startHE = vtx.he.twinHE.nextHE
                    hTmp = startHE
                    Dim foundIt As Boolean
                    Dim p2 As clsPoint = New clsPoint(vtx.x, vtx.y, vtx.z)
                    foundIt = False
                    Do Until (foundIt)
                        If (endLocation Is hTmp.triangle) Then
                            stopAt = True
                            Exit Do
                        End If
                        If (endLocation Is hTmp Or endLocation Is hTmp.twinHE) Then
                            stopAt = True
                            Exit Do
                        End If
                        If (endLocation Is hTmp.nextHE Or endLocation Is hTmp.nextHE.twinHE) Then
                            stopAt = True
                            Exit Do
                        End If
                        If (endLocation Is hTmp.nextHE.nextHE Or endLocation Is hTmp.nextHE.nextHE.twinHE) Then
                            stopAt = True
                            Exit Do
                        End If

                        hv1 = _vList(hTmp.DestinationVertex - 1)
                        hv2 = _vList(hTmp.nextHE.nextHE.DestinationVertex - 1)
                        If (endLocation Is hv1 Or endLocation Is hv2) Then
                            stopAt = True
                            Exit Do
                        End If

                        hp = EdgeIntersectionPoint(p2, segEnd, hTmp, hitV)

                        If (hp Is Nothing) Then
                            hTmp = hTmp.nextHE.twinHE.nextHE
                        Else
                            foundIt = True
                        End If

                        ' Leaves the rotation after one full turn around the vertex, even if no
                        ' crossing was found.
                        If (hTmp Is startHE) Then
                            Exit Do
                        End If
                    Loop
                End If

                ' Points are added only while the walk continues, so the crossing already stored
                ' is not repeated when endLocation is reached.
                If (stopAt = False) Then
                    If (hp IsNot Nothing) Then
                        vlist.Add(hp)
                    End If
                End If
            Loop

            Return vlist

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Replaces triangle t with three triangles meeting at v: t keeps its first ring edge, and two
    ''' triangles appended to _tList take the second and third. v is appended to _vList and gets the
    ''' new count as its id. Both new triangles copy t's inDA, v's he is set to a half-edge ending
    ''' at v, and the last new triangle is returned; on an exception the error is logged and Nothing
    ''' is returned.
    ''' </summary>
    Private Function SplitTriangle(ByRef t As clsTriangle, ByRef v As clsVertex) As clsTriangle
        Try
            ' Add a vertex v to a triangle. t has to be the triangle that contains v
            ' We split the triangle abc into 3 triangles

            Dim abvh As clsHEdge = t.he
            Dim bch As clsHEdge = abvh.nextHE
            Dim cah As clsHEdge = bch.nextHE
            Dim i As Integer = t.inDA
            Dim nv As clsVertex = v
            'add new point to list and record the index to the newly created point
            _vList.Add(nv)
            ' Ids are 1-based: with 10 vertices before the Add, Count becomes 11, v's id is 11 and
            ' it sits at index 10, matching the id - 1 lookups elsewhere.
            Dim nv_Gid As Integer = _vList.Count             'nv_Gid is the new vGid

            ' Both triangles are appended first; every later Count - 2 and Count - 1 refers to
            ' them, so nothing else may be added to _tList before the method ends.
            _tList.Add(New clsTriangle)
            _tList.Add(New clsTriangle)

            ' Corners are named by where ring edges end: abvh ends at b, bch at c, cah at a. t
            ' becomes a, b, v; the Count - 2 triangle becomes b, c, v; the Count - 1 triangle
            ' becomes c, a, v.
            Dim avh As New clsHEdge(nv_Gid, abvh.nextHE.nextHE.DestinationVertex)
            Dim vbh As New clsHEdge(abvh.nextHE.nextHE.DestinationVertex, nv_Gid)


            ' avh runs from v to a and closes t's ring abvh, cvh, avh; its twin vbh belongs to the
            ' c, a, v triangle.
            avh.nextHE = abvh
            avh.twinHE = vbh
            avh.triangle = t

            Dim vch As New clsHEdge(nv_Gid, abvh.DestinationVertex)                        'vc from new point to point
            Dim cvh As New clsHEdge(abvh.DestinationVertex, nv_Gid)                        'cv

            cvh.nextHE = avh
            cvh.twinHE = vch
            cvh.triangle = t

            'split tri 2
            Dim vah As New clsHEdge(nv_Gid, bch.DestinationVertex)                           'va from new point to point
            Dim avh1 As New clsHEdge(bch.DestinationVertex, nv_Gid)                           'av

            ' vbh, vah and cah form the c, a, v ring; vch, bch and avh1 form the b, c, v ring.
            vbh.nextHE = vah
            vbh.twinHE = avh
            vbh.triangle = _tList.Item(_tList.Count - 1)

            vch.nextHE = bch
            vch.twinHE = cvh
            vch.triangle = _tList.Item(_tList.Count - 2)

            'split tri 3
            vah.nextHE = cah
            vah.twinHE = avh1
            vah.triangle = _tList.Item(_tList.Count - 1)

            avh1.nextHE = vch
            avh1.twinHE = vah
            avh1.triangle = _tList.Item(_tList.Count - 2)

            ' The original edges are relinked only after a was read through abvh.nextHE.nextHE
            ' above; relinking earlier would change that lookup.
            abvh.nextHE = cvh
            bch.nextHE = avh1
            cah.nextHE = vbh

            t.he = abvh

            _tList.Item(_tList.Count - 2).he = bch

            _tList.Item(_tList.Count - 1).he = cah

            ' Both new triangles inherit t's inDA, so the three parts carry the same area mark as
            ' the triangle they replace.
            _tList.Item(_tList.Count - 2).inDA = i
            _tList.Item(_tList.Count - 1).inDA = i

            ' abvh keeps t as its triangle while bch and cah move to the new ones; their twins are
            ' untouched, so neighbouring triangles need no change.
            bch.triangle = _tList.Item(_tList.Count - 2)
            cah.triangle = _tList.Item(_tList.Count - 1)

            _vList.Item(nv_Gid - 1).he = vbh

            SplitTriangle = _tList.Item(_tList.Count - 1)
        Catch ex As Exception
            Call ET_WriteLogEntry("Error in splitTriangle: " + ex.Message + ET_GetVerString(), "MEMORY", False)
            SplitTriangle = Nothing
        End Try


    End Function

End Class
