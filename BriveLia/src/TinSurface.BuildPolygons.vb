Imports System.io

Partial Public Class TinSurface

    Public Function wBuildPolygons(ByVal outFileName As String, ByRef frmProg As frmRun) As Integer
        'Form the inside, dissolved area polygons for building a gras pane
        'This is done in a 4 step process:
        '1, collect all triangles in 1 DA
        '2, recign all triangles in 2 or more DA's
        '3. For each DA: a, collect and combine all exterior halfedges into a polygon
        '   with dangle nodes
        '   b, create output file records for DA (records created here will not be re-written later)
        '4. Reset the triangle flags
        Dim bRet As Boolean = False
        Dim bw As BinaryWriter = Nothing

        ' FileMode.Create overwrites any existing file of that name.
        Try
            'Open the output file
            bw = New BinaryWriter(File.Open(outFileName, FileMode.Create))

            ' bRet only records that a progress form was passed in; every form call is guarded by
            ' it.
            If Not frmProg Is Nothing Then
                bRet = True
            End If

            If bRet = True Then
                'Display the progress form
                frmProg.initStep("Initializing", "Cleaning up after other tools", 1, 4, 1)
                frmProg.Show()
                ' DoEvents lets the form paint and accept a Cancel click. Cancel is checked only
                ' between the four steps, never inside the loops.
                System.Windows.Forms.Application.DoEvents()
            End If

            'Set up triangle flag value for DA's
            'the values 1 to n will be used for the DA ID's
            '0 will be used for triangles that are 1 or more dangles and therefore
            'are not in the DA
            For t As Integer = 0 To _tList.Count - 1
                ' 0 marks a triangle not yet in any group; each flood claims only triangles still
                ' at 0.
                _tList(t).inDA = 0
            Next

            'Collectd all triangles in 1 DA
            Dim tQueue As New List(Of clsTriangle)
            Dim tNext As clsTriangle
            Dim tSearch As clsTriangle

            ' The first group grows from the triangle of _vList(1) and stays at -1. It never
            ' receives a positive ID, so it is never traced or written. A list with fewer than two
            ' vertices throws here and the run returns 1000099.
            tSearch = _vList(1).he.triangle  'This is probably not triangle 1 but that doesn't matter
            tQueue.Add(tSearch)
            tSearch.inDA = -1  'Use -1 to represent triangles that are candidates to be
            'in a DA but a re yet to be checked

            While tQueue.Count > 0
                'Check neighbour triangles has we skip over exterior halfedges
                If Not tSearch.he.twinHE Is Nothing Then
                    ' A triangle is marked before it is queued, so it enters the queue once. The
                    ' head of the queue is always the triangle being expanded.
                    If (tSearch.he.edgeType = 0) And (tSearch.he.twinHE.triangle.inDA = 0) Then
                        'This he is not exterior
                        tSearch.he.twinHE.triangle.inDA = -1
                        tQueue.Add(tSearch.he.twinHE.triangle)
                    End If
                End If
                If Not tSearch.he.nextHE.twinHE Is Nothing Then
                    If (tSearch.he.nextHE.edgeType = 0) And (tSearch.he.nextHE.twinHE.triangle.inDA = 0) Then
                        'This he is not exterior
                        tSearch.he.nextHE.twinHE.triangle.inDA = -1
                        tQueue.Add(tSearch.he.nextHE.twinHE.triangle)
                    End If
                End If
                If Not tSearch.he.nextHE.nextHE.twinHE Is Nothing Then
                    If (tSearch.he.nextHE.nextHE.edgeType = 0) And (tSearch.he.nextHE.nextHE.twinHE.triangle.inDA = 0) Then
                        'This he is not exterior
                        tSearch.he.nextHE.nextHE.twinHE.triangle.inDA = -1
                        tQueue.Add(tSearch.he.nextHE.nextHE.twinHE.triangle)
                    End If
                End If

                tQueue.RemoveAt(0)
                If tQueue.Count = 0 Then
                    Exit While
                Else
                    tSearch = tQueue(0)
                End If
            End While

            'Check for user cancel
            If bRet Then
                If frmProg.cancelPressed = True Then
                    tCommon.ET_WriteLogEntry("Polygon output cancelled by user", "ERROR", False)
                    Return 1000001
                End If
                frmProg.updateProgress("Partition triangle net", "", 2)
            End If

            'Now go through all triangles not in DAID 1 and collect them into
            'their own DA and process them until they are all in a DA

            Dim daID As Integer = 3
            Dim i As Integer = 0

            ' Area IDs start at 3 and rise by one per area, so each ID is unique. Each ID is later
            ' stamped into the edgeType of that area's boundary edges.
            For t As Integer = 0 To _tList.Count - 1
                If _tList(t).inDA = 0 Then
                    'This triangle is not in a DA. Start a new one.
                    'Verify that this triangle can be in a DA
                    If Not ((_tList(t).he.edgeType > 0) Or (_tList(t).he.nextHE.edgeType > 0) _
                        Or (_tList(t).he.nextHE.nextHE.edgeType > 0)) Then
                        ' A triangle with no edge of edgeType > 0 cannot start an area, but a
                        ' neighbour's flood can still pull it into one.
                        GoTo Next_t
                    End If

                    tSearch = _tList(t)  'This triangle is not in a DA
                    tQueue.Clear()  'Even though we cleared this queue out in the previous step
                    'it may have a triangle in it. Make sure it's clear before using.
                    tQueue.Add(tSearch)
                    tSearch.inDA = daID

                    ' Unlike the first pass, twins are not tested for Nothing, and And evaluates
                    ' both operands. So every edge of a triangle reached here, exterior or not,
                    ' must have a twin.
                    While tQueue.Count > 0
                        'Check neighbour triangles has we skip over exterior halfedges
                        If (tSearch.he.edgeType = 0) And (tSearch.he.twinHE.triangle.inDA = 0) Then
                            'This he is not exterior
                            tSearch.he.twinHE.triangle.inDA = daID
                            tQueue.Add(tSearch.he.twinHE.triangle)
                        End If
                        If (tSearch.he.nextHE.edgeType = 0) And (tSearch.he.nextHE.twinHE.triangle.inDA = 0) Then
                            'This he is not exterior
                            tSearch.he.nextHE.twinHE.triangle.inDA = daID
                            tQueue.Add(tSearch.he.nextHE.twinHE.triangle)
                        End If
                        If (tSearch.he.nextHE.nextHE.edgeType = 0) And (tSearch.he.nextHE.nextHE.twinHE.triangle.inDA = 0) Then
                            'This he is not exterior
                            tSearch.he.nextHE.nextHE.twinHE.triangle.inDA = daID
                            tQueue.Add(tSearch.he.nextHE.nextHE.twinHE.triangle)
                        End If

                        tQueue.RemoveAt(0)
                        If tQueue.Count = 0 Then
                            Exit While
                        Else
                            tSearch = tQueue(0)
                        End If
                    End While

                    daID += 1
                End If  'Triange flag check

Next_t:
                i += 1
            Next

            If bRet Then
                If frmProg.cancelPressed = True Then
                    tCommon.ET_WriteLogEntry("Polygon output cancelled by user", "ERROR", False)
                    Return 1000001
                End If
                frmProg.updateProgress("Build DA polygons", "", 3)
            End If

            'Now we are ready to process the DA's. For each DA:
            ' 1. combine all exterior halfedges
            ' 2. assemble them into segments and write the polygon to file
            Dim excLength As Integer
            Dim excList As New List(Of clsHEdge)
            Dim hexLast As clsHEdge
            Dim hexCurr As clsHEdge
            Dim HEFound As clsHEdge
            Dim vDA As clsVertex
            Dim foundEHX As Boolean
            Dim iDAVertex As Integer
            Dim nChecked As Integer
            Dim nHoles As Integer

            hexLast = Nothing
            HEFound = Nothing  'This will be set when the next exterior HE is found in the array
            hexCurr = Nothing
            vDA = Nothing

            foundEHX = False

            nHoles = 0
            i = 0

            For t As Integer = 0 To _tList.Count - 1
                ' Triangles touching any vertex numbered 1 to 4 never start a trace. Vertex
                ' numbers are 1-based, so coordinates are read from _vList at number - 1.
                If (_tList(t).he.DestinationVertex > 4) And (_tList(t).he.nextHE.DestinationVertex > 4) _
                    And (_tList(t).he.nextHE.nextHE.DestinationVertex > 4) Then
                    If _tList(t).inDA > 0 Then
                        'We are at a legitimate DA and I need to process it

                        'Get the first triangle of this DA
                        tNext = _tList(t)
                        daID = tNext.inDA

                        'Clear the DA HE list
                        excList = New List(Of clsHEdge)
                        excList.Add(tNext.he)
                        excList.Add(tNext.he.nextHE)
                        excList.Add(tNext.he.nextHE.nextHE)

                        ' excLength is the index of the current chain edge, not a length. The walk
                        ' starts on the last of the seed's three edges.
                        excLength = 2
                        ' Marking the seed -2 keeps its own chain from absorbing it again. It also
                        ' keeps the outer loop from starting this area a second time, since only
                        ' inDA > 0 starts a trace.
                        tNext.inDA = -2  'Use -2 to signify that this triangle is complete
                        foundEHX = True
                    End If  'Check if triangle is in the right DA

                    ' foundEHX is False again after every finished trace, so a triangle that
                    ' starts no trace skips straight on.
                    If foundEHX = False Then
                        GoTo Next_Hex
                    End If

                    nChecked = 0
                    While foundEHX = True
                        ' Every chain edge is read through twinHE here, so a chain edge without a
                        ' twin throws and the run returns 1000099. Absorbed triangles are -2 and
                        ' other areas carry other IDs, so only untouched triangles of this area
                        ' are added.
                        hexCurr = excList(excLength)  'Get the current HE in the list
                        'Check if the triangle across this HE is in the DA
                        If hexCurr.twinHE.triangle.inDA = daID Then
                            'Triangle is adjacent to another DA triangle
                            HEFound = excList(excLength).twinHE   'This halfedge is between 2 DA triangles
                            tNext = HEFound.triangle
                            If tNext.inDA = daID Then
                                ' The chain is kept as an ordered ring. When the edge before the
                                ' current one is the twin of the new triangle's next edge, that
                                ' shared edge cancels out. The current slot then takes the
                                ' remaining edge, and the index steps back one so it stays on that
                                ' edge after the removal.
                                If excLength > 0 Then
                                    'This is not the first hex on the chain
                                    If excList(excLength - 1).twinHE Is HEFound.nextHE Then
                                        'Replace this one with the next one and remove the preceding one from the list
                                        excList(excLength) = HEFound.nextHE.nextHE
                                        excList.RemoveAt(excLength - 1)
                                        excLength -= 1
                                    Else
                                        excList(excLength) = HEFound.nextHE
                                        ' At the last index the following ring neighbour is
                                        ' excList(0). Removing entry 0 shifts every later entry
                                        ' down one, so the index is decremented. Removing the
                                        ' entry just after the current one needs no index change.
                                        If excLength = excList.Count - 1 Then
                                            'This is the last hex in the list
                                            hexLast = excList(0)
                                            If HEFound.nextHE.nextHE.twinHE Is hexLast Then  '(Note: twinHE = NULL for exterior hex)
                                                excList.Remove(hexLast)
                                                excLength -= 1
                                            Else  'No match: Must be new halfedge in chain
                                                excLength += 1
                                                excList.Insert(excLength, HEFound.nextHE.nextHE)
                                            End If
                                        Else  'Not last he in list
                                            hexLast = excList(excLength + 1)  'Chk next on list
                                            If HEFound.nextHE.nextHE.twinHE Is hexLast Then  '(Note: twinHE = NULL for exterior hex)
                                                excList.Remove(hexLast)
                                            Else  'No match: Must be new halfedge in chain
                                                excLength += 1
                                                excList.Insert(excLength, HEFound.nextHE.nextHE)
                                            End If
                                        End If  'Check for last he in list
                                    End If
                                Else  'At first exterior he in DA
                                    ' At index 0 the preceding ring neighbour is the last entry.
                                    ' Removing it leaves index 0 where it is.
                                    If excList(excList.Count - 1).twinHE Is HEFound.nextHE Then
                                        'Dont insert - just replace
                                        excList(excLength) = HEFound.nextHE.nextHE
                                        excList.RemoveAt(excList.Count - 1)
                                    Else
                                        excList(excLength) = HEFound.nextHE
                                        If excLength = excList.Count - 1 Then
                                            'Check last hex for adjacency
                                            hexLast = excList(0)
                                            If HEFound.nextHE.nextHE.twinHE Is hexLast Then
                                                excList.Remove(hexLast)
                                                excLength -= 1
                                            Else  'No match - must be new he
                                                excLength += 1
                                                excList.Insert(excLength, HEFound.nextHE.nextHE)
                                            End If
                                        Else
                                            'Check next he for adjacency
                                            hexLast = excList(excLength + 1)
                                            If HEFound.nextHE.nextHE.twinHE Is hexLast Then
                                                excList.Remove(hexLast)
                                            Else  'No match - must be new he
                                                excLength += 1
                                                excList.Insert(excLength, HEFound.nextHE.nextHE)
                                            End If
                                        End If  'Check for last he in list
                                    End If
                                End If

                                nChecked = 0
                                tNext.inDA = -2
                            Else  'Triangle already processed
                                If excLength = excList.Count - 1 Then
                                    excLength = 0
                                Else
                                    excLength += 1
                                End If
                            End If  'DA triangle processed flag check
                        Else  'This is not a valid adjacent triangle
                            If excLength = excList.Count - 1 Then
                                'At the last he
                                excLength = 0
                            Else  'Go to the next he
                                excLength += 1
                            End If  'Last he?
                            nChecked += 1
                        End If  'Adjacncy check

                        ' The walk ends only after more consecutive edges than the chain holds
                        ' have failed to absorb a triangle, which is one full lap with no change.
                        ' With 5 chain edges that is the 6th failure in a row. Any absorption
                        ' resets nChecked.
                        If nChecked > excList.Count Then
                            'No more changes around the chain
                            foundEHX = False
                        End If
                    End While  'Exterior traversal complete

                    ' Stamping the area ID into edgeType is what lets the split below recognise
                    ' edges shared within this area. The change is made on the shared halfedges
                    ' and is not undone before returning.
                    For n As Integer = 0 To excList.Count - 1
                        HEFound = excList(n)
                        HEFound.edgeType = daID
                    Next

                    'Now we check if any of the he's in this list are adjacent to one
                    'another. Does this by checking if the twin node of the current HE matchs
                    'the origin node of this HE
                    Dim HomogSeg As New List(Of clsHEdge)
                    Dim SegList As New Dictionary(Of Integer, List(Of clsHEdge))
                    Dim foundSeg As Boolean

                    foundSeg = False

                    If excList.Count > 0 Then
                        Dim e0 As clsHEdge = excList(0)
                        While excList.Count > 0
                            HEFound = excList(0)
                            ' A twin stamped with daID means both halfedges of this edge are on
                            ' this area's chain. Such edges are left out and end the current
                            ' segment, so one ring can split into several segments.
                            If HEFound.twinHE.edgeType <> daID Then
                                If foundSeg = True Then
                                    'Add HE to segment
                                    HomogSeg.Add(HEFound)
                                Else
                                    ' The twin's destination is this edge's origin. A segment that
                                    ' already ended at that vertex is taken back out and extended,
                                    ' which joins pieces split at the start of excList.
                                    If SegList.ContainsKey(HEFound.twinHE.DestinationVertex) Then
                                        HomogSeg = SegList(HEFound.twinHE.DestinationVertex)
                                        SegList.Remove(HEFound.twinHE.DestinationVertex)
                                        HomogSeg.Add(HEFound)
                                        foundSeg = True
                                    Else  'Create a new segment
                                        HomogSeg = New List(Of clsHEdge)
                                        HomogSeg.Add(HEFound)
                                        foundSeg = True
                                    End If
                                End If
                            Else
                                ' Segments are keyed by the destination vertex of their last edge.
                                ' A second segment ending at the same vertex makes Add throw, and
                                ' the run returns 1000099.
                                If foundSeg = True Then
                                    'Close the current segment
                                    SegList.Add(HomogSeg(HomogSeg.Count - 1).DestinationVertex, HomogSeg)
                                    HomogSeg = New List(Of clsHEdge)
                                    foundSeg = False
                                End If
                            End If  'This he is on the border of another DA. Build from it
                            excList.RemoveAt(0)
                        End While

                        If HomogSeg.Count > 0 Then
                            ' The trailing open segment is joined in front of the first segment
                            ' when it ends where that one starts. Otherwise it is kept only if no
                            ' stored segment already ends at its end vertex.
                            If JoinedToFirstRun(SegList, HomogSeg, e0) Then
                                ' The last run now leads the first run.
                            ElseIf SegList.ContainsKey(HomogSeg(HomogSeg.Count - 1).DestinationVertex) = False Then
                                SegList.Add(HomogSeg(HomogSeg.Count - 1).DestinationVertex, HomogSeg)
                            End If
                        End If
                    End If

                    'Now we have a dictionary of segments. This next step transforms them
                    'into a polygon
                    vDA = Nothing
                    Dim nVertex As Integer
                    Dim iDAFirst As Integer

                    nVertex = 0
                    iDAFirst = 0

                    ' With several segments, the first one whose end vertex ContainsPoint does not
                    ' place inside another segment is written first. If every end vertex tests
                    ' inside another segment, iDAFirst keeps the last container found.
                    If SegList.Count > 1 Then
                        For Each segment As KeyValuePair(Of Integer, List(Of clsHEdge)) In SegList
                            iDAVertex = segment.Key
                            vDA = _vList(iDAVertex - 1)

                            foundSeg = False

                            For Each item As KeyValuePair(Of Integer, List(Of clsHEdge)) In SegList
                                'Find neighbour of current segment
                                If item.Key = iDAVertex Then
                                    'This segment starts at the same node as the supersegment
                                    Continue For
                                End If

                                HomogSeg = item.Value
                                If ContainsPoint(vDA, HomogSeg) = True Then
                                    iDAFirst = item.Key
                                    foundSeg = True
                                    Exit For
                                End If
                            Next

                            If foundSeg = True Then
                                Continue For
                            End If

                            'This segment is not inside any other segment
                            iDAFirst = iDAVertex
                            Exit For
                        Next

                        If iDAFirst = 0 Then
                            iDAFirst = iDAVertex
                        End If
                    End If

                    ' nVertex counts every coordinate pair written, separators included. Each
                    ' segment gives its edge count plus one separator pair, and one end pair
                    ' follows. Segments of 4 and 3 edges give 5 + 4 + 1 = 10.
                    For Each item As KeyValuePair(Of Integer, List(Of clsHEdge)) In SegList
                        nVertex += item.Value.Count + 1
                    Next

                    nVertex += 1

                    ' Each area record is a 4-byte Integer count, then that many (x, y) pairs of
                    ' 8-byte Doubles. An area with no segments writes a count of 1 and only the
                    ' end pair.
                    bw.Write(nVertex)

                    If SegList.Count > 1 Then
                        'Write the first segment (only for the beginning)
                        HomogSeg = SegList(iDAFirst)

                        For n As Integer = 0 To HomogSeg.Count - 1
                            bw.Write(_vList((HomogSeg(n).DestinationVertex) - 1).x)
                            bw.Write(_vList((HomogSeg(n).DestinationVertex) - 1).y)
                        Next

                        bw.Write(_dZero)
                        bw.Write(_dZero)
                    End If

                    For Each item As KeyValuePair(Of Integer, List(Of clsHEdge)) In SegList
                        ' With a single segment iDAFirst stays 0, which matches no usable vertex
                        ' number, so every segment is written here in dictionary order.
                        If item.Key = iDAFirst Then
                            Continue For
                        End If
                        HomogSeg = item.Value

                        For n As Integer = 0 To HomogSeg.Count - 1
                            bw.Write(_vList((HomogSeg(n).DestinationVertex) - 1).x)
                            bw.Write(_vList((HomogSeg(n).DestinationVertex) - 1).y)
                        Next

                        bw.Write(_dZero)
                        bw.Write(_dZero)
                    Next

                    'The last 2 zeros are for the end of the DA
                    bw.Write(_dZero)
                    bw.Write(_dZero)

                    ' nHoles counts the areas written, one per record.
                    nHoles += 1
                End If
Next_Hex:
                i += 1
            Next  'Loop through all Tnodes

            If bRet Then
                If frmProg.cancelPressed = True Then
                    tCommon.ET_WriteLogEntry("Polygon output cancelled by user", "ERROR", False)
                    Return 1000001
                End If
                frmProg.updateProgress("Clean up", "", 4)
            End If

            'Now we are finished with the DA's. We need to set the triangle list up for the
            'dangles building
            For t As Integer = 0 To _tList.Count - 1
                ' Only the first group (-1) returns to 0. Every other triangle becomes 1,
                ' including ones never placed in any area.
                If _tList(t).inDA = -1 Then
                    _tList(t).inDA = 0
                Else
                    _tList(t).inDA = 1
                End If
            Next

            If bRet Then
                frmProg.Hide()
            End If
            bw.Close()

            ' Success returns zero or a negative area count. 1000001 means cancelled and 1000099
            ' means an exception, so the sign separates success from failure.
            Return 0 - nHoles

        Catch ex As Exception
            tCommon.ET_WriteLogEntry("Polygon output aborted. Error message: " & ex.Message & tCommon.ET_GetVerString(), "ERROR", False)
            Return 1000099
        Finally
            If Not bw Is Nothing Then
                bw.Close()
            End If
        End Try

    End Function

    ' A last run of boundary edges that ends where the first run (the one starting with e0) begins
    ' is joined in front of that run, under the first run's key. Returns True when it was joined.
    Private Shared Function JoinedToFirstRun(ByVal runs As Dictionary(Of Integer, List(Of clsHEdge)), ByVal lastRun As List(Of clsHEdge), ByVal e0 As clsHEdge) As Boolean
        Dim fk As Integer = -1
        For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In runs
            If kvp.Value(0) Is e0 AndAlso e0.twinHE.DestinationVertex = lastRun(lastRun.Count - 1).DestinationVertex Then fk = kvp.Key
        Next kvp
        If fk = -1 Then Return False
        lastRun.AddRange(runs(fk))
        runs(fk) = lastRun
        Return True
    End Function
End Class
