' Traces centrelines through the triangulated surface and writes them as polylines to a binary
' file. wCenterlinesOut first flood-fills the per-triangle inDA state to separate background and
' outer triangles from the rest. It then classifies the remaining triangles by their type-2 edges
' and minWidth. Next it walks strips of triangles from junction triangles, from triangles with two
' type-2 edges and from triangles with one, joining edge midpoints into lines. While it walks, it
' relabels half-edge types and inDA in _tList and relies on CollectLongEdges, TraceHalfEdgeLoop,
' FindSmoothingPoint, ChooseSnapPoint and PickClosestPoint, which work on the same half-edge
' structure.
Partial Public Class TinSurface
    ''' <summary>
    ''' Returns the negative number of lines written, so 17 lines gives -17 and none gives 0. It
    ''' returns 1000001 when cancel is seen at one of the four progress checkpoints, and 1000099
    ''' after an exception is logged. frmProg may be Nothing, which turns off all progress and
    ''' cancel handling. Each record is an Int32 equal to the point count plus one, then X and Y
    ''' doubles for each point, then a pair of _dZero values.
    ''' </summary>
    Public Function wCenterlinesOut(ByVal outFileName As String, ByVal minWidth As Double, ByVal maxWidth As Double, ByRef frmProg As frmRun) As Integer
        ' write out all centreline vectors

        Dim mBW As System.IO.BinaryWriter = Nothing
        '
        Dim sNewLine As Boolean = False
        ' Set once from frmProg; every later progress and cancel call is guarded by it, so a
        ' Nothing form is never touched.
        Dim bShowProgress As Boolean
        '
        Dim lFeatureCount As Integer = 0
        Dim sKey As String
        '
        Dim iEdgeCount As Integer = 0
        ' xD and yD hold the last point added to the line being built, and xN and yN hold the next
        ' one, so each step's length is the distance between the two pairs.
        Dim xD As Double
        Dim yD As Double
        Dim xN As Double
        Dim yN As Double
        Dim dLen As Double
        Dim dTotal As Double
        Dim ptE As clsPoint
        '
        bShowProgress = False
        Try
            ' FileMode.Create replaces any existing file. The writer is closed in Finally on every
            ' exit, including cancel and error, so a cancelled run leaves a partly written file.
            mBW = New System.IO.BinaryWriter(System.IO.File.Open(outFileName, IO.FileMode.Create))
            If frmProg IsNot Nothing Then
                bShowProgress = True
            End If
            If bShowProgress = True Then
                frmProg.initStep("Identify Triangles Within DA", "Evaluating Triangles...", 1, 5, 1)
                frmProg.Show()
                Application.DoEvents()
            End If

            ' Every inDA is reset so that the flood fill below can treat 0 as not yet reached.
            ' Later passes use -1 for excluded, 1 for strip or traced, and 0 for still unresolved.
            For i1 As Integer = 0 To _tList.Count - 1
                _tList(i1).inDA = 0
            Next
            '
            Dim iDone As Integer = 0
            '
            Dim tEval As clsTriangle
            Dim qQueue As New List(Of clsTriangle)
            '
            For i1 As Integer = 0 To _tList.Count - 1
                ' A triangle counts as background when any corner has a vertex number of 8 or
                ' less. Every later pass repeats this test before it looks at inDA.
                If _tList(i1).he.DestinationVertex <= 8 Or _tList(i1).he.nextHE.DestinationVertex <= 8 Or _tList(i1).he.nextHE.nextHE.DestinationVertex <= 8 Then
                    ' triangle is part of background region
                    _tList(i1).inDA = -1
                ElseIf _tList(i1).he.twinHE.edgeType > 0 Or _tList(i1).he.nextHE.twinHE.edgeType > 0 Or _tList(i1).he.nextHE.nextHE.twinHE.edgeType > 0 Then
                    ' we want to start this from a triangle on outside edge of DA
                    tEval = _tList(i1)
                    ' A triangle whose neighbour across any edge holds a half-edge type above 0
                    ' seeds a breadth-first fill. qQueue works as a FIFO list whose item 0 is
                    ' always the triangle being evaluated.
                    qQueue.Clear()
                    qQueue.Add(tEval)
                    ' The seed is marked before it is expanded so that its neighbours cannot queue
                    ' it again. A seed that an earlier fill already reached is marked again and
                    ' expanded from scratch.
                    tEval.inDA = -1
                    Do Until qQueue.Count = 0
                        ' The fill crosses an edge only where both half-edges are type 0 and the
                        ' neighbour is still 0. It therefore stops at any typed edge, and a
                        ' triangle is queued at most once per fill.
                        If tEval.he.edgeType = 0 And tEval.he.twinHE.edgeType = 0 And tEval.he.twinHE.triangle.inDA = 0 Then
                            tEval.he.twinHE.triangle.inDA = -1
                            qQueue.Add(tEval.he.twinHE.triangle)
                        End If
                        If tEval.he.nextHE.edgeType = 0 And tEval.he.nextHE.twinHE.edgeType = 0 And tEval.he.nextHE.twinHE.triangle.inDA = 0 Then
                            tEval.he.nextHE.twinHE.triangle.inDA = -1
                            qQueue.Add(tEval.he.nextHE.twinHE.triangle)
                        End If
                        If tEval.he.nextHE.nextHE.edgeType = 0 And tEval.he.nextHE.nextHE.twinHE.edgeType = 0 And tEval.he.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                            tEval.he.nextHE.nextHE.twinHE.triangle.inDA = -1
                            qQueue.Add(tEval.he.nextHE.nextHE.twinHE.triangle)
                        End If
                        '
                        qQueue.RemoveAt(0)
                        ' The processed head has just been removed, so the new head becomes tEval.
                        ' When the queue is empty the loop ends and tEval is left on the last
                        ' triangle it processed.
                        If qQueue.Count > 0 Then
                            tEval = qQueue.Item(0)
                        End If
                    Loop
                End If
                iDone += 1
            Next i1
            '
            Dim dSearchR As Double = Math.Sqrt(maxWidth * maxWidth * 1.25)
            ' The radius is maxWidth times the square root of 1.25, about 1.118 times maxWidth.
            ' For example, maxWidth 4 gives the square root of 20, about 4.47.
            Call CollectLongEdges(dSearchR)
            '
            ' for each triangle
            ' if none of its vertices are background
            For i1 As Integer = 0 To _tList.Count - 1
                ' Only non-background triangles that are still 0 after the fill and that own at
                ' least one half-edge of type above 0 are classified here.
                If _tList(i1).he.DestinationVertex > 8 And _tList(i1).he.nextHE.DestinationVertex > 8 And _tList(i1).he.nextHE.nextHE.DestinationVertex > 8 Then
                    If _tList(i1).inDA = 0 Then
                        ' if at least one edge is not double regular
                        If _tList(i1).he.edgeType > 0 Or _tList(i1).he.nextHE.edgeType > 0 Or _tList(i1).he.nextHE.nextHE.edgeType > 0 Then
                            Dim cTri As clsTriangle = _tList(i1)
                            ' Counts this triangle's own half-edges of type 2, which decides
                            ' between excluding the triangle, checking its width, or marking it as
                            ' strip.
                            Dim iTwoEdges As Integer = 0
                            If cTri.he.edgeType = 2 Then
                                iTwoEdges += 1
                            End If
                            If cTri.he.nextHE.edgeType = 2 Then
                                iTwoEdges += 1
                            End If
                            If cTri.he.nextHE.nextHE.edgeType = 2 Then
                                iTwoEdges += 1
                            End If
                            '
                            If iTwoEdges = 3 Then
                                ' With all three edges of type 2 the triangle is closed on every
                                ' side and is excluded from tracing.
                                _tList(i1).inDA = -1
                            ElseIf iTwoEdges = 2 Then
                                ' check the width across the remaining edge
                                Dim dEdgeLen As Double = 0
                                ' With two type-2 edges, the first type-0 edge is the width across
                                ' the strip. If it is shorter than minWidth, the triangle is
                                ' excluded and the edge and its twin become type 2, so neighbours
                                ' see that side as closed. With minWidth 1.0, an edge of 0.8 gives
                                ' -1 and an edge of 1.2 gives 1. If the third edge is neither 0
                                ' nor 2, no branch applies and inDA stays 0.
                                If cTri.he.edgeType = 0 Then
                                    dEdgeLen = cTri.he.edgeLength(_vList)
                                    If dEdgeLen < minWidth Then
                                        _tList(i1).inDA = -1
                                        cTri.he.edgeType = 2
                                        cTri.he.twinHE.edgeType = 2
                                    Else
                                        _tList(i1).inDA = 1
                                    End If
                                ElseIf cTri.he.nextHE.edgeType = 0 Then
                                    dEdgeLen = cTri.he.nextHE.edgeLength(_vList)
                                    If dEdgeLen < minWidth Then
                                        _tList(i1).inDA = -1
                                        cTri.he.nextHE.edgeType = 2
                                        cTri.he.nextHE.twinHE.edgeType = 2
                                    Else
                                        _tList(i1).inDA = 1
                                    End If
                                ElseIf cTri.he.nextHE.nextHE.edgeType = 0 Then
                                    dEdgeLen = cTri.he.nextHE.nextHE.edgeLength(_vList)
                                    If dEdgeLen < minWidth Then
                                        _tList(i1).inDA = -1
                                        cTri.he.nextHE.nextHE.edgeType = 2
                                        cTri.he.nextHE.nextHE.twinHE.edgeType = 2
                                    Else
                                        _tList(i1).inDA = 1
                                    End If
                                End If
                            Else
                                ' With no type-2 edges, or with one, the triangle becomes part of
                                ' a strip (inDA 1), and the later passes pick it up.
                                _tList(i1).inDA = 1
                            End If
                        End If
                    End If
                End If
            Next i1
            '
            ' now collect the line features
            ' and write them out
            Dim dictEdges As New Dictionary(Of String, List(Of clsPoint))
            ' dictEdges holds lines that are still open. Each is keyed by the text of one endpoint
            ' rounded to 0.1 and waits for a later junction to append its centre point; the line
            ' is then written and removed.
            Dim ptL As List(Of clsPoint)
            ' ptLines and reversedL are filled in step with edgeL, one entry per loop edge and
            ' Nothing for an edge whose key is already stored, so index i2 names the same edge in
            ' all three lists.
            Dim ptLines As New List(Of List(Of clsPoint))
            Dim reversedL As List(Of Boolean) = New List(Of Boolean)
            '
            If bShowProgress = True Then
                ' First cancel checkpoint. The run is logged as cancelled and returns 1000001, and
                ' Finally closes the file with whatever has been written so far.
                If frmProg.cancelPressed = True Then
                    tCommon.ET_WriteLogEntry("Creating Centreline Vectors", "Application cancelled by user before completion", False)
                    wCenterlinesOut = 1000001
                    Exit Function
                Else
                    frmProg.updateProgress("Searching for Candidate Edges", "", 2)
                End If
            End If
            '
            For i1 As Integer = 0 To _tList.Count - 1
                ' Junction pass: only triangles still at 0 after classification, meaning
                ' non-background triangles that were not resolved as strip or excluded, start a
                ' loop trace here.
                If _tList(i1).he.DestinationVertex <= 8 Or _tList(i1).he.nextHE.DestinationVertex <= 8 Or _tList(i1).he.nextHE.nextHE.DestinationVertex <= 8 Then
                    ' triangle is part of background region
                ElseIf _tList(i1).inDA = -1 Then
                    ' triangle is outside the defined width
                ElseIf _tList(i1).inDA = 0 Then
                    ' triangle is inside all lane markings
                    ' find the centrelines
                    Dim vEvalTriangle As clsTriangle = _tList(i1)
                    Dim hdgEval As clsHEdge
                    tEval = vEvalTriangle
                    ' edgeL starts empty, so a junction with no type-0 edge leading into a
                    ' triangle with inDA above 0 fails the Count check below and is skipped.
                    Dim edgeL As New List(Of clsHEdge)
                    Dim edgeS As clsHEdge
                    Dim isFull As Boolean = False
                    Dim edgeE As clsHEdge
                    '
                    ' currently there is no checking for 'pinched' carriageways so that
                    ' the centreline still only has a single edge across any 'pinched' area
                    '
                    If vEvalTriangle.he.twinHE.edgeType = 0 And vEvalTriangle.he.twinHE.triangle.inDA > 0 Then
                        ' The first edge whose twin is type 0 and leads into a triangle already
                        ' above 0 starts the trace. The junction is then set to 1, so later passes
                        ' treat it like a strip triangle. isFull is passed for TraceHalfEdgeLoop
                        ' to fill in.
                        vEvalTriangle.inDA = 1
                        edgeE = vEvalTriangle.he
                        edgeL = TraceHalfEdgeLoop(edgeE, isFull)
                    ElseIf vEvalTriangle.he.nextHE.twinHE.edgeType = 0 And vEvalTriangle.he.nextHE.twinHE.triangle.inDA > 0 Then
                        vEvalTriangle.inDA = 1
                        edgeE = vEvalTriangle.he.nextHE
                        edgeL = TraceHalfEdgeLoop(edgeE, isFull)
                    ElseIf vEvalTriangle.he.nextHE.nextHE.twinHE.edgeType = 0 And vEvalTriangle.he.nextHE.nextHE.twinHE.triangle.inDA > 0 Then
                        vEvalTriangle.inDA = 1
                        edgeE = vEvalTriangle.he.nextHE.nextHE
                        edgeL = TraceHalfEdgeLoop(edgeE, isFull)
                    End If
                    If edgeL IsNot Nothing Then
                        If edgeL.Count > 0 Then
                            ' if evaluating this edges twin didn't find close vertices on either
                            ' side then add it
                            ptLines.Clear()
                            reversedL.Clear()
                            ' dTotal2, dTotal3 and iCount sum the start midpoints of the candidate
                            ' and placeholder edges. Their mean becomes the junction's centre
                            ' point when no smoothing point is found.
                            Dim dTotal2 As Double = 0
                            Dim dTotal3 As Double = 0
                            Dim bEnd As Boolean = False
                            Dim iCount As Integer = 0
                            Dim pCL As clsPoint
                            Dim dLongest As Double = 0.0#
                            Dim ptBre As clsPoint
                            Dim dBreLen As Double
                            Dim bHasBre As Boolean

                            For i2 As Integer = 0 To edgeL.Count - 1
                                ' dLongest is the length of the loop's longest edge. A walk that
                                ' ends in a bre must be at least this long to be kept as a whole
                                ' line.
                                dLongest = Math.Max(dLongest, edgeL(i2).edgeLength(_vList))
                            Next i2
                            '
                            For i2 As Integer = 0 To edgeL.Count - 1
                                edgeS = edgeL(i2)
                                ' The midpoint of the edge. DestinationVertex is 1-based, hence
                                ' the -1 into _vList, and the twin's destination is this edge's
                                ' start vertex.
                                xD = (_vList.Item(edgeS.DestinationVertex - 1).x + _vList.Item(edgeS.twinHE.DestinationVertex - 1).x) / 2
                                yD = (_vList.Item(edgeS.DestinationVertex - 1).y + _vList.Item(edgeS.twinHE.DestinationVertex - 1).y) / 2
                                ' The key rounds to one decimal, so midpoint (12.34, 5.67) gives
                                ' "12.3-5.7". Lines are matched only by this text, which means
                                ' points that round alike share a key.
                                sKey = xD.ToString("0.0") & "-" & yD.ToString("0.0")
                                ptL = New List(Of clsPoint)
                                pCL = New clsPoint(xD, yD, 0)
                                '
                                dBreLen = 0
                                bHasBre = False
                                '
                                If dictEdges.ContainsKey(sKey) = False Then
                                    ' this is a candidate for centreline
                                    ptL.Add(pCL)
                                    ' follow until the end of the bre
                                    ' writing out all nodes along the way
                                    bEnd = False
                                    hdgEval = edgeS
                                    '
                                    Do Until bEnd = True
                                        ' Each step crosses into the twin triangle. If one of its
                                        ' other edges is type 0 and the other type 2, the type-2
                                        ' edge becomes 3 and the walk moves on across the type-0
                                        ' edge. If both are type 2, the triangle is a dead end
                                        ' (bre): both become type 1 and the walk stops. Any other
                                        ' mix stops the walk without a bre.
                                        If hdgEval.twinHE.nextHE.edgeType = 0 And hdgEval.twinHE.nextHE.nextHE.edgeType = 2 Then
                                            ' Type 3 stops later walks, which test for type 2,
                                            ' from running along the same side again. The final
                                            ' pass turns 3 back into 2.
                                            hdgEval.twinHE.nextHE.nextHE.edgeType = 3
                                            hdgEval = hdgEval.twinHE.nextHE
                                        ElseIf hdgEval.twinHE.nextHE.nextHE.edgeType = 0 And hdgEval.twinHE.nextHE.edgeType = 2 Then
                                            hdgEval.twinHE.nextHE.edgeType = 3
                                            hdgEval = hdgEval.twinHE.nextHE.nextHE
                                        ElseIf hdgEval.twinHE.nextHE.edgeType = 2 And hdgEval.twinHE.nextHE.nextHE.edgeType = 2 Then
                                            hdgEval.twinHE.nextHE.edgeType = 1
                                            hdgEval.twinHE.nextHE.nextHE.edgeType = 1
                                            hdgEval = hdgEval.twinHE.nextHE
                                            bHasBre = True
                                            bEnd = True
                                        Else
                                            bEnd = True
                                        End If
                                        '
                                        If bEnd = False Then
                                            xN = (_vList.Item(hdgEval.DestinationVertex - 1).x + _vList.Item(hdgEval.twinHE.DestinationVertex - 1).x) / 2
                                            yN = (_vList.Item(hdgEval.DestinationVertex - 1).y + _vList.Item(hdgEval.twinHE.DestinationVertex - 1).y) / 2
                                            ' Each step adds the distance between consecutive
                                            ' midpoints, so a step from (0,0) to (3,4) adds 5 to
                                            ' dBreLen.
                                            dLen = Math.Sqrt(((xN - xD) * (xN - xD)) + ((yN - yD) * (yN - yD)))
                                            ptL.Add(New clsPoint(xN, yN, 0))
                                            xD = xN
                                            yD = yN
                                            dBreLen += dLen
                                        End If
                                        '
                                        If bHasBre = True Then
                                            If ptL.Count > 1 Then
                                                ' When the line has more than its start point,
                                                ' ChooseSnapPoint picks the end from the dead-end
                                                ' edge and the points so far. When it has only the
                                                ' start point, the end is the dead-end edge's
                                                ' destination vertex.
                                                ptBre = ChooseSnapPoint(hdgEval, ptL)
                                                xN = ptBre.X
                                                yN = ptBre.Y
                                            Else
                                                xN = _vList.Item(hdgEval.DestinationVertex - 1).x
                                                yN = _vList.Item(hdgEval.DestinationVertex - 1).y
                                                ptBre = New clsPoint(xN, yN, 0)
                                            End If
                                            dLen = Math.Sqrt(((xN - xD) * (xN - xD)) + ((yN - yD) * (yN - yD)))
                                            ptL.Add(ptBre)
                                            dBreLen += dLen
                                        End If
                                    Loop
                                    '
                                    If dBreLen < dLongest And bHasBre Then
                                        ' if we are going to throw this away because the bre is too short
                                        ' we still need to replace the end node with the bre node
                                        ' and identify the centreline
                                        ptL.Clear()
                                        ' The start midpoint of a short bre walk is not added to
                                        ' the average. The one-point entry is used later to close
                                        ' a stored line keyed on that end point.
                                        ptL.Add(New clsPoint(xN, yN, 0))
                                        ptLines.Add(ptL)
                                        reversedL.Add(True)
                                    ElseIf bHasBre Then
                                        ptLines.Add(ptL)
                                        ' reversedL True marks bre walks, whose stored key is then
                                        ' taken from the start midpoint and not from the far end.
                                        reversedL.Add(True)
                                        ' assign the X and Y values
                                        '
                                        dTotal2 += pCL.X
                                        dTotal3 += pCL.Y
                                        iCount += 1
                                    Else
                                        ptLines.Add(ptL)
                                        ' A walk that stopped without reaching a bre is keyed on
                                        ' its far end when stored, so a later junction with a
                                        ' matching edge midpoint can close it.
                                        reversedL.Add(False)
                                        dTotal2 += pCL.X
                                        dTotal3 += pCL.Y
                                        iCount += 1
                                    End If
                                Else
                                    '
                                    ' this should occur even if sKey exists in the centreline list
                                    ' so that the average value can be used for the centreline features far end
                                    dTotal2 += pCL.X
                                    dTotal3 += pCL.Y
                                    iCount += 1
                                    ' The Nothing placeholder keeps the indexes aligned with
                                    ' edgeL. The write loop finds the stored line again by
                                    ' recomputing this edge's key.
                                    ptLines.Add(Nothing)
                                    reversedL.Add(False)
                                End If
                            Next i2
                            '
                            Dim ptAve As clsPoint
                            If isFull = True Then
                                ' FindSmoothingPoint is tried only when TraceHalfEdgeLoop reported
                                ' the loop as full. A Nothing result falls back to the averaging
                                ' below.
                                ptAve = FindSmoothingPoint(edgeL, ptLines, dictEdges)
                                If ptAve Is Nothing Then
                                    ' we are going with the average value of all available lines within the group
                                    If iCount <= 1 Then
                                        ' With at most one candidate, the average would be at best that
                                        ' single midpoint. Instead the centre is taken as the mean
                                        ' of all edge midpoints in the loop: midpoints (0,0),
                                        ' (4,0) and (2,3) give (2,1).
                                        dTotal2 = 0
                                        dTotal3 = 0
                                        iCount = 0
                                        For i2 As Integer = 0 To edgeL.Count - 1
                                            edgeS = edgeL(i2)
                                            xD = (_vList.Item(edgeS.DestinationVertex - 1).x + _vList.Item(edgeS.twinHE.DestinationVertex - 1).x) / 2
                                            yD = (_vList.Item(edgeS.DestinationVertex - 1).y + _vList.Item(edgeS.twinHE.DestinationVertex - 1).y) / 2
                                            dTotal2 += xD
                                            dTotal3 += yD
                                            iCount += 1
                                        Next i2
                                        ' iCount is at least 1 here because edgeL is known to be
                                        ' non-empty, so the division is always defined.
                                        xD = dTotal2 / iCount
                                        yD = dTotal3 / iCount
                                    Else
                                        ' what we have will already match the points already used
                                        ' as part of the skeleton
                                        xD = dTotal2 / iCount
                                        ' For example, counted midpoints at (0,0) and (4,2) give a
                                        ' centre at (2,1).
                                        yD = dTotal3 / iCount
                                    End If
                                    ptAve = New clsPoint(xD, yD, 0)
                                End If
                            Else
                                ' use the average node as a mid point value
                                If iCount <= 1 Then
                                    ' The same fallback as for a full loop. With one counted
                                    ' midpoint or none, every edge midpoint of the loop is
                                    ' averaged instead.
                                    dTotal2 = 0
                                    dTotal3 = 0
                                    iCount = 0
                                    For i2 As Integer = 0 To edgeL.Count - 1
                                        edgeS = edgeL(i2)
                                        xD = (_vList.Item(edgeS.DestinationVertex - 1).x + _vList.Item(edgeS.twinHE.DestinationVertex - 1).x) / 2
                                        yD = (_vList.Item(edgeS.DestinationVertex - 1).y + _vList.Item(edgeS.twinHE.DestinationVertex - 1).y) / 2
                                        dTotal2 += xD
                                        dTotal3 += yD
                                        iCount += 1
                                    Next i2
                                    xD = dTotal2 / iCount
                                    yD = dTotal3 / iCount
                                Else
                                    xD = dTotal2 / iCount
                                    yD = dTotal3 / iCount
                                End If
                                ptAve = New clsPoint(xD, yD, 0)
                            End If
                            ' write out all vectors
                            For i2 As Integer = 0 To edgeL.Count - 1
                                ' Second walk over the loop. Here each entry either closes a
                                ' stored line, is stored to wait for another junction, or closes a
                                ' line through its bre end point.
                                ptL = ptLines.Item(i2)
                                If ptL Is Nothing Then
                                    ' it is not a candidate, so discard
                                    ' find the centre point
                                    edgeS = edgeL(i2)
                                    ' centrelines are single edges across the carriageway
                                    xD = (_vList.Item(edgeS.DestinationVertex - 1).x + _vList.Item(edgeS.twinHE.DestinationVertex - 1).x) / 2
                                    yD = (_vList.Item(edgeS.DestinationVertex - 1).y + _vList.Item(edgeS.twinHE.DestinationVertex - 1).y) / 2
                                    sKey = xD.ToString("0.0") & "-" & yD.ToString("0.0")
                                    ' A placeholder whose key names a stored line closes that
                                    ' line: ptAve is appended, the line is written, and the key is
                                    ' removed so the final flush does not write the line again.
                                    If dictEdges.ContainsKey(sKey) = True Then
                                        ptL = dictEdges.Item(sKey)
                                        ptL.Add(ptAve)
                                        If ptL.Count > 1 Then
                                            ' The count written is the number of points plus one,
                                            ' covering the _dZero pair that follows the
                                            ' coordinates.
                                            mBW.Write(ptL.Count + 1)
                                            For Each pt As clsPoint In ptL
                                                mBW.Write(pt.X)
                                                mBW.Write(pt.Y)
                                            Next
                                            mBW.Write(_dZero)
                                            mBW.Write(_dZero)
                                            iEdgeCount += 1
                                        End If
                                        '
                                        dictEdges.Remove(sKey)
                                    End If
                                ElseIf ptL.Count > 1 Then
                                    ' just insert the Ave point at the beginning of pointL
                                    ptL.Insert(0, ptAve)
                                    ' work out which end this line has been added to
                                    If reversedL.Item(i2) = True Then
                                        ' at the beginning
                                        ptE = ptLines.Item(i2).Item(1)
                                    Else
                                        ' at the end
                                        ptE = ptLines.Item(i2).Item(ptLines.Item(i2).Count - 1)
                                    End If
                                    '
                                    sKey = ptE.X.ToString("0.0") & "-" & ptE.Y.ToString("0.0")
                                    ' After ptAve is put at index 0, item 1 is the original start
                                    ' midpoint and the last item is the far end. Bre lines are
                                    ' keyed on the former and others on the latter, and the first
                                    ' line to claim a key keeps it.
                                    If dictEdges.ContainsKey(sKey) = False Then
                                        dictEdges.Add(sKey, ptL)
                                    End If
                                Else
                                    ' a single node: close the line that already ends at this node
                                    ptE = ptLines.Item(i2).Item(0)
                                    sKey = ptE.X.ToString("0.0") & "-" & ptE.Y.ToString("0.0")
                                    If dictEdges.ContainsKey(sKey) = True Then
                                        ptL = dictEdges.Item(sKey)
                                        ptL.Add(ptAve)
                                        If ptL.Count > 1 Then
                                            mBW.Write(ptL.Count + 1)
                                            For Each pt As clsPoint In ptL
                                                mBW.Write(pt.X)
                                                mBW.Write(pt.Y)
                                            Next
                                            mBW.Write(_dZero)
                                            mBW.Write(_dZero)
                                            iEdgeCount += 1
                                        End If
                                        '
                                        dictEdges.Remove(sKey)
                                    End If
                                End If
                            Next i2
                        End If
                    End If
                End If
            Next i1
            '
            For Each kvp As KeyValuePair(Of String, List(Of clsPoint)) In dictEdges
                ' Lines that no junction closed are written as they stand, without an appended
                ' centre point.
                ptL = kvp.Value
                If ptL IsNot Nothing Then
                    If ptL.Count > 1 Then
                        mBW.Write(ptL.Count + 1)
                        For Each pt As clsPoint In ptL
                            mBW.Write(pt.X)
                            mBW.Write(pt.Y)
                        Next
                        mBW.Write(_dZero)
                        mBW.Write(_dZero)
                        iEdgeCount += 1
                    End If
                End If
            Next
            '
            dictEdges.Clear()
            ' ptLines is cleared so the next two passes can reuse it for their own lines, which
            ' they write straight out.
            ptLines.Clear()
            '
            If bShowProgress = True Then
                If frmProg.cancelPressed = True Then
                    tCommon.ET_WriteLogEntry("Creating Centreline Vectors", "Application cancelled by user before completion", False)
                    wCenterlinesOut = 1000001
                    Exit Function
                Else
                    frmProg.updateProgress("Analysing Remaining Gaps", "", 3)
                End If
            End If

            ' Gap pass over strip triangles (inDA above 0), which now include the junctions set to
            ' 1 above.
            For i1 As Integer = 0 To _tList.Count - 1
                If _tList(i1).he.DestinationVertex <= 8 Or _tList(i1).he.nextHE.DestinationVertex <= 8 Or _tList(i1).he.nextHE.nextHE.DestinationVertex <= 8 Then
                    ' triangle is part of background region
                ElseIf _tList(i1).inDA = -1 Then
                    ' triangle is outside the defined width
                ElseIf _tList(i1).inDA > 0 Then
                    ' triangle is inside all lane markings
                    ' find the centrelines
                    Dim vEvalTriangle As clsTriangle = _tList(i1)
                    ' Counts type-2 edges as they stand now, including edges closed for being
                    ' narrower than minWidth. Walked edges are type 3 or 1 by this point and are
                    ' not counted.
                    Dim iConnected As Integer = 0
                    If vEvalTriangle.he.edgeType = 2 Then
                        iConnected += 1
                    End If
                    If vEvalTriangle.he.nextHE.edgeType = 2 Then
                        iConnected += 1
                    End If
                    If vEvalTriangle.he.nextHE.nextHE.edgeType = 2 Then
                        iConnected += 1
                    End If
                    '
                    If iConnected = 2 Then
                        ' we have a part of an unclosed centreline that is not connected at this point
                        ' the centreline cannot pass to the inside of this point
                        ' work out which side is open and write out from there
                        Dim hdgS As clsHEdge = Nothing
                        Dim vCen As clsVertex = Nothing
                        Dim hdgEnd As clsHEdge
                        '
                        If vEvalTriangle.he.edgeType = 0 Then
                            ' The first type-0 half-edge is taken as the open side hdgS; if
                            ' neither of the first two is type 0, the third is taken without a
                            ' check. vCen is the vertex opposite hdgS, and the two other
                            ' half-edges become type 1 on this side only, not on their twins.
                            hdgS = vEvalTriangle.he
                            vCen = _vList.Item(hdgS.nextHE.DestinationVertex - 1)
                            hdgEnd = hdgS.nextHE
                            hdgS.nextHE.edgeType = 1
                            hdgS.nextHE.nextHE.edgeType = 1
                        Else
                            If vEvalTriangle.he.nextHE.edgeType = 0 Then
                                hdgS = vEvalTriangle.he.nextHE
                                vCen = _vList.Item(hdgS.nextHE.DestinationVertex - 1)
                                hdgEnd = hdgS.nextHE
                                hdgS.nextHE.edgeType = 1
                                hdgS.nextHE.nextHE.edgeType = 1
                            Else
                                hdgS = vEvalTriangle.he.nextHE.nextHE
                                vCen = _vList.Item(hdgS.nextHE.DestinationVertex - 1)
                                hdgEnd = hdgS.nextHE
                                hdgS.nextHE.edgeType = 1
                                hdgS.nextHE.nextHE.edgeType = 1
                            End If
                        End If
                        '
                        If hdgS Is Nothing Then
                        Else
                            ' The line starts at the vertex opposite the open side, so it runs
                            ' from that corner out through the strip.
                            Dim ptMid As clsPoint = New clsPoint(vCen.x, vCen.y, 0)

                            Dim ptC As clsPoint = New clsPoint(vCen.x, vCen.y, 0)
                            '
                            sKey = ptC.X.ToString("0.0") & "-" & ptC.Y.ToString("0.0")
                            xD = ptC.X
                            yD = ptC.Y
                            dTotal = 0#
                            If dictEdges.ContainsKey(sKey) = False Then

                                ptL = New List(Of clsPoint)
                                ptL.Add(ptC)
                                ' The first step runs from the vertex to the midpoint of the open
                                ' side. For example, vertex (0,0) and midpoint (3,4) give dTotal
                                ' 5.
                                xN = (_vList.Item(hdgS.DestinationVertex - 1).x + _vList.Item(hdgS.twinHE.DestinationVertex - 1).x) / 2
                                yN = (_vList.Item(hdgS.DestinationVertex - 1).y + _vList.Item(hdgS.twinHE.DestinationVertex - 1).y) / 2
                                dLen = Math.Sqrt(((xN - xD) * (xN - xD)) + ((yN - yD) * (yN - yD)))
                                dTotal += dLen
                                xD = xN
                                yD = yN
                                ptL.Add(New clsPoint(xN, yN, 0))

                                Dim bEnd As Boolean = False
                                Dim bBre As Boolean = False
                                '
                                Do Until bEnd = True
                                    ' The same walk rules as the junction pass, except that the
                                    ' walk also stops on reaching a triangle with inDA below 0.
                                    If hdgS.twinHE.triangle.inDA < 0 Then
                                        bEnd = True
                                    ElseIf hdgS.twinHE.nextHE.edgeType = 0 And hdgS.twinHE.nextHE.nextHE.edgeType = 2 Then
                                        ' Marked 3 for the same reason as in the junction walk,
                                        ' and restored to 2 in the final pass.
                                        hdgS.twinHE.nextHE.nextHE.edgeType = 3
                                        hdgS = hdgS.twinHE.nextHE
                                    ElseIf hdgS.twinHE.nextHE.nextHE.edgeType = 0 And hdgS.twinHE.nextHE.edgeType = 2 Then
                                        hdgS.twinHE.nextHE.edgeType = 3
                                        hdgS = hdgS.twinHE.nextHE.nextHE
                                    ElseIf hdgS.twinHE.nextHE.edgeType = 2 And hdgS.twinHE.nextHE.nextHE.edgeType = 2 Then
                                        hdgS.twinHE.nextHE.edgeType = 1
                                        hdgS.twinHE.nextHE.nextHE.edgeType = 1
                                        hdgS = hdgS.twinHE.nextHE
                                        bBre = True
                                        bEnd = True
                                    Else
                                        bEnd = True
                                    End If
                                    '
                                    If bEnd = False Then
                                        xN = (_vList.Item(hdgS.DestinationVertex - 1).x + _vList.Item(hdgS.twinHE.DestinationVertex - 1).x) / 2
                                        yN = (_vList.Item(hdgS.DestinationVertex - 1).y + _vList.Item(hdgS.twinHE.DestinationVertex - 1).y) / 2
                                        ptL.Add(New clsPoint(xN, yN, 0))
                                        dLen = Math.Sqrt(((xN - xD) * (xN - xD)) + ((yN - yD) * (yN - yD)))
                                        dTotal += dLen
                                        If ptL.Count = 2 Then
                                            ptMid = PickClosestPoint(hdgEnd, ptL)
                                            ptL.Insert(0, ptMid)
                                        End If
                                        xD = xN
                                        yD = yN
                                    End If
                                    '
                                    If bBre = True Then
                                        ' we need to follow this bre and include it
                                        If ptL.Count > 1 Then
                                            ' At a bre the end point comes from ChooseSnapPoint,
                                            ' because by now the line holds at least the vertex
                                            ' and one midpoint.
                                            ptC = ChooseSnapPoint(hdgS, ptL)
                                            xN = ptC.X
                                            yN = ptC.Y
                                        Else
                                            xN = _vList.Item(hdgS.DestinationVertex - 1).x
                                            yN = _vList.Item(hdgS.DestinationVertex - 1).y
                                            ptC = New clsPoint(xN, yN, 0)
                                        End If
                                        ptL.Add(ptC)
                                        dLen = Math.Sqrt(((xN - xD) * (xN - xD)) + ((yN - yD) * (yN - yD)))
                                        dTotal += dLen
                                    End If
                                Loop
                                '
                                If ptL.Count >= 3 Then
                                    If dTotal < minWidth Then
                                        ' discard
                                    Else
                                        ' ptC is the last point added: the bre snap point, or the
                                        ' starting vertex if no bre was reached.
                                        sKey = ptC.X.ToString("0.0") & "-" & ptC.Y.ToString("0.0")
                                        If dictEdges.ContainsKey(sKey) = False Then
                                            ptLines.Add(ptL)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next i1
            '
            For Each ptL In ptLines
                ' Lines from the gap pass are written straight away; entries that are Nothing or
                ' have a single point are skipped.
                If ptL Is Nothing Then
                ElseIf ptL.Count > 1 Then
                    mBW.Write(ptL.Count + 1)
                    For Each pt As clsPoint In ptL
                        mBW.Write(pt.X)
                        mBW.Write(pt.Y)
                    Next
                    mBW.Write(_dZero)
                    mBW.Write(_dZero)
                    iEdgeCount += 1
                End If
            Next
            '
            ptLines.Clear()
            '
            If bShowProgress = True Then
                If frmProg.cancelPressed = True Then
                    tCommon.ET_WriteLogEntry("Creating Centreline Vectors", "Application cancelled by user before completion", False)
                    wCenterlinesOut = 1000001
                    Exit Function
                Else
                    frmProg.updateProgress("Tracing Open Line Ends", "", 4)
                End If
            End If
            '
            For i1 As Integer = 0 To _tList.Count - 1
                ' Open-end pass: strip triangles with exactly one type-2 edge start a line through
                ' their two other edges.
                If _tList(i1).he.DestinationVertex <= 8 Or _tList(i1).he.nextHE.DestinationVertex <= 8 Or _tList(i1).he.nextHE.nextHE.DestinationVertex <= 8 Then
                    ' triangle is part of background region
                ElseIf _tList(i1).inDA = -1 Then
                    ' triangle is outside the defined width
                ElseIf _tList(i1).inDA > 0 Then
                    ' follow the centreline out of a triangle that is connected on one side only
                    Dim vEvalTriangle As clsTriangle = _tList(i1)
                    Dim iConnected As Integer = 0
                    If vEvalTriangle.he.edgeType = 2 Then
                        iConnected += 1
                    End If
                    If vEvalTriangle.he.nextHE.edgeType = 2 Then
                        iConnected += 1
                    End If
                    If vEvalTriangle.he.nextHE.nextHE.edgeType = 2 Then
                        iConnected += 1
                    End If
                    '
                    If iConnected = 1 Then
                        dTotal = 0#
                        Dim hdgStart As clsHEdge
                        ' hdgStart is the half-edge that follows the type-2 one in the triangle's
                        ' cycle: he.nextHE when he is type 2, and he when he.nextHE.nextHE is type
                        ' 2.
                        If vEvalTriangle.he.edgeType = 2 Then
                            hdgStart = vEvalTriangle.he.nextHE
                        ElseIf vEvalTriangle.he.nextHE.edgeType = 2 Then
                            hdgStart = vEvalTriangle.he.nextHE.nextHE
                        Else
                            hdgStart = vEvalTriangle.he
                        End If
                        '
                        ptL = New List(Of clsPoint)
                        ' The line starts at the midpoint of hdgStart and then steps to the
                        ' midpoint of the third edge, hdgS, where the walk continues.
                        xD = (_vList.Item(hdgStart.DestinationVertex - 1).x + _vList.Item(hdgStart.twinHE.DestinationVertex - 1).x) / 2
                        yD = (_vList.Item(hdgStart.DestinationVertex - 1).y + _vList.Item(hdgStart.twinHE.DestinationVertex - 1).y) / 2
                        ptL.Add(New clsPoint(xD, yD, 0))
                        Dim hdgS As clsHEdge = hdgStart.nextHE
                        xN = (_vList.Item(hdgS.DestinationVertex - 1).x + _vList.Item(hdgS.twinHE.DestinationVertex - 1).x) / 2
                        yN = (_vList.Item(hdgS.DestinationVertex - 1).y + _vList.Item(hdgS.twinHE.DestinationVertex - 1).y) / 2
                        dLen = Math.Sqrt(((xN - xD) * (xN - xD)) + ((yN - yD) * (yN - yD)))
                        dTotal += dLen
                        xD = xN
                        yD = yN
                        ptL.Add(New clsPoint(xN, yN, 0))
                        '
                        Dim bEnd As Boolean = False
                        Do Until bEnd = True
                            ' This walk has no bre step, so a triangle whose other two edges are
                            ' both type 2 simply ends the line.
                            If hdgS.twinHE.nextHE.edgeType = 0 And hdgS.twinHE.nextHE.nextHE.edgeType = 2 Then
                                hdgS.twinHE.nextHE.nextHE.edgeType = 3
                                hdgS = hdgS.twinHE.nextHE
                            ElseIf hdgS.twinHE.nextHE.nextHE.edgeType = 0 And hdgS.twinHE.nextHE.edgeType = 2 Then
                                hdgS.twinHE.nextHE.edgeType = 3
                                hdgS = hdgS.twinHE.nextHE.nextHE
                            Else
                                bEnd = True
                            End If
                            '
                            If bEnd = False Then
                                xN = (_vList.Item(hdgS.DestinationVertex - 1).x + _vList.Item(hdgS.twinHE.DestinationVertex - 1).x) / 2
                                yN = (_vList.Item(hdgS.DestinationVertex - 1).y + _vList.Item(hdgS.twinHE.DestinationVertex - 1).y) / 2
                                ptL.Add(New clsPoint(xN, yN, 0))
                                dLen = Math.Sqrt(((xN - xD) * (xN - xD)) + ((yN - yD) * (yN - yD)))
                                dTotal += dLen
                                xD = xN
                                yD = yN
                            End If
                        Loop
                        '
                        If ptL.Count > 2 Then
                            ' A line is kept only if it has more than two points, meaning at least
                            ' one step beyond the starting triangle, and a length of at least
                            ' minWidth.
                            If dTotal < minWidth Then
                                ' discard
                            Else
                                ptLines.Add(ptL)
                            End If
                        End If
                    End If
                End If
            Next i1
            '
            For Each ptL In ptLines
                If ptL Is Nothing Then
                ElseIf ptL.Count > 1 Then
                    mBW.Write(ptL.Count + 1)
                    For Each pt As clsPoint In ptL
                        mBW.Write(pt.X)
                        mBW.Write(pt.Y)
                    Next
                    mBW.Write(_dZero)
                    mBW.Write(_dZero)
                    iEdgeCount += 1
                End If
            Next
            '
            If bShowProgress = True Then
                If frmProg.cancelPressed = True Then
                    tCommon.ET_WriteLogEntry("Creating Centreline Vectors", "Application cancelled by user before completion", False)
                    wCenterlinesOut = 1000001
                    Exit Function
                Else
                    frmProg.updateProgress("Consolidating Line Vectors", "", 5)
                End If
            End If
            '
            For i1 As Integer = 0 To _tList.Count - 1
                ' Restore pass: background triangles go back to 0. For strip triangles, any own
                ' half-edge of type 3 is set back to 2 together with its twin, while type 1 edges
                ' stay as they are.
                If _tList(i1).he.DestinationVertex <= 8 Or _tList(i1).he.nextHE.DestinationVertex <= 8 Or _tList(i1).he.nextHE.nextHE.DestinationVertex <= 8 Then
                    ' triangle is part of background region
                    _tList(i1).inDA = 0
                ElseIf _tList(i1).inDA <= 0 Then
                    ' triangle is outside the defined width
                    ' triangle is on the boundary of the DA
                Else
                    Dim eTr As clsTriangle = _tList(i1)
                    '
                    Dim hdgEval As clsHEdge = eTr.he
                    ' Restores both sides of the edge, because the walks set type 3 on only the
                    ' half-edge they passed.
                    If hdgEval.edgeType > 2 Then
                        hdgEval.edgeType = 2
                        hdgEval.twinHE.edgeType = 2
                    End If
                    If hdgEval.nextHE.edgeType > 2 Then
                        hdgEval.nextHE.edgeType = 2
                        hdgEval.nextHE.twinHE.edgeType = 2
                    End If
                    If hdgEval.nextHE.nextHE.edgeType > 2 Then
                        hdgEval.nextHE.nextHE.edgeType = 2
                        hdgEval.nextHE.nextHE.twinHE.edgeType = 2
                    End If
                End If
            Next i1
            ' The writer is closed before the count is returned, and Finally closes it again on
            ' the way out.
            mBW.Close()
            ' 
            wCenterlinesOut = 0 - iEdgeCount
            Exit Function
            '
        Catch ex As Exception
            ' The error is logged with the exception message and the version string and returns
            ' 1000099. GoTo sub_exit leaves through Finally, which closes the writer.
            tCommon.ET_WriteLogEntry("Error in wCenterlinesOut" & vbNewLine & ex.Message & tCommon.ET_GetVerString.Invoke(), "", False)
            wCenterlinesOut = 1000099
            GoTo sub_exit
        Finally
            If mBW IsNot Nothing Then mBW.Close()
        End Try
        '
sub_exit:
        Exit Function
    End Function
End Class
