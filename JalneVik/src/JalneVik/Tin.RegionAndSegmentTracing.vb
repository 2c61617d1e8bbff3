Namespace JalneVik
Partial Public Class Tin
#Region "Class variables"

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Marks the edges that are longer than the given length, starting from the triangles around the starting vertices
    ''' </summary>
    ''' <param name="lengthLimit">edge length above which an edge is processed</param>
    ''' <remarks></remarks>
    Private Sub ProcessLongEdges(ByVal lengthLimit As Double)

        ' Only edges whose endpoint IDs are both 9 or more are queued, so edges touching the first
        ' eight _vList entries are never marked. The seeds are the vertices at list indexes 4 to
        ' 7. Any exception ends the pass with no message, and marks already made stay.
        Dim edgeAdd As Boolean
        Dim elList As New List(Of clsHEdge)
        ' pnList stays sorted by edgeLength, longest first. A new edge goes before the first
        ' strictly shorter entry, so equal lengths keep their arrival order: 9, 5, 2 plus a new 5
        ' gives 9, 5, 5, 2.
        Dim pnList As New List(Of clsEdge)
        Dim loopFlg As Boolean = False
        Try
            'put the long edges of every triangle in processed area in edgelist
            For c As Integer = 4 To 7
                Dim v As clsVertex = _vList(c)
                'for every vertex at the starting triangle
                Dim fhe As clsHEdge = v.Edge
                Dim the As clsHEdge = fhe.nextHE
                loopFlg = False
                Do Until loopFlg = True
                    If the.nextHE.TargetVertex >= 9 And the.TargetVertex >= 9 Then
                        ' Only type-0 edges are queued. Once an edge is taken, both halves are set
                        ' to 4 and no longer pass this test.
                        If the.nextHE.edgeType = 0 Then
                            'this must be done for the long edge in this iteration
                            Dim tthe = the.nextHE
                            Dim pnSq As Double = tthe.edgeLength(_vList)
                            ' lengthLimit is compared directly with the value edgeLength returns,
                            ' so it must be in that same measure.
                            If pnSq > lengthLimit Then
                                Dim pn As New clsEdge(tthe)
                                pn.edgeLength = pnSq
                                edgeAdd = False
                                For k = 0 To pnList.Count - 1
                                    If pn.edgeLength > pnList.Item(k).edgeLength Then
                                        pnList.Insert(k, pn)
                                        edgeAdd = True
                                        Exit For
                                    End If
                                Next
                                If edgeAdd = False Then
                                    pnList.Add(pn)
                                End If
                            End If

                        End If
                    End If
                    'make sure to exit the loop also when the triangle is finished
                    If the.twinHE Is fhe Then
                        loopFlg = True
                    Else
                        'keep looping untill first edge is encountred
                        the = the.twinHE.nextHE
                    End If
                Loop

            Next

            'edgeList is filled for the first triangle now time to add triangle info
            Do While pnList.Count > 0
                Dim phe As clsHEdge
                'get the topmost edge in edgeList
                phe = pnList.Item(0).hEdge
                'mark the neighbouring triangle and both half edges as processed
                phe.twinHE.triangle.inDA = -1
                phe.edgeType = 4
                phe.twinHE.edgeType = 4
                'remove the first edge from the edgeList
                pnList.RemoveAt(0)

                ' Both sides of the test check one endpoint each: the edge's TargetVertex and its
                ' twin's.
                If phe.twinHE.nextHE.TargetVertex >= 9 And phe.twinHE.nextHE.twinHE.TargetVertex >= 9 Then
                    If phe.twinHE.nextHE.edgeType = 0 Then
                        Dim pnSq As Double = phe.twinHE.nextHE.edgeLength(_vList)
                        If pnSq > lengthLimit Then
                            Dim pn As New clsEdge(phe.twinHE.nextHE)
                            pn.edgeLength = pnSq
                            edgeAdd = False
                            For k = 0 To pnList.Count - 1
                                If pn.edgeLength > pnList.Item(k).edgeLength Then
                                    pnList.Insert(k, pn)
                                    edgeAdd = True
                                    Exit For
                                End If
                            Next
                            If edgeAdd = False Then
                                pnList.Add(pn)
                            End If
                        End If
                    End If
                End If
                'for the next triangle find the long edge and add it to the edgeList too
                If phe.twinHE.nextHE.nextHE.TargetVertex >= 9 And phe.twinHE.nextHE.nextHE.twinHE.TargetVertex >= 9 Then
                    If phe.twinHE.nextHE.nextHE.edgeType = 0 Then
                        Dim pnSq As Double = phe.twinHE.nextHE.nextHE.edgeLength(_vList)
                        If pnSq > lengthLimit Then
                            Dim pn As New clsEdge(phe.twinHE.nextHE.nextHE)
                            pn.edgeLength = pnSq
                            edgeAdd = False
                            For k = 0 To pnList.Count - 1
                                If pn.edgeLength > pnList.Item(k).edgeLength Then
                                    pnList.Insert(k, pn)
                                    edgeAdd = True
                                    Exit For
                                End If
                            Next
                            If edgeAdd = False Then
                                pnList.Add(pn)
                            End If
                        End If

                    End If
                End If
            Loop
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Singles out Che as list of connected triangles of which the edges are part of the region's boundary.
    ''' </summary>
    ''' <param name="startEdge">first hedge encountered which is not in the DA</param>
    ''' <param name="isIsolated">boolean variable which is to become true if the region does not intersect another </param>
    ''' <returns>singles out Che - HEDGEs which bound the region neo.</returns>
    ''' <remarks></remarks>
    Private Function GetRegionBoundaryEdges(ByRef startEdge As clsHEdge, ByRef isIsolated As Boolean) As List(Of clsHEdge)
        ' Walks the region's rim from startEdge until it returns to it. startEdge is set to type 1
        ' first, so its twin is not taken as a fresh edge. A type-0 edge whose far triangle has
        ' inDA > 0 is a boundary edge: it is added and set to 1. Any other type-0 edge is crossed:
        ' both halves are set to 1 and the entered triangle to inDA 1. On success the list holds
        ' at least startEdge; on an exception it is Nothing.
        Dim Che As New List(Of clsHEdge)
        Dim loopEnd As Boolean = False

        Dim the As clsHEdge
        Try
            'assume this region does not intersect another
            isIsolated = True

            'take the first half edge and set it status as such it belongs to the region
            startEdge.edgeType = 1

            'add first edge to the list of edges
            Che.Add(startEdge)

            'set the hEdge
            the = startEdge.nextHE

            'do this until the ending edge encountered
            Do Until loopEnd = True
                ' An edge whose own type is neither 0 nor 1, or whose twin is no longer 0, such as
                ' one marked 4 by ProcessLongEdges, is passed within its own triangle.
                If the.edgeType = 0 And the.twinHE.edgeType = 0 Then
                    'the is not part of DA
                    'handle if it is a boundary edge
                    If the.twinHE.triangle.inDA > 0 Then
                        'set the edge as such it belongs to the region
                        the.edgeType = 1
                        'add the edge to the list of edges
                        Che.Add(the)
                        'set the to next hedge
                        the = the.nextHE
                    Else
                        'it is not yet processed
                        'bisect is has to be performed
                        'twin edge does not find this boundary edge set the corresponding triangle's inda to 1
                        the.edgeType = 1
                        ' Both halves are set to 1, so this edge is never crossed as a fresh edge
                        ' again. Reaching it later takes the type-1 branch back across.
                        the.twinHE.edgeType = 1
                        the = the.twinHE.nextHE
                        the.triangle.inDA = 1
                        ' isIsolated turns False as soon as the walk enters a triangle across a
                        ' non-boundary edge, whether by a fresh crossing or over an edge already
                        ' marked 1.
                        isIsolated = False
                        'the area does not lie within the boundaries of the DA
                    End If
                ElseIf the.edgeType = 1 Then
                    'the area lies within the boundaries of the DA
                    the = the.twinHE.nextHE
                    isIsolated = False
                Else
                    'the is part of the boundary
                    'get next hedge
                    the = the.nextHE
                End If
                'make sure that we are not at the loop ending edge yet
                If the Is startEdge Then
                    loopEnd = True
                End If
            Loop
            Return Che
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' singles out Ceh as list of vertices which enclose the region through the use of the edges of the connected triangles
    ''' </summary>
    ''' <param name="startEdge">hedge which is not in the DA</param>
    ''' <returns>Ceh - list of vertices which define the outer boundaries of Bij</returns>
    ''' <remarks></remarks>
    Private Function GetRegionBoundaryPoints(ByRef startEdge As clsHEdge) As List(Of clsPoint)
        'singles out Ch as list of points which enclose the region

        Dim Ch As New List(Of clsPoint)
        Dim cT As New List(Of clsTriangle)
        Dim loopEnd As Boolean = False

        ' Same walk as GetRegionBoundaryEdges, but it collects edge midpoints instead of hedges
        ' and does not report isolation. It writes edgeType and inDA as it goes. So if both walks
        ' start from one edge without resetting types, the second takes the type-1 branch on edges
        ' the first marked. On success the list holds at least the start midpoint; on an exception
        ' the result is Nothing.
        Try
            ' Points are edge midpoints with Z 0: an edge from (2, 4) to (6, 8) gives (4, 6, 0).
            Dim x As Double = (_vList(startEdge.TargetVertex - 1).X + _vList(startEdge.twinHE.TargetVertex - 1).X) / 2
            Dim y As Double = (_vList(startEdge.TargetVertex - 1).Y + _vList(startEdge.twinHE.TargetVertex - 1).Y) / 2

            'add first vertex to list of vertices
            Ch.Add(New clsPoint(x, y, 0))

            'set the first's edge edgetype to 1 (bound the region)
            startEdge.edgeType = 1

            'get the next edge
            Dim the As clsHEdge
            the = startEdge.nextHE

            'do this until the ending edge encountered
            Do Until loopEnd = True

                If the.edgeType = 0 And the.twinHE.edgeType = 0 Then
                    'the is not part of DA
                    'handle if it is a boundary edge
                    If the.twinHE.triangle.inDA > 0 Then
                        x = (_vList(the.TargetVertex - 1).X + _vList(the.twinHE.TargetVertex - 1).X) / 2
                        y = (_vList(the.TargetVertex - 1).Y + _vList(the.twinHE.TargetVertex - 1).Y) / 2

                        'add vertex to the list of vertices
                        Ch.Add(New clsPoint(x, y, 0))

                        the.edgeType = 1
                        'set the to next hedge
                        the = the.nextHE
                    Else
                        'it is not yet processed
                        'bisect is has to be performed
                        'twin edge does not find this boundary edge set the corresponding triangle's inda to 1
                        the.edgeType = 1
                        the.twinHE.edgeType = 1
                        the = the.twinHE.nextHE
                        the.triangle.inDA = 1
                    End If
                ElseIf the.edgeType = 1 Then
                    'the area lies within the boundaries of the DA
                    'go to the next triangle
                    the = the.twinHE.nextHE
                Else
                    'the is part of the boundary
                    'get next hedge
                    the = the.nextHE
                End If
                'make sure that we are not at the loop ending edge yet
                If the Is startEdge Then
                    loopEnd = True

                End If

            Loop
            Return Ch
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' adds the point to the DA and returns its vertex
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="z"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InsertVertex(ByVal x As Double, ByVal y As Double, ByVal z As Single) As clsVertex
        Dim inserted As Boolean

        Dim pt As clsPoint = Nothing
        Dim result As clsVertex = Nothing

        Try
            pt = New clsPoint(x, y, z)

            ' The result is tested as a triangle, a hedge or an existing vertex. Anything else,
            ' Nothing included, falls to the last branch and gives Nothing.
            Dim found As Object = LocateContainingTriangle(x, y)

            'identify vertex containing the point and on what feature it rests

            Dim s As clsTriangle = Nothing
            Dim st As clsHEdge = Nothing
            Dim sv As clsVertex = Nothing
            'if the found object is a clsTriangle type object
            If (TypeOf (found) Is clsTriangle) Then
                s = CType(found, clsTriangle)
                If Not s Is Nothing Then
                    inserted = TryInsertPoint(pt, s, -1)
                    If Not inserted Then
                        Return Nothing
                    End If

                End If
                'vertex is added hence get the last element in vList
                result = _vList(_vList.Count - 1)

                'if the found object is a clsHEdge type object
            ElseIf (TypeOf (found) Is clsHEdge) Then
                'HEdge of triangle intersects the point
                st = CType(found, clsHEdge)
                If Not st Is Nothing Then
                    inserted = TryInsertOnEdge(pt, st, -1)
                    If Not inserted Then
                        Return Nothing
                    End If
                End If

                'vertex is added hence get the last element in vList
                result = _vList(_vList.Count - 1)

                'if the found object is a clsVertex type object
            ElseIf (TypeOf (found) Is clsVertex) Then
                'an existing vertex coincides with the point
                sv = CType(found, clsVertex)

                ' No vertex is added when the point hits an existing one. That vertex is returned,
                ' and the given z is ignored.
                _lastTriangle = sv.Edge.triangle
                result = sv
                'if nothing is found then no triangle intersects the point
            Else
                'return Nothing - this is the result of the whole function
                Return Nothing
            End If
        Catch ex As Exception
            ' A failure is shown to the user and returns Nothing, the same value as a point
            ' outside the surface, so callers cannot tell the two apart.
            Dim mstr As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(197911)
            Dim vis As Boolean = False
            Dim dum As Boolean = App.DialogHelper.ShowMessage(mstr, title, vis)
            Return Nothing
        End Try

        Return result
    End Function

    ''' <summary>
    ''' locates the point in the DA and interpolates its z value
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="z"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InterpolateAtPoint(ByRef x As Double, ByRef y As Double, ByRef z As Single) As Object
        ' x, y and z are ByRef. On a vertex hit, x and y are moved onto that vertex and z takes
        ' its Z; otherwise only z is written. When no feature is found, z is left as it was. The
        ' returned object is the triangle, hedge or vertex the point rests on, and _lastTriangle
        ' follows it.
        Dim found As Object
        Try

            found = LocateContainingTriangle(x, y)

            'identify vertex containing the point and on what feature it rests

            Dim s As clsTriangle = Nothing
            Dim st As clsHEdge = Nothing
            Dim sv As clsVertex = Nothing
            'if the found object is a clsTriangle type object
            If (TypeOf (found) Is clsTriangle) Then
                s = CType(found, clsTriangle)
                If Not s Is Nothing Then
                    z = InterpolateTriangleZ(s, x, y)
                    _lastTriangle = s
                Else
                    Return Nothing
                End If

                'if the found object is a clsHEdge type object
            ElseIf (TypeOf (found) Is clsHEdge) Then
                'HEdge of triangle intersects the point
                st = CType(found, clsHEdge)
                If Not st Is Nothing Then
                    z = InterpolateEdgeZ(st, x, y)
                    _lastTriangle = st.triangle
                Else
                    Return Nothing
                End If

                'if the found object is a clsVertex type object
            ElseIf (TypeOf (found) Is clsVertex) Then
                'an existing vertex coincides with the point
                sv = CType(found, clsVertex)

                x = sv.X
                y = sv.Y
                z = sv.Z
                _lastTriangle = sv.Edge.triangle
                'if nothing is found then no triangle intersects the point
            Else
                'return Nothing - this is the result of the whole function
                Return Nothing
            End If
        Catch ex As Exception
            ' Reported the same way as in InsertVertex, with its own title; the caller gets
            ' Nothing.
            Dim mstr As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(197934)
            Dim vis As Boolean = False
            Dim dum As Boolean = App.DialogHelper.ShowMessage(mstr, title, vis)
            Return Nothing
        End Try

        Return found
    End Function

    ''' <summary>
    ''' singles out polygons defining region Rji fallen in region Bij
    ''' </summary>
    ''' <param name="segStart">first vertex</param>
    ''' <param name="segEnd">second vertex</param>
    ''' <param name="startLocation">Triangle, HEdge or vertex in which segStart lies</param>
    ''' <param name="endLocation">Triangle, HEdge or vertex in which segEnd lies</param>
    ''' <returns>list of points cutting the first region  which lies within the other</returns>
    ''' <remarks></remarks>
    Private Function TraceSegmentIntersections(ByRef segStart As clsPoint, ByRef segEnd As clsPoint, ByRef startLocation As Object, ByRef endLocation As Object) As List(Of clsPoint)


        'singles out polygons defining region Rji fallen in region Bij, list of skeletons

        Dim vlist As New List(Of clsPoint)
        ' Follows the segment segStart to segEnd through the triangles, starting from startLocation (where segStart lies)
        ' and stopping at endLocation (where segEnd lies). It collects the crossing points in the order the
        ' walk meets them. The result is an empty list when endLocation is an edge, twin or corner of the
        ' start triangle (for a hedge start, of either adjacent triangle). It is Nothing when no
        ' first crossing is found, when startLocation is of another type, or on an exception.
        Dim V As clsPoint = Nothing
        Dim the As clsHEdge = Nothing
        Dim tri As clsTriangle
        Dim ver As clsVertex = Nothing
        Dim hep As clsHEdge = Nothing
        Dim v1 As clsVertex = Nothing
        Dim v2 As clsVertex = Nothing
        Dim v3 As clsVertex = Nothing
        Dim iV As clsVertex = Nothing
        Dim flag As Boolean = False
        Dim found As Boolean
        Dim vPt As clsPoint
        Dim nextFound As Boolean
        Dim nextPt As clsPoint
        Try
            'if startLocation is a triangle
            If TypeOf startLocation Is clsTriangle Then
                'find the next one (*)
                tri = CType(startLocation, clsTriangle)

                'get the corresponding HE for any of the three edges
                the = tri.Edge


                ' When endLocation shares an edge or corner with the start triangle, no crossing lies
                ' between the two ends.
                If endLocation Is the Or endLocation Is the.nextHE Or endLocation Is the.nextHE.nextHE Then
                    'endLocation and V2 both belong to same triangle
                    Return vlist
                ElseIf endLocation Is the.twinHE Or endLocation Is the.nextHE.twinHE Or endLocation Is the.nextHE.nextHE.twinHE Then
                    'endLocation and V2 both belong to same triangle
                    Return vlist
                End If

                'get the vertices of the triangle

                v1 = _vList(the.TargetVertex - 1)
                v2 = _vList(the.nextHE.TargetVertex - 1)
                v3 = _vList(the.nextHE.nextHE.TargetVertex - 1)

                If endLocation Is v1 Or endLocation Is v2 Or endLocation Is v3 Then
                    Return vlist
                End If

                'start from any one corner and go in that direction
                ver = Nothing
                V = FindEdgeIntersection(segStart, segEnd, the, ver)

                'else try the next edges
                If V Is Nothing Then
                    'get he of this vertex
                    the = the.nextHE
                    V = FindEdgeIntersection(segStart, segEnd, the, ver)
                    If V Is Nothing Then
                        the = the.nextHE
                        V = FindEdgeIntersection(segStart, segEnd, the, ver)
                    End If

                End If

                'if it is a clsHEDGE
            ElseIf TypeOf startLocation Is clsHEdge Then
                'get observed hedge
                hep = CType(startLocation, clsHEdge)

                If endLocation Is hep.triangle Or endLocation Is hep.twinHE.triangle Then
                    Return vlist

                ElseIf endLocation Is hep.twinHE Then
                    Return vlist
                ElseIf endLocation Is hep.nextHE Or endLocation Is hep.nextHE.twinHE Then
                    Return vlist
                ElseIf endLocation Is hep.nextHE.nextHE Or endLocation Is hep.nextHE.nextHE.twinHE Then
                    Return vlist
                ElseIf endLocation Is hep.twinHE.nextHE Or endLocation Is hep.twinHE.nextHE.twinHE Then
                    Return vlist
                ElseIf endLocation Is hep.twinHE.nextHE.nextHE Or endLocation Is hep.twinHE.nextHE.nextHE.twinHE Then
                    Return vlist
                End If


                'get the vertices of the triangle
                v1 = _vList(hep.TargetVertex - 1)
                v2 = _vList(hep.nextHE.TargetVertex - 1)
                v3 = _vList(hep.nextHE.nextHE.TargetVertex - 1)

                If endLocation Is v1 Or endLocation Is v2 Or endLocation Is v3 Then
                    Return vlist
                End If

                v3 = _vList(hep.twinHE.nextHE.TargetVertex - 1)
                If endLocation Is v3 Then
                    Return vlist
                End If
                'start from any one corner and go in that direction
                ver = Nothing
                ' For a hedge start, only the four outer edges of the two triangles beside hep are
                ' tested; hep itself is not.
                the = hep.nextHE
                V = FindEdgeIntersection(segStart, segEnd, the, ver)

                'else try the next edges
                If V Is Nothing Then
                    'get he of this vertex
                    the = the.nextHE
                    V = FindEdgeIntersection(segStart, segEnd, the, ver)
                    If V Is Nothing Then
                        the = hep.twinHE.nextHE
                        V = FindEdgeIntersection(segStart, segEnd, the, ver)
                        If V Is Nothing Then
                            the = the.nextHE
                            V = FindEdgeIntersection(segStart, segEnd, the, ver)

                        End If
                    End If
                End If

                'if it is a clsvertex
            ElseIf TypeOf startLocation Is clsVertex Then
                'get observed vertex
                iV = CType(startLocation, clsVertex)
                'find a suitable he
                hep = iV.Edge.twinHE.nextHE
                'get he of this vertex
                the = hep
                vPt = New clsPoint(iV.X, iV.Y, iV.Z)


                'initialize the flag to false so that the loop executes for the first time
                found = False
                ' Turns around iV one triangle at a time through the.nextHE.twinHE.nextHE, testing
                ' the segment from iV's position. A full turn back to hep without a hit returns
                ' Nothing.
                Do While found = False
                    If endLocation Is the.triangle Then
                        'endLocation is inside the given triangle
                        'there should not be a casehere!
                        Return vlist
                    ElseIf endLocation Is the Or endLocation Is the.twinHE Then
                        Return vlist
                    ElseIf endLocation Is the.nextHE Or endLocation Is the.nextHE.twinHE Then
                        Return vlist
                    ElseIf endLocation Is the.nextHE.nextHE Or endLocation Is the.nextHE.nextHE.twinHE Then
                        Return vlist
                    Else

                        v1 = _vList(the.TargetVertex - 1)
                        v2 = _vList(the.nextHE.nextHE.TargetVertex - 1)

                        If endLocation Is v1 Or endLocation Is v2 Then
                            Return vlist
                        End If

                        V = FindEdgeIntersection(vPt, segEnd, the, ver)
                        If V Is Nothing Then
                            'this he should be discarded and the program should go for the next he
                            'but be careful about the fan shaped triangle
                            the = the.nextHE.twinHE.nextHE

                        Else
                            found = True

                        End If
                    End If
                    'make sure that this does not get stuck in an infinite loop
                    If Not found And the Is hep Then
                        Return Nothing
                    End If
                Loop

                'return Nothing if nothing found V Is Nothing
            Else
                Return Nothing

            End If

            'loop trhrough
            If V Is Nothing Then
                Return Nothing
            Else
                vlist.Add(V)
            End If
            'loop through this recursively until v1 or v2 encountred (belongs to a triangle which has intersected the 
            'boundary of ABij

            Do Until flag = True
                'b0 
                If ver Is Nothing Then

                    'if child triangles intersect the boundaries of AB
                    If endLocation Is the.twinHE.triangle Then
                        'triangle is already in the list
                        'then don't do anything
                        flag = True
                    ElseIf endLocation Is _vList(the.twinHE.nextHE.TargetVertex - 1) Then
                        flag = True
                    ElseIf endLocation Is the.twinHE.nextHE Or endLocation Is the.twinHE.nextHE.twinHE Then
                        flag = True

                    ElseIf endLocation Is the.twinHE.nextHE.nextHE Or endLocation Is the.twinHE.nextHE.nextHE.twinHE Then
                        flag = True

                    Else
                        the = the.twinHE.nextHE
                        V = FindEdgeIntersection(segStart, segEnd, the, ver)
                        If V Is Nothing Then
                            the = the.nextHE
                            V = FindEdgeIntersection(segStart, segEnd, the, ver)
                        End If
                    End If

                Else

                    'b0'
                    iV = ver
                    hep = iV.Edge.twinHE.nextHE
                    the = hep
                    nextPt = New clsPoint(iV.X, iV.Y, iV.Z)

                    'initialize the flag to false so that the loop executes for the first time
                    nextFound = False
                    Do While nextFound = False And flag = False
                        If endLocation Is the.triangle Then
                            'endLocation is inside the given triangle
                            'there should not be a casehere!
                            flag = True

                        ElseIf endLocation Is the Or endLocation Is the.twinHE Then
                            flag = True

                        ElseIf endLocation Is the.nextHE Or endLocation Is the.nextHE.twinHE Then
                            flag = True

                        ElseIf endLocation Is the.nextHE.nextHE Or endLocation Is the.nextHE.nextHE.twinHE Then
                            flag = True

                        Else

                            v1 = _vList(the.TargetVertex - 1)
                            v2 = _vList(the.nextHE.nextHE.TargetVertex - 1)

                            If endLocation Is v1 Or endLocation Is v2 Then
                                flag = True

                            Else
                                V = FindEdgeIntersection(nextPt, segEnd, the, ver)
                                If V Is Nothing Then
                                    'this he should be discarded and the program should go for the next he
                                    'but be careful about the fan shaped triangle
                                    the = the.nextHE.twinHE.nextHE

                                Else
                                    nextFound = True

                                End If
                            End If
                        End If
                        'make sure that this does not get stuck in an infinite loop
                        If the Is hep Then
                            Exit Do

                        End If
                    Loop
                End If


                'b1

                If flag = False Then
                    If V Is Nothing Then
                        Debug.Print(App.ResourceLoader.ane(197955))
                    Else
                        vlist.Add(V)
                    End If
                End If
            Loop

            Return vlist

        Catch ex As Exception

        End Try

        Return Nothing


    End Function

    ''' <summary>
    ''' divides a triangle in Tj into three triangles by joining v to its three "new" vertices. The new triangles are inserted into Tj and point V is inserted into Vj
    ''' </summary>
    ''' <param name="tri">triangle which intersects list of coordinate</param>
    ''' <param name="vertex">Vertex</param>
    ''' <returns>last inserted triangle</returns>
    ''' <remarks></remarks>
    Private Function SplitTriangle(ByRef tri As clsTriangle, ByRef vertex As clsVertex) As clsTriangle
        'divides a triangle in Tj into three triangles by joining v to its three "new" vertices
        'the new triangles are inserted into Tj and point V is inserted into Vj

        'basically for a triangle which has an edge on x 
        'for the DA the triangle which has a point on x will intersect the DA (the whole triangle)

        'make sure that everything work well in a TRY CATCH construct

        Try
            'get the existing edges and triangle
            Dim the As clsHEdge = tri.Edge
            Dim the2 As clsHEdge = the.nextHE
            Dim the3 As clsHEdge = the2.nextHE
            ' The region value of tri is kept so both new triangles join the same region as the
            ' triangle split.
            Dim tID As Integer = tri.inDA

            'add point to the list of vertices and compute its ID
            _vList.Add(vertex)
            ' Vertex IDs are 1-based positions in _vList, so the vertex just added gets ID Count
            ' and is read back as _vList(vID - 1).
            Dim vID As Integer = _vList.Count

            'create two new triangles
            _tList.Add(New clsTriangle())
            _tList.Add(New clsTriangle())

            'create the three new hedges 
            Dim eaa1 As New clsHEdge(vID, the.nextHE.nextHE.TargetVertex)
            Dim eaa2 As New clsHEdge(the.nextHE.nextHE.TargetVertex, vID)

            eaa1.nextHE = the
            eaa1.twinHE = eaa2
            eaa1.triangle = tri

            Dim eab1 As New clsHEdge(vID, the.TargetVertex)
            Dim eab2 As New clsHEdge(the.TargetVertex, vID)


            eab2.nextHE = eaa1
            eab2.twinHE = eab1
            eab2.triangle = tri

            Dim eac1 As New clsHEdge(vID, the2.TargetVertex)
            Dim eac2 As New clsHEdge(the2.TargetVertex, vID)

            eaa2.nextHE = eac1
            eaa2.twinHE = eaa1
            eaa2.triangle = _tList(_tList.Count - 1)

            eab1.nextHE = the2
            eab1.twinHE = eab2
            eab1.triangle = _tList(_tList.Count - 2)

            eac1.nextHE = the3
            eac1.twinHE = eac2
            eac1.triangle = _tList(_tList.Count - 1)

            eac2.nextHE = eab1
            eac2.twinHE = eac1
            eac2.triangle = _tList(_tList.Count - 2)

            ' After relinking, each triangle is a cycle of three hedges: tri is the, eab2, eaa1;
            ' the next-to-last list triangle is the2, eac2, eab1; the last is the3, eaa2, eac1.
            ' Each hedge's triangle field must match its cycle.
            the.nextHE = eab2
            the2.nextHE = eac2
            the3.nextHE = eaa2
            tri.Edge = the
            _tList(_tList.Count - 2).Edge = the2
            _tList(_tList.Count - 1).Edge = the3

            'make both the triangles belong to the same region

            _tList(_tList.Count - 2).inDA = tID
            _tList(_tList.Count - 1).inDA = tID
            the2.triangle = _tList(_tList.Count - 2)
            the3.triangle = _tList(_tList.Count - 1)
            ' The new vertex's Edge is eaa2, which lies in the last triangle, the one returned.
            _vList(vID - 1).Edge = eaa2

            ' Returns the newer of the two added triangles; tri keeps its identity as the first of
            ' the three.
            Return _tList(_tList.Count - 1)

        Catch ex As Exception
            Dim mstr As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(198010)
            Dim vis As Boolean = False
            Dim dum As Boolean = App.DialogHelper.ShowMessage(mstr, title, vis)
            Return Nothing

        End Try

    End Function

#End Region


#Region "Other names the files call"
    Private Function InsertVertexInTriangle(ByRef tri As clsTriangle, ByRef vertex As clsVertex) As clsTriangle
        Return SplitTriangle(tri, vertex)
    End Function
    Private Function CollectRegionEdges(ByRef startEdge As clsHEdge, ByRef isIsolated As Boolean) As List(Of clsHEdge)
        Return GetRegionBoundaryEdges(startEdge, isIsolated)
    End Function
#End Region
End Class
End Namespace
