' Finds groups of triangles in the surface that are enclosed by typed half-edges, traces each
' group's boundary as one or more vertex loops, and writes them to a binary file. The stages run
' in order on the shared triangle list. A flood fill from the triangle at _vList(1) marks the
' surrounding region, and a second flood fill labels each enclosed group with inDA = 1. Two passes
' then pull small triangles into a group, or hand them back, using aggTol, and a boundary walk
' grows each group's edge chain. Each chain is split into loops keyed by their end vertex, the
' outer loop is picked with ContainsPoint, and a last pass resets the markings. The inDA flags and
' edgeType values on the shared triangles and half-edges carry all state between stages, so each
' stage depends on the markings the earlier ones left.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class TinSurface

    'standard tin variables

#Region "Aggregate Polygons"
    ''' <summary>
    ''' On success it returns 0 or a negative value, 1000001 when the user cancels at a progress
    ''' check, and 1000099 when an exception is raised. frmProg may be Nothing, which turns off
    ''' progress display and cancel checks. The Finally block closes outF on every exit, including
    ''' the early cancel returns. inDA and edgeType are rewritten in place, so a later call starts
    ''' from the edge types this call left behind.
    ''' </summary>
    Public Function wAggregatePolygons(ByVal outFileName As String, ByVal aggTol As Double, ByRef frmProg As BriveLia.frmRun) As Integer
        ' What it does:
        ' Delineates polygon contours from the surface
        ' and writes them to the output file in Surfer
        ' readable format

        Dim outF As New System.IO.BinaryWriter(System.IO.File.Open(outFileName, System.IO.FileMode.Create))
        Dim progSteps As Boolean
        Dim q As Integer
        Dim s As clsTriangle
        Dim multi As Boolean
        Dim z As clsTriangle
        Dim holesList As New List(Of clsTriangle)
        Dim ed As clsHEdge
        Dim ctr, k As Integer
        Dim edgeList As List(Of clsHEdge)
        Dim firstEd, lastEd, prevEd As clsHEdge
        Dim twinEd As clsHEdge
        Dim triNum As Integer
        Dim v1v2, v2v3 As Double
        Dim dist, longDist As Double
        Dim vnCnt As Integer
        Dim noGo, firstPass As Boolean
        Dim ctr2 As Integer

        Dim aggLoops As Dictionary(Of Integer, List(Of clsHEdge))
        Dim aggLoop As List(Of clsHEdge)
        Dim firstVtx As clsVertex
        Dim lastVertex As clsVertex
        Dim aggLoopNumber As Integer
        Dim loopKey As Integer
        Dim kvp, nkvp As KeyValuePair(Of Integer, List(Of clsHEdge))
        Dim ctr3 As Integer
        Dim hed As clsHEdge
        Dim s1 As clsTriangle

        Try
            If Not frmProg Is Nothing Then progSteps = True
            If progSteps Then
                frmProg.initStep("Mark Aggregate Edges :", "Fixing existing triangles .. ", 1, 5, 1)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()
            End If

            k = 0
            ' In this method inDA works as a per-triangle state: 0 unvisited, -1 reached by the
            ' outer fill, 1 inside an enclosed group, 2 a small triangle absorbed or pending, -2
            ' already taken into an edge chain.
            For q = 0 To _tList.Count - 1
                _tList(q).inDA = 0
            Next q

            Dim sTrans As New List(Of clsTriangle)
            ' The fill starts from the triangle owning the half-edge of _vList(1), and that
            ' triangle is marked -1 without any check of its own edges.
            firstVtx = _vList(1)
            s = firstVtx.he.triangle
            sTrans.Add(s)
            s.inDA = -1
            ' Breadth-first fill with sTrans as the queue: the head triangle s spreads across each
            ' side whose twin has edgeType 0 into an unvisited neighbour. Marking a triangle when
            ' it is queued keeps it from being queued twice.
            Do
                If Not s.he.twinHE Is Nothing Then
                    If s.he.twinHE.edgeType = 0 And s.he.twinHE.triangle.inDA = 0 Then
                        z = s.he.twinHE.triangle
                        ' A neighbour with any type-2 edge is not filled and stays at 0, so the
                        ' outer region stops at triangles that touch a type-2 border.
                        If Not (z.he.edgeType = 2 Or z.he.nextHE.edgeType = 2 Or z.he.nextHE.nextHE.edgeType = 2) Then
                            s.he.twinHE.triangle.inDA = -1
                            sTrans.Add(s.he.twinHE.triangle)
                        End If
                    End If
                End If
                If Not s.he.nextHE.twinHE Is Nothing Then
                    If s.he.nextHE.twinHE.edgeType = 0 And s.he.nextHE.twinHE.triangle.inDA = 0 Then
                        z = s.he.nextHE.twinHE.triangle
                        If Not (z.he.edgeType = 2 Or z.he.nextHE.edgeType = 2 Or z.he.nextHE.nextHE.edgeType = 2) Then
                            s.he.nextHE.twinHE.triangle.inDA = -1
                            sTrans.Add(s.he.nextHE.twinHE.triangle)
                        End If
                    End If
                End If
                If Not s.he.nextHE.nextHE.twinHE Is Nothing Then
                    If s.he.nextHE.nextHE.twinHE.edgeType = 0 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                        z = s.he.nextHE.nextHE.twinHE.triangle
                        If Not (z.he.edgeType = 2 Or z.he.nextHE.edgeType = 2 Or z.he.nextHE.nextHE.edgeType = 2) Then
                            s.he.nextHE.nextHE.twinHE.triangle.inDA = -1
                            sTrans.Add(s.he.nextHE.nextHE.twinHE.triangle)
                        End If
                    End If
                End If

                ' The head is removed only after its neighbours are queued, and an empty queue
                ' ends the fill.
                sTrans.RemoveAt(0)
                If sTrans.Count <= 0 Then Exit Do
                s = sTrans(0)
            Loop While sTrans.Count > 0

            ' Each triangle whose three vertex numbers are above _initNum, that owns at least one
            ' typed edge and that the outer fill did not reach, seeds a second fill that marks its
            ' whole group with 1.
            For q = 0 To _tList.Count - 1
                If _tList(q).he.DestinationVertex > _initNum And _tList(q).he.nextHE.DestinationVertex > _initNum And _tList(q).he.nextHE.nextHE.DestinationVertex > _initNum Then
                    If _tList(q).he.edgeType > 0 Or _tList(q).he.nextHE.edgeType > 0 Or _tList(q).he.nextHE.nextHE.edgeType > 0 Then
                        s = _tList(q)
                        'check if the current triangle belongs to a polygon marked by
                        If s.inDA = 0 Then
                            ' holesList is the queue for this fill and is empty whenever a new
                            ' seed starts, because the inner loop runs until it drains. The fill
                            ' crosses only the triangle's own sides of type 0, so typed edges
                            ' bound the group, and marking on enqueue means each triangle enters
                            ' the queue at most once per seed.
                            holesList.Add(s)
                            z = s
                            s.inDA = 1
                            multi = True
                            Do While multi
                                'examine the first edge
                                If s.he.edgeType = 0 And s.he.twinHE.triangle.inDA = 0 Then
                                    s.he.twinHE.triangle.inDA = 1
                                    holesList.Add(s.he.twinHE.triangle)
                                End If
                                'examine the second edge
                                If s.he.nextHE.edgeType = 0 And s.he.nextHE.twinHE.triangle.inDA = 0 Then
                                    s.he.nextHE.twinHE.triangle.inDA = 1
                                    holesList.Add(s.he.nextHE.twinHE.triangle)
                                End If
                                'examine the third edge
                                If s.he.nextHE.nextHE.edgeType = 0 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                    s.he.nextHE.nextHE.twinHE.triangle.inDA = 1
                                    holesList.Add(s.he.nextHE.nextHE.twinHE.triangle)
                                End If
                                holesList.RemoveAt(0)
                                If holesList.Count <= 0 Then
                                    multi = False
                                Else
                                    s = holesList(0)
                                End If
                            Loop
                        End If
                    End If
                End If
            Next q
            ' *********************************************************



            For q = 0 To _tList.Count - 1
                ' Reverting the outer fill's -1 to 0 leaves two states before the fix-up passes: 1
                ' for enclosed groups and 0 for everything else, including the region around
                ' _vList(1).
                If _tList(q).inDA = -1 Then _tList(q).inDA = 0
            Next

            If progSteps Then
                If frmProg.cancelPressed Then
                    Call ET_WriteLogEntry("User canceled process", "Information", False)
                    ' The cancel code 1000001 differs from the error code 1000099 and from the
                    ' non-positive success value, so the caller can tell the three outcomes apart.
                    Return 1000001
                End If
                frmProg.updateProgress("Fixing undetected triangles.. ", "", 2)
            End If

            'fixing old indecipherable triangles..
            s = Nothing
            ' First fix-up pass: each unmarked triangle is scored by k, the number of its
            ' neighbours' twin half-edges with edgeType above 0. Small triangles wedged against
            ' typed edges are set to 2 so the tracer takes them into a polygon. GoTo nxtq skips
            ' the remaining cases once one of them has applied.
            For q = 0 To _tList.Count - 1
                If _tList(q).he.DestinationVertex > _initNum And _tList(q).he.nextHE.DestinationVertex > _initNum And _tList(q).he.nextHE.nextHE.DestinationVertex > _initNum Then
                    If _tList(q).inDA = 0 Then
                        'check if around the triangle there are three old line segments
                        s = _tList(q)
                        k = 0

                        If s.he.twinHE.edgeType > 0 Or s.he.nextHE.twinHE.edgeType > 0 Or s.he.nextHE.nextHE.twinHE.edgeType > 0 Then
                            If s.he.twinHE.edgeType > 0 Then k += 1
                            If s.he.nextHE.twinHE.edgeType > 0 Then k += 1
                            If s.he.nextHE.nextHE.twinHE.edgeType > 0 Then k += 1
                            ' With all three neighbour sides typed, the triangle is surrounded, so
                            ' every edge on both faces is cleared and it joins its neighbours
                            ' regardless of size.
                            If k = 3 Then
                                s.inDA = 2
                                s.he.edgeType = 0
                                s.he.nextHE.edgeType = 0
                                s.he.nextHE.nextHE.edgeType = 0
                                s.he.twinHE.edgeType = 0
                                s.he.nextHE.twinHE.edgeType = 0
                                s.he.nextHE.nextHE.twinHE.edgeType = 0
                                GoTo nxtq
                            End If
                            If k = 2 Then
                                ' With two typed sides, the one open side is found by which twin
                                ' is 0. The triangle is absorbed only when that side is shorter
                                ' than aggTol, and that side then becomes the type-2 border while
                                ' the other sides on both faces are cleared. With aggTol = 2.0, an
                                ' open side of 1.5 is absorbed, but one of exactly 2.0 is not,
                                ' because the test is strict.
                                If s.he.twinHE.edgeType = 0 Then
                                    dist = s.he.edgeLength(_vList)
                                    If dist < aggTol Then
                                        s.inDA = 2
                                        s.he.edgeType = 2
                                        s.he.nextHE.edgeType = 0
                                        s.he.nextHE.nextHE.edgeType = 0
                                        s.he.nextHE.twinHE.edgeType = 0
                                        s.he.nextHE.nextHE.twinHE.edgeType = 0
                                        GoTo nxtq
                                    End If
                                ElseIf s.he.nextHE.twinHE.edgeType = 0 Then
                                    dist = s.he.nextHE.edgeLength(_vList)
                                    If dist < aggTol Then
                                        s.inDA = 2
                                        s.he.nextHE.edgeType = 2
                                        s.he.edgeType = 0
                                        s.he.nextHE.nextHE.edgeType = 0
                                        s.he.twinHE.edgeType = 0
                                        s.he.nextHE.nextHE.twinHE.edgeType = 0
                                        GoTo nxtq
                                    End If
                                ElseIf s.he.nextHE.nextHE.twinHE.edgeType = 0 Then
                                    dist = s.he.nextHE.nextHE.edgeLength(_vList)
                                    If dist < aggTol Then
                                        s.inDA = 2
                                        s.he.nextHE.nextHE.edgeType = 2
                                        s.he.edgeType = 0
                                        s.he.nextHE.edgeType = 0
                                        s.he.twinHE.edgeType = 0
                                        s.he.nextHE.twinHE.edgeType = 0
                                        GoTo nxtq
                                    End If
                                End If
                            End If
                            ' With one typed side, both open sides must be shorter than aggTol,
                            ' tested through the longer of the two. Sides of 3.0 and 4.5 give
                            ' longDist = 4.5, which is absorbed when aggTol is 5 but not when it
                            ' is 4. When absorbed, both open sides become type 2 and the typed
                            ' neighbour side is cleared.
                            If k = 1 Then
                                If s.he.twinHE.edgeType > 0 And s.he.nextHE.twinHE.edgeType = 0 And s.he.nextHE.nextHE.twinHE.edgeType = 0 Then
                                    v1v2 = s.he.nextHE.edgeLength(_vList)
                                    v2v3 = s.he.nextHE.nextHE.edgeLength(_vList)
                                    longDist = Math.Max(v1v2, v2v3)
                                    If longDist < aggTol Then
                                        s.he.nextHE.edgeType = 2
                                        s.he.nextHE.nextHE.edgeType = 2
                                        s.he.twinHE.edgeType = 0
                                        s.inDA = 2
                                        GoTo nxtq
                                    End If
                                ElseIf s.he.twinHE.edgeType = 0 And s.he.nextHE.twinHE.edgeType > 0 And s.he.nextHE.nextHE.twinHE.edgeType = 0 Then
                                    v1v2 = s.he.edgeLength(_vList)
                                    v2v3 = s.he.nextHE.nextHE.edgeLength(_vList)
                                    longDist = Math.Max(v1v2, v2v3)
                                    If longDist < aggTol Then
                                        s.he.edgeType = 2
                                        s.he.nextHE.nextHE.edgeType = 2
                                        s.he.nextHE.twinHE.edgeType = 0
                                        s.inDA = 2
                                        GoTo nxtq
                                    End If
                                ElseIf s.he.twinHE.edgeType = 0 And s.he.nextHE.twinHE.edgeType = 0 And s.he.nextHE.nextHE.twinHE.edgeType > 0 Then
                                    v1v2 = s.he.edgeLength(_vList)
                                    v2v3 = s.he.nextHE.edgeLength(_vList)
                                    longDist = Math.Max(v1v2, v2v3)
                                    If longDist < aggTol Then
                                        s.he.edgeType = 2
                                        s.he.nextHE.edgeType = 2
                                        s.he.nextHE.nextHE.twinHE.edgeType = 0
                                        s.inDA = 2
                                        GoTo nxtq
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
nxtq:
            Next

            If progSteps Then
                If frmProg.cancelPressed Then
                    Call ET_WriteLogEntry("User canceled process", "Information", False)
                    Return 1000001
                End If
                frmProg.updateProgress("Fixing undetected triangles.. ", "", 3)
            End If

            ' Second fix-up pass: unmarked triangles whose three neighbour sides are all typed
            ' become 2. Triangles already at 2 are handed back to 0 when they touch one or two
            ' triangles of a marked group (inDA 1) and their other neighbours are at 0.
            For q = 0 To _tList.Count - 1
                'Check to see if one side of the triangle touching an aggregate line
                If _tList(q).he.DestinationVertex > _initNum And _tList(q).he.nextHE.DestinationVertex > _initNum And _tList(q).he.nextHE.nextHE.DestinationVertex > _initNum Then
                    If _tList(q).inDA = 0 Then
                        s = _tList(q)
                        If s.he.twinHE.edgeType > 0 And s.he.nextHE.twinHE.edgeType > 0 And s.he.nextHE.nextHE.twinHE.edgeType > 0 Then
                            s.inDA = 2
                            s.he.twinHE.edgeType = 0
                            s.he.nextHE.twinHE.edgeType = 0
                            s.he.nextHE.nextHE.twinHE.edgeType = 0
                        End If
                    ElseIf _tList(q).inDA = 2 Then
                        s = _tList(q)
                        ' Each branch matches one pattern of neighbour flags. The neighbour side
                        ' facing each inDA 1 triangle is made type 2 so it bounds that group, and
                        ' the triangle's remaining own sides are cleared. Neighbours still at 2,
                        ' or three neighbours at 1, match no branch and leave the triangle at 2.
                        If s.he.twinHE.triangle.inDA = 1 And s.he.nextHE.twinHE.triangle.inDA = 0 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                            s.inDA = 0
                            s.he.twinHE.edgeType = 2
                            s.he.nextHE.edgeType = 0
                            s.he.nextHE.nextHE.edgeType = 0
                        ElseIf s.he.twinHE.triangle.inDA = 0 And s.he.nextHE.twinHE.triangle.inDA = 1 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                            s.inDA = 0
                            s.he.nextHE.twinHE.edgeType = 2
                            s.he.edgeType = 0
                            s.he.nextHE.nextHE.edgeType = 0
                        ElseIf s.he.twinHE.triangle.inDA = 0 And s.he.nextHE.twinHE.triangle.inDA = 0 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 1 Then
                            s.inDA = 0
                            s.he.nextHE.nextHE.twinHE.edgeType = 2
                            s.he.edgeType = 0
                            s.he.nextHE.edgeType = 0
                        ElseIf s.he.twinHE.triangle.inDA = 1 And s.he.nextHE.twinHE.triangle.inDA = 1 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                            s.inDA = 0
                            s.he.twinHE.edgeType = 2
                            s.he.nextHE.twinHE.edgeType = 2
                            s.he.nextHE.nextHE.edgeType = 0
                        ElseIf s.he.twinHE.triangle.inDA = 0 And s.he.nextHE.twinHE.triangle.inDA = 1 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 1 Then
                            s.inDA = 0
                            s.he.edgeType = 0
                            s.he.nextHE.twinHE.edgeType = 2
                            s.he.nextHE.nextHE.twinHE.edgeType = 2
                        ElseIf s.he.twinHE.triangle.inDA = 1 And s.he.nextHE.twinHE.triangle.inDA = 0 And s.he.nextHE.nextHE.twinHE.triangle.inDA = 1 Then
                            s.inDA = 0
                            s.he.nextHE.edgeType = 0
                            s.he.twinHE.edgeType = 2
                            s.he.nextHE.nextHE.twinHE.edgeType = 2
                        End If
                    End If
                End If
            Next

            If progSteps Then
                If frmProg.cancelPressed Then
                    Call ET_WriteLogEntry("User canceled process", "Information", False)
                    Return 1000001
                End If
                frmProg.updateProgress("Polygons found .. ", "", 4)
            End If

            ' this is where all the processing occurs to delineate the triangular groups into polygons.

            ' local variables for the generation of the outline of the polygons

            'starting the loop
            edgeList = New List(Of clsHEdge)
            firstEd = Nothing
            lastEd = Nothing
            prevEd = Nothing
            twinEd = Nothing
            multi = False
            ' Tracing pass: each triangle still above 0 seeds an edge chain, and multi stays True
            ' for that seed until the chain has been walked a full lap without growing. Triangles
            ' taken into earlier chains are at -2 and do not seed again.
            For q = 0 To _tList.Count - 1
                If _tList(q).he.DestinationVertex > _initNum And _tList(q).he.nextHE.DestinationVertex > _initNum And _tList(q).he.nextHE.nextHE.DestinationVertex > _initNum Then
                    If _tList(q).inDA > 0 Then
                        s = _tList(q)

                        'if the inDA > 0, then we have triangles groups that have not been assigned as yet.
                        'to add these triangles to the edgeList, then the polygon is recorded to the output file
                        'starting an edge loop examination

                        edgeList = New List(Of clsHEdge)
                        ' The chain starts as the seed's three half-edges in cycle order, each
                        ' ending where the next begins. The edits below only replace or cancel
                        ' edges, so the walk stays connected and closed.
                        edgeList.Add(s.he)
                        edgeList.Add(s.he.nextHE)
                        edgeList.Add(s.he.nextHE.nextHE)
                        ' k is the cursor into the chain and starts at the last of the three
                        ' edges.
                        k = 2
                        s.inDA = -2
                        multi = True
                    End If

                    If multi Then
                        triNum = 0
                        Do
                            ' When the neighbour across edge k is still marked, it is absorbed. If
                            ' edge k runs from A to B, its twin twinEd runs from B to A, so
                            ' twinEd.nextHE runs from A to C and twinEd.nextHE.nextHE runs from C
                            ' to B. These two edges take the place of edge k.
                            firstEd = edgeList(k)

                            'undetected triangles have been employed to fill steps in the polygon
                            If firstEd.twinHE.triangle.inDA > 0 Then
                                twinEd = edgeList(k).twinHE
                                s = twinEd.triangle

                                'need to make sure that the triangles belong to the same polygon
                                If s.inDA > 0 Then
                                    If k > 0 Then

                                        'going forward with the simple eliminations of the neighbouring triangle, since
                                        'it is already represented by the edge list
                                        If edgeList(k - 1).twinHE Is twinEd.nextHE Then
                                            edgeList(k) = twinEd.nextHE.nextHE
                                            edgeList.RemoveAt(k - 1)
                                            k -= 1
                                        Else
                                            edgeList(k) = twinEd.nextHE
                                            ' Otherwise edge k becomes A to C. C to B is then
                                            ' either inserted after it, or cancelled against the
                                            ' next chain edge when that edge is its reverse. At
                                            ' the end of the list the next edge wraps to index 0,
                                            ' and removing index 0 shifts every entry down, which
                                            ' is why k is decremented.
                                            If k = edgeList.Count - 1 Then
                                                prevEd = edgeList(0)
                                                If twinEd.nextHE.nextHE.twinHE Is prevEd Then
                                                    edgeList.Remove(prevEd)
                                                    k -= 1
                                                Else
                                                    k += 1
                                                    edgeList.Insert(k, twinEd.nextHE.nextHE)
                                                End If
                                            Else
                                                prevEd = edgeList(k + 1)
                                                If twinEd.nextHE.nextHE.twinHE Is prevEd Then
                                                    edgeList.Remove(prevEd)
                                                Else
                                                    k += 1
                                                    edgeList.Insert(k, twinEd.nextHE.nextHE)
                                                End If
                                            End If
                                        End If

                                    Else
                                        ' At k = 0 the previous edge wraps to the last entry.
                                        ' Removing that entry does not shift index 0, so k stays
                                        ' where it is.
                                        If edgeList(edgeList.Count - 1).twinHE Is twinEd.nextHE Then
                                            edgeList(k) = twinEd.nextHE.nextHE
                                            edgeList.RemoveAt(edgeList.Count - 1)
                                        Else
                                            edgeList(k) = twinEd.nextHE
                                            If k = edgeList.Count - 1 Then
                                                prevEd = edgeList(0)
                                                'forward step
                                                If twinEd.nextHE.nextHE.twinHE Is prevEd Then
                                                    edgeList.Remove(prevEd)
                                                    k -= 1
                                                Else
                                                    k += 1
                                                    edgeList.Insert(k, twinEd.nextHE.nextHE)
                                                End If
                                            Else
                                                prevEd = edgeList(k + 1)
                                                If twinEd.nextHE.nextHE.twinHE Is prevEd Then
                                                    edgeList.Remove(prevEd)
                                                Else
                                                    k += 1
                                                    edgeList.Insert(k, twinEd.nextHE.nextHE)
                                                End If
                                            End If
                                        End If

                                    End If
                                    ' An absorption resets the lap counter, and the absorbed
                                    ' triangle is set to -2 so no later chain or seed takes it
                                    ' again.
                                    triNum = 0
                                    s.inDA = -2
                                Else
                                    Select Case k
                                        Case edgeList.Count - 1
                                            k = 0
                                        Case Else
                                            k += 1
                                    End Select
                                End If
                            Else
                                'triangle has already been recorded to the output file.  Truncate.
                                Select Case k
                                    ' No marked neighbour lies across edge k, so the cursor moves
                                    ' on, wrapping from the last index to 0, and triNum counts
                                    ' consecutive edges passed without growth.
                                    Case edgeList.Count - 1
                                        k = 0
                                    Case Else
                                        k += 1
                                End Select
                                triNum += 1
                            End If
                            ' The walk ends once more consecutive edges than the chain holds have
                            ' been passed with no absorption. A lone triangle with 3 edges stops
                            ' after 4 such steps.
                            If triNum > edgeList.Count Then
                                multi = False
                                Exit Do
                            End If
                        Loop While multi

                        'now recording the polygon vertices to the output file

                        For ctr = 0 To edgeList.Count - 1
                            ' Every chain edge is set to type 2 before the split, so in the split
                            ' below each edge is classified by its twin's type alone.
                            ed = edgeList(ctr)
                            ed.edgeType = 2
                        Next ctr

                        ' The chain is cut into runs at edges whose twin has type 2. Each finished
                        ' run is stored in aggLoops under its last edge's destination vertex, so a
                        ' later run that begins at that vertex can resume it. Dictionary.Add
                        ' raises on a repeated key, and the Catch turns that into 1000099.
                        aggLoop = New List(Of clsHEdge)
                        aggLoops = New Dictionary(Of Integer, List(Of clsHEdge))

                        firstPass = False
                        ' e0 is the chain's first edge, kept because the list is emptied below and
                        ' JoinedToFirstRun needs it.
                        Dim e0 As clsHEdge = If(edgeList.Count > 0, edgeList(0), Nothing)
                        Do While edgeList.Count > 0
                            ed = edgeList(0)
                            ' firstPass means a run is open. An edge with a type-2 twin closes the
                            ' open run. Any other edge either extends the open run or opens one,
                            ' reusing a stored run when the twin's destination, which is this
                            ' edge's origin, is a key in aggLoops.
                            Select Case ed.twinHE.edgeType
                                Case 2
                                    If firstPass Then
                                        aggLoops.Add(aggLoop.Item(aggLoop.Count - 1).DestinationVertex, aggLoop)
                                        aggLoop = New List(Of clsHEdge)
                                        firstPass = False
                                    End If
                                Case Else
                                    If firstPass Then
                                        aggLoop.Add(ed)
                                    Else
                                        If aggLoops.ContainsKey(ed.twinHE.DestinationVertex) Then
                                            aggLoop = aggLoops.Item(ed.twinHE.DestinationVertex)
                                            aggLoops.Remove(ed.twinHE.DestinationVertex)
                                            aggLoop.Add(ed)
                                            firstPass = True
                                        Else
                                            aggLoop = New List(Of clsHEdge)
                                            aggLoop.Add(ed)
                                            firstPass = True
                                        End If
                                    End If

                            End Select

                            ' Taking edges from the front keeps the chain order, so each run lists
                            ' its edges in walk order.
                            edgeList.RemoveAt(0)
                        Loop

                        ' The last fragment is still open when the list runs out. It is joined in
                        ' front of the first fragment when it ends where that one starts, and
                        ' dropped if another loop already ends at the same vertex.
                        If aggLoop.Count > 0 Then
                            If JoinedToFirstRun(aggLoops, aggLoop, e0) Then
                                ' The last run now leads the first run.
                            ElseIf Not aggLoops.ContainsKey(aggLoop.Item(aggLoop.Count - 1).DestinationVertex) Then
                                aggLoops.Add(aggLoop.Item(aggLoop.Count - 1).DestinationVertex, aggLoop)
                            End If
                        End If

                        'aggLoops contains a list of loops
                        aggLoopNumber = 0
                        lastVertex = Nothing
                        vnCnt = 0
                        ' With several loops, the outer one is the first whose key vertex lies
                        ' inside no other loop according to ContainsPoint, and its vertices are
                        ' written first. If every key vertex lies inside some other loop,
                        ' aggLoopNumber keeps the key of the last containing loop found.
                        If aggLoops.Count > 1 Then
                            For Each kvp In aggLoops
                                loopKey = kvp.Key
                                ' Vertex numbers from DestinationVertex are one above their _vList
                                ' index, so key n is read from _vList(n - 1). The same offset is
                                ' used when coordinates are written.
                                lastVertex = _vList(loopKey - 1)

                                noGo = False
                                For Each nkvp In aggLoops
                                    If nkvp.Key = loopKey Then Continue For
                                    aggLoop = nkvp.Value
                                    If ContainsPoint(lastVertex, aggLoop) Then
                                        aggLoopNumber = nkvp.Key
                                        noGo = True
                                        Exit For
                                    End If
                                Next
                                If Not noGo Then
                                    aggLoopNumber = loopKey
                                    Exit For
                                End If
                            Next

                            ' Each scan step sets aggLoopNumber to a loop key, so it is 0 here
                            ' only when that key is itself 0, and the last scanned key is used
                            ' instead.
                            If aggLoopNumber = 0 Then aggLoopNumber = loopKey

                        End If

                        ' vnCnt counts the coordinate pairs in this record: each loop's vertices
                        ' plus one separator pair, and one closing pair for the record. Two loops
                        ' of 5 and 3 edges give 6 + 4 + 1 = 11.
                        For Each kvp In aggLoops
                            aggLoop = kvp.Value
                            vnCnt += aggLoop.Count + 1
                        Next

                        vnCnt += 1
                        ' The pair count is written ahead of the coordinates so a reader knows how
                        ' many pairs follow.
                        outF.Write(vnCnt)
                        ' With a single loop, aggLoopNumber stays 0, so unless that loop's key is
                        ' 0 it is written by the For Each below instead of here.
                        If aggLoops.Count > 1 Then
                            aggLoop = aggLoops.Item(aggLoopNumber)
                            For ctr2 = 0 To aggLoop.Count - 1
                                outF.Write(_vList(aggLoop.Item(ctr2).DestinationVertex - 1).x)
                                outF.Write(_vList(aggLoop.Item(ctr2).DestinationVertex - 1).y)
                            Next
                            ' A _dZero pair follows each loop's vertices as its separator, which
                            ' is why vnCnt adds one per loop.
                            outF.Write(_dZero)
                            outF.Write(_dZero)
                        End If

                        ' The remaining loops follow in dictionary order, skipping the loop
                        ' already written as the outer one.
                        For Each kvp In aggLoops
                            Select Case kvp.Key
                                Case aggLoopNumber

                                Case Else
                                    aggLoop = kvp.Value
                                    For ctr2 = 0 To aggLoop.Count - 1
                                        outF.Write(_vList(aggLoop.Item(ctr2).DestinationVertex - 1).x)
                                        outF.Write(_vList(aggLoop.Item(ctr2).DestinationVertex - 1).y)
                                    Next
                                    outF.Write(_dZero)
                                    outF.Write(_dZero)
                            End Select
                        Next

                        ' A final _dZero pair closes the record. ctr3 counts the records written
                        ' and becomes the negated return value.
                        outF.Write(_dZero)
                        outF.Write(_dZero)
                        ctr3 += 1

                    End If
                End If
            Next


            If progSteps Then
                If frmProg.cancelPressed Then
                    Call ET_WriteLogEntry("User canceled process", "Information", False)
                    Return 1000001
                End If
                frmProg.updateProgress("Contouring polygons .. ", "", 5)
            End If

            ' **** now taking care of the remaining triangles

            For q = 0 To _tList.Count - 1
                ' Clean-up pass over triangles whose vertex numbers are all above 4. Any flag
                ' other than 0 or 1 becomes 1, and each typed edge of a flagged triangle is set to
                ' 2 on both faces, so later work sees type-2 borders around every flagged
                ' triangle.
                If _tList(q).he.DestinationVertex > 4 And _tList(q).he.nextHE.DestinationVertex > 4 And _tList(q).he.nextHE.nextHE.DestinationVertex > 4 Then
                    If _tList(q).inDA < 0 Or _tList(q).inDA > 1 Then
                        _tList(q).inDA = 1
                    End If
                    If _tList(q).inDA > 0 Then
                        s1 = _tList(q)
                        hed = s1.he
                        If hed.edgeType > 0 Then
                            hed.edgeType = 2
                            hed.twinHE.edgeType = 2
                        End If
                        If hed.nextHE.edgeType > 0 Then
                            hed.nextHE.edgeType = 2
                            hed.nextHE.twinHE.edgeType = 2
                        End If
                        If hed.nextHE.nextHE.edgeType > 0 Then
                            hed.nextHE.nextHE.edgeType = 2
                            hed.nextHE.nextHE.twinHE.edgeType = 2
                        End If
                    End If
                End If
            Next

            If progSteps Then
                frmProg.Hide()
            End If
            outF.Close()
            ' Success returns minus the number of records written, for example -3 for three
            ' polygons, or 0 when no group was found.
            Return -ctr3
        Catch ex As Exception
            ' Any exception is logged with the version string and reported as 1000099, and the
            ' Finally block still closes the file.
            Call ET_WriteLogEntry("Aggregate polygon contours failed: " & ex.Message & ET_GetVerString(), "Information", False)
            Return 1000099
        Finally
            outF.Close()
        End Try

    End Function
#End Region

End Class
