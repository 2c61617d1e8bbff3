' Builds breaklines into an existing TIN from a binary stream of point-string records, and writes
' the finished triangles to a binary file. LoadTin inserts each valid point with InsertVertex and
' links consecutive vertices through CollectSegmentEdges. It cancels half-edge pairs that retrace
' each other, splits the remaining chains at repeated vertices, and sets edgeType on the surviving
' edges or their twins according to ring orientation and the breakline mode. wTriangles reads the
' same shared _vList, _tList and bound fields that LoadTin fills. Both methods return a negated
' count on success and a code above 1000000 on cancellation or error.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class TinSurface

    ''' <summary>
    ''' Reads records until bytesRead reaches filelen. Each record is two Int32 values followed by
    ''' pntCount points of 20 bytes each (Double X, Double Y, Single Z). Returns -_vList.Count on
    ''' success, 1000001 on cancel, 1000098 when a vertex cannot be inserted, 1000099 on any
    ''' exception, or a negative value passed straight back from CollectSegmentEdges.
    ''' </summary>
    Private Function LoadTin(ByRef reader As BinaryReader, filelen As Long, eps As Double, breakline As String, lineFillType As String, ByRef frmProg As frmRun) As Integer
        Dim lineType As Integer
        Dim pctDone As Integer
        Dim pctDone1 As Integer
        Dim pctShown As Integer
        Dim showProgress As Boolean
        Dim tinPt As clsVertex
        Dim headerBuffer As List(Of clsHEdge)
        Dim NumOfLines As Integer
        Dim eDummy1 As Integer
        Dim pntCount As Integer
        Dim maxIteration As Integer
        Dim lastPt As clsVertex
        Dim fPoints As List(Of clsPoint)
        Dim runStart As clsVertex
        Dim prevVertex As clsVertex = Nothing
        tinPt = Nothing
        runStart = Nothing
        lastPt = Nothing
        Const RECLEN As Long = 40
        Dim bytesRead As Long
        Dim cumVertices As List(Of clsVertex) = Nothing
        ' The counter starts at RECLEN (40), so the first 40 bytes of filelen count as already
        ' consumed even though the reader is not advanced over them here.
        bytesRead = RECLEN
        showProgress = False
        Dim X, Y As Double
        Dim Z As Single
        Dim pctNow As Integer
        Dim thisPnt As clsPoint
        Dim ptIndex As Integer
        Dim [continue] As Boolean
        Dim addedPoints As List(Of clsPoint)
        Dim xx As Integer
        Dim iPt As Integer
        Dim edgeGroups As Collection
        Dim headEdge As clsHEdge
        Dim lastListed As clsVertex
        Dim splitEdges As Collection
        Dim edgesInHeader As Dictionary(Of clsHEdge, List(Of clsHEdge))
        Dim tEdgeList As List(Of clsHEdge)
        Dim vertices As Dictionary(Of clsHEdge, List(Of clsVertex))
        Dim vertList As List(Of clsVertex)
        Dim verts As List(Of clsVertex)
        Dim cumEdges As List(Of clsHEdge)
        Dim vert As clsVertex
        Dim i As Integer
        Dim segmentDone As Boolean
        Dim lastIndex As Integer
        Dim openEdges As List(Of clsHEdge)
        Dim lastEdge As clsHEdge
        Dim repeatedVerts As List(Of Integer)
        Dim edgeGroup As List(Of clsHEdge)
        Dim seenVerts As List(Of Integer)
        Dim vIndex As Integer
        Dim thisEdge As clsHEdge
        Dim tEdge As clsHEdge
        Dim edgeIdx As Integer
        Dim edgeStep As Integer
        Dim appended As Boolean
        Dim eKey As clsHEdge
        Dim removedEdge As clsHEdge
        Dim runEdges As List(Of clsHEdge)
        Dim thisKVPair As KeyValuePair(Of clsHEdge, List(Of clsHEdge))
        Dim causeTrap As Boolean
        Dim trapKVPair As KeyValuePair(Of clsHEdge, List(Of clsHEdge))
        Dim edgeKVPair As KeyValuePair(Of clsHEdge, List(Of clsHEdge))
        Dim thisHEdge As clsHEdge
        Dim leadKVPair As KeyValuePair(Of clsHEdge, List(Of clsHEdge))
        Dim useTwin As Boolean
        Dim ringOK As Boolean
        Dim insideContour As Boolean
        Dim thisHE As clsHEdge
        Dim eDummy As Integer
        Dim eDummy2 As Integer
        Dim eDummy3 As Integer
        Dim eDummy4 As Integer
        Dim eDummy5 As Integer
        Dim eDummy6 As Integer

        Try
            _epsilon = eps
            ' Any other lineFillType leaves lineType at 0, and that value is later written into
            ' edgeType.
            If lineFillType = "follow triangulation" Then
                lineType = 1
            ElseIf lineFillType = "add new lines" Then
                lineType = 2
            End If
            If Not (frmProg Is Nothing) Then
                showProgress = True
            End If
            If showProgress Then
                ' pctDone1 becomes the step, in percent, between progress updates and cancel
                ' checks.
                GetOrderOfMagnitude(100, pctDone, pctDone1)
                frmProg.initStep("10%", "10% of tin vertices processed", 0, pctDone, pctDone1)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            Do While bytesRead < filelen
                If showProgress Then
                    ' Integer division. For example, with filelen 10000, bytesRead 4700 and
                    ' pctDone1 10: pctNow is 47, and if pctShown is 40 no update happens; at 50
                    ' the form is refreshed.
                    pctNow = CInt(bytesRead * 100 \ filelen)
                    If pctNow - pctShown >= pctDone1 Then
                        If frmProg.cancelPressed Then
                            ET_WriteLogEntry("User Cancelled", "Warning00", False)
                            Return 1000001
                        End If
                        ' Rounds down to a multiple of the step, so 53 with a step of 10 is shown
                        ' as 50.
                        pctShown = pctNow \ pctDone1 * pctDone1
                        frmProg.progressMessage = pctShown.ToString & "% of tin vertices processed"
                        frmProg.updateProgress("", "", pctShown)
                    End If
                End If
                ' Both header values of the record are read before its points; only maxIteration
                ' is used, to derive NumOfLines.
                maxIteration = reader.ReadInt32()
                pntCount = reader.ReadInt32()
                bytesRead = bytesRead + 8
                ' NumOfLines is passed to CollectSegmentEdges and then compared with edge index
                ' values below. Edges still holding this value are the ones that receive an
                ' edgeType.
                NumOfLines = maxIteration + 3
                fPoints = New List(Of clsPoint)
                For iPt = 1 To pntCount
                    X = reader.ReadDouble()
                    Y = reader.ReadDouble()
                    Z = reader.ReadSingle()
                    bytesRead = bytesRead + 20
                    ' A point with X or Y exactly zero, or with Z equal to Int32.MaxValue, is
                    ' invalid. It does not affect the Z range and is not inserted.
                    If ((X <> 0) And (Y <> 0)) And Not (Z = Int32.MaxValue) Then
                        If iPt = 1 Then
                            ' When _vList holds exactly four entries, a valid first point resets
                            ' the Z range to its own value instead of widening the stored one. If
                            ' the first point is invalid, later points only widen the range.
                            If _vList.Count = 4 Then
                                _zmin = Z
                                MaxZ = Z
                            Else
                                _zmin = Math.Min(_zmin, Z)
                                MaxZ = Math.Max(MaxZ, Z)
                            End If
                        Else
                            _zmin = Math.Min(_zmin, Z)
                            MaxZ = Math.Max(MaxZ, Z)
                        End If
                    End If
                    ' Invalid points are kept, so each position in fPoints matches a position in
                    ' cumVertices.
                    fPoints.Add(New clsPoint(X, Y, Z))
                Next iPt
                ptIndex = 0
                cumVertices = New List(Of clsVertex)
                ' An empty record skips insertion, leaving cumVertices empty, so no edges are
                ' built for it.
                [continue] = (fPoints.Count = 0)
                addedPoints = New List(Of clsPoint)
                Do While [continue] = False
                    thisPnt = fPoints(ptIndex)
                    If ((thisPnt.X <> 0) And (thisPnt.Y <> 0)) And Not (thisPnt.Z = Int32.MaxValue) Then
                        tinPt = InsertVertex(thisPnt.X, thisPnt.Y, thisPnt.Z)
                        ' InsertVertex returning Nothing aborts the whole load. Vertices already
                        ' inserted stay in the surface.
                        If tinPt Is Nothing Then
                            Return 1000098
                        End If
                        addedPoints.Add(thisPnt)
                        cumVertices.Add(tinPt)
                    Else
                        ' These Nothing placeholders split the point string into separate runs
                        ' below.
                        cumVertices.Add(Nothing)
                    End If
                    ptIndex = ptIndex + 1
                    If ptIndex = fPoints.Count Then
                        [continue] = True
                    End If
                Loop
                xx = 0
                ' Both the run handling and the later index reset apply to the current record
                ' only, because cumVertices is rebuilt per record.
                If cumVertices.Count > 1 Then
                    lastListed = Nothing
                    vertList = New List(Of clsVertex)
                    ' Collapses consecutive repeats of the same reference, including repeated
                    ' Nothing. For example, A,A,B,Nothing,Nothing,C becomes A,B,Nothing,C, so no
                    ' zero-length segment is requested.
                    For Each vert In cumVertices
                        If Not (vert Is lastListed) Then
                            vertList.Add(vert)
                            lastListed = vert
                        End If
                    Next vert
                    headerBuffer = New List(Of clsHEdge)
                    splitEdges = New Collection
                    ' With two or fewer entries no segment is built, and splitEdges stays empty.
                    If vertList.Count > 2 Then
                        prevVertex = vertList(0)
                        runStart = prevVertex
                        For i = 1 To vertList.Count - 1
                            tinPt = vertList(i)
                            If Not (tinPt Is Nothing) Then
                                If Not (prevVertex Is Nothing) Then
                                    ' After a separator, runStart is set only when the second
                                    ' valid vertex arrives, so a run always starts at its first
                                    ' valid vertex.
                                    If runStart Is Nothing Then
                                        runStart = prevVertex
                                    End If
                                    If Not (prevVertex Is tinPt) Then
                                        ' CollectSegmentEdges appends the half-edges between the
                                        ' two vertices to headerBuffer. A negative result ends the
                                        ' load with that value.
                                        eDummy1 = CollectSegmentEdges(prevVertex, tinPt, NumOfLines, headerBuffer)
                                        If eDummy1 < 0 Then
                                            Return eDummy1
                                        End If
                                    End If
                                    lastPt = tinPt
                                End If
                                prevVertex = tinPt
                            Else
                                ' Closes the run into a ring by adding a segment from its last
                                ' vertex back to its first. For A,B,C followed by Nothing, the
                                ' segments are A-B, B-C, then C-A. A single-vertex run, where
                                ' runStart Is lastPt, gets no closing segment.
                                If Not (runStart Is lastPt) Then
                                    If Not (runStart Is Nothing) And Not (lastPt Is Nothing) Then
                                        eDummy1 = CollectSegmentEdges(lastPt, runStart, NumOfLines, headerBuffer)
                                        If eDummy1 < 0 Then
                                            Return eDummy1
                                        End If
                                    End If
                                End If
                                runStart = Nothing
                                lastPt = Nothing
                                prevVertex = Nothing
                                ' A run is stored only when a Nothing follows it and only if it
                                ' produced more than one edge. Edges of a final run with no
                                ' trailing invalid point are dropped when headerBuffer is replaced
                                ' or the record ends.
                                If headerBuffer.Count > 1 Then
                                    splitEdges.Add(headerBuffer, Nothing, Nothing, Nothing)
                                End If
                                headerBuffer = New List(Of clsHEdge)
                            End If
                        Next i
                    End If
                    cumEdges = New List(Of clsHEdge)
                    edgeGroups = New Collection
                    ' openEdges acts as a stack. An edge whose twin is the next edge or the stack
                    ' top forms a back-and-forth pair, and both go to cumEdges. Everything else is
                    ' pushed.
                    For Each headerBuffer In splitEdges
                        openEdges = New List(Of clsHEdge)
                        lastIndex = headerBuffer.Count - 1
                        lastEdge = headerBuffer(headerBuffer.Count - 1)
                        Do While headerBuffer.Count > 1
                            ' For example, edges e and e.twinHE in sequence describe going out and
                            ' straight back along the same edge, so both are removed from the
                            ' chain.
                            If headerBuffer(0).twinHE Is headerBuffer(1) Then
                                cumEdges.Add(headerBuffer(0))
                                headerBuffer.RemoveAt(0)
                                cumEdges.Add(headerBuffer(0))
                                headerBuffer.RemoveAt(0)
                            ElseIf openEdges.Count > 0 Then
                                If headerBuffer(0).twinHE Is openEdges(openEdges.Count - 1) Then
                                    cumEdges.Add(headerBuffer(0))
                                    headerBuffer.RemoveAt(0)
                                    cumEdges.Add(openEdges(openEdges.Count - 1))
                                    openEdges.RemoveAt(openEdges.Count - 1)
                                Else
                                    openEdges.Add(headerBuffer(0))
                                    headerBuffer.RemoveAt(0)
                                End If
                            Else
                                openEdges.Add(headerBuffer(0))
                                headerBuffer.RemoveAt(0)
                            End If
                        Loop
                        ' The loop leaves at most one edge. It is matched against the bottom of
                        ' the stack first, then the top.
                        If headerBuffer.Count = 1 Then
                            If headerBuffer(0).twinHE Is openEdges(0) Then
                                cumEdges.Add(openEdges(0))
                                openEdges.RemoveAt(0)
                                cumEdges.Add(headerBuffer(0))
                                headerBuffer.RemoveAt(0)
                            ElseIf headerBuffer(0).twinHE Is openEdges(openEdges.Count - 1) Then
                                cumEdges.Add(headerBuffer(0))
                                headerBuffer.RemoveAt(0)
                                cumEdges.Add(openEdges(openEdges.Count - 1))
                                openEdges.RemoveAt(openEdges.Count - 1)
                            Else
                                openEdges.Add(headerBuffer(0))
                                headerBuffer.RemoveAt(0)
                            End If
                        End If
                        segmentDone = False
                        ' Because the run was closed into a ring, its last and first open edges
                        ' can also be twins. These wrap-around pairs are cancelled until the ends
                        ' no longer match.
                        Do While Not segmentDone
                            If openEdges.Count > 1 Then
                                If openEdges(openEdges.Count - 1).twinHE Is openEdges(0) Then
                                    cumEdges.Add(openEdges(openEdges.Count - 1))
                                    openEdges.RemoveAt(openEdges.Count - 1)
                                    cumEdges.Add(openEdges(0))
                                    openEdges.RemoveAt(0)
                                Else
                                    segmentDone = True
                                End If
                            Else
                                segmentDone = True
                            End If
                        Loop
                        ' Groups of one edge or none are discarded.
                        If openEdges.Count > 1 Then
                            edgeGroups.Add(openEdges, Nothing, Nothing, Nothing)
                        End If
                    Next headerBuffer
                    edgesInHeader = New Dictionary(Of clsHEdge, List(Of clsHEdge))
                    For Each edgeGroup In edgeGroups
                        ' Collects the destination vertices that occur more than once in the
                        ' group. These are the points where the chain touches or crosses itself.
                        seenVerts = New List(Of Integer)
                        repeatedVerts = New List(Of Integer)
                        For Each thisEdge In edgeGroup
                            vIndex = thisEdge.DestinationVertex
                            If seenVerts.Contains(vIndex) Then
                                If Not repeatedVerts.Contains(vIndex) Then
                                    repeatedVerts.Add(vIndex)
                                End If
                            Else
                                seenVerts.Add(vIndex)
                            End If
                        Next thisEdge
                        ' A group with repeats is cut into runs that end at each repeated vertex.
                        ' Each finished run is stored in edgesInHeader under the edge that ends
                        ' it.
                        If repeatedVerts.Count > 0 Then
                            runEdges = New List(Of clsHEdge)
                            removedEdge = Nothing
                            edgeIdx = 0
                            edgeStep = 1
                            appended = False
                            ' edgeIdx stays 0, so the group is consumed from the front.
                            ' removedEdge always holds the edge handled just before tEdge.
                            Do While edgeGroup.Count > 0
                                tEdge = edgeGroup(edgeIdx)
                                If Not repeatedVerts.Contains(tEdge.DestinationVertex) Then
                                    If appended Then
                                        runEdges.Add(tEdge)
                                    Else
                                        ' tEdge.twinHE.DestinationVertex is the vertex tEdge
                                        ' starts from. A stored run ending there is continued
                                        ' instead of starting a new one. The key equal to
                                        ' removedEdge is skipped so the run just closed at a
                                        ' repeated vertex is not rejoined at once.
                                        If edgesInHeader.Count > 0 Then
                                            For Each thisKVPair In edgesInHeader
                                                eKey = thisKVPair.Key
                                                If Not (eKey Is removedEdge) Then
                                                    If eKey.DestinationVertex = tEdge.twinHE.DestinationVertex Then
                                                        runEdges = thisKVPair.Value
                                                        ' The entry is removed because the extended run will
                                                        ' be stored again under its new last edge.
                                                        edgesInHeader.Remove(eKey)
                                                        runEdges.Add(tEdge)
                                                        appended = True
                                                        ' Leaving the loop right after Remove is required,
                                                        ' since continuing to enumerate a Dictionary after
                                                        ' changing it throws.
                                                        Exit For
                                                    End If
                                                End If
                                            Next thisKVPair
                                        End If
                                        If Not appended Then
                                            runEdges = New List(Of clsHEdge)
                                            runEdges.Add(tEdge)
                                            appended = True
                                        End If
                                    End If
                                Else
                                    ' An edge ending at a repeated vertex closes the current run.
                                    ' Storing the run under that edge lets a later run starting at
                                    ' the same vertex find it.
                                    If appended Then
                                        runEdges.Add(tEdge)
                                        If Not edgesInHeader.ContainsKey(tEdge) Then
                                            edgesInHeader.Add(tEdge, runEdges)
                                        End If
                                        runEdges = New List(Of clsHEdge)
                                        appended = False
                                    Else
                                        ' With no open run, the edge either extends a stored run
                                        ' ending at its start or becomes a one-edge run of its
                                        ' own.
                                        causeTrap = False
                                        If edgesInHeader.Count > 0 Then
                                            For Each trapKVPair In edgesInHeader
                                                eKey = trapKVPair.Key
                                                If Not (eKey Is removedEdge) Then
                                                    If eKey.DestinationVertex = tEdge.twinHE.DestinationVertex Then
                                                        runEdges = trapKVPair.Value
                                                        edgesInHeader.Remove(eKey)
                                                        runEdges.Add(tEdge)
                                                        If Not edgesInHeader.ContainsKey(tEdge) Then
                                                            edgesInHeader.Add(tEdge, runEdges)
                                                        End If
                                                        runEdges = New List(Of clsHEdge)
                                                        appended = False
                                                        causeTrap = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next trapKVPair
                                        End If
                                        If Not causeTrap Then
                                            runEdges = New List(Of clsHEdge)
                                            runEdges.Add(tEdge)
                                            If Not edgesInHeader.ContainsKey(tEdge) Then
                                                edgesInHeader.Add(tEdge, runEdges)
                                            End If
                                            runEdges = New List(Of clsHEdge)
                                            appended = False
                                        End If
                                    End If
                                End If
                                removedEdge = edgeGroup(edgeIdx)
                                edgeGroup.RemoveAt(edgeIdx)
                            Loop
                            ' Any run still open after the group is used up is stored under the
                            ' group's last edge.
                            If runEdges.Count > 0 Then
                                edgesInHeader.Add(removedEdge, runEdges)
                            End If
                        Else
                            ' Without repeats, the whole group is one run, keyed by its last edge.
                            edgesInHeader.Add(edgeGroup(edgeGroup.Count - 1), edgeGroup)
                        End If
                    Next edgeGroup
                    vertices = New Dictionary(Of clsHEdge, List(Of clsVertex))
                    For Each edgeKVPair In edgesInHeader
                        headEdge = edgeKVPair.Key
                        tEdgeList = edgeKVPair.Value
                        verts = New List(Of clsVertex)
                        For Each thisHEdge In tEdgeList
                            ' DestinationVertex is 1-based, hence the -1 when indexing _vList.
                            verts.Add(_vList(thisHEdge.DestinationVertex - 1))
                        Next thisHEdge
                        vertices.Add(headEdge, verts)
                    Next edgeKVPair
                    For Each leadKVPair In edgesInHeader
                        headEdge = leadKVPair.Key
                        verts = vertices.Item(headEdge)
                        tEdgeList = edgesInHeader.Item(headEdge)
                        ' Only runs with more than two vertices get an edge type. Shorter runs
                        ' keep their index values unchanged.
                        If verts.Count > 2 Then
                            ringOK = CheckRingOrientation(verts)
                            useTwin = False
                            ' When CheckRingOrientation rejects the ring, IsInsideContour decides
                            ' which side is used. A ring outside the other runs switches the type
                            ' assignment to the twin edges.
                            If Not ringOK Then
                                insideContour = IsInsideContour(headEdge, vertices)
                                If insideContour Then
                                    useTwin = False
                                Else
                                    useTwin = True
                                End If
                            End If
                            ' An edge whose twin is in the same run and still marked with
                            ' NumOfLines is traversed both ways. Clearing both indices keeps
                            ' either of them from receiving a type below.
                            For Each thisHE In tEdgeList
                                If thisHE.twinHE.index = NumOfLines Then
                                    If tEdgeList.Contains(thisHE.twinHE) Then
                                        thisHE.index = 0
                                        thisHE.twinHE.index = 0
                                    End If
                                End If
                            Next thisHE
                            ' breakline picks the side: "follow triangulation" types the edge
                            ' itself unless useTwin is set, "add new lines" does the opposite, and
                            ' the third mode types both sides. Clearing index to 0 ensures each
                            ' edge is typed only once.
                            Select Case breakline
                                Case "follow triangulation"
                                    If useTwin Then
                                        For eDummy2 = 0 To tEdgeList.Count - 1
                                            If tEdgeList(eDummy2).index = NumOfLines Then
                                                tEdgeList(eDummy2).index = 0
                                                tEdgeList(eDummy2).twinHE.edgeType = lineType
                                            End If
                                        Next eDummy2
                                    Else
                                        For eDummy3 = 0 To tEdgeList.Count - 1
                                            If tEdgeList(eDummy3).index = NumOfLines Then
                                                tEdgeList(eDummy3).index = 0
                                                tEdgeList(eDummy3).edgeType = lineType
                                            End If
                                        Next eDummy3
                                    End If
                                Case "add new lines"
                                    If useTwin Then
                                        For eDummy4 = 0 To tEdgeList.Count - 1
                                            If tEdgeList(eDummy4).index = NumOfLines Then
                                                tEdgeList(eDummy4).index = 0
                                                tEdgeList(eDummy4).edgeType = lineType
                                            End If
                                        Next eDummy4
                                    Else
                                        For eDummy5 = 0 To tEdgeList.Count - 1
                                            If tEdgeList(eDummy5).index = NumOfLines Then
                                                tEdgeList(eDummy5).index = 0
                                                tEdgeList(eDummy5).twinHE.edgeType = lineType
                                            End If
                                        Next eDummy5
                                    End If
                                Case "add new lines no end points"
                                    For eDummy6 = 0 To tEdgeList.Count - 1
                                        If tEdgeList(eDummy6).index = NumOfLines Then
                                            tEdgeList(eDummy6).index = 0
                                            tEdgeList(eDummy6).edgeType = lineType
                                            tEdgeList(eDummy6).twinHE.edgeType = lineType
                                        End If
                                    Next eDummy6
                            End Select
                        End If
                    Next leadKVPair
                    ' Edges removed as back-and-forth pairs lose their marker here, so they
                    ' receive no type from this record.
                    For eDummy = 0 To cumEdges.Count - 1
                        cumEdges(eDummy).index = 0
                    Next eDummy
                End If
            Loop
            If showProgress Then
                frmProg.Hide()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' The negated vertex count tells the caller the load succeeded and how many vertices
            ' the surface now holds.
            Return -_vList.Count
        Catch ex As Exception
            ' Every failure, including stream reads past the end and errors from the called
            ' methods, ends here with code 1000099.
            ET_WriteLogEntry(" Write Triangulation: Trapped Error - " & ex.Message & ET_GetVerString(), "Verbose", False)
            Return 1000099
        End Try
    End Function

    ''' <summary>
    ''' Writes six bound values, then the three vertices of each triangle whose inDA is positive, as
    ''' X, Y and Z each. Returns minus the number of triangles written, 1000001 on cancel, or
    ''' 1000099 on error.
    ''' </summary>
    Public Function wTriangles(ByVal triFileName As String, ByRef frmProg As frmRun) As Integer
        Dim pctDone, pctDone1 As Integer
        Dim pBar As Boolean
        Dim newV As clsTriangle
        Dim ptCount As Integer
        ' FileMode.Create overwrites any existing file. Opening happens before the Try, so a
        ' failure to create the file propagates to the caller instead of returning 1000099.
        Dim wrt As New System.IO.BinaryWriter(System.IO.File.Open(triFileName, System.IO.FileMode.Create))
        ptCount = 0
        pBar = False
        Dim wb As Double

        Try
            If Not (frmProg Is Nothing) Then
                pBar = True
            End If
            If pBar Then
                ' The progress scale is based on _dtriangles, while the value reported is the
                ' count of triangles actually written.
                GetOrderOfMagnitude(_dtriangles, pctDone, pctDone1)
                frmProg.initStep("10% Triangles Written", "", 0, pctDone, pctDone1)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            wb = Math.Floor(Math.Log10(_vList.Count - 4))
            ' The header order is xmin, ymin, zmin, xmax, ymax, zmax; a reader must take the
            ' values in this order.
            wrt.Write(_xmin)
            wrt.Write(_ymin)
            wrt.Write(_zmin)
            wrt.Write(_xmax)
            wrt.Write(MaxY)
            wrt.Write(MaxZ)

            For tCount As Integer = 0 To _tList.Count - 1
                If (pBar) Then
                    ' The check uses ptCount, which grows only when a triangle is written. It
                    ' fires at ptCount 0 on the first pass and repeats for skipped triangles while
                    ' the count sits on a multiple of the step.
                    If (ptCount Mod pctDone1) = 0 Then
                        If frmProg.cancelPressed Then
                            ET_WriteLogEntry("User Cancelled", "Warning00", False)
                            wTriangles = 1000001
                            ' On cancel the writer is closed and the partly written file stays on
                            ' disk.
                            wrt.Close()
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", ptCount)
                    End If
                End If

                newV = _tList.Item(tCount)
                ' Only triangles with inDA greater than zero are exported. The others are skipped
                ' without writing anything.
                If newV.inDA > 0 Then
                    ' The corners are taken by following he, he.nextHE and he.nextHE.nextHE around
                    ' the face, so they are written in the face's half-edge order.
                    wrt.Write(_vList.Item(newV.he.DestinationVertex - 1).X)
                    wrt.Write(_vList.Item(newV.he.DestinationVertex - 1).Y)
                    wrt.Write(_vList.Item(newV.he.DestinationVertex - 1).Z)

                    wrt.Write(_vList.Item(newV.he.nextHE.DestinationVertex - 1).X)
                    wrt.Write(_vList.Item(newV.he.nextHE.DestinationVertex - 1).Y)
                    wrt.Write(_vList.Item(newV.he.nextHE.DestinationVertex - 1).Z)

                    wrt.Write(_vList.Item(newV.he.nextHE.nextHE.DestinationVertex - 1).X)
                    wrt.Write(_vList.Item(newV.he.nextHE.nextHE.DestinationVertex - 1).Y)
                    wrt.Write(_vList.Item(newV.he.nextHE.nextHE.DestinationVertex - 1).Z)
                    ptCount = ptCount + 1
                End If
            Next
            If pBar Then
                frmProg.Hide()
            End If
            wrt.Close()
            ' The negated count of written triangles signals success to the caller.
            wTriangles = -ptCount
        Catch ex As Exception
            ET_WriteLogEntry(" Write Triangulation: Trapped Error - " & ex.Message & ET_GetVerString(), "Verbose", False)
            ' The writer is closed on the error path as well, so the file handle is released.
            wrt.Close()
            wTriangles = 1000099
        End Try
    End Function
End Class
