' Builds polygons from line segments read from a binary file and writes them back out as rings.
' createTopology loads each segment's points into _segDict and creates a directed edge and its
' twin between the segment's two end nodes in _nDict. removeDangles prunes edges that hang off
' nodes with a single edge. constructPolygons orders the edges around each node by angle, links
' them into closed rings, measures each ring's extent and orientation, and attaches each ring of
' orientation 1 to an enclosing ring of orientation -1; createPolygons then writes every enclosing
' ring with its inner rings to a new binary file. The methods must run in that order, since each
' reads the dictionaries, edge links and rings the previous one leaves; on success createTopology
' returns the negated node count and the others -1.
Option Strict On
Option Explicit On

Imports System.Math
Imports System.IO
Public Class clsTopology

    ''' <summary>
    ''' Keyed by a node's "x,y" text built from a segment end point; each list holds the edges that
    ''' leave that node. Two segment ends join at one node only if their coordinate text matches
    ''' exactly.
    ''' </summary>
    Protected _nDict As Dictionary(Of String, List(Of clsTopEdge))
    ''' <summary>
    ''' Point list of each segment keyed by its facility ID, in file order; edges reach their points
    ''' through segmentID, and reversed edges read the list from the end.
    ''' </summary>
    Protected _segDict As Dictionary(Of Integer, List(Of clsTopPnt))
    ''' <summary>
    ''' Rings in the order constructPolygons finds them; polyID values are numbered 1 upward in that
    ''' same order.
    ''' </summary>
    Protected _pList As List(Of clsTopRing)

    Protected NotANumber As Single
    ''' <summary>
    ''' Evaluates to π; angles are converted to degrees with 180 * angle / Pi.
    ''' </summary>
    Protected Pi As Double = 4.0 * Math.Atan(1.0)
    ''' <summary>
    ''' dZero and iMinusOne make up the (0, 0, -1) point that closes each ring in the output file.
    ''' </summary>
    Protected dZero As Double = 0.0
    Protected iMinusOne As Short = -1
    Public Sub New()
        _nDict = New Dictionary(Of String, List(Of clsTopEdge))
        _segDict = New Dictionary(Of Integer, List(Of clsTopPnt))
        _pList = New List(Of clsTopRing)
    End Sub
    ''' <summary>
    ''' Reads records made of an Int32 facility ID, an Int32 point count and that many points of
    ''' Double x, Double y and Int16 point type, and stops when the counted bytes reach the file
    ''' length. Each record becomes one segment in _segDict plus a twin pair of edges in _nDict.
    ''' Returns the negated node count, 1000098 when the file does not exist, 1000001 on cancel and
    ''' 1000099 on any exception, such as a repeated facility ID or a record with no usable points.
    ''' </summary>
    Public Function createTopology(ByVal binFileName As String, ByRef frmProg As frmRun) As Integer
        '------------------------------------------------------------------------
        Dim i As Integer                    'loop counters
        Dim tStep As Integer
        Dim curStep As Integer
        Dim showProgress As Boolean
        Dim lastPerDone As Integer
        '------------------------------------------------------------------------
        Dim twinE, ne As clsTopEdge
        Dim nList As List(Of clsTopEdge)
        Dim node1, node2 As String
        Dim fStream As FileStream = Nothing
        Dim facilityID As Integer
        Dim nPoints As Integer
        Dim flag As Integer = 0
        Dim firstFew As Short
        Dim x, y As Double
        Dim pList As List(Of clsTopPnt)
        Dim reader As BinaryReader = Nothing
        showProgress = False
        Try
            'read the binary file containing the shapefile topology
            If IO.File.Exists(binFileName) Then
                ' The file length bounds the read loop and is the base for the progress
                ' percentage.
                Dim fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(binFileName)
                Dim iLen As Long = fi.Length

                fStream = New FileStream(binFileName, FileMode.Open, FileAccess.Read)
                reader = New BinaryReader(fStream)
                Dim bytesRead As Long = 0
                Dim perDone As Integer

                If Not frmProg Is Nothing Then
                    showProgress = True
                End If
                If showProgress = True Then
                    ' GetOrderOfMagnitude fills tStep and curStep from the file length; in the
                    ' loop below curStep serves as the percent gap between progress updates.
                    Call tCommon.GetOrderOfMagnitude(CInt(iLen), tStep, curStep)
                    frmProg.initStep(LRSMS.getString(7772), "", 0, tStep, curStep)
                    frmProg.Show()
                    Application.DoEvents()

                End If

                ' bytesRead is advanced by hand, 8 bytes per header and 18 per point, rather than
                ' read from the stream, so the loop ends once those counts reach the file length.
                While bytesRead < iLen
                    If showProgress = True Then
                        perDone = CInt((bytesRead * 100) \ iLen)
                        ' Cancel is checked and the form refreshed only after progress has moved
                        ' at least curStep percent; lastPerDone snaps down to a multiple of
                        ' curStep, so curStep 5 and perDone 37 give 35.
                        If perDone - lastPerDone >= curStep Then
                            If frmProg.cancelPressed = True Then
                                Call ET_WriteLogEntry(LRSMS.errorTitle, LRSMS.getString(7811), False)
                                ' Exiting here still runs the Finally block below.
                                createTopology = 1000001
                                Exit Function
                            End If
                            lastPerDone = (perDone \ curStep) * curStep
                            frmProg.progressMessage = lastPerDone.ToString & LRSMS.getString(4341)
                            frmProg.updateProgress("", "", lastPerDone)
                        End If
                    End If
                    facilityID = reader.ReadInt32
                    nPoints = reader.ReadInt32
                    bytesRead += CType(8, Long)
                    pList = New List(Of clsTopPnt)

                    For i = 0 To (nPoints - 1)

                        x = reader.ReadDouble              'X
                        y = reader.ReadDouble              'Y
                        firstFew = reader.ReadInt16         'pointType
                        bytesRead += CType(18, Long)
                        ' A (0, 0, -1) point is the ring terminator that createPolygons writes; it
                        ' is not stored, although its 18 bytes have already been counted.
                        If Not (x = 0.0 And y = 0.0 And firstFew = -1) Then
                            pList.Add(New clsTopPnt(x, y, firstFew))
                        End If
                    Next
                    'determine the edge direction given the first and last
                    'point in the segment
                    'for each segment create an edge and its twin
                    node1 = pList(0).x.ToString & "," & pList(0).y.ToString
                    ' Node keys use the Double ToString text of the first and last kept points, so
                    ' pList(0) throws when every point of a record was skipped, and the method
                    ' returns 1000099.
                    node2 = pList(pList.Count - 1).x.ToString & "," & pList(pList.Count - 1).y.ToString
                    ' Dictionary.Add throws on a facility ID seen before, which ends the whole
                    ' read with 1000099.
                    _segDict.Add(facilityID, pList)
                    ' ne runs from node1 to node2 and follows the stored point order
                    ' (edgeDirection True); twinE runs back and walks the points from the end.
                    ' Each is set as the other's twinE, and ne is filed under node1, the node it
                    ' leaves from.
                    ne = (New clsTopEdge(node1, node2, facilityID))
                    twinE = (New clsTopEdge(node2, node1, facilityID))
                    ne.twinE = twinE
                    twinE.twinE = ne
                    ne.edgeDirection = True
                    twinE.edgeDirection = False

                    'add edges to Nodedictionary
                    If _nDict.ContainsKey(node1) Then
                        nList = _nDict(node1)
                        nList.Add(ne)
                    Else
                        nList = New List(Of clsTopEdge)
                        nList.Add(ne)
                        _nDict.Add(node1, nList)
                    End If

                    ' twinE is filed under node2, the node it leaves from; when both ends
                    ' coincide, both edges land in the same list.
                    If _nDict.ContainsKey(node2) Then
                        nList = _nDict(node2)
                        nList.Add(twinE)
                    Else
                        nList = New List(Of clsTopEdge)
                        nList.Add(twinE)
                        _nDict.Add(node2, nList)
                    End If
                End While
                ' Success is the negated node count, which cannot collide with the positive error
                ' codes; a file with no records gives 0.
                flag = -_nDict.Count
            Else
                flag = 1000098                  'file not found
            End If
            createTopology = flag
            Exit Function
        Catch ex As Exception
            Call ET_WriteLogEntry(ex.Message, LRSMS.getString(7846), False)
            createTopology = 1000099
            Exit Function
        Finally
            ' Finally runs on success, cancel and error alike, so the reader, the stream and the
            ' progress form are released on every path.
            If Not reader Is Nothing Then
                reader.Close()
            End If
            If Not fStream Is Nothing Then
                fStream.Close()
            End If
            If showProgress = True Then
                frmProg.Hide()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Each node left with exactly one edge has that edge and its twin removed by removeDangle,
    ''' which keeps following the chain while the far node drops to one edge. Node keys are
    ''' collected in dangleList and removed only after the For Each, because removing keys from
    ''' _nDict while enumerating it would throw. Returns -1, 1000001 on cancel or 1000099 after a
    ''' logged exception.
    ''' </summary>
    Public Function removeDangles(ByRef frmProg As frmRun) As Integer
        '------------------------------------------------------------------------
        Dim tStep As Integer
        Dim curStep As Integer
        Dim showProgress As Boolean
        '------------------------------------------------------------------------
        Dim i As Integer
        Dim dangleList As New List(Of String)
        Dim success As Boolean
        showProgress = False
        Try
            If Not frmProg Is Nothing Then
                showProgress = True
            End If
            If showProgress = True Then
                Call tCommon.GetOrderOfMagnitude(_nDict.Count, tStep, curStep)
                frmProg.initStep(LRSMS.getString(7875), "", 0, tStep, curStep)
                frmProg.Show()
                Application.DoEvents()
            End If
            i = 0
            'look for single dangle edges to remove from edge tree
            For Each entry As KeyValuePair(Of String, List(Of clsTopEdge)) In _nDict
                If showProgress = True Then
                    ' Cancel and progress are checked once every curStep nodes, with i counting
                    ' the nodes visited so far; the later passes follow the same pattern.
                    If i Mod curStep = 0 Then
                        If frmProg.cancelPressed = True Then
                            Call ET_WriteLogEntry(LRSMS.errorTitle, LRSMS.getString(7811), False)
                            removeDangles = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", i)
                    End If
                End If
                ' A node already emptied by an earlier chain removal has Count 0 and is skipped.
                ' Example: A-B and B-C, with C joined to three more nodes; at A the edge A-B goes,
                ' B drops to one edge, so B-C goes too, C drops from four edges to three and the
                ' chain stops.
                If entry.Value.Count = 1 Then
                    success = removeDangle(entry.Key, dangleList)
                End If
                i += 1
            Next
            ' Only nodes passed as start to removeDangle are listed, so a far node left with no
            ' edges stays in _nDict with an empty list.
            For i = 0 To dangleList.Count - 1
                _nDict.Remove(dangleList(i))
            Next
            If showProgress = True Then
                frmProg.Hide()
            End If
            removeDangles = -1
        Catch ex As Exception
            Call ET_WriteLogEntry(ex.Message, LRSMS.getString(7908), False)
            removeDangles = 1000099
        End Try
    End Function
    ''' <summary>
    ''' Runs four passes: it orders the edges at each node by angle and links every entering edge to
    ''' a leaving edge, walks those links into closed cycles and splits them into rings, gathers
    ''' each ring's points for its extent and orientation, and finally gives each ring of
    ''' orientation 1 to an enclosing ring. removeDangles has to run first, because the walks follow
    ''' nextE, which is set only at nodes with more than one edge. Returns -1, 1000001 on cancel or
    ''' 1000099 after a logged exception.
    ''' </summary>
    Public Function constructPolygons(ByRef frmProg As frmRun) As Integer
        '------------------------------------------------------------------------
        Dim tStep As Integer
        Dim curStep As Integer
        Dim showProgress As Boolean
        '------------------------------------------------------------------------
        Dim i As Integer
        Dim angle As Double
        Dim nList As List(Of clsTopEdge)
        Dim occupiedCnt As Integer
        Dim pList As List(Of clsTopPnt)
        Dim comp As clsTopology.AngleComparer
        Dim ieList As List(Of clsTopEdge)
        Dim ke, leavingE As clsTopEdge
        Dim j, k, k2 As Integer
        Dim pntIdx As Integer
        Dim pe As clsTopPnt
        Dim firstE, e1, startE As clsTopEdge
        showProgress = False
        Try
            If Not frmProg Is Nothing Then
                showProgress = True
            End If
            If showProgress = True Then
                Call tCommon.GetOrderOfMagnitude(_nDict.Count, tStep, curStep)
                frmProg.initStep(LRSMS.getString(7935), "", 0, tStep, curStep)
                frmProg.Show()
                Application.DoEvents()
            End If

            'first we get the edge angle of each edge
            i = 0
            For Each entry As KeyValuePair(Of String, List(Of clsTopEdge)) In _nDict
                If showProgress = True Then
                    If i Mod curStep = 0 Then
                        If frmProg.cancelPressed = True Then
                            Call ET_WriteLogEntry(LRSMS.errorTitle, LRSMS.getString(7811), False)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", i)
                    End If
                End If
                ' Nodes with a single edge get no angle and no nextE links.
                If entry.Value.Count > 1 Then
                    nList = entry.Value

                    For Each ke In nList
                        'get edge angle for each entering edge
                        occupiedCnt = ke.segmentID
                        pList = _segDict(occupiedCnt)
                        ' A forward edge leaves the node at pList(0), so its direction comes from
                        ' the first two points; a reversed edge leaves at the last point and uses
                        ' the last two. Angles are in degrees within -180 to 180.
                        If ke.edgeDirection = True Then

                            ' A plain second point (type 0) gives the chord direction. For an arc
                            ' point (type 1 or 2), the direction from that point back to the node
                            ' is turned by 90 degrees, one way for each type; any other type
                            ' leaves segAngle as it was.
                            Select Case pList(1).pType
                                Case 0
                                    angle = Math.Atan2(CType(pList(1).y - pList(0).y, Double), CType(pList(1).x - pList(0).x, Double))
                                    ke.segAngle = 180 * angle / Pi
                                Case 1      'right side of area
                                    angle = Math.Atan2(CType(pList(0).y - pList(1).y, Double), CType(pList(0).x - pList(1).x, Double))
                                    ' Adding 90 degrees is wrapped back into range: 120 degrees
                                    ' becomes 120 - 270 = -150 instead of 210.
                                    If angle + 0.5 * Pi > Pi Then
                                        angle = angle - 1.5 * Pi
                                    Else
                                        angle = angle + 0.5 * Pi
                                    End If
                                    ke.segAngle = 180 * angle / Pi
                                Case 2
                                    angle = Math.Atan2(CType(pList(0).y - pList(1).y, Double), CType(pList(0).x - pList(1).x, Double))
                                    ' Subtracting 90 degrees wraps the other way: -120 degrees
                                    ' becomes -120 + 270 = 150 instead of -210.
                                    If angle - 0.5 * Pi < -Pi Then
                                        angle = angle + 1.5 * Pi
                                    Else
                                        angle = angle - 0.5 * Pi
                                    End If
                                    ke.segAngle = 180 * angle / Pi
                            End Select
                        Else 'edge direction is false
                            ' The same rules apply from the segment's far end, with the two arc
                            ' turns swapped because the points are walked backwards.
                            Select Case pList(pList.Count - 2).pType
                                Case 0
                                    angle = Math.Atan2(CType(pList(pList.Count - 2).y - pList(pList.Count - 1).y, Double), CType(pList(pList.Count - 2).x - pList(pList.Count - 1).x, Double))
                                    ke.segAngle = 180 * angle / Pi
                                Case 1      'right side of area
                                    angle = Math.Atan2(CType(pList(pList.Count - 1).y - pList(pList.Count - 2).y, Double), CType(pList(pList.Count - 1).x - pList(pList.Count - 2).x, Double))
                                    'quadrant 4 remove 90 degrees
                                    If angle - 0.5 * Pi < -Pi Then
                                        angle = angle + 1.5 * Pi
                                    Else
                                        angle = angle - 0.5 * Pi
                                    End If
                                    ke.segAngle = 180 * angle / Pi
                                Case 2
                                    angle = Math.Atan2(CType(pList(pList.Count - 1).y - pList(pList.Count - 2).y, Double), CType(pList(pList.Count - 1).x - pList(pList.Count - 2).x, Double))
                                    If angle + 0.5 * Pi > Pi Then
                                        angle = angle - 1.5 * Pi
                                    Else
                                        angle = angle + 0.5 * Pi
                                    End If
                                    ke.segAngle = 180 * angle / Pi
                            End Select
                        End If
                    Next
                    'we have the angle for each edge
                    'now sort each list on its entering edge angle
                    comp = New clsTopology.AngleComparer
                    ' Sorting with AngleComparer puts the edges in ascending segAngle; List.Sort
                    ' leaves the order of equal angles undefined.
                    nList.Sort(comp)


                    ' Each edge's twin enters this node, and its nextE becomes the leaving edge
                    ' that follows in angle order, wrapping from last to first. Example: leaving
                    ' angles -90, 0 and 90 give twin(-90).nextE = 0, twin(0).nextE = 90 and
                    ' twin(90).nextE = -90.
                    For j = 0 To nList.Count - 1
                        leavingE = nList(j)
                        If j >= nList.Count - 1 Then

                            leavingE.twinE.nextE = nList(0)
                        Else

                            leavingE.twinE.nextE = nList(j + 1)
                        End If
                    Next
                End If
                i += 1
            Next
            If showProgress = True Then
                frmProg.Hide()
            End If
            Dim isPart As Boolean = False
            Dim polyID As Integer = 0
            ' The progress form is reset between passes, each with a step size taken from the
            ' number of nodes or rings it visits.
            If showProgress = True Then
                Call tCommon.GetOrderOfMagnitude(_nDict.Count, tStep, curStep)
                frmProg.initStep(LRSMS.getString(7996), "", 0, tStep, curStep)
                frmProg.Show()
                Application.DoEvents()
            End If
            i = 0
            'Next we look for closed loops of edges 
            For Each entry As KeyValuePair(Of String, List(Of clsTopEdge)) In _nDict
                If showProgress = True Then
                    If i Mod curStep = 0 Then
                        If frmProg.cancelPressed = True Then
                            Call ET_WriteLogEntry(LRSMS.errorTitle, LRSMS.getString(7811), False)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", i)
                    End If
                End If
                nList = entry.Value

                'for each node, get one edge not yet in a linear ring
                'and follow it around in the direct opposite the edge enters
                For Each e1 In nList
                    ' polyID 0 marks an edge not yet walked; -1 marks an edge walked but not yet
                    ' given to a ring.
                    If e1.polyID = 0 Then                       'the edge belongs to no ring
                        firstE = e1
                        isPart = True
                        'these will become the entering edges
                        ieList = New List(Of clsTopEdge)
                        ' Follows nextE from e1 until it comes back to e1, collecting the whole
                        ' cycle in ieList and marking each edge -1.
                        Do While isPart = True
                            firstE.polyID = -1
                            ieList.Add(firstE)
                            firstE = firstE.nextE
                            If firstE Is e1 Then
                                isPart = False
                            End If
                        Loop

                        Dim ae, ne As clsTopEdge
                        Dim exitEdge As Boolean
                        Dim workingList As List(Of clsTopEdge)
                        Dim exitEdgeDictionary As Dictionary(Of String, List(Of clsTopEdge))
                        Dim eList As List(Of clsTopEdge)
                        workingList = New List(Of clsTopEdge)
                        exitEdgeDictionary = New Dictionary(Of String, List(Of clsTopEdge))
                        exitEdge = False
                        ' The cycle is cut into runs of consecutive edges whose twin is not marked
                        ' -1. An edge whose twin is also -1 was walked in both directions within
                        ' this cycle, so it joins no ring and closes the current run.
                        If ieList.Count > 0 Then
                            Do While ieList.Count > 0
                                ae = ieList(0)
                                If ae.twinE.polyID <> -1 Then
                                    If exitEdge = True Then
                                        workingList.Add(ae)
                                    Else
                                        ' A run is filed under the VertexName2 of its last edge; a
                                        ' new run whose first edge's twin has that same
                                        ' VertexName2 is appended to the filed run rather than
                                        ' starting a new one, so pieces of one ring split by
                                        ' skipped edges are joined.
                                        If exitEdgeDictionary.ContainsKey(ae.twinE.VertexName2) Then
                                            workingList = exitEdgeDictionary(ae.twinE.VertexName2)
                                            exitEdgeDictionary.Remove(ae.twinE.VertexName2)
                                            workingList.Add(ae)
                                            exitEdge = True
                                        Else
                                            workingList = New List(Of clsTopEdge)
                                            workingList.Add(ae)
                                            exitEdge = True
                                        End If
                                    End If
                                    ieList.RemoveAt(0)
                                Else
                                    If exitEdge = True Then
                                        ' A skipped edge after an open run files that run and
                                        ' starts a fresh list.
                                        exitEdgeDictionary.Add(workingList(workingList.Count - 1).VertexName2, workingList)
                                        workingList = New List(Of clsTopEdge)
                                        exitEdge = False
                                    End If
                                    ieList.RemoveAt(0)
                                End If
                            Loop

                            'there may be one last exit edge

                            If workingList.Count > 0 Then
                                ' The cycle can end inside a run; that run is filed only if no run
                                ' is filed under its end key yet, otherwise it is dropped.
                                If exitEdgeDictionary.ContainsKey(workingList(workingList.Count - 1).VertexName2) = False Then
                                    exitEdgeDictionary.Add(workingList(workingList.Count - 1).VertexName2, workingList)
                                End If
                            End If
                        End If

                        ' there are as many exit edges as there are entering edges
                        'each node has an interior exit edge or no exit edge is the rule
                        For Each edgeList In exitEdgeDictionary
                            ' Each filed run becomes a ring with the next polyID, and its nextE
                            ' links are rewritten into a closed loop over the run alone, so later
                            ' walks never reach the skipped edges. Skipped edges keep polyID -1
                            ' and are never walked again.
                            eList = edgeList.Value
                            polyID += 1
                            _pList.Add(New clsTopRing(polyID, eList(0)))
                            For k = 0 To eList.Count - 1
                                ne = eList(k)
                                ne.polyID = polyID
                                If k >= eList.Count - 1 Then
                                    ne.nextE = eList(0)
                                Else
                                    ne.nextE = eList(k + 1)
                                End If
                            Next
                        Next

                    End If
                Next
                i += 1
            Next
            If showProgress = True Then
                frmProg.Hide()
            End If
            If showProgress = True Then
                Call tCommon.GetOrderOfMagnitude(_pList.Count, tStep, curStep)
                frmProg.initStep(LRSMS.getString(8057), "", 0, tStep, curStep)
                frmProg.Show()
                Application.DoEvents()
            End If
            Dim occupiedEdges As New List(Of clsTopPnt)
            Dim minX, minY, maxX, maxY As Double
            Dim yMinPos, orient As Integer
            i = 0
            Dim rCount As Integer = 0
            Dim nCount As Integer = 0
            Dim rRCount As Integer = 0
            'okay now we have some polygon rings
            'for each ring collect its points, its extent and its orientation
            For Each rp In _pList
                If showProgress = True Then
                    If i Mod curStep = 0 Then
                        If frmProg.cancelPressed = True Then
                            Call ET_WriteLogEntry(LRSMS.errorTitle, LRSMS.getString(7811), False)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", i)
                    End If
                End If
                'get first edge an start from there
                startE = rp.startEdge
                ' e1 follows nextE from startEdge until it returns there, relying on the closed
                ' loops set when the ring was formed.
                e1 = startE
                occupiedEdges = New List(Of clsTopPnt)
                isPart = True
                Do While isPart = True
                    ' A forward edge's points are read first to last and a reversed edge's last to
                    ' first, so each segment continues from where the previous one ended; a point
                    ' equal to the last one added, such as the shared node, is skipped.
                    pList = _segDict(e1.segmentID)
                    ' this should connect the end point of this edge with the start point of the
                    ' next edge or vice-versa for edge direction is false
                    If e1.edgeDirection = True Then
                        For pntIdx = 0 To pList.Count - 1
                            If occupiedEdges.Count > 0 Then
                                'make sure this point is not the same as the last added point
                                If pList(pntIdx).x = occupiedEdges(occupiedEdges.Count - 1).x And pList(pntIdx).y = occupiedEdges(occupiedEdges.Count - 1).y Then
                                    Continue For
                                End If
                                ' An arc point is replaced by the points Algorithms.addArcPoints
                                ' adds from its neighbours at pntIdx - 1 and pntIdx + 1, so an arc
                                ' point at the first or last position of a segment raises an
                                ' out-of-range exception.
                                Select Case pList(pntIdx).pType

                                    Case 0
                                        occupiedEdges.Add(pList(pntIdx))
                                    Case Else
                                        'semicircular arc is needed
                                        Call Algorithms.addArcPoints(occupiedEdges, pList(pntIdx), pList(pntIdx - 1), pList(pntIdx + 1), e1.edgeDirection)

                                End Select
                            Else
                                If pList(pntIdx).pType = 0 Then
                                    occupiedEdges.Add(pList(pntIdx))
                                Else
                                    Call Algorithms.addArcPoints(occupiedEdges, pList(pntIdx), pList(pntIdx - 1), pList(pntIdx + 1), e1.edgeDirection)
                                End If
                            End If

                        Next pntIdx

                    Else
                        For pntIdx = pList.Count - 1 To 0 Step -1
                            If occupiedEdges.Count > 0 Then
                                If pList(pntIdx).x = occupiedEdges(occupiedEdges.Count - 1).x And pList(pntIdx).y = occupiedEdges(occupiedEdges.Count - 1).y Then
                                    Continue For
                                End If
                                If pList(pntIdx).pType = 0 Then
                                    occupiedEdges.Add(pList(pntIdx))
                                Else
                                    Dim x1 = Algorithms.addArcPoints(occupiedEdges, pList(pntIdx), pList(pntIdx - 1), pList(pntIdx + 1), e1.edgeDirection)
                                End If
                            Else
                                If pList(pntIdx).pType = 0 Then
                                    occupiedEdges.Add(pList(pntIdx))
                                Else
                                    Dim x2 = Algorithms.addArcPoints(occupiedEdges, pList(pntIdx), pList(pntIdx - 1), pList(pntIdx + 1), e1.edgeDirection)
                                End If

                            End If


                        Next pntIdx
                    End If
                    'get next edge
                    e1 = e1.nextE
                    If e1 Is startE Then
                        isPart = False
                    End If
                Loop


                'make sure the start and stop nodes are not in here, delete the last
                'entry
                If occupiedEdges(0).x = occupiedEdges(occupiedEdges.Count - 1).x And _
                    occupiedEdges(0).y = occupiedEdges(occupiedEdges.Count - 1).y Then
                    ' The walk ends on the ring's first point again, so that repeat is dropped and
                    ' each vertex appears once.
                    occupiedEdges.RemoveAt(occupiedEdges.Count - 1)
                End If
                minX = occupiedEdges(0).x
                maxX = occupiedEdges(0).x
                minY = occupiedEdges(0).y
                maxY = occupiedEdges(0).y
                ' yMinPos ends on the highest point: it is set when a point exceeds the running
                ' maxY before maxY is raised, so ties keep the first such point. Example: y values
                ' 0, 5, 5, 2 give yMinPos = 1.
                yMinPos = 0
                For j = 0 To occupiedEdges.Count - 1
                    pe = occupiedEdges(j)
                    If pe.y > maxY Then
                        yMinPos = j
                    End If
                    minX = Math.Min(minX, pe.x)
                    maxX = Math.Max(maxX, pe.x)
                    minY = Math.Min(minY, pe.y)
                    maxY = Math.Max(maxY, pe.y)
                Next
                'the orientation is taken at the extreme point and
                'its neighbouring points
                k = yMinPos
                ' k is the point before the top, wrapping to the last index. If k is level with
                ' the top, k2 moves forward past every point at the same height, stopping if it
                ' comes round to the top; otherwise k2 is just the next point. Example: y values
                ' 5, 0, 2, 5 with yMinPos 0 give k = 3 and k2 = 1.
                k -= 1
                If k < 0 Then
                    k = occupiedEdges.Count - 1
                End If
                k2 = yMinPos
                If occupiedEdges(k).y <> occupiedEdges(yMinPos).y Then
                    k2 += 1
                    If k2 > occupiedEdges.Count - 1 Then
                        k2 = 0
                    End If

                Else
                    Do
                        k2 = (k2 + 1) Mod occupiedEdges.Count
                    Loop While occupiedEdges(yMinPos).y = occupiedEdges(k2).y And Not (k2 = yMinPos)

                End If

                ' The extent stored here is used by findOuterRing to prefilter enclosing
                ' candidates.
                rp.xMin = minX
                rp.xMax = maxX
                rp.yMin = minY
                rp.yMax = maxY
                ' When both neighbours are the same point, as in a two-point ring, k2 steps back
                ' once more.
                If k = k2 Then
                    k2 -= 1
                    If k2 < 0 Then k2 = occupiedEdges.Count - 1
                End If
                ' The orientation of previous, top and next point decides the ring's role in later
                ' passes: rings of 1 are treated as inner rings and rings of -1 as enclosing
                ' rings, while other results are only counted in rRCount.
                orient = Algorithms.orientation(occupiedEdges(k), occupiedEdges(yMinPos), occupiedEdges(k2))
                rp.ringOrientation = orient

                Select Case orient
                    Case 1
                        rCount += 1
                    Case -1
                        nCount += 1
                    Case Else
                        rRCount += 1
                End Select

                i += 1
            Next rp
            If showProgress = True Then
                frmProg.Hide()
            End If
            'the next step is to find for each inner ring
            'the enclosing ring that contains it
            If showProgress = True Then
                Call tCommon.GetOrderOfMagnitude(_pList.Count, tStep, curStep)
                frmProg.initStep(LRSMS.getString(8118), "", 0, tStep, curStep)
                frmProg.Show()
                Application.DoEvents()
            End If

            i = 0
            Dim innerRingCount As Integer = 0
            Dim processCount As Integer = 0
            Dim xRing As clsTopRing
            ' Each ring of orientation 1 goes to findOuterRing, which records it in the
            ' innerRingList of its enclosing ring; innerRingCount and processCount only count
            ' attempts and matches.
            For Each rp1 In _pList
                If showProgress = True Then
                    If i Mod curStep = 0 Then
                        If frmProg.cancelPressed = True Then
                            Call ET_WriteLogEntry(LRSMS.errorTitle, LRSMS.getString(7811), False)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", i)
                    End If
                End If
                If rp1.ringOrientation = 1 Then
                    xRing = findOuterRing(rp1)
                    innerRingCount += 1
                    If Not xRing Is Nothing Then
                        processCount += 1
                    End If
                End If
                i += 1
            Next
            If showProgress = True Then
                frmProg.Hide()
            End If

            constructPolygons = -1

        Catch ex As Exception
            Call ET_WriteLogEntry(ex.Message, LRSMS.getString(7811), False)
            constructPolygons = 1000099
        End Try
    End Function
    ''' <summary>
    ''' Writes an Int32 count of orientation -1 rings, then for each one an Int32 point count
    ''' followed by x, y and pType for each point. The points are the outer ring, a (0, 0, -1)
    ''' point, each inner ring followed by its own (0, 0, -1), and one last (0, 0, -1) that ends the
    ''' polygon. Arcs are written as typed points, not expanded. The file is opened before the Try,
    ''' so a failure to open it reaches the caller. Returns -1, 1000001 on cancel or 1000099.
    ''' </summary>
    Public Function createPolygons(ByVal outFileName As String, ByRef frmProg As frmRun) As Integer


        '---------------------------------------------------------------------
        Dim tStep As Integer
        Dim curStep As Integer
        Dim hasArc As Boolean
        '---------------------------------------------------------------------
        Dim pointWriter As New IO.BinaryWriter(File.Open(outFileName, FileMode.Create))
        '---------------------------------------------------------------------
        Dim showProgress As Boolean
        Dim isPart As Boolean
        Dim processedCnt As Integer
        Dim pList As List(Of clsTopPnt)
        Dim cringPoints As List(Of clsTopPnt)
        Dim ringPoints As New List(Of clsTopPnt)
        cringPoints = New List(Of clsTopPnt)

        isPart = False
        processedCnt = 0
        showProgress = False
        If Not frmProg Is Nothing Then
            showProgress = True
        End If
        Try
            Dim i, j, k, ringCnt As Integer
            Dim firstE, startE As clsTopEdge
            'the first value is the number of enclosing rings
            'write the enclosing rings followed by the interior rings
            For Each rg1 In _pList
                If rg1.ringOrientation = -1 Then
                    processedCnt += 1
                End If
            Next
            pointWriter.Write(processedCnt)
            If showProgress = True Then
                Call tCommon.GetOrderOfMagnitude(_pList.Count, tStep, curStep)
                frmProg.initStep(LRSMS.getString(8179), "", 0, tStep, curStep)
                frmProg.Show()
                Application.DoEvents()
            End If
            i = 0
            processedCnt = 0
            For Each rp In _pList
                If showProgress = True Then
                    If i Mod curStep = 0 Then
                        If frmProg.cancelPressed = True Then
                            Call ET_WriteLogEntry(LRSMS.errorTitle, LRSMS.getString(8240), False)
                            createPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", i)
                    End If
                End If
                'again the orientation
                cringPoints.Clear()
                ringPoints.Clear()
                ' Only rings of orientation -1 are written as polygons; a ring of orientation 1
                ' appears only through the innerRingList of its enclosing ring, so one with no
                ' enclosing ring is not written.
                If rp.ringOrientation = -1 Then
                    startE = rp.startEdge
                    firstE = startE
                    isPart = True
                    hasArc = False
                    Do While isPart = True
                        pList = _segDict(firstE.segmentID)

                        ' Forward edges copy points in stored order, skipping a point equal to the
                        ' last one kept; the closing point equal to the ring's first point is kept
                        ' here, unlike in constructPolygons.
                        If firstE.edgeDirection = True Then
                            For j = 0 To pList.Count - 1
                                If ringPoints.Count > 0 Then
                                    If pList(j).x = ringPoints(ringPoints.Count - 1).x And _
                                        pList(j).y = ringPoints(ringPoints.Count - 1).y Then
                                        Continue For
                                    End If
                                    ringPoints.Add(pList(j))
                                    If pList(j).pType <> 0 Then hasArc = True
                                Else
                                    ringPoints.Add(pList(j))
                                    If pList(j).pType <> 0 Then hasArc = True
                                End If
                            Next
                        Else
                            For j = pList.Count - 1 To 0 Step -1
                                If ringPoints.Count > 0 Then                     'list is not an empty list
                                    If pList(j).x = ringPoints(ringPoints.Count - 1).x And _
                                        pList(j).y = ringPoints(ringPoints.Count - 1).y Then
                                        Continue For                        'point already in the list
                                    End If

                                    'walking backwards the side of an arc point is swapped
                                    If pList(j).pType <> 0 Then
                                        hasArc = True
                                        ' A new point is built rather than changing the one in
                                        ' _segDict, which other rings still read. A reversed point
                                        ' whose type is neither 1 nor 2 matches no case and is not
                                        ' added.
                                        Select Case pList(j).pType
                                            Case 1
                                                Dim xp As New clsTopPnt(pList(j).x, pList(j).y, CShort(2))
                                                ringPoints.Add(xp)
                                            Case 2
                                                Dim xp As New clsTopPnt(pList(j).x, pList(j).y, CShort(1))
                                                ringPoints.Add(xp)
                                        End Select
                                    Else
                                        ringPoints.Add(pList(j))
                                    End If
                                Else
                                    If pList(j).pType <> 0 Then
                                        hasArc = True
                                        Select Case pList(j).pType
                                            Case 1
                                                Dim txp As New clsTopPnt(pList(j).x, pList(j).y, CShort(2))
                                                ringPoints.Add(txp)
                                            Case 2
                                                Dim txp As New clsTopPnt(pList(j).x, pList(j).y, CShort(1))
                                                ringPoints.Add(txp)
                                        End Select
                                    Else
                                        ringPoints.Add(pList(j))
                                    End If
                                End If
                            Next
                        End If

                        ' nextE follows the ring links rewritten in constructPolygons, so only
                        ' this ring's own edges are visited.
                        firstE = firstE.nextE
                        If firstE Is startE Then
                            isPart = False
                        End If
                    Loop

                    ' The outer ring's points go into cringPoints before ringPoints is reused for
                    ' the inner rings.
                    For k = 0 To ringPoints.Count - 1
                        cringPoints.Add(ringPoints(k))
                    Next

                    'each ring ends with the point x = 0, y = 0, pType = -1
                    cringPoints.Add(New clsTopPnt(dZero, dZero, iMinusOne))


                    'check for inner rings
                    If rp.innerRingList.Count > 0 Then
                        '-----------------------------------------------------------------------
                        For Each inRing In rp.innerRingList
                            ' Inner rings recorded by findOuterRing are walked the same way from
                            ' their own start edge and appended after the outer ring.
                            ringPoints.Clear()
                            hasArc = False
                            startE = inRing.startEdge
                            firstE = startE
                            isPart = True

                            Do While isPart = True
                                pList = _segDict(firstE.segmentID)
                                If firstE.edgeDirection = True Then
                                    For j = 0 To pList.Count - 1
                                        If ringPoints.Count > 0 Then
                                            If pList(j).x = ringPoints(ringPoints.Count - 1).x And _
                                                pList(j).y = ringPoints(ringPoints.Count - 1).y Then
                                                Continue For
                                            End If
                                            ringPoints.Add(pList(j))
                                            If pList(j).pType <> 0 Then hasArc = True
                                        Else
                                            ringPoints.Add(pList(j))
                                            If pList(j).pType <> 0 Then hasArc = True
                                        End If
                                    Next
                                Else
                                    For j = pList.Count - 1 To 0 Step -1
                                        If ringPoints.Count > 0 Then
                                            If pList(j).x = ringPoints(ringPoints.Count - 1).x And _
                                                pList(j).y = ringPoints(ringPoints.Count - 1).y Then
                                                Continue For
                                            End If
                                            If pList(j).pType <> 0 Then
                                                hasArc = True
                                                Select Case pList(j).pType
                                                    Case 1
                                                        Dim xp As New clsTopPnt(pList(j).x, pList(j).y, CShort(2))
                                                        ringPoints.Add(xp)
                                                    Case 2
                                                        Dim xp As New clsTopPnt(pList(j).x, pList(j).y, CShort(1))
                                                        ringPoints.Add(xp)
                                                End Select
                                            Else
                                                ringPoints.Add(pList(j))
                                            End If
                                        Else
                                            If pList(j).pType <> 0 Then
                                                hasArc = True
                                                Select Case pList(j).pType
                                                    Case 1
                                                        Dim txp As New clsTopPnt(pList(j).x, pList(j).y, CShort(2))
                                                        ringPoints.Add(txp)
                                                    Case 2
                                                        Dim txp As New clsTopPnt(pList(j).x, pList(j).y, CShort(1))
                                                        ringPoints.Add(txp)
                                                End Select
                                            Else
                                                ringPoints.Add(pList(j))
                                            End If
                                        End If

                                    Next
                                End If

                                firstE = firstE.nextE
                                If firstE Is startE Then
                                    isPart = False
                                End If
                            Loop
                            For k = 0 To ringPoints.Count - 1
                                cringPoints.Add(ringPoints(k))
                            Next
                            cringPoints.Add(New clsTopPnt(dZero, dZero, iMinusOne))

                        Next
                    End If
                    '------------------------------------------------------------------------

                    'need to write out the number of points to be written
                    cringPoints.Add(New clsTopPnt(dZero, dZero, iMinusOne))
                    ' The count covers every (0, 0, -1) point, including the last one. Example: an
                    ' outer ring of 4 points and one inner ring of 3 points give 4 + 1 + 3 + 1 + 1
                    ' = 10.
                    pointWriter.Write(cringPoints.Count)
                    For ringCnt = 0 To cringPoints.Count - 1
                        pointWriter.Write(cringPoints(ringCnt).x)
                        pointWriter.Write(cringPoints(ringCnt).y)
                        pointWriter.Write(cringPoints(ringCnt).pType)
                    Next


                    processedCnt += 1

                End If

                i += 1
            Next
            If showProgress = True Then
                frmProg.Hide()
            End If
            createPolygons = -1

        Catch ex As Exception
            Call ET_WriteLogEntry(ex.Message, LRSMS.getString(8269), False)
            createPolygons = 1000099
        Finally
            pointWriter.Close()
        End Try
    End Function
    ''' <summary>
    ''' Removes the only edge at start, removes its twin from the far node's list and drops the
    ''' segment from _segDict; start is added to delList so its key can be removed after
    ''' enumeration. If the far node is then left with one edge, it recurses from there, so a chain
    ''' of dangling segments goes in one call. Returns False if any step throws, such as a missing
    ''' key.
    ''' </summary>
    Private Function removeDangle(ByRef start As String, ByRef delList As List(Of String)) As Boolean
        Try
            Dim nl As List(Of clsTopEdge)
            Dim ne As clsTopEdge
            Dim twinE As clsTopEdge
            Dim nextNode As String
            Dim nl2 As List(Of clsTopEdge)
            Dim facilityID As Integer
            nl = _nDict(start)
            ne = nl(0)
            twinE = ne.twinE
            facilityID = ne.segmentID
            ' remove entries
            nextNode = twinE.VertexName1
            nl2 = _nDict(nextNode)
            nl.Remove(ne)
            nl2.Remove(twinE)
            ' The segment's points are removed as well, so later passes never reach them through
            ' _segDict.
            _segDict.Remove(facilityID)
            'remember the removed nodes
            delList.Add(start)
            'check to see if the nextNode is also a dangle

            If nl2.Count = 1 Then
                Call removeDangle(nextNode, delList)
            End If
            removeDangle = True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Looks for the ring that encloses rn among rings of orientation -1. A candidate's extent must
    ''' contain rn's extent strictly on all four sides, so a ring that shares an extent edge with rn
    ''' is not considered. The first candidate whose contains accepts a test point of rn gets rn
    ''' added to its innerRingList and is returned; otherwise, or on an exception, the result is
    ''' Nothing.
    ''' </summary>
    Private Function findOuterRing(ByRef rn As clsTopRing) As clsTopRing
        Dim ip As clsTopPnt
        Dim pList As New List(Of clsTopRing)
        Dim testResult As Boolean
        Dim tringId As clsTopRing = Nothing

        testResult = False
        Try
            For Each br In _pList
                If br.ringOrientation = -1 Then
                    If br.xMin < rn.xMin And br.xMax > rn.xMax And br.yMin < rn.yMin And br.yMax > rn.yMax Then
                        testResult = False
                        ' A candidate with a smaller extentArea than a listed ring is inserted
                        ' before it, otherwise it is appended, so smaller extents are tested
                        ' first.
                        For i = 0 To pList.Count - 1
                            If br.extentArea < pList(i).extentArea Then
                                pList.Insert(i, br)
                                testResult = True
                            End If
                        Next
                        If testResult = True Then Continue For
                        pList.Add(br)
                    End If
                End If
            Next
            ' The test point is the first stored point of the segment under rn's start edge, which
            ' is a node on rn's boundary.
            ip = _segDict(rn.startEdge.segmentID)(0)
            For Each pl In pList
                If pl.contains(ip, _segDict) = True Then
                    tringId = pl
                    tringId.innerRingList.Add(rn)
                    Exit For
                End If
            Next

            Return tringId
        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Orders edges by ascending segAngle and returns 0 for equal angles; constructPolygons uses it
    ''' to sort the edges leaving each node.
    ''' </summary>
    Friend Class AngleComparer
        Implements IComparer(Of clsTopEdge)
        Public Function Compare(ByVal e1 As clsTopEdge, ByVal e2 As clsTopEdge) As Integer Implements IComparer(Of clsTopEdge).Compare
            ' here we compare the angles of a pair of edge points.
            If e1.segAngle = e2.segAngle Then
                Return 0
            End If
            If e1.segAngle < e2.segAngle Then
                Return -1
            Else
                Return 1
            End If
        End Function

    End Class
End Class
