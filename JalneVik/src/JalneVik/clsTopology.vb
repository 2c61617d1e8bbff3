' Builds polygon rings from a binary file of line segments by way of a half-edge graph, then
' writes those polygons and their holes to another binary file. createTopology reads each segment
' into _segDict and files a pair of twin edges under their end-point keys in _nDict. removeDangles
' strips chains of segments that hang from a node with a single edge. constructPolygons orders the
' edges around each node, links them into rings kept in _pList, works out each ring's orientation
' and attaches rings of orientation 1 as holes of enclosing rings of orientation -1;
' createPolygons then writes the -1 rings with their holes. The steps must run in that order,
' since each one reads the dictionaries and edge links left by the one before, and each reports
' 1000001 when cancelled from the progress form and 1000099 after an exception it has already
' shown in a message box.
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
''' <summary>
''' All three collections are filled and changed in place by the public steps, so one instance holds
''' one topology; calling createTopology again on the same instance adds to the existing
''' dictionaries, and a segment id seen before then throws in _segDict.Add.
''' </summary>
Public Class clsTopology


    ''' <summary>
    ''' Maps a node key, the text X &amp; "," &amp; Y of a segment end point, to the edges that
    ''' start at that node; two segment ends join only when their coordinates format to identical
    ''' strings.
    ''' </summary>
    Protected _nDict As Dictionary(Of String, List(Of clsTopEdge))
    ''' <summary>
    ''' Maps each segment id to its kept points in file order; edges refer back here through
    ''' segmentID, and point 0 and the last point are the segment's two nodes.
    ''' </summary>
    Protected _segDict As Dictionary(Of Integer, List(Of clsTopPnt))
    ''' <summary>
    ''' Rings found by constructPolygons, numbered from 1 in the order they are found;
    ''' createPolygons writes those whose ringOrientation is -1.
    ''' </summary>
    Protected _pList As List(Of clsTopRing)
    Protected NaNValue As Single
    ''' <summary>
    ''' Atan(1) is π/4, so this holds π; it is used to wrap angles and to turn radians into degrees.
    ''' </summary>
    Protected Pi As Double = 4 * Math.Atan(1)
    ''' <summary>
    ''' dZero and iMinusOne make up the (0, 0, -1) point that createPolygons writes as a ring
    ''' separator.
    ''' </summary>
    Protected dZero As Double = 0.0
    Protected iMinusOne As Short = -1

    Public Sub New()
        _nDict = New Dictionary(Of String, List(Of clsTopEdge))
        _segDict = New Dictionary(Of Integer, List(Of clsTopPnt))
        _pList = New List(Of clsTopRing)
    End Sub

    ''' <summary>
    ''' Returns minus the number of distinct nodes on success, 1000098 when the file does not exist,
    ''' 1000001 on cancel and 1000099 on any exception. Each record is an Int32 id, an Int32 point
    ''' count and that many points of Double X, Double Y and Int16 value, so curPos advances 8 bytes
    ''' per header and 18 per point to track the read position against the file length.
    ''' </summary>
    Public Function createTopology(ByVal binFileName As String, ByRef frmProg As JalneVik.frmRun) As Integer

        Dim fs As IO.FileStream = Nothing
        Dim br As IO.BinaryReader = Nothing
        Dim segID, numSegPts As Integer
        Dim z As Short
        Dim x, y As Double
        Dim p1, p2 As String
        Dim e1, e2 As clsTopEdge
        Dim edgeList As List(Of clsTopEdge)
        Dim segPoints As List(Of clsTopPnt)

        Dim tt As Integer
        Dim doProg As Boolean = False
        Dim min, max, pct, crtPct As Integer
        Dim fileLen, curPos As Long
        Dim i As Integer
        Dim fi As IO.FileInfo

        Try

            tt = 0

            If IO.File.Exists(binFileName) Then

                fi = App.AppServices.ComputerInstance.FileSystem.GetFileInfo(binFileName)
                fileLen = fi.Length

                fs = New IO.FileStream(binFileName, IO.FileMode.Open, IO.FileAccess.Read)
                br = New IO.BinaryReader(fs)

                curPos = 0

                If Not frmProg Is Nothing Then
                    doProg = True
                End If

                If doProg Then

                    ' The file length is passed on as an Integer, so CInt throws for a file longer
                    ' than Integer.MaxValue bytes and the catch returns 1000099.
                    i = CInt(fileLen)
                    ' Fills min and max for the progress form; max is then used as the percentage
                    ' step between progress updates.
                    runTIN.GetMagnitudeDivisor(i, min, max)

                    frmProg.initStep("Reading edges...", "", 0, min, max)
                    frmProg.Show()
                    System.Windows.Forms.Application.DoEvents()

                End If
                Do While curPos < fileLen

                    If doProg Then

                        ' Progress is the share of bytes consumed; with max = 5 and 12 % read,
                        ' crtPct becomes 12 \ 5 * 5 = 10 and the next update waits until 15 %.
                        pct = CInt(curPos * 100 \ fileLen)

                        If pct - crtPct >= max Then
                            ' Cancellation is only polled at these update points, so it is noticed
                            ' at most one progress step late.
                            If frmProg.cancelPressed = True Then
                                Dim answer As String = "Cancel button pressed!!!"
                                Dim header As String = "Warning"
                                Dim toAbort As Boolean = False
                                App.DialogHelper.ShowMsgBox(answer, header, toAbort)
                                createTopology = 1000001
                                Exit Function
                            End If
                            crtPct = pct \ max * max
                            frmProg.progressMessage = crtPct.ToString & " % completed."
                            frmProg.updateProgress("", "", crtPct)
                        End If

                    End If

                    segID = br.ReadInt32
                    numSegPts = br.ReadInt32
                    curPos = curPos + 8
                    segPoints = New List(Of clsTopPnt)
                    For tt = 0 To numSegPts - 1
                        x = br.ReadDouble
                        y = br.ReadDouble
                        z = br.ReadInt16
                        curPos = curPos + 18
                        ' A point is kept only if X and Y are both non-zero and its third value is
                        ' not -1. If every point of a record is rejected, segPoints(0) below
                        ' throws and the whole read ends with 1000099.
                        If x <> 0 And y <> 0 And z <> -1 Then
                            ' The Int16 is given as the point's third constructor value, which the
                            ' rest of this class reads back as pType: 0 for a plain vertex, 1 or 2
                            ' for points handled by the angle and arc code.
                            segPoints.Add(New clsTopPnt(x, y, z))
                        End If
                    Next
                    ' Node keys come from the first and last kept points, formatted by
                    ' Double.ToString in the current culture; p1 equals p2 for a closed segment,
                    ' and both of its edges then land in the same list.
                    p1 = segPoints(0).X.ToString & "," & segPoints(0).Y.ToString
                    p2 = segPoints(segPoints.Count - 1).X.ToString & "," & segPoints(segPoints.Count - 1).Y.ToString
                    ' Add throws on a repeated segment id, which ends the read through the catch
                    ' with 1000099.
                    _segDict.Add(segID, segPoints)
                    ' Each segment becomes two half-edges: e1 runs p1 to p2 with edgeDirection
                    ' True and follows the stored point order, e2 runs back with False; each
                    ' reaches the other through twinE.
                    e1 = New clsTopEdge(p1, p2, segID)
                    e2 = New clsTopEdge(p2, p1, segID)
                    e1.twinE = e2
                    e2.twinE = e1
                    e1.edgeDirection = True
                    e2.edgeDirection = False
                    ' Each edge is filed under its start node, so a node's list holds every edge
                    ' leaving it and its count is the node's degree.
                    If _nDict.ContainsKey(p1) Then
                        edgeList = _nDict.Item(p1)
                        edgeList.Add(e1)
                    Else
                        edgeList = New List(Of clsTopEdge)
                        edgeList.Add(e1)
                        _nDict.Add(p1, edgeList)
                    End If
                    If _nDict.ContainsKey(p2) Then
                        edgeList = _nDict.Item(p2)
                        edgeList.Add(e2)
                    Else
                        edgeList = New List(Of clsTopEdge)
                        edgeList.Add(e2)
                        _nDict.Add(p2, edgeList)
                    End If

                Loop
                ' Success gives zero or a negative value, which cannot collide with the
                ' 1000000-range status codes; an empty file yields 0.
                tt = -1 * _nDict.Count

            Else
                tt = 1000098
            End If

            createTopology = tt

        Catch ex As Exception
            Dim msg As String = ex.Message
            Dim header As String = "Error"
            Dim toAbort As Boolean = False
            App.DialogHelper.ShowMsgBox(msg, header, toAbort)
            createTopology = 1000099
        Finally
            ' The Finally closes the reader and stream and hides the form on every path, including
            ' the cancel exit and the missing-file case.
            If Not br Is Nothing Then
                br.Close()
            End If
            If Not fs Is Nothing Then
                fs.Close()
            End If
            If doProg Then
                frmProg.Hide()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns -1 on success. For example, with a segment hanging from ring node A to a free end B,
    ''' B's list has one edge, so RemoveDangle drops that edge pair, the segment and B's key; if
    ''' that leaves A with one edge, removal carries on from A.
    ''' </summary>
    Public Function removeDangles(ByRef frmProg As JalneVik.frmRun) As Integer

        Dim tempList As List(Of String)
        Dim min, max As Integer
        Dim doProg As Boolean = False

        Try

            tempList = New List(Of String)
            doProg = False
            If Not frmProg Is Nothing Then
                doProg = True
            End If

            If doProg Then

                Dim i As Integer
                i = _nDict.Count
                runTIN.GetMagnitudeDivisor(i, min, max)

                frmProg.initStep("Detecting and deleting dangles...", "", 0, min, max)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If
            Dim cnt As Integer = 0

            ' Only the edge lists change during this loop; emptied node keys are gathered in
            ' tempList and removed afterwards, because removing keys from _nDict while enumerating
            ' it would throw.
            For Each n In _nDict
                If doProg Then

                    ' Cancellation is polled and progress shown once every max nodes.
                    If cnt Mod max = 0 Then
                        If frmProg.cancelPressed = True Then
                            Dim answer As String = "Cancel button pressed!!!"
                            Dim header As String = "Warning"
                            Dim toAbort As Boolean = False
                            App.DialogHelper.ShowMsgBox(answer, header, toAbort)
                            removeDangles = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", cnt)
                    End If

                End If
                ' A node reached by an earlier recursive removal has already been emptied to count
                ' 0 and is passed over here.
                If n.Value.Count = 1 Then
                    RemoveDangle(n.Key, tempList)
                End If
                cnt = cnt + 1
            Next
            ' A far end left with no edges, such as node B of an isolated segment A–B, is never
            ' added to tempList and stays as a key with an empty list, which later loops pass
            ' over.
            For i = 0 To tempList.Count - 1
                _nDict.Remove(tempList.Item(i))
            Next
            If doProg Then
                frmProg.Hide()
            End If
            removeDangles = -1

        Catch ex As Exception
            Dim msg As String = ex.Message
            Dim header As String = "Error"
            Dim toAbort As Boolean = False
            App.DialogHelper.ShowMsgBox(msg, header, toAbort)
            removeDangles = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Works in four passes: it orders the edges around each node and links every arriving edge to
    ''' its successor, walks those links into rings, measures each ring's extent and orientation,
    ''' and attaches rings of orientation 1 as holes. nextE is set only at nodes with more than one
    ''' edge, so removeDangles must have run first. Returns -1 on success.
    ''' </summary>
    Public Function constructPolygons(ByRef frmProg As JalneVik.frmRun) As Integer

        Dim edgeList As List(Of clsTopEdge)
        Dim twinE As clsTopEdge
        Dim pnt1, pnt2 As clsTopPnt
        Dim angle As Double
        Dim min, max, cnt, i As Integer
        Dim doProg As Boolean = False

        Try
            doProg = False
            If Not frmProg Is Nothing Then
                doProg = True
            End If

            If doProg Then

                i = _nDict.Count
                runTIN.GetMagnitudeDivisor(i, min, max)

                frmProg.initStep("Sorting edges...", "", 0, min, max)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            cnt = 0
            For Each n In _nDict

                If doProg Then

                    If cnt Mod max = 0 Then
                        If frmProg.cancelPressed = True Then
                            Dim answer As String = "Cancel button pressed!!!"
                            Dim header As String = "Warning"
                            Dim toAbort As Boolean = False
                            App.DialogHelper.ShowMsgBox(answer, header, toAbort)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", cnt)
                    End If

                End If

                ' Nodes with one edge get no ordering, so an edge arriving there keeps whatever
                ' nextE it had; nodes with an empty list are skipped.
                If n.Value.Count > 1 Then

                    edgeList = n.Value
                    For Each e1 In edgeList
                        ' An edge's angle is the direction in which it leaves this node, in
                        ' degrees within (-180, 180]. A forward edge uses the first two stored
                        ' points; for a plain second point this is the direction from point 0 to
                        ' point 1.
                        If e1.edgeDirection = True Then
                            pnt1 = _segDict.Item(e1.segmentID)(1)
                            If pnt1.pType = 0 Then
                                angle = Math.Atan2(pnt1.Y - _segDict.Item(e1.segmentID)(0).Y, pnt1.X - _segDict.Item(e1.segmentID)(0).X)
                                e1.segAngle = (180 * angle) / Pi
                            ElseIf pnt1.pType = 1 Then
                                angle = Math.Atan2(_segDict.Item(e1.segmentID)(0).Y - _segDict.Item(e1.segmentID)(1).Y, _segDict.Item(e1.segmentID)(0).X - _segDict.Item(e1.segmentID)(1).X)
                                If angle + 0.5 * Pi > Pi Then
                                    angle = angle - 1.5 * Pi
                                Else
                                    angle = angle + 0.5 * Pi
                                End If
                                e1.segAngle = (180 * angle) / Pi
                            ElseIf pnt1.pType = 2 Then
                                angle = Math.Atan2(_segDict.Item(e1.segmentID)(0).Y - _segDict.Item(e1.segmentID)(1).Y, _segDict.Item(e1.segmentID)(0).X - _segDict.Item(e1.segmentID)(1).X)
                                If angle - 0.5 * Pi < -(Pi) Then
                                    angle = angle + 1.5 * Pi
                                Else
                                    angle = angle - 0.5 * Pi
                                End If
                                e1.segAngle = (180 * angle) / Pi
                            End If
                        Else
                            ' A reverse edge leaves from the segment's last point, so it uses the
                            ' last two points, and the ±90° turns for types 1 and 2 are swapped
                            ' relative to the forward case because the segment is travelled the
                            ' other way.
                            pnt2 = _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 2)
                            If pnt2.pType = 0 Then
                                angle = Math.Atan2(_segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 2).Y - _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 1).Y, _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 2).X - _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 1).X)
                                e1.segAngle = (180 * angle) / Pi
                            ElseIf pnt2.pType = 1 Then
                                angle = Math.Atan2(_segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 1).Y - _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 2).Y, _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 1).X - _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 2).X)
                                If angle - 0.5 * Pi < -(Pi) Then
                                    angle = angle + 1.5 * Pi
                                Else
                                    angle = angle - 0.5 * Pi
                                End If
                                e1.segAngle = (180 * angle) / Pi
                            ElseIf pnt2.pType = 2 Then
                                angle = Math.Atan2(_segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 1).Y - _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 2).Y, _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 1).X - _segDict.Item(e1.segmentID)(_segDict.Item(e1.segmentID).Count - 2).X)
                                If angle + 0.5 * Pi > Pi Then
                                    angle = angle - 1.5 * Pi
                                Else
                                    angle = angle + 0.5 * Pi
                                End If
                                e1.segAngle = (180 * angle) / Pi
                            End If
                        End If
                    Next

                    ' Sorting by angle puts the edges leaving this node in counter-clockwise
                    ' order, starting from the one nearest -180°.
                    edgeList.Sort(New AngleComparer)

                    ' Each edge arriving here (the twin of an outgoing edge) continues with the
                    ' next outgoing edge in that order, the last wrapping to the first, so
                    ' following nextE traces one face boundary. With outgoing angles -90°, 0° and
                    ' 90°, the edge that arrived back along the -90° one continues along 0°, and
                    ' the one back along 90° continues along -90°.
                    For i = 0 To edgeList.Count - 1
                        twinE = edgeList(i)
                        If i < edgeList.Count - 1 Then
                            twinE.twinE.nextE = edgeList(i + 1)
                        Else
                            twinE.twinE.nextE = edgeList(0)
                        End If
                    Next

                End If

                cnt = cnt + 1

            Next

            If doProg Then
                frmProg.Hide()
            End If

            Dim cont As Boolean
            Dim maxPIDTemp As Integer = 0
            Dim tempPolyEdges As List(Of clsTopEdge)
            Dim e2 As clsTopEdge
            Dim tempList As List(Of clsTopEdge)
            Dim tempPolyEdgesDict As Dictionary(Of String, List(Of clsTopEdge))

            cont = False

            If doProg Then

                i = _nDict.Count
                runTIN.GetMagnitudeDivisor(i, min, max)

                frmProg.initStep("Detecting polygons...", "", 0, min, max)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            cnt = 0
            For Each n In _nDict
                If doProg Then

                    If cnt Mod max = 0 Then
                        If frmProg.cancelPressed = True Then
                            Dim answer As String = "Cancel button pressed!!!"
                            Dim header As String = "Warning"
                            Dim toAbort As Boolean = False
                            App.DialogHelper.ShowMsgBox(answer, header, toAbort)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", cnt)
                    End If

                End If
                edgeList = n.Value
                For Each e1 In edgeList
                    ' polyID 0 marks an edge no walk has visited yet; the walk below marks each
                    ' edge -1 and gathers them in order until nextE returns to e1.
                    If e1.polyID = 0 Then

                        e2 = e1
                        cont = True
                        tempPolyEdges = New List(Of clsTopEdge)

                        Do While cont
                            e2.polyID = -1
                            tempPolyEdges.Add(e2)
                            e2 = e2.nextE
                            If e2 Is e1 Then
                                cont = False
                            End If
                        Loop

                        tempList = New List(Of clsTopEdge)
                        tempPolyEdgesDict = New Dictionary(Of String, List(Of clsTopEdge))
                        Dim contCurrentPoly As Boolean = False

                        ' The walked cycle is split into chains of kept edges. An edge is dropped
                        ' when its twin is also marked -1, by this walk or an earlier one that
                        ' dropped it; a segment joining two separate rings inside a larger face is
                        ' travelled out and back in one walk, so both of its edges are dropped.
                        ' Edges whose twin is 0 or already numbered are kept.
                        If tempPolyEdges.Count > 0 Then

                            Do While tempPolyEdges.Count > 0

                                e2 = tempPolyEdges.Item(0)
                                If e2.twinE.polyID <> -1 Then
                                    If contCurrentPoly = True Then
                                        tempList.Add(e2)
                                    Else
                                        ' A new chain begins at e2's start node, which is
                                        ' twinE.Node2; if a stored chain ends at that node the new
                                        ' edges are appended to it, so pieces split by a dropped
                                        ' detour are joined again.
                                        If tempPolyEdgesDict.ContainsKey(e2.twinE.Node2) Then
                                            tempList = tempPolyEdgesDict.Item(e2.twinE.Node2)
                                            tempPolyEdgesDict.Remove(e2.twinE.Node2)
                                            tempList.Add(e2)
                                            contCurrentPoly = True
                                        Else
                                            tempList = New List(Of clsTopEdge)
                                            tempList.Add(e2)
                                            contCurrentPoly = True
                                        End If
                                    End If
                                    tempPolyEdges.RemoveAt(0)
                                Else
                                    If contCurrentPoly = True Then
                                        ' A dropped edge closes the current chain, which is stored
                                        ' under the node where its last edge ends.
                                        tempPolyEdgesDict.Add(tempList(tempList.Count - 1).Node2, tempList)
                                        tempList = New List(Of clsTopEdge)
                                        contCurrentPoly = False
                                    End If
                                    tempPolyEdges.RemoveAt(0)
                                End If

                            Loop
                            ' The final chain is stored unless a chain already ends at that same
                            ' node.
                            If tempList.Count > 0 Then
                                If Not tempPolyEdgesDict.ContainsKey(tempList(tempList.Count - 1).Node2) Then
                                    tempPolyEdgesDict.Add(tempList(tempList.Count - 1).Node2, tempList)
                                End If
                            End If
                        End If

                        ' Each stored chain becomes a ring with the next id; its edges get that id
                        ' and are relinked in chain order with the last pointing back to the
                        ' first, replacing the links set by the angle sort.
                        For Each d1 In tempPolyEdgesDict
                            tempList = d1.Value
                            maxPIDTemp = maxPIDTemp + 1

                            _pList.Add(New clsTopRing(maxPIDTemp, tempList(0)))
                            For i = 0 To tempList.Count - 1
                                e2 = tempList(i)
                                e2.polyID = maxPIDTemp
                                If i < tempList.Count - 1 Then
                                    e2.nextE = tempList(i + 1)
                                Else
                                    e2.nextE = tempList(0)
                                End If
                            Next
                        Next

                    End If
                Next
                cnt = cnt + 1
            Next

            If doProg Then
                frmProg.Hide()
            End If
            Dim pList As List(Of clsTopPnt)
            Dim z0, cnt2 As Integer
            Dim z As Integer
            Dim ringList As List(Of clsTopPnt)
            Dim xmin, xmax, ymin, ymax As Double
            Dim ptr As Integer
            Dim ptr2, chainMin As Integer
            Dim nowCCW, onCW, nOther As Integer

            If doProg Then

                i = _pList.Count
                runTIN.GetMagnitudeDivisor(i, min, max)

                frmProg.initStep("Measuring ring area...", "", 0, min, max)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            ringList = New List(Of clsTopPnt)
            cnt = 0
            nowCCW = 0
            onCW = 0
            nOther = 0
            For Each r In _pList
                If doProg Then

                    If cnt Mod max = 0 Then
                        If frmProg.cancelPressed = True Then
                            Dim answer As String = "Cancel button pressed!!!"
                            Dim header As String = "Warning"
                            Dim toAbort As Boolean = False
                            App.DialogHelper.ShowMsgBox(answer, header, toAbort)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", cnt)
                    End If

                End If
                ' Third pass: rebuild the ring's point sequence by walking its edges and taking
                ' each segment's points forward or backward according to edgeDirection.
                twinE = r.startEdge
                Dim e0 As clsTopEdge = twinE
                ringList = New List(Of clsTopPnt)
                cont = True

                Do While cont

                    pList = _segDict.Item(e0.segmentID)

                    If e0.edgeDirection = True Then
                        For z0 = 0 To pList.Count - 1
                            ' A point equal to the last one added is skipped, which drops the
                            ' shared node between consecutive segments. A typed point is expanded
                            ' by Algorithms.addArcPoints from itself and its neighbours pList(z0 -
                            ' 1) and pList(z0 + 1), so a typed point at either end of a segment
                            ' throws and ends the method with 1000099.
                            If ringList.Count > 0 Then
                                If (pList(z0).X = ringList(ringList.Count - 1).X And pList(z0).Y = ringList(ringList.Count - 1).Y) Then
                                    'skip
                                Else
                                    If pList(z0).pType = 0 Then
                                        ringList.Add(pList(z0))
                                    Else
                                        cnt2 = Algorithms.addArcPoints(ringList, pList(z0), pList(z0 - 1), pList(z0 + 1), e0.edgeDirection)
                                    End If
                                End If
                            Else
                                If pList(z0).pType = 0 Then
                                    ringList.Add(pList(z0))
                                Else
                                    cnt2 = Algorithms.addArcPoints(ringList, pList(z0), pList(z0 - 1), pList(z0 + 1), e0.edgeDirection)
                                End If
                            End If
                        Next
                    Else
                        For z0 = pList.Count - 1 To 0 Step -1
                            If ringList.Count > 0 Then
                                If (pList(z0).X = ringList(ringList.Count - 1).X And pList(z0).Y = ringList(ringList.Count - 1).Y) Then
                                    'skip
                                Else
                                    If pList(z0).pType = 0 Then
                                        ringList.Add(pList(z0))
                                    Else
                                        Algorithms.addArcPoints(ringList, pList(z0), pList(z0 - 1), pList(z0 + 1), e0.edgeDirection)
                                    End If
                                End If
                            Else
                                If pList(z0).pType = 0 Then
                                    ringList.Add(pList(z0))
                                Else
                                    cnt2 = Algorithms.addArcPoints(ringList, pList(z0), pList(z0 - 1), pList(z0 + 1), e0.edgeDirection)
                                End If
                            End If
                        Next
                    End If

                    e0 = e0.nextE
                    If e0 Is twinE Then
                        cont = False
                    End If
                Loop

                ' The last edge ends at the ring's first point, which would otherwise appear
                ' twice.
                If (ringList(0).X = ringList(ringList.Count - 1).X And ringList(0).Y = ringList(ringList.Count - 1).Y) Then
                    ringList.RemoveAt(ringList.Count - 1)
                End If

                xmin = ringList(0).X
                xmax = ringList(0).X
                ymin = ringList(0).Y
                ymax = ringList(0).Y
                ptr = 0
                i = 0

                ' ptr becomes the first index with the greatest Y, because the test uses > against
                ' the running maximum and point 0 is the starting maximum; the ring's extent is
                ' gathered in the same pass.
                For Each p In ringList
                    If p.Y > ymax Then
                        ptr = i
                    End If
                    xmin = Math.Min(xmin, p.X)
                    xmax = Math.Max(xmax, p.X)
                    ymin = Math.Min(ymin, p.Y)
                    ymax = Math.Max(ymax, p.Y)
                    i = i + 1
                Next

                ' ptr2 is the point before the top point, wrapping to the end of the ring.
                ptr2 = ptr
                ptr2 = ptr2 - 1
                If ptr2 < 0 Then
                    ptr2 = ringList.Count - 1
                End If

                chainMin = ptr
                ' Because ptr is the first top point, the previous point can share its Y only when
                ' ptr is 0 and the ring's last point is also at the top; the run of equal-Y points
                ' is then skipped forward so the third point lies below the top. Otherwise the
                ' third point is simply the next one.
                If ringList(ptr2).Y = ringList(ptr).Y Then
                    Do
                        chainMin = (chainMin + 1) Mod ringList.Count
                    Loop While ringList(ptr).Y = ringList(chainMin).Y And chainMin <> ptr
                Else
                    chainMin = chainMin + 1
                    If chainMin > ringList.Count - 1 Then
                        chainMin = 0
                    End If
                End If

                ' The extent is kept on the ring for the enclosure test in FindOuterRing.
                r.xMin = xmin
                r.xMax = xmax
                r.yMin = ymin
                r.yMax = ymax

                ' When chainMin has landed on ptr2, it is moved back one place so the three points
                ' given to orientation are not ptr2, ptr, ptr2.
                If ptr2 = chainMin Then
                    chainMin = chainMin - 1
                    If chainMin < 0 Then
                        chainMin = ringList.Count - 1
                    End If
                End If

                ' At a topmost vertex the turn of a simple ring gives the winding of the whole
                ' ring; for the square (0,0),(0,2),(2,2),(2,0) the top point is (0,2) at index 1,
                ' so the turn tested is (0,0) to (0,2) to (2,2). The stored 1, -1 or other value
                ' drives hole detection and createPolygons.
                z = Algorithms.orientation(ringList(ptr2), ringList(ptr), ringList(chainMin))
                r.ringOrientation = z
                If z = 1 Then
                    nowCCW = nowCCW + 1
                ElseIf z = -1 Then
                    onCW = onCW + 1
                Else
                    nOther = nOther + 1
                End If

                cnt = cnt + 1

            Next

            If doProg Then
                frmProg.Hide()
            End If
            Dim pol As clsTopRing
            Dim nR, nHoles As Integer

            If doProg Then

                i = _pList.Count
                runTIN.GetMagnitudeDivisor(i, min, max)

                frmProg.initStep("Hole detection...", "", 0, min, max)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            cnt = 0
            nR = 0
            nHoles = 0
            For Each r In _pList
                If doProg Then

                    If cnt Mod max = 0 Then
                        If frmProg.cancelPressed = True Then
                            Dim answer As String = "Cancel button pressed!!!"
                            Dim header As String = "Warning"
                            Dim toAbort As Boolean = False
                            App.DialogHelper.ShowMsgBox(answer, header, toAbort)
                            constructPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", cnt)
                    End If

                End If
                ' Fourth pass: each ring of orientation 1 is handed to FindOuterRing, which adds
                ' it to the innerRingList of an enclosing ring of orientation -1; a ring with no
                ' enclosure is left unattached and is not written.
                If r.ringOrientation = 1 Then
                    pol = FindOuterRing(r)
                    nR = nR + 1
                    If Not pol Is Nothing Then
                        nHoles = nHoles + 1
                    End If
                End If
                cnt = cnt + 1

            Next

            If doProg Then
                frmProg.Hide()
            End If

            constructPolygons = -1

        Catch ex As Exception
            Dim msg As String = ex.Message
            Dim header As String = "Warning"
            Dim toAbort As Boolean = False
            App.DialogHelper.ShowMsgBox(msg, header, toAbort)
            constructPolygons = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Writes the rings of orientation -1 with their holes: an Int32 ring count, then for each ring
    ''' an Int32 point count followed by X and Y as Double and pType for each point. The file is
    ''' created, or truncated, before the Try, so a failure to open it goes to the caller instead of
    ''' returning 1000099. Returns -1 on success.
    ''' </summary>
    Public Function createPolygons(ByVal outFileName As String, ByRef frmProg As JalneVik.frmRun) As Integer

        Dim bot0 As New List(Of clsTopPnt)
        Dim bot1 As New List(Of clsTopPnt)
        Dim contCurrentPoly, doProg As Boolean
        Dim npolys As Integer
        Dim fs = IO.File.Open(outFileName, IO.FileMode.Create)
        Dim bw As New IO.BinaryWriter(fs)

        contCurrentPoly = False
        npolys = 0
        doProg = False
        If Not frmProg Is Nothing Then
            doProg = True
        End If

        Try

            ' The count is written first and covers exactly the rings that the main loop writes,
            ' since both use the same ringOrientation = -1 test.
            For Each pol In _pList
                If pol.ringOrientation = -1 Then
                    npolys = npolys + 1
                End If
            Next

            bw.Write(npolys)

            Dim i, min, max, k As Integer

            If doProg Then

                i = _pList.Count
                runTIN.GetMagnitudeDivisor(i, min, max)

                frmProg.initStep("Writing ring data...", "", 0, min, max)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            Dim cnt, cnt2 As Integer
            cnt = 0
            cnt2 = 0
            For Each pol In _pList
                If doProg Then

                    If cnt Mod max = 0 Then
                        If frmProg.cancelPressed = True Then
                            Dim answer As String = "Cancel button pressed!!!"
                            Dim header As String = "Warning"
                            Dim toAbort As Boolean = False
                            App.DialogHelper.ShowMsgBox(answer, header, toAbort)
                            createPolygons = 1000001
                            Exit Function
                        End If
                        frmProg.updateProgress("", "", cnt)
                    End If

                End If
                ' bot0 gathers the whole record for one polygon, bot1 one ring at a time.
                bot0.Clear()
                bot1.Clear()
                If pol.ringOrientation = -1 Then
                    Dim twinE As clsTopEdge = pol.startEdge
                    Dim e0 As clsTopEdge = twinE
                    contCurrentPoly = True
                    Dim isSpecialRing As Boolean
                    isSpecialRing = False

                    Do While contCurrentPoly

                        Dim j As Integer
                        Dim pList As List(Of clsTopPnt) = _segDict.Item(e0.segmentID)

                        ' Points are gathered as in constructPolygons' third pass, skipping a
                        ' point equal to the previous one, but typed points are written as they
                        ' are instead of being expanded. The last edge's final point equals
                        ' bot1(0), not the previous point, so each written ring ends where it
                        ' begins.
                        If e0.edgeDirection = True Then
                            For j = 0 To pList.Count - 1
                                If bot1.Count > 0 Then
                                    If pList(j).X = bot1(bot1.Count - 1).X And pList(j).Y = bot1(bot1.Count - 1).Y Then
                                        'DO NOTHING
                                    Else
                                        bot1.Add(pList(j))
                                        If pList(j).pType <> 0 Then
                                            isSpecialRing = True
                                        End If
                                    End If
                                Else
                                    bot1.Add(pList(j))
                                    If pList(j).pType <> 0 Then
                                        isSpecialRing = True
                                    End If
                                End If
                            Next
                        Else
                            Dim jj As Integer
                            For jj = pList.Count - 1 To 0 Step -1
                                If bot1.Count > 0 Then
                                    If pList(jj).X = bot1(bot1.Count - 1).X And pList(jj).Y = bot1(bot1.Count - 1).Y Then
                                        'DO NOTHING
                                    Else
                                        ' Travelling a segment backwards swaps types 1 and 2,
                                        ' matching the swapped ±90° turns in the angle code; new
                                        ' points are made, so the points stored in _segDict keep
                                        ' their type.
                                        If pList(jj).pType <> 0 Then
                                            isSpecialRing = True
                                            If pList(jj).pType = 1 Then
                                                bot1.Add(New clsTopPnt(pList(jj).X, pList(jj).Y, 2))
                                            ElseIf pList(jj).pType = 2 Then
                                                bot1.Add(New clsTopPnt(pList(jj).X, pList(jj).Y, 1))
                                            End If
                                        Else
                                            bot1.Add(pList(jj))
                                        End If
                                    End If
                                Else
                                    If pList(jj).pType <> 0 Then
                                        isSpecialRing = True
                                        If pList(jj).pType = 1 Then
                                            bot1.Add(New clsTopPnt(pList(jj).X, pList(jj).Y, 2))
                                        ElseIf pList(jj).pType = 2 Then
                                            bot1.Add(New clsTopPnt(pList(jj).X, pList(jj).Y, 1))
                                        End If
                                    Else
                                        bot1.Add(pList(jj))
                                    End If
                                End If
                            Next
                        End If

                        e0 = e0.nextE
                        If e0 Is twinE Then
                            contCurrentPoly = False
                        End If
                    Loop

                    For k = 0 To bot1.Count - 1
                        bot0.Add(bot1(k))
                    Next
                    ' The (0, 0, -1) point ends the outer ring; createTopology's point filter
                    ' would reject such a point on input.
                    bot0.Add(New clsTopPnt(dZero, dZero, iMinusOne))

                    If pol.innerRingList.Count > 0 Then

                        ' Each hole is gathered the same way and followed by its own separator.
                        For Each pol2 In pol.innerRingList
                            bot1.Clear()
                            isSpecialRing = False
                            twinE = pol2.startEdge
                            e0 = twinE
                            contCurrentPoly = True

                            Do While contCurrentPoly

                                Dim j As Integer
                                Dim pList As List(Of clsTopPnt) = _segDict.Item(e0.segmentID)

                                If e0.edgeDirection = True Then
                                    For j = 0 To pList.Count - 1
                                        If bot1.Count > 0 Then
                                            If pList(j).X = bot1(bot1.Count - 1).X And pList(j).Y = bot1(bot1.Count - 1).Y Then
                                                'DO NOTHING
                                            Else
                                                bot1.Add(pList(j))
                                                If pList(j).pType <> 0 Then
                                                    isSpecialRing = True
                                                End If
                                            End If
                                        Else
                                            bot1.Add(pList(j))
                                            If pList(j).pType <> 0 Then
                                                isSpecialRing = True
                                            End If
                                        End If
                                    Next
                                Else
                                    Dim jj As Integer
                                    For jj = pList.Count - 1 To 0 Step -1
                                        If bot1.Count > 0 Then
                                            If pList(jj).X = bot1(bot1.Count - 1).X And pList(jj).Y = bot1(bot1.Count - 1).Y Then
                                                'DO NOTHING
                                            Else
                                                If pList(jj).pType <> 0 Then
                                                    isSpecialRing = True
                                                    If pList(jj).pType = 1 Then
                                                        Dim tp1 As New clsTopPnt(pList(jj).X, pList(jj).Y, 2)
                                                        bot1.Add(tp1)
                                                    ElseIf pList(jj).pType = 2 Then
                                                        Dim tp1 As New clsTopPnt(pList(jj).X, pList(jj).Y, 1)
                                                        bot1.Add(tp1)
                                                    End If
                                                Else
                                                    bot1.Add(pList(jj))
                                                End If
                                            End If
                                        Else
                                            If pList(jj).pType <> 0 Then
                                                isSpecialRing = True
                                                If pList(jj).pType = 1 Then
                                                    Dim tp1 As New clsTopPnt(pList(jj).X, pList(jj).Y, 2)
                                                    bot1.Add(tp1)
                                                ElseIf pList(jj).pType = 2 Then
                                                    Dim tp1 As New clsTopPnt(pList(jj).X, pList(jj).Y, 1)
                                                    bot1.Add(tp1)
                                                End If
                                            Else
                                                bot1.Add(pList(jj))
                                            End If
                                        End If
                                    Next
                                End If

                                e0 = e0.nextE
                                If e0 Is twinE Then
                                    contCurrentPoly = False
                                End If
                            Loop

                            For k = 0 To bot1.Count - 1
                                bot0.Add(bot1(k))
                            Next
                            bot0.Add(New clsTopPnt(dZero, dZero, iMinusOne))
                        Next
                    End If

                    ' A second separator ends the polygon, so every record ends with two
                    ' separators in a row. For an outer square of 5 points, closing point
                    ' included, and one 5-point hole, bot0 holds 5 + 1 + 5 + 1 + 1 = 13 points.
                    bot0.Add(New clsTopPnt(dZero, dZero, iMinusOne))
                    bw.Write(bot0.Count)
                    For k = 0 To bot0.Count - 1
                        bw.Write(bot0(k).X)
                        bw.Write(bot0(k).Y)
                        bw.Write(bot0(k).pType)
                    Next
                    cnt2 = cnt2 + 1

                End If
                cnt = cnt + 1
            Next

            If doProg Then
                frmProg.Hide()
            End If
            createPolygons = -1

        Catch ex As Exception
            Dim msg As String = ex.Message
            Dim header As String = "Error"
            Dim toAbort As Boolean = False
            App.DialogHelper.ShowMsgBox(msg, header, toAbort)
            createPolygons = 1000099
        Finally
            ' Closing the writer also closes its underlying stream, on success, cancel and error
            ' alike.
            bw.Close()
        End Try

    End Function

    ''' <summary>
    ''' Removes the only edge at node n together with its twin and segment, records n in tempList,
    ''' and recurses into the far node when that node is left with one edge. For a hanging chain
    ''' E–C2–C1–A with A on a ring, the call on E removes E–C2, recurses into C2 and then C1, and
    ''' stops at A; E, C2 and C1 are recorded. Returns False if any lookup fails.
    ''' </summary>
    Private Function RemoveDangle(ByRef n As String, ByRef tempList As List(Of String)) As Boolean
        Dim edgeList, edgeList2 As List(Of clsTopEdge)
        Dim segID As Integer
        Dim e1, e2 As clsTopEdge
        Dim p2 As String

        Try

            edgeList = _nDict.Item(n)
            ' Node1 is an edge's start, so the twin's Node1 is the far end p2.
            e1 = edgeList(0)
            e2 = e1.twinE
            segID = e1.segmentID
            p2 = e2.Node1
            edgeList2 = _nDict.Item(p2)

            Dim i, iii As Boolean

            i = edgeList.Remove(e1)
            edgeList2.Remove(e2)
            iii = _segDict.Remove(segID)

            tempList.Add(n)

            ' Each further segment in a hanging chain adds one level of recursion.
            If edgeList2.Count = 1 Then
                RemoveDangle(p2, tempList)
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the ring that took r0 as a hole, or Nothing. Candidates are rings of orientation -1
    ''' whose extent strictly encloses r0's extent on all four sides, kept ordered by ascending
    ''' extentArea so the smallest enclosing extent is tested first.
    ''' </summary>
    Private Function FindOuterRing(ByRef r0 As clsTopRing) As clsTopRing

        Dim rList As New List(Of clsTopRing)
        Dim cont As Boolean = False
        Dim p0 As clsTopPnt
        Dim r3 As clsTopRing = Nothing

        Try

            For Each r2 In _pList
                If r2.ringOrientation = -1 Then
                    ' Strict comparisons mean a candidate whose extent touches r0's extent on any
                    ' side is not considered.
                    If r2.xMin < r0.xMin And r2.xMax > r0.xMax And r2.yMin < r0.yMin And r2.yMax > r0.yMax Then
                        cont = False
                        Dim i As Integer
                        For i = 0 To rList.Count - 1
                            ' r2 goes in ahead of any larger extent, so the list stays in
                            ' ascending extentArea order.
                            If r2.extentArea < rList(i).extentArea Then
                                rList.Insert(i, r2)
                                cont = True
                            End If
                        Next
                        If Not cont Then
                            rList.Add(r2)
                        End If
                    End If
                End If
            Next

            ' The test point is point 0 of the segment under r0's start edge, a node lying on r0's
            ' boundary.
            p0 = _segDict.Item(r0.startEdge.segmentID)(0)

            For Each r1 In rList
                ' The first candidate whose contains test succeeds takes r0 as a hole and the
                ' search stops, so one call attaches r0 to at most one ring.
                If r1.contains(p0, _segDict) Then
                    r3 = r1
                    r3.innerRingList.Add(r0)
                    Exit For
                End If
            Next

            FindOuterRing = r3

        Catch ex As Exception
            FindOuterRing = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Orders edges by segAngle ascending; equal angles compare as 0, and since List.Sort is not
    ''' stable, edges leaving a node in exactly the same direction may end up in either order.
    ''' </summary>
    Friend Class AngleComparer : Implements IComparer(Of clsTopEdge)

        Public Function Compare(e1 As clsTopEdge, e2 As clsTopEdge) As Integer Implements IComparer(Of clsTopEdge).Compare

            If e1.segAngle = e2.segAngle Then
                Return 0
            ElseIf e1.segAngle < e2.segAngle Then
                Return -1
            Else
                Return 1
            End If

        End Function
    End Class

End Class

End Namespace
