Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class TinSurface

    ''' <summary>
    ''' Returns -(number of clusters) on success, 1000001 if cancelled and 1000099 on any exception.
    ''' FileMode.Create overwrites an existing file.
    ''' </summary>
    Public Function wClusterPolygons(ByVal dDist As Double, _
                              ByVal outFileName As String, _
                              ByVal bRemoveHoles As Boolean, _
                              ByRef frmProg As frmRun) As Integer
        '---------------------------------------------------
        'writes a binary file with polygons delimited by pieces of edges that
        'are within a distance dDist from each other.
        'frmProg is an instance of the progress form
        '---------------------------------------------------

        'these variables are used to simulate a triangle stack
        Dim Q, nowT As clsTriangle

        Dim hEdge, edge1, edge2, firstHE As clsHEdge
        Dim dist1, dist2 As Double
        Dim dist As Double


        'variables to build the hE polygon list
        Dim hEList As List(Of clsHEdge)
        Dim hEPolygonList As Dictionary(Of Integer, List(Of clsHEdge))
        Dim currPoly As Integer
        Dim vID, startVID, lastVID, currVID As Integer
        Dim keepBuilding As Boolean
        Dim startP As Integer

        'counters
        Dim i, j, k As Integer
        Dim polyCount As Integer

        'control variables
        Dim bStarted, bInFrmProg, bB As Boolean

        'used to cluster the polygons
        Dim clusterDist2 As Double
        Dim ptIsInCluster, newPointIsClustering As Boolean
        Dim currFeatIndex, currKey, hEDictCount As Integer
        Dim currVert As clsVertex
        Dim currHEList As List(Of clsHEdge)
        Dim currKVP, KVP1, kvp2, kvp3, kvp4, kvp5, kvp6 As KeyValuePair(Of _
                            Integer, List(Of clsHEdge))
        Dim hEDict, xDict As Dictionary(Of Integer, List(Of clsHEdge))
        Dim bIsHole As Boolean
        Dim sngDA As Integer

        '------------------------
        'set the initial values
        '------------------------

        bInFrmProg = False
        polyCount = 0
        bStarted = False
        Dim writer1 As BinaryWriter = Nothing

        '-------------------------------------
        'use the progress form if there is one
        '-------------------------------------
        Try
            If frmProg Is Nothing Then
            Else
                bInFrmProg = True
            End If

            If bInFrmProg Then
                frmProg.initStep("Create Clustered Polygons", _
                               "Start", 1, 3, 1)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()
            End If

            '----------------------------------------------------------------------
            'clear all DA numbers
            '----------------------------------------------------------------------
            For i = 0 To _tList.Count - 1
                _tList(i).inDA = 0
            Next

            'dDist squared
            dist = dDist * dDist

            '---------------------------------------------------
            'open the output file
            '---------------------------------------------------
            writer1 = New BinaryWriter( _
                                File.Open(outFileName, FileMode.Create))

            '---------------------------------------------------
            'a triangle starts a cluster if all of its sides are
            'shorter than dDist. Any triangles that can be included
            'will be labeled with the value of currCode
            '---------------------------------------------------
            Dim currCode As Integer = 3
            'stack used to screen triangles

            Dim stack1 As New List(Of clsTriangle)

            '-------------------------------------------------
            'store the triangles in a stack and label them
            'with the same currCode number
            '-------------------------------------------------
            For j = 0 To _tList.Count - 1
                ' A triangle already labelled by an earlier cluster is skipped, so each triangle
                ' belongs to at most one cluster.
                If _tList(j).inDA = 0 Then
                    Q = _tList(j)

                    'see if the largest side of the triangle is smaller than dDist
                    'if this is the case, the triangle will be considered.
                    'If not, then the next unscreened triangle will be found
                    dist1 = Q.getMaxSideLength(_vList)
                    ' This is a strict test: a seed whose longest side equals dDist does not start
                    ' a cluster.
                    If dist1 < dDist Then

                        stack1.Clear()
                        stack1.Add(Q)

                        'label Q
                        Q.inDA = currCode

                        ' Triangles are added at the end and taken from index 0, so Q is always
                        ' stack1(0). A triangle is labelled when it is added, so it can never be
                        ' added twice.
                        Do While stack1.Count > 0
                            'get the twin of the first edge of Q
                            edge1 = Q.he.twinHE
                            'look at the triangle containing edge1
                            'if this triangle hasn't been labeled, see if its
                            'other two edges are short enough
                            If edge1.triangle.inDA <> 0 Then
                            Else
                                ' Every labelled triangle has all sides shorter than dDist. The
                                ' side shared with Q is therefore already known to be short, and
                                ' only the other two are tested.
                                dist1 = edge1.nextHE.edgeLength2(_vList)
                                dist2 = edge1.nextHE.nextHE.edgeLength2(_vList)
                                If dist1 < dist And dist2 < dist Then
                                    edge1.triangle.inDA = currCode
                                    stack1.Add(edge1.triangle)
                                End If
                            End If

                            'now check the triangle containing Q.he.nextHE.twinHE
                            'if this triangle hasn't been labeled, see if its
                            'other two edges are short enough
                            edge1 = Q.he.nextHE.twinHE
                            If edge1.triangle.inDA <> 0 Then
                            Else
                                dist1 = edge1.nextHE.edgeLength2(_vList)
                                dist2 = edge1.nextHE.nextHE.edgeLength2(_vList)
                                If dist1 < dist And dist2 < dist Then
                                    edge1.triangle.inDA = currCode
                                    stack1.Add(edge1.triangle)
                                End If
                            End If

                            'now check the triangle across the third edge
                            'if this triangle hasn't been labeled, see if its
                            'other two edges are short enough
                            edge1 = Q.he.nextHE.nextHE.twinHE
                            If edge1.triangle.inDA <> 0 Then
                            Else
                                dist1 = edge1.nextHE.edgeLength2(_vList)
                                dist2 = edge1.nextHE.nextHE.edgeLength2(_vList)
                                If dist1 < dist And dist2 < dist Then
                                    edge1.triangle.inDA = currCode
                                    stack1.Add(edge1.triangle)
                                End If
                            End If

                            'we have considered all three edges of Q. Q can be eliminated
                            'from the stack
                            stack1.RemoveAt(0)
                            If stack1.Count <= 0 Then
                            Else
                                Q = stack1(0)
                            End If
                        Loop 'loop over the stack

                        currCode = currCode + 1
                    End If
                End If
            Next

            '-----------------------------------------------------
            'build the boundary of each cluster of triangles whose
            'vertexes all have ID > 4 (real data points).
            'hEList contains the ordered half edges of the polygon
            '-----------------------------------------------------
            If bInFrmProg Then
                ' Cancel is checked only between phases; the tracing itself cannot be interrupted.
                If frmProg.cancelPressed Then
                    ET_WriteLogEntry("Export Canceled",
                                              "write_Cluster_Polygons", False)
                    wClusterPolygons = 1000001
                    Exit Function
                End If
                frmProg.updateProgress("building polygon list", "", 2)
            Else
            End If
            hEList = New List(Of clsHEdge)
            hEDict = New Dictionary(Of Integer, List(Of clsHEdge))
            edge2 = Nothing
            hEdge = Nothing
            vID = 0

            For i = 0 To _tList.Count - 1
                'only look at triangles whose vertexes have ID>4
                If _tList(i).he.DestinationVertex > 4 And _
                    _tList(i).he.nextHE.DestinationVertex > 4 And _
                    _tList(i).he.nextHE.nextHE.DestinationVertex > 4 Then
                    If _tList(i).inDA <= 0 Then
                    Else
                        nowT = _tList(i)
                        currCode = nowT.inDA
                        hEList = New List(Of clsHEdge)

                        'add the edges of nowT to the list of halfedges
                        'of interest
                        hEList.Add(nowT.he)
                        hEList.Add(nowT.he.nextHE)
                        hEList.Add(nowT.he.nextHE.nextHE)

                        'start the search at the third edge
                        j = 2
                        ' Marking the seed -2 stops the trace from absorbing it again and makes
                        ' the outer loop skip it later, so each cluster is traced from its first
                        ' qualifying triangle only.
                        nowT.inDA = -2
                        keepBuilding = True

                    End If

                    ' keepBuilding is False here unless a seed was just taken, because the loop
                    ' below only exits once it has set it False.
                    If keepBuilding Then
                        'startP counts the edges looked at since hEList last changed.
                        'the loop stops once it passes the number of edges in hEList
                        startP = 0
                        Do While keepBuilding
                            'get the next edge
                            hEdge = hEList(j)
                            'if the triangle across the edge belongs to the same
                            'cluster, replace the edge by the other edges of that triangle
                            If hEdge.twinHE.triangle.inDA = currCode Then

                                ' edge1 lies in Q, so Q's sides are edge1, edge1.nextHE and
                                ' edge1.nextHE.nextHE. A list edge a→b whose twin lies in Q (b, a,
                                ' c) is replaced by a→c then c→b, which keeps hEList a closed
                                ' chain in the same direction.
                                edge1 = hEList(j).twinHE

                                'assign Q to the triangle across the edge
                                Q = edge1.triangle

                                If Q.inDA <> currCode Then
                                    If j = hEList.Count - 1 Then
                                        j = 0
                                    Else
                                        j = j + 1
                                    End If
                                Else
                                    If (j > 0) Then

                                        'see if the edge directly behind hEList(j)
                                        'is also an edge of Q. If this is the case,
                                        'both edges are replaced by the third edge of Q
                                        If hEList(j - 1).twinHE Is edge1.nextHE Then
                                            ' Here the list edge before j runs the other way along
                                            ' Q's second side, so both collapse into Q's third
                                            ' side. Example: edges c→a, a→b with Q = (b, a, c)
                                            ' become the single edge c→b, and j steps back onto
                                            ' it.
                                            hEList(j) = edge1.nextHE.nextHE
                                            hEList.RemoveAt(j - 1)
                                            'decrement j
                                            j = j - 1
                                        Else
                                            'instead of replacing Q, insert the next
                                            'two edges of Q into hEList
                                            hEList(j) = edge1.nextHE

                                            'if the third edge of Q is the twin of the
                                            'following edge, remove that edge, otherwise
                                            'insert the third edge after j
                                            If j = hEList.Count - 1 Then
                                                hEdge = hEList(0)
                                                ' The next list edge (at index 0, since j is last)
                                                ' runs back along Q's third side, so it is removed
                                                ' instead of inserting its twin. j drops by one
                                                ' because removing index 0 shifts every later edge
                                                ' left.
                                                If edge1.nextHE.nextHE.twinHE Is hEdge Then
                                                    Dim bRE As Boolean
                                                    bRE = hEList.Remove(hEdge)
                                                    j = j - 1
                                                Else
                                                    j = j + 1
                                                    hEList.Insert(j, edge1.nextHE.nextHE)
                                                End If
                                            Else
                                                hEdge = hEList(j + 1)
                                                ' The next list edge runs back along Q's third side,
                                                ' so the pair cancels: that edge is removed and
                                                ' nothing is inserted. j stays where it is.
                                                If edge1.nextHE.nextHE.twinHE Is hEdge Then
                                                    hEList.Remove(hEdge)
                                                Else
                                                    j = j + 1
                                                    hEList.Insert(j, edge1.nextHE.nextHE)
                                                End If
                                            End If
                                        End If

                                        'reset startP
                                        startP = 0
                                        'mark the current triangle's inDA so that it is
                                        'not considered when looking at twin edge's next two
                                        'edges
                                        Q.inDA = -2
                                    Else
                                        'if the last edge is also an edge of Q,
                                        'both edges are replaced by the third edge of Q

                                        If hEList(hEList.Count - 1).twinHE Is edge1.nextHE Then
                                            hEList(j) = edge1.nextHE.nextHE
                                            hEList.RemoveAt(hEList.Count - 1)
                                        Else
                                            'instead of replacing Q, insert the next
                                            'two edges of Q into hEList
                                            hEList(j) = edge1.nextHE

                                            'if the third edge of Q is the twin of the
                                            'following edge, remove that edge, otherwise
                                            'insert the third edge after j
                                            If j = hEList.Count - 1 Then
                                                hEdge = hEList(0)
                                                If edge1.nextHE.nextHE.twinHE Is hEdge Then
                                                    Dim bRE As Boolean
                                                    bRE = hEList.Remove(hEdge)
                                                    j = j - 1
                                                Else
                                                    j = j + 1
                                                    hEList.Insert(j, edge1.nextHE.nextHE)
                                                End If
                                            Else
                                                hEdge = hEList(j + 1)
                                                If edge1.nextHE.nextHE.twinHE Is hEdge Then
                                                    hEList.Remove(hEdge)
                                                Else
                                                    j = j + 1
                                                    hEList.Insert(j, edge1.nextHE.nextHE)
                                                End If
                                            End If
                                        End If


                                        'reset startP
                                        startP = 0
                                        'mark the current triangle's inDA so that it is
                                        'not considered anymore when looking at twin
                                        'edge's next two edges
                                        Q.inDA = -2

                                    End If
                                End If
                            Else
                                'if the twin triangle is not part of this cluster
                                'or was already added then just advance j
                                If j = hEList.Count - 1 Then
                                    'go back to the first edge
                                    j = 0
                                Else
                                    'advance j
                                    j = j + 1
                                End If
                                startP = startP + 1
                            End If

                            ' Exits only after more than Count edges in a row have been checked
                            ' without the list changing, that is, one full pass with nothing left
                            ' to absorb.
                            If startP > hEList.Count Then
                                keepBuilding = False
                            Else
                                'just keep looping
                            End If

                        Loop

                        '------------------------------------------------
                        'label all the edges in hEList with currCode
                        '------------------------------------------------
                        For j = 0 To hEList.Count - 1
                            hEdge = hEList(j)
                            hEdge.edgeType = currCode
                        Next

                        'split the edge list into polygons kept in a dictionary
                        'by their last point, joining the pieces that connect
                        Dim hEKVPList As List(Of clsHEdge)
                        hEKVPList = New List(Of clsHEdge)
                        hEPolygonList = New Dictionary(Of Integer, List(Of clsHEdge))

                        bB = False
                        If hEList.Count > 0 Then
                            Dim e0 As clsHEdge = hEList(0)
                            Do While hEList.Count > 0
                                hEdge = hEList(0)
                                ' Every edge in hEList now carries currCode. An edge whose twin
                                ' also carries it is walked both ways, as a bridge joining the
                                ' outer boundary to a hole, so it is dropped. The edges around it
                                ' form separate pieces.
                                If hEdge.twinHE.edgeType <> currCode Then
                                    If bB Then
                                        hEKVPList.Add(hEdge)
                                    Else
                                        ' twinHE.DestinationVertex is the start vertex of hEdge.
                                        ' If a stored piece ends there, the new piece continues
                                        ' it, and it is stored again under its new last vertex.
                                        If hEPolygonList.ContainsKey(hEdge.twinHE.DestinationVertex) Then
                                            hEKVPList = hEPolygonList(hEdge.twinHE.DestinationVertex)
                                            hEPolygonList.Remove(hEdge.twinHE.DestinationVertex)
                                            hEKVPList.Add(hEdge)
                                            bB = True
                                        Else
                                            hEKVPList = New List(Of clsHEdge)
                                            hEKVPList.Add(hEdge)
                                            bB = True
                                        End If
                                    End If
                                    hEList.RemoveAt(0)
                                Else
                                    If bB Then
                                        'the piece ends here: store it by its last point
                                        hEPolygonList.Add(hEKVPList(hEKVPList.Count - 1).DestinationVertex, hEKVPList)
                                        hEKVPList = New List(Of clsHEdge)
                                        bB = False
                                    Else
                                    End If
                                    hEList.RemoveAt(0)
                                End If
                            Loop

                            'last one
                            If hEKVPList.Count > 0 Then
                                ' A trailing piece that ends where the first piece starts is joined
                                ' in front of it. If a stored piece already ends at the same vertex,
                                ' this trailing piece is not stored.
                                If JoinedToFirstRun(hEPolygonList, hEKVPList, e0) Then
                                    ' The last run now leads the first run.
                                ElseIf hEPolygonList.ContainsKey(hEKVPList(hEKVPList.Count - 1).DestinationVertex) Then
                                Else
                                    hEPolygonList.Add(hEKVPList(hEKVPList.Count - 1).DestinationVertex, hEKVPList)
                                End If
                            End If
                        End If

                        '---------------------------------------
                        'if there is more than one polygon, find the one
                        'whose key point does not lie inside any of the others
                        '---------------------------------------
                        currFeatIndex = 0
                        currVert = Nothing
                        startVID = 0
                        ' The outer ring is the first whose key vertex lies inside none of the
                        ' other rings. When there is only one ring, startVID stays 0 and the loop
                        ' below writes it.
                        If hEPolygonList.Count > 1 Then
                            For Each currKVP In hEPolygonList
                                currKey = currKVP.Key
                                currVert = _vList(currKey - 1)
                                bIsHole = False

                                'look at all the other polygons and see if this point lies
                                'within any of them
                                For Each KVP1 In hEPolygonList
                                    If KVP1.Key <> currKey Then
                                        currHEList = KVP1.Value
                                        If ContainsPoint(currVert, currHEList) Then
                                            startVID = KVP1.Key
                                            bIsHole = True
                                            Exit For
                                        End If
                                    End If
                                Next

                                'if currVert is not in any of the other polygons
                                ' then this one is the outer polygon
                                If bIsHole = False Then
                                    startVID = currKey
                                    Exit For
                                End If
                            Next
                            If startVID <> 0 Then
                            Else
                                startVID = currKey
                            End If
                        End If

                        'now write the binary records
                        If Not bRemoveHoles Then
                            'count the number of vertexes to be written
                            For Each kvp2 In hEPolygonList
                                currHEList = kvp2.Value
                                'add +1 for the separator written after each polygon
                                currFeatIndex = currFeatIndex + currHEList.Count + 1
                            Next
                            'one last dZero
                            currFeatIndex = currFeatIndex + 1
                            ' The count is in X,Y pairs: each ring's points plus one separator,
                            ' plus one terminator. Example: an outer ring of 10 edges and one hole
                            ' of 4 edges gives (10+1)+(4+1)+1 = 17.
                            writer1.Write(currFeatIndex)
                            If hEPolygonList.Count > 1 Then
                                'start here
                                currHEList = hEPolygonList(startVID)
                                For k = 0 To currHEList.Count - 1
                                    ' Vertex IDs are 1-based, so the vertex with ID n is _vList(n
                                    ' - 1). Each edge contributes its destination, so every ring
                                    ' vertex is written once and the first point is not repeated.
                                    writer1.Write(_vList(currHEList(k).DestinationVertex - 1).X)
                                    writer1.Write(_vList(currHEList(k).DestinationVertex - 1).Y)
                                Next
                                writer1.Write(_dZero)
                                writer1.Write(_dZero)
                            End If
                            For Each kvp2 In hEPolygonList
                                If kvp2.Key <> startVID Then
                                    currHEList = kvp2.Value
                                    For k = 0 To currHEList.Count - 1
                                        writer1.Write(_vList(currHEList(k).DestinationVertex - 1).X)
                                        writer1.Write(_vList(currHEList(k).DestinationVertex - 1).Y)
                                    Next
                                    writer1.Write(_dZero)
                                    writer1.Write(_dZero)
                                End If
                            Next
                            ' This terminator pair closes the cluster's record.
                            writer1.Write(_dZero)
                            writer1.Write(_dZero)

                            polyCount = polyCount + 1
                        Else
                            'only one polygon per cluster can be put into the dictionary
                            If hEPolygonList.Count > 1 Then
                                ' With holes removed, only the outer ring of each cluster is kept,
                                ' keyed by its cluster code.
                                hEList = hEPolygonList(startVID)
                                hEDict.Add(currCode, hEList)
                            Else
                                For Each kvp6 In hEPolygonList
                                    hEList = kvp6.Value
                                    hEDict.Add(currCode, hEList)
                                Next
                            End If


                            polyCount = polyCount + 1
                        End If
                    End If
                End If

                vID = vID + 1
                'go to the next triangle
            Next

            ' Writing waits until every cluster is traced, because the nesting test needs every
            ' outer ring. A cluster whose ring ends inside another cluster's ring is not written,
            ' but it is still counted in the return value.
            If bRemoveHoles Then
                'write only the polygons whose last point does not lie
                'inside another polygon
                For Each kvp1 In hEDict
                    Dim endVert As clsVertex
                    Dim endVID As Integer
                    currFeatIndex = 0
                    bB = False
                    currCode = kvp1.Key
                    hEList = kvp1.Value
                    endVert = _vList(hEList(hEList.Count - 1).DestinationVertex - 1)

                    'look at all the other polygons
                    For Each kvp3 In hEDict
                        endVID = kvp3.Key
                        If endVID <> currCode Then
                            currHEList = kvp3.Value
                            ' Only the last vertex of the ring is tested against the other rings.
                            If ContainsPoint(endVert, currHEList) Then
                                bB = True
                                Exit For
                            End If
                        Else
                        End If
                    Next
                    If bB Then
                        'do nothing- this set won't be written
                    Else
                        ' The n ring points plus the two separator pairs written below. Example:
                        ' 10 edges gives 12.
                        currFeatIndex = hEList.Count + 2
                        writer1.Write(currFeatIndex)
                        For i = 0 To hEList.Count - 1
                            writer1.Write(_vList(hEList(i).DestinationVertex - 1).X)
                            writer1.Write(_vList(hEList(i).DestinationVertex - 1).Y)
                        Next
                        writer1.Write(_dZero)
                        writer1.Write(_dZero)

                        writer1.Write(_dZero)
                        writer1.Write(_dZero)
                    End If
                Next
            End If

            '------------------------
            'quit
            '------------------------
            If bInFrmProg Then
                If frmProg.cancelPressed Then
                    ET_WriteLogEntry("Export Canceled", _
                                              "write_Cluster_Polygons", False)
                    wClusterPolygons = 1000001
                    Exit Function
                End If

                frmProg.updateProgress("Write Polygons", "", 3)

            Else
            End If

            'reset all DAs
            For i = 0 To _tList.Count - 1
                ' Every triangle leaves with inDA 0 (if it was -1) or 1; no cluster code or -2
                ' marker survives the call.
                Select Case _tList(i).inDA
                    Case -1
                        _tList(i).inDA = 0
                    Case Else
                        _tList(i).inDA = 1
                End Select
            Next

            If bInFrmProg Then
                frmProg.Hide()
            End If

            writer1.Close()

            ' A result of zero or below means success and gives the number of clusters written;
            ' 1000001 means cancelled and 1000099 means an error.
            wClusterPolygons = -polyCount

        Catch myERR As Exception
            ET_WriteLogEntry("ERROR In Module: clsTin Function: wClusterPolygons. Err msg = " + _
                                          myERR.Message + ET_GetVerString(), _
                                          "write_Cluster_Polygons", _
                                          False)
            wClusterPolygons = 1000099
        Finally
            If writer1 IsNot Nothing Then writer1.Close()
        End Try


    End Function

    ''' <summary>
    ''' Returns -(number of points written) on success, 1000001 if cancelled and 1000099 on an
    ''' exception inside the Try.
    ''' </summary>
    Public Function wThiessenPolygons(ByVal outFileName As String, _
                                      ByVal dBuffer As Double, _
                                      ByRef frmProg As frmRun) As Integer
        '---------------------------------------------------
        'writes the thiessen polygon surrounding each vertex to disk,
        'clipped by the extent of the tin enlarged by dBuffer
        '---------------------------------------------------

        Dim sngToWrite As Single
        Dim dblToWrite As Double
        'these store the x and y coordinates
        Dim x, y As Double
        Dim pointToWriteList As List(Of clsPoint)
        Dim pointToWrite As clsPoint
        Dim firstHE As clsHEdge

        Dim selectVertex As clsVertex

        Dim xCord As Double
        Dim yCord As Double
        Dim dXmin, dxmax, dymin, dymax, density As Double

        Dim iPts, iExtPts As Integer
        Dim xmin As Double
        Dim ymin As Double

        'counters
        Dim vlistCounter, OLapID, vID As Integer

        'control variables
        Dim bInFrmProg, b, bStarted As Boolean

        '------------------------
        'set the initial values
        '------------------------
        Dim currTri As clsTriangle = Nothing
        Dim currEdge As clsHEdge = Nothing

        bInFrmProg = False

        Dim boundaryList As List(Of Double) = New List(Of Double)

        Dim pointList As List(Of clsPoint) = New List(Of clsPoint)

        Dim pt As clsPoint = Nothing
        Dim pt2 As clsPoint = Nothing
        Dim cornerPT As clsPoint = Nothing

        ' The file is opened before the Try, so a failure to create it is thrown to the caller
        ' instead of being returned as 1000099.
        Dim writer1 As New BinaryWriter( _
                            File.Open(outFileName, FileMode.Create))
        Dim pCount As Integer = 0

        '-------------------------------------
        'use the progress form if there is one
        '-------------------------------------
        Try
            If frmProg Is Nothing Then
            Else
                bInFrmProg = True
            End If

            If bInFrmProg Then
                Call GetOrderOfMagnitude(_dnodes, vlistCounter, OLapID)
                frmProg.initStep("Write Thiessen Polygons", _
                                "", 0, vlistCounter, OLapID)

                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()
            End If

            '----------------------------------------------------------------------
            'bounding box used to clip the polygons
            '----------------------------------------------------------------------
            xmin = _xmin - dBuffer
            Dim xmax As Double = _xmax + dBuffer
            ymin = _ymin - dBuffer
            Dim ymax As Double = MaxY + dBuffer

            ' The order xmin, ymax, xmax, ymin is the order ClipToBounds receives. The box is the
            ' surface extent widened by dBuffer on every side.
            boundaryList.Add(xmin)
            boundaryList.Add(ymax)

            boundaryList.Add(xmax)
            boundaryList.Add(ymin)

            'go through the vertex list and build a temp list with the xy
            'coordinates for each thiessen polygon
            For vID = 4 To _vList.Count - 1
                'check whether the user canceled
                If bInFrmProg Then
                    ' Cancel and progress are checked only every OLapID-th point, to keep the UI
                    ' calls out of the inner loop.
                    If pCount Mod OLapID = 0 Then
                        If frmProg.cancelPressed Then
                            ET_WriteLogEntry("Export Canceled", _
                                                      "write_Thiessen_Polygons", False)
                            wThiessenPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", pCount)
                    End If
                End If

                '-----------------------------------------------------------
                'collect the centers of the triangles around the vertex
                '-----------------------------------------------------------
                selectVertex = _vList(vID)

                pointList.Clear()
                b = False
                pt2 = Nothing

                'get the triangles attached to this vertex
                firstHE = selectVertex.he
                currTri = firstHE.triangle
                currTri.getCenter(_vList, x, y)
                ' The test is strict, so a center lying on the box edge counts as outside and
                ' causes clipping.
                If (x > xmin And x < xmax And y > ymin And y < ymax) Then
                    pt = New clsPoint(x, y, 0)
                    pointList.Add(pt)
                Else
                    pt = New clsPoint(x, y, -1)
                    pointList.Add(pt)
                    b = True
                End If

                ' The walk steps from triangle to triangle around the vertex and ends only on
                ' returning to firstHE, so each vertex's ring of triangles must close.
                currEdge = firstHE.twinHE.nextHE.nextHE
                Do Until currEdge Is firstHE
                    'process triangle
                    currTri = currEdge.triangle
                    currTri.getCenter(_vList, x, y)
                    If (x > xmin And x < xmax And y > ymin And y < ymax) Then
                        pt = New clsPoint(x, y, 0)
                        pointList.Add(pt)
                    Else
                        pt = New clsPoint(x, y, -1)
                        pointList.Add(pt)
                        b = True
                    End If

                    currEdge = currEdge.twinHE.nextHE.nextHE
                Loop

                ' Clipping runs only when at least one center fell outside the box; the points are
                ' marked with Z = -1.
                If b Then
                    'clip these triangles with bounding box
                    ClipToBounds(pointList, boundaryList)
                Else

                End If

                'write these points to the binary file
                '-------------------------------------------------------------
                'Put each point into the poly list
                '-------------------------------------------------------------
                iPts = pointList.Count + 1
                ' The count includes the generating vertex, which is written before the polygon
                ' points. Example: 6 centers give iPts = 7. This record has no separator pair.
                writer1.Write(iPts)
                writer1.Write(selectVertex.X)
                writer1.Write(selectVertex.Y)
                For Each pointToWrite In pointList
                    writer1.Write(pointToWrite.X)
                    writer1.Write(pointToWrite.Y)
                Next

                pCount = pCount + 1
            Next

            '------------------------
            'quit
            '------------------------
            If bInFrmProg Then
                frmProg.Hide()
            End If

            writer1.Close()

            wThiessenPolygons = -pCount

        Catch myERR As Exception
            ET_WriteLogEntry("ERROR In Module: clsTin Function: wThiessenPolygons. Err msg = " + _
                                          myERR.Message + ET_GetVerString(), _
                                          "write_Thiessen_Polygons", _
                                          False)
            wThiessenPolygons = 1000099
        Finally
            writer1.Close()
        End Try

    End Function

End Class
