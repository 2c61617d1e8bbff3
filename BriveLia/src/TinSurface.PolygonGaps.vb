' Finds the groups of triangles in a triangulated surface that are cut off from a seed region by
' half-edges of nonzero edgeType, and writes the outline of each group to a binary file. It works
' in passes over _tList and uses each triangle's inDA field as shared scratch state. The first
' fill marks the seed region -1. The next marks regions touching typed edges -2. The rest are
' numbered from 3. Each numbered group is then grown from one triangle into a closed chain of
' boundary half-edges, split into rings, and written as x,y points. An optional frmRun shows
' progress and is checked for cancellation between passes.
Imports System.IO

Partial Public Class TinSurface

        ''' <summary>
        ''' Returns the negated number of polygons written (0 when none), -101 when the user cancels
        ''' at a check point, or -99 when any exception is raised. When frmProg is Nothing, no
        ''' progress is shown and no cancel is ever checked.
        ''' </summary>
        Public Function wPolygonGaps(ByVal outFileName As String, ByRef frmProg As frmRun) As Integer

            Dim intPolyCount As Integer = 0
            Dim boolDoProgress As Boolean = False
            Dim pWriter As BinaryWriter = Nothing
            Try
                If Not frmProg Is Nothing Then
                    boolDoProgress = True
                End If
                If boolDoProgress Then
                    frmProg.initStep("Loading triangles neighbouring with dt...", "Counting triangles...", 1, 5, 1)
                    frmProg.Show()
                    Application.DoEvents()
                End If
                ' Every triangle's inDA is cleared first because each fill below treats 0 as "not
                ' yet claimed".
                Dim i As Integer
                For i = 0 To _tList.Count - 1
                    _tList(i).inDA = 0
                Next

                ' Breadth-first fill from the triangle holding the half-edge of _vList(1), with
                ' triList used as a queue. A neighbour is crossed only when both half-edges of the
                ' shared edge have edgeType 0, and it is marked -1 as it is queued so it can never
                ' be queued twice.
                Dim triList As New List(Of clsTriangle)
                Dim tri0 As clsVertex = _vList(1)
                Dim cTri As clsTriangle = tri0.he.triangle
                triList.Add(cTri)
                cTri.inDA = -1

                Do Until triList.Count = 0
                    ' The Nothing test is a separate If because VB's And evaluates every operand,
                    ' so the twin would otherwise be dereferenced even when an edgeType test had
                    ' already failed.
                    If Not cTri.he.twinHE Is Nothing Then
                        If CBool(cTri.he.edgeType = 0) And CBool(cTri.he.twinHE.edgeType = 0) And CBool(cTri.he.twinHE.triangle.inDA = 0) Then
                            cTri.he.twinHE.triangle.inDA = -1
                            triList.Add(cTri.he.twinHE.triangle)
                        End If
                    End If
                    If Not cTri.he.nextHE.twinHE Is Nothing Then
                        If CBool(cTri.he.nextHE.edgeType = 0) And CBool(cTri.he.nextHE.twinHE.edgeType = 0) And CBool(cTri.he.nextHE.twinHE.triangle.inDA = 0) Then
                            cTri.he.nextHE.twinHE.triangle.inDA = -1
                            triList.Add(cTri.he.nextHE.twinHE.triangle)
                        End If
                    End If
                    If Not cTri.he.nextHE.nextHE.twinHE Is Nothing Then
                        If CBool(cTri.he.nextHE.nextHE.edgeType = 0) And CBool(cTri.he.nextHE.nextHE.twinHE.edgeType = 0) And CBool(cTri.he.nextHE.nextHE.twinHE.triangle.inDA = 0) Then
                            cTri.he.nextHE.nextHE.twinHE.triangle.inDA = -1
                            triList.Add(cTri.he.nextHE.nextHE.twinHE.triangle)
                        End If
                    End If
                    ' The head is dequeued only after its three neighbours are queued; when the
                    ' queue empties, cTri keeps the last triangle and the loop ends.
                    triList.RemoveAt(0)
                    If triList.Count > 0 Then
                        cTri = triList(0)
                    End If
                Loop
                If boolDoProgress Then
                    frmProg.Hide()
                End If
                ' Cancellation is only noticed here, between passes; a cancel logs a line and
                ' returns -101 with inDA still holding the intermediate marks.
                If boolDoProgress Then
                    If frmProg.cancelPressed Then
                        tCommon.ET_WriteLogEntry("Check cancelled by user.", sET_GENERIC_LOG_FILE, False)
                        Return -101
                    End If
                    frmProg.updateProgress("Finding polygon neighbours...", "", 2)
                End If
                ' Second pass: any unclaimed triangle with at least one half-edge of positive
                ' edgeType seeds another fill marked -2. Every region touching such an edge is
                ' therefore left out of the numbered groups below.
                Dim triCount As Integer = 0
                For i = 0 To _tList.Count - 1
                    If _tList(i).inDA = 0 Then
                        If CBool(_tList(i).he.edgeType > 0) Or CBool(_tList(i).he.nextHE.edgeType > 0) Or CBool(_tList(i).he.nextHE.nextHE.edgeType > 0) Then
                            cTri = _tList(i)
                            triList.Clear()
                            triList.Add(cTri)
                            cTri.inDA = -2
                            ' Same queue fill as above, but these fills dereference twinHE on each
                            ' half-edge of every visited triangle without a Nothing test.
                            Do
                                If CBool(cTri.he.edgeType = 0) And CBool(cTri.he.twinHE.edgeType = 0) And CBool(cTri.he.twinHE.triangle.inDA = 0) Then
                                    cTri.he.twinHE.triangle.inDA = -2
                                    triList.Add(cTri.he.twinHE.triangle)
                                End If
                                If CBool(cTri.he.nextHE.edgeType = 0) And CBool(cTri.he.nextHE.twinHE.edgeType = 0) And CBool(cTri.he.nextHE.twinHE.triangle.inDA = 0) Then
                                    cTri.he.nextHE.twinHE.triangle.inDA = -2
                                    triList.Add(cTri.he.nextHE.twinHE.triangle)
                                End If
                                If CBool(cTri.he.nextHE.nextHE.edgeType = 0) And CBool(cTri.he.nextHE.nextHE.twinHE.edgeType = 0) And CBool(cTri.he.nextHE.nextHE.twinHE.triangle.inDA = 0) Then
                                    cTri.he.nextHE.nextHE.twinHE.triangle.inDA = -2
                                    triList.Add(cTri.he.nextHE.nextHE.twinHE.triangle)
                                End If
                                triList.RemoveAt(0)
                                If triList.Count > 0 Then
                                    cTri = triList(0)
                                End If
                            Loop While triList.Count > 0
                        End If
                    End If
                    triCount += 1
                Next

                If boolDoProgress Then
                    frmProg.Hide()
                End If
                If boolDoProgress Then
                    If frmProg.cancelPressed Then
                        tCommon.ET_WriteLogEntry("Check cancelled by user.", sET_GENERIC_LOG_FILE, False)
                        Return -101
                    End If
                    frmProg.updateProgress("Finding other polygons...", "", 3)
                End If
                ' Third pass: each connected group of still-unclaimed triangles gets its own id,
                ' starting at 3 and rising by one per group. For example, two groups get 3 and 4,
                ' and polyID ends at 5.
                Dim polyID As Integer = 3
                triCount = 0
                For i = 0 To _tList.Count - 1
                    If _tList(i).inDA = 0 Then
                        cTri = _tList(i)
                        triList.Clear()
                        triList.Add(cTri)
                        cTri.inDA = polyID
                        Do
                            If CBool(cTri.he.edgeType = 0) And CBool(cTri.he.twinHE.edgeType = 0) And CBool(cTri.he.twinHE.triangle.inDA = 0) Then
                                cTri.he.twinHE.triangle.inDA = polyID
                                triList.Add(cTri.he.twinHE.triangle)
                            End If
                            If CBool(cTri.he.nextHE.edgeType = 0) And CBool(cTri.he.nextHE.twinHE.edgeType = 0) And CBool(cTri.he.nextHE.twinHE.triangle.inDA = 0) Then
                                cTri.he.nextHE.twinHE.triangle.inDA = polyID
                                triList.Add(cTri.he.nextHE.twinHE.triangle)
                            End If
                            If CBool(cTri.he.nextHE.nextHE.edgeType = 0) And CBool(cTri.he.nextHE.nextHE.twinHE.edgeType = 0) And CBool(cTri.he.nextHE.nextHE.twinHE.triangle.inDA = 0) Then
                                cTri.he.nextHE.nextHE.twinHE.triangle.inDA = polyID
                                triList.Add(cTri.he.nextHE.nextHE.twinHE.triangle)
                            End If
                            triList.RemoveAt(0)
                            If triList.Count > 0 Then
                                cTri = triList(0)
                            End If
                        Loop While triList.Count > 0
                        polyID += 1
                    End If
                    triCount += 1
                Next
                If boolDoProgress Then
                    frmProg.Hide()
                End If
                If boolDoProgress Then
                    If frmProg.cancelPressed Then
                        tCommon.ET_WriteLogEntry("Check cancelled by user.", sET_GENERIC_LOG_FILE, False)
                        Return -101
                    End If
                    frmProg.updateProgress("Processing polygons...", "", 4)
                End If
                ' cPoly will hold the current group's outline as half-edges in head-to-tail order.
                ' i2 is the cursor into it, and intSteps counts consecutive edges passed over
                ' without the outline growing.
                Dim cPoly As New List(Of clsHEdge)
                Dim he As clsHEdge = Nothing
                Dim b As clsHEdge = Nothing
                Dim twinHE As clsHEdge = Nothing
                Dim boolInHole As Boolean = False
                Dim i2 As Integer = 0
                Dim intSteps As Integer
                ' FileMode.Create replaces any existing file at outFileName.
                pWriter = New BinaryWriter(File.Open(outFileName, FileMode.Create))
                ' The file starts with polyID - 1 written as an Integer; with the two groups above
                ' that is 4.
                pWriter.Write(polyID - 1)

                triCount = 0
                For i = 0 To _tList.Count - 1
                    ' Only triangles whose three destination vertex numbers are all above 4 can
                    ' start an outline. A triangle with a lower-numbered vertex can still be
                    ' absorbed into an outline started from another triangle.
                    If CBool(_tList(i).he.DestinationVertex > 4) And CBool(_tList(i).he.nextHE.DestinationVertex > 4) And CBool(_tList(i).he.nextHE.nextHE.DestinationVertex > 4) Then
                        ' The first such triangle met in a numbered group seeds its outline with
                        ' its own three half-edges. Absorbed triangles are set to -2 as well, so a
                        ' group already traced does not seed a second outline.
                        If _tList(i).inDA > 0 Then
                            cTri = _tList(i)
                            polyID = cTri.inDA
                            cPoly = New List(Of clsHEdge)
                            cPoly.Add(cTri.he)
                            cPoly.Add(cTri.he.nextHE)
                            cPoly.Add(cTri.he.nextHE.nextHE)
                            i2 = 2
                            cTri.inDA = -2
                            boolInHole = True
                        End If
                        If boolInHole Then
                            intSteps = 0
                            ' Grow the outline at cursor i2. If the triangle across the edge is in
                            ' the same group, the edge is replaced by that triangle's other two
                            ' half-edges, which keeps the chain closed. A new edge that is the
                            ' twin of the entry next to it cancels out with that entry.
                            Do While boolInHole
                                he = cPoly(i2)
                                ' Take outline edge A->B, whose twin B->A lies in triangle B,A,C.
                                ' Then twinHE.nextHE is A->C and the one after is C->B, so A->B
                                ' becomes A->C followed by C->B.
                                If he.twinHE.triangle.inDA = polyID Then
                                    twinHE = cPoly(i2).twinHE
                                    cTri = twinHE.triangle
                                    If cTri.inDA = polyID Then
                                        If i2 > 0 Then
                                            ' If the previous slot already holds C->A, it and A->C
                                            ' are now interior. The slot takes C->B, the previous
                                            ' entry is removed, and i2 drops by one to stay on the
                                            ' same slot.
                                            If cPoly(i2 - 1).twinHE Is twinHE.nextHE Then
                                                cPoly(i2) = twinHE.nextHE.nextHE
                                                cPoly.RemoveAt(i2 - 1)
                                                i2 -= 1
                                            Else
                                                ' Otherwise the slot takes A->C, and C->B is matched
                                                ' against the following entry.
                                                cPoly(i2) = twinHE.nextHE
                                                ' At the end of the list the following entry wraps
                                                ' to cPoly(0). Removing that first entry shifts
                                                ' every index down by one, hence i2 -= 1.
                                                If i2 = cPoly.Count - 1 Then
                                                    b = cPoly(0)
                                                    If twinHE.nextHE.nextHE.twinHE Is b Then
                                                        cPoly.Remove(b)
                                                        i2 -= 1
                                                    Else
                                                        i2 += 1
                                                        cPoly.Insert(i2, twinHE.nextHE.nextHE)
                                                    End If
                                                Else
                                                    ' C->B either cancels against a following entry
                                                    ' B->C, or is inserted after A->C with the cursor
                                                    ' moved onto it.
                                                    b = cPoly(i2 + 1)
                                                    If twinHE.nextHE.nextHE.twinHE Is b Then
                                                        cPoly.Remove(b)
                                                    Else
                                                        i2 += 1
                                                        cPoly.Insert(i2, twinHE.nextHE.nextHE)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' At i2 = 0 the previous entry is the last one in the
                                            ' list; removing it leaves index 0 unchanged.
                                            If cPoly(cPoly.Count - 1).twinHE Is twinHE.nextHE Then
                                                cPoly(i2) = twinHE.nextHE.nextHE
                                                cPoly.RemoveAt(cPoly.Count - 1)
                                            Else
                                                cPoly(i2) = twinHE.nextHE
                                                If i2 = cPoly.Count - 1 Then
                                                    b = cPoly(0)
                                                    If twinHE.nextHE.nextHE.twinHE Is b Then
                                                        cPoly.Remove(b)
                                                        i2 -= 1
                                                    Else
                                                        i2 += 1
                                                        cPoly.Insert(i2, twinHE.nextHE.nextHE)
                                                    End If
                                                Else
                                                    b = cPoly(i2 + 1)
                                                    If twinHE.nextHE.nextHE.twinHE Is b Then
                                                        cPoly.Remove(b)
                                                    Else
                                                        i2 += 1
                                                        cPoly.Insert(i2, twinHE.nextHE.nextHE)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Any growth resets the stall counter and marks the
                                        ' absorbed triangle -2, so it can never be absorbed a
                                        ' second time.
                                        intSteps = 0
                                        cTri.inDA = -2
                                    Else
                                        If i2 = cPoly.Count - 1 Then
                                            i2 = 0
                                        Else
                                            i2 += 1
                                        End If
                                    End If
                                Else
                                    ' An edge facing outside the group only moves the cursor on
                                    ' cyclically and counts as a stall.
                                    If i2 = cPoly.Count - 1 Then
                                        i2 = 0
                                    Else
                                        i2 += 1
                                    End If
                                    intSteps += 1
                                End If
                                ' Tracing ends once more consecutive edges than the outline holds
                                ' have been passed without growth, that is, after a full lap with
                                ' nothing left to absorb.
                                If intSteps > cPoly.Count Then
                                    boolInHole = False
                                End If
                            Loop
                            ' Every outline edge is stamped with the group id. This change to
                            ' edgeType persists after the method returns, and the split below
                            ' relies on it.
                            For j As Integer = 0 To cPoly.Count - 1
                                he = cPoly(j)
                                he.edgeType = polyID
                            Next
                            ' Split the outline into runs. An edge whose twin is also stamped with
                            ' this id lies on a seam the outline walks both ways; such edges are
                            ' dropped and break the current run. The other edges collect in runs,
                            ' which are kept in dPoly keyed by the destination vertex of each
                            ' run's last edge.
                            Dim cPolyList As New List(Of clsHEdge)
                            Dim dPoly As New Dictionary(Of Integer, List(Of clsHEdge))
                            Dim boolInRun As Boolean = False
                            If cPoly.Count > 0 Then
                                Dim e0 As clsHEdge = cPoly(0)
                                Do While cPoly.Count > 0
                                    he = cPoly(0)
                                    If he.twinHE.edgeType <> polyID Then
                                        If boolInRun Then
                                            cPolyList.Add(he)
                                        Else
                                            ' The twin's destination is this edge's origin. A new
                                            ' run starting where a stored run ends therefore
                                            ' continues that run, so pieces split by a seam join
                                            ' up again.
                                            If dPoly.ContainsKey(he.twinHE.DestinationVertex) Then
                                                cPolyList = dPoly(he.twinHE.DestinationVertex)
                                                dPoly.Remove(he.twinHE.DestinationVertex)
                                                cPolyList.Add(he)
                                                boolInRun = True
                                            Else
                                                cPolyList = New List(Of clsHEdge)
                                                cPolyList.Add(he)
                                                boolInRun = True
                                            End If
                                        End If
                                        cPoly.RemoveAt(0)
                                    Else
                                        If boolInRun Then
                                            ' A run is closed when a seam edge is reached. Add
                                            ' raises an exception for a key already in dPoly, and
                                            ' the Catch turns that into -99.
                                            dPoly.Add(cPolyList(cPolyList.Count - 1).DestinationVertex, cPolyList)
                                            cPolyList = New List(Of clsHEdge)
                                            boolInRun = False
                                        End If
                                        cPoly.RemoveAt(0)
                                    End If
                                Loop
                                ' The run still open when cPoly empties may continue into the run
                                ' that began at e0. JoinedToFirstRun is tried first, and only a
                                ' run ending at a vertex not yet used as a key is stored on its
                                ' own.
                                If cPolyList.Count > 0 Then
                                    If JoinedToFirstRun(dPoly, cPolyList, e0) Then
                                        ' The last run now leads the first run.
                                    ElseIf dPoly.ContainsKey(cPolyList(cPolyList.Count - 1).DestinationVertex) Then

                                    Else
                                        dPoly.Add(cPolyList(cPolyList.Count - 1).DestinationVertex, cPolyList)
                                    End If
                                End If
                            End If
                            Dim pID As Integer = 0
                            Dim pV As clsVertex = Nothing
                            Dim rV2 As Integer = 0
                            Dim intPolyPointCount As Integer = 0
                            ' With several rings, one must be written first. The chosen ring is
                            ' the one whose end vertex lies inside no other ring, tested with
                            ' ContainsPoint against each of the others.
                            If dPoly.Count > 1 Then
                                For Each kp As KeyValuePair(Of Integer, List(Of clsHEdge)) In dPoly
                                    rV2 = kp.Key
                                    ' A key is a vertex number; the vertex is read from _vList at
                                    ' that number minus one, as in the writes below.
                                    pV = _vList(rV2 - 1)
                                    Dim boolFound As Boolean = False
                                    For Each kp2 As KeyValuePair(Of Integer, List(Of clsHEdge)) In dPoly
                                        If kp2.Key = rV2 Then
                                            Continue For
                                        End If
                                        cPolyList = kp2.Value
                                        If ContainsPoint(pV, cPolyList) Then
                                            pID = kp2.Key
                                            boolFound = True
                                            Exit For
                                        End If
                                    Next
                                    ' The first ring whose end vertex is inside no other ring ends
                                    ' the search. If every ring's end vertex is inside another,
                                    ' pID keeps the key of the ring found to contain the last one
                                    ' tested.
                                    If Not boolFound Then
                                        pID = rV2
                                        Exit For
                                    End If
                                Next
                                If pID = 0 Then
                                    pID = rV2
                                End If
                            End If

                            ' Each ring writes its points plus one separator pair, and the polygon
                            ' adds one final pair. Rings of 5 and 3 edges therefore give
                            ' (5+1)+(3+1)+1 = 11 points.
                            For Each kp As KeyValuePair(Of Integer, List(Of clsHEdge)) In dPoly
                                cPolyList = kp.Value
                                intPolyPointCount += cPolyList.Count + 1
                            Next
                            intPolyPointCount += 1
                            pWriter.Write(intPolyPointCount)

                            ' The chosen ring is written first. With a single ring, pID stays 0
                            ' and that ring is written by the loop below, which skips only the key
                            ' pID.
                            If dPoly.Count > 1 Then
                                cPolyList = dPoly(pID)
                                For k As Integer = 0 To cPolyList.Count - 1
                                    ' Each edge contributes the x and y of its destination vertex,
                                    ' so a ring's points follow the chain order.
                                    pWriter.Write(_vList(cPolyList(k).DestinationVertex - 1).x)
                                    pWriter.Write(_vList(cPolyList(k).DestinationVertex - 1).y)
                                Next
                                ' A pair of _dZero values ends each ring.
                                pWriter.Write(_dZero)
                                pWriter.Write(_dZero)
                            End If
                            For Each kp As KeyValuePair(Of Integer, List(Of clsHEdge)) In dPoly
                                If kp.Key = pID Then
                                    Continue For
                                End If
                                cPolyList = kp.Value
                                For k As Integer = 0 To cPolyList.Count - 1
                                    pWriter.Write(_vList(cPolyList(k).DestinationVertex - 1).x)
                                    pWriter.Write(_vList(cPolyList(k).DestinationVertex - 1).y)
                                Next
                                pWriter.Write(_dZero)
                                pWriter.Write(_dZero)
                            Next
                            ' A further _dZero pair ends the polygon, after the separator of its
                            ' last ring.
                            pWriter.Write(_dZero)
                            pWriter.Write(_dZero)
                            intPolyCount += 1
                        End If
                    End If
                    triCount += 1
                Next
                ' A cancel noticed here closes the writer and returns -101, leaving the polygons
                ' already written in the file.
                If boolDoProgress Then
                    If frmProg.cancelPressed Then
                        tCommon.ET_WriteLogEntry("Check cancelled by user.", sET_GENERIC_LOG_FILE, False)
                        pWriter.Close()
                        Return -101
                    End If
                    frmProg.updateProgress("Writing out polygons...", "", 5)
                End If
                ' inDA is collapsed to two values: 0 for triangles of the seed region, and 1 for
                ' all others, including the numbered groups and the -2 regions.
                For i = 0 To _tList.Count - 1
                    If _tList(i).inDA = -1 Then
                        _tList(i).inDA = 0
                    Else
                        _tList(i).inDA = 1
                    End If
                Next i
                If boolDoProgress Then
                    frmProg.Hide()
                End If
                pWriter.Close()
                ' Success is signalled by a negative count; for example, three polygons return -3.
                Return 0 - intPolyCount
            Catch ex As Exception
                ' Any exception, such as a failed open of outFileName, is logged with
                ' ET_GetVerString appended. The writer is closed if it was opened and -99 is
                ' returned, with inDA and edgeType left as they were when the failure occurred.
                tCommon.ET_WriteLogEntry("Error creating polygon file: " & ex.Message & ET_GetVerString(), sET_GENERIC_LOG_FILE, False)
                If Not pWriter Is Nothing Then
                    pWriter.Close()
                End If
                Return -99
            End Try
        End Function

End Class
