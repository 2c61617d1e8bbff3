' Traces river centerlines inside a triangulated surface whose bank edges carry edgeType 2, and
' writes each centerline as a polyline record to a new binary file. First a breadth-first flood
' fill from the triangle of the second vertex marks the open area through each triangle's inDA
' flag, and triangles that touch banks are then flagged as well. Three passes follow, each
' building polylines from midpoints of non-bank edges. The first runs over half-edge loops traced
' around regions that are left unflagged, and joins the walks from one loop at a shared junction
' point. The second starts at triangles with two bank edges and the third at triangles with one.
' Each walk re-marks the bank edges it passes (3, or 1 where it ends), so later passes see fewer
' type-2 edges, and a final pass restores types 3 and 4 to 2 and resets inDA.
Option Strict On

Partial Public Class TinSurface
#Region "Methods"
    ''' <summary>
    ''' Returns -n after writing n polylines, 1000001 when cancel is seen on the progress form, and
    ''' 1000099 after logging an exception. frmProg may be Nothing, in which case there is no
    ''' progress display and no cancel check. Each record holds an Integer equal to the point count
    ''' plus one, then the X and Y of every point, then _dZero written twice. minWidth is applied
    ''' only in the two-bank pass.
    ''' </summary>
    Public Function wCenterLinesIn( _
    ByVal outFileName As String, _
    ByVal minWidth As Double, _
    ByVal maxWidth As Double, _
    ByRef frmProg As frmRun _
    ) As Integer
        '  Purpose: Calculates center lines for river banks IN the model
        '       The center line follows the midpoints of the edges
        '       between bank edges (EdgeType=2)

        Dim segKey As String
        ' Polylines written so far; its negation is the success return value.
        Dim nLines As Integer
        ' Running length of the current walk, summed from the distances between consecutive
        ' points.
        Dim m_stlen As Double
        ' True only when a progress form was supplied; every progress and cancel call is guarded
        ' by it.
        Dim s As Boolean
        Dim xE, yE As Double
        Dim xM, yM As Double
        Dim stlen As Double
        Dim nChk As Integer
        Dim nt As Integer
        Dim i, j, k As Integer
        Dim k1 As Integer
        Dim t, tM As clsTriangle
        Dim tQueue As List(Of clsTriangle)
        Dim v2 As clsVertex
        Dim vStart As clsVertex
        Dim eList As List(Of clsHEdge)
        Dim inIsland As Boolean
        Dim eStart, e, eE, eF, m_eStart As clsHEdge
        Dim mPnts As List(Of clsPoint)
        Dim mPnt As clsPoint
        Dim mCenterPnt As clsPoint
        Dim mEndPnt As clsPoint
        Dim n_mPnts As clsPoint
        Dim wPnt As clsPoint
        Dim step2ret As clsPoint
        ' Open polylines keyed by an end rounded to whole units as "X_Y". Each waits for a second
        ' junction point before it is written and removed.
        Dim mPntDict As Dictionary(Of String, List(Of clsPoint))
        Dim pnt1 As KeyValuePair(Of String, List(Of clsPoint))
        ' In the loop pass, holds one polyline per loop edge in eList order, with Nothing where
        ' that edge's midpoint already had an open polyline. The later passes reuse it as their
        ' output list.
        Dim mPnts1 As List(Of List(Of clsPoint))
        ' Runs parallel to mPnts1. True marks a walk that ended between two banks at a snapped
        ' point, and this decides which end of the polyline becomes its key.
        Dim mSet As List(Of Boolean)
        Dim m_bPnts As List(Of clsPoint)
        Dim knt2 As Integer
        ' Sum of the walk start midpoints that feed the junction point of the current loop; knt2
        ' counts them.
        Dim sumX, sumY As Double
        Dim isbX, isbY As Double
        ' Longest edge of the current loop. A walk shorter than this that ends between two banks
        ' collapses to its end point.
        Dim m_maxSTLen As Double
        Dim mStart, mEnd As Boolean
        Dim doneWhileFlag As Boolean
        Dim nse As Integer

        ' FileMode.Create replaces any existing file. The writer is opened before the Try block,
        ' so a failure to open it reaches the caller instead of returning 1000099.
        Dim bw As New System.IO.BinaryWriter( _
        System.IO.File.Open(outFileName, _
        System.IO.FileMode.Create))

        m_stlen = 0.0
        nLines = 0
        s = False

        Try
            '' set a flag so we know frm is present
            If Not frmProg Is Nothing Then
                s = True
            End If
            ' Sets up step 1 of 5 on the progress form; later steps advance it with updateProgress
            ' values 2 to 5.
            If s = True Then
                frmProg.initStep( _
                  "Create centerlines IN model", _
                  "Setting Initial IDA values...", _
                   1, 5, 1)

                frmProg.Show()
                ' Lets the form paint before the long loops below, which yield to the UI nowhere
                ' else.
                Application.DoEvents()
            End If

            '' reset the area flag of every triangle
            For i = 0 To _tList.Count - 1
                _tList(i).inDA = 0
            Next
            nChk = 0
            ' Only triangles whose three destination vertex indices all exceed 8 are processed. An
            ' edge typed 2 on both half-edges is cleared to 0 on both, so the walks treat as banks
            ' only edges typed 2 on one side.
            For i = 0 To _tList.Count - 1
                If _tList(i).he.DestinationVertex > 8 And _tList(i).he.nextHE.DestinationVertex > 8 And _
                _tList(i).he.nextHE.nextHE.DestinationVertex > 8 Then
                    t = _tList(i)
                    If t.he.edgeType = 2 And t.he.twinHE.edgeType = 2 Then
                        t.he.edgeType = 0
                        t.he.twinHE.edgeType = 0
                        nChk += 1
                    End If
                    If t.he.nextHE.edgeType = 2 And _
                      t.he.nextHE.twinHE.edgeType = 2 Then
                        t.he.nextHE.edgeType = 0
                        t.he.nextHE.twinHE.edgeType = 0
                        nChk += 1
                    End If
                    If t.he.nextHE.nextHE.edgeType = 2 And _
                      t.he.nextHE.nextHE.twinHE.edgeType = 2 Then
                        t.he.nextHE.nextHE.edgeType = 0
                        t.he.nextHE.nextHE.twinHE.edgeType = 0
                        nChk += 1
                    End If
                End If
            Next

            ' A FIFO queue drives the flood fill, which is breadth-first.
            tQueue = New List(Of clsTriangle)

            'flood fill starts with the triangle of the second vertex
            v2 = _vList(1)
            ' The seed is the triangle of the half-edge held by _vList(1).
            t = v2.he.triangle

            '' add first triangle on list; flag as processed
            tQueue.Add(t)
            ' A triangle is flagged -1 when it is queued, not when it is processed, so it cannot
            ' be queued twice.
            t.inDA = -1

            ' A neighbour across an edge is queued only if the twin half-edge is type 0, the
            ' neighbour is still 0, and none of the neighbour's three edges is type 2. The fill
            ' therefore stops one triangle short of every bank.
            Do While tQueue.Count > 0
                ''take current (first) triangle and check for association with
                ''adjacent triangles; add to list if no bank edge
                If Not t.he.twinHE Is Nothing Then
                    If t.he.twinHE.edgeType = 0 And _
                      t.he.twinHE.triangle.inDA = 0 Then
                        tM = t.he.twinHE.triangle
                        If tM.he.edgeType = 2 Or tM.he.nextHE.edgeType = 2 _
                          Or tM.he.nextHE.nextHE.edgeType = 2 Then
                            'skip triangle
                        Else
                            t.he.twinHE.triangle.inDA = -1
                            tQueue.Add(t.he.twinHE.triangle)
                        End If
                    End If
                End If

                If Not t.he.nextHE.twinHE Is Nothing Then
                    If t.he.nextHE.twinHE.edgeType = 0 And _
                     t.he.nextHE.twinHE.triangle.inDA = 0 Then
                        tM = t.he.nextHE.twinHE.triangle
                        If tM.he.edgeType = 2 Or tM.he.nextHE.edgeType = 2 _
                          Or tM.he.nextHE.nextHE.edgeType = 2 Then
                            'skip triangle
                        Else
                            t.he.nextHE.twinHE.triangle.inDA = -1
                            tQueue.Add(t.he.nextHE.twinHE.triangle)
                        End If
                    End If
                End If

                If Not t.he.nextHE.nextHE.twinHE Is Nothing Then
                    If t.he.nextHE.nextHE.twinHE.edgeType = 0 And _
                     t.he.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                        tM = t.he.nextHE.nextHE.twinHE.triangle
                        If tM.he.edgeType = 2 Or tM.he.nextHE.edgeType = 2 _
                          Or tM.he.nextHE.nextHE.edgeType = 2 Then
                            'skip triangle
                        Else
                            t.he.nextHE.nextHE.twinHE.triangle.inDA = -1
                            tQueue.Add(t.he.nextHE.nextHE.twinHE.triangle)
                        End If
                    End If
                End If

                '' remove triangle from top of list
                tQueue.RemoveAt(0)
                '' now set current triangle
                If tQueue.Count > 0 Then
                    ' Removing index 0 gives FIFO order. When the queue empties, t is left
                    ' unchanged and the loop condition ends the fill.
                    t = tQueue(0)
                End If
            Loop

            '' flag triangles with a bank edge: inDA=1, or inDA=-1
            '' when all three edges are banks
            For i = 0 To _tList.Count - 1
                ' Triangles outside the fill that have any edge above 0 are flagged. For example,
                ' types 2,2,0 give nt=2 and inDA 1, types 2,2,2 give -1, and a triangle with only
                ' type-1 edges gives nt=0 and inDA 1.
                If tList(i).inDA <> -1 Then
                    If tList(i).he.edgeType > 0 Or _
                      tList(i).he.nextHE.edgeType > 0 Or _
                      tList(i).he.nextHE.nextHE.edgeType > 0 Then

                        'at least 1 bank edge
                        t = _tList(i)
                        nt = 0
                        If t.he.edgeType = 2 Then
                            nt += 1
                        End If
                        If t.he.nextHE.edgeType = 2 Then
                            nt += 1
                        End If
                        If t.he.nextHE.nextHE.edgeType = 2 Then
                            nt += 1
                        End If

                        If nt = 3 Then
                            '' its surrounded by banks
                            _tList(i).inDA = -1
                        Else
                            _tList(i).inDA = 1
                        End If
                    End If
                End If
            Next

            '' initialize repository for all points
            mPntDict = New Dictionary(Of String, List(Of clsPoint))

            'initialize storage for centerline points
            mPnts1 = New List(Of List(Of clsPoint))
            mSet = New List(Of Boolean)

            If s = True Then
                ' Cancel is checked only between steps. It returns without the restore pass, so
                ' edge marks and inDA flags set so far stay as they are.
                If frmProg.cancelPressed = True Then
                    Call ET_WriteLogEntry( _
                      "User canceled process.", _
                      "clsTIN.wCenterLinesIN Step I", _
                      False)

                    bw.Close()
                    wCenterLinesIn = 1000001
                    Exit Function
                Else
                    '' update messages
                    frmProg.updateProgress( _
                      "Step 1 Starting for all boundary edges.", _
                      "", 2)
                End If
            End If
            '---------------------------------------------------------------------
            '' begin centerline creation process for a given boundary edge

            For k = 0 To _tList.Count - 1
                If _tList(k).he.DestinationVertex > 8 And _tList(k).he.nextHE.DestinationVertex > 8 And _
                   _tList(k).he.nextHE.nextHE.DestinationVertex > 8 Then

                    If _tList(k).inDA = 0 Then
                        tM = _tList(k)
                        t = tM
                        eList = New List(Of clsHEdge)
                        inIsland = False

                        ' The loop starts at the first edge whose neighbour across it is flagged.
                        ' Setting inDA to 1 keeps the triangle from starting again.
                        ' TraceHalfEdgeLoop receives inIsland, which is tested after the walks. If
                        ' no edge qualifies, eList stays an empty new list and the triangle is
                        ' skipped.
                        If tM.he.twinHE.edgeType = 0 And tM.he.twinHE.triangle.inDA > 0 Then
                            tM.inDA = 1
                            eStart = tM.he
                            eList = TraceHalfEdgeLoop(eStart, inIsland)

                        ElseIf tM.he.nextHE.twinHE.edgeType = 0 And tM.he.nextHE.twinHE.triangle.inDA > 0 Then
                            tM.inDA = 1
                            eStart = tM.he.nextHE
                            eList = TraceHalfEdgeLoop(eStart, inIsland)

                        ElseIf tM.he.nextHE.nextHE.twinHE.edgeType = 0 And tM.he.nextHE.nextHE.twinHE.triangle.inDA > 0 Then
                            tM.inDA = 1
                            eStart = tM.he.nextHE.nextHE
                            eList = TraceHalfEdgeLoop(eStart, inIsland)
                        End If

                        If Not eList Is Nothing Then
                            If Not eList.Count = 0 Then
                                mPnts1.Clear()
                                mSet.Clear()
                                sumX = 0.0
                                sumY = 0.0
                                doneWhileFlag = False
                                knt2 = 0

                                ' The threshold is the longest edge of this loop, measured with
                                ' edgeLength against _vList.
                                m_maxSTLen = 0.0
                                For nse = 0 To eList.Count - 1
                                    m_maxSTLen = Math.Max(m_maxSTLen, _
                                    eList(nse).edgeLength(_vList))

                                Next

                                ' Exactly one entry is added to mPnts1 and to mSet per loop edge,
                                ' in order, so index j in the joining loop further down refers to
                                ' eList(j).
                                For nse = 0 To eList.Count - 1
                                    eE = eList(nse)

                                    xM = (_vList(eE.DestinationVertex - 1).x + _
                                       _vList(eE.twinHE.DestinationVertex - 1).x) / 2
                                    yM = (_vList(eE.DestinationVertex - 1).y + _
                                       _vList(eE.twinHE.DestinationVertex - 1).y) / 2
                                    ' Keys round to whole units. A midpoint of (12.6, 3.4) gives
                                    ' "13_3", and any points that round alike share a key.
                                    segKey = xM.ToString("0") & "_" & _
                                       yM.ToString("0")

                                    mPnts = New List(Of clsPoint)

                                    mPnt = New clsPoint(xM, yM, 0.0F)
                                    m_stlen = 0.0
                                    mStart = False
                                    ' The key is already open because a walk from another loop
                                    ' ended at this midpoint. The edge gets a Nothing placeholder
                                    ' so the join step can close that polyline, and its midpoint
                                    ' still counts toward the junction average.
                                    If mPntDict.ContainsKey(segKey) Then
                                        'segment already started from another edge
                                        sumX += mPnt.X
                                        sumY += mPnt.Y
                                        knt2 += 1
                                        mPnts1.Add(Nothing)
                                        mSet.Add(False)
                                    Else

                                        mPnts.Add(mPnt)
                                        doneWhileFlag = False

                                        'traverse edges while in the stream
                                        e = eE
                                        ' Each pass looks into the triangle across e. When one of
                                        ' its other edges is 0 and the other 2, the bank is marked
                                        ' 3 and the walk moves on through the 0 edge. When both
                                        ' are 2, they are marked 1 and the walk ends with a snap.
                                        ' Any other case ends the walk.
                                        Do
                                            If e.twinHE.nextHE.edgeType = 0 And _
                                               e.twinHE.nextHE.nextHE.edgeType = 2 Then
                                                e.twinHE.nextHE.nextHE.edgeType = 3
                                                e = e.twinHE.nextHE
                                            ElseIf e.twinHE.nextHE.nextHE.edgeType = 0 And _
                                                   e.twinHE.nextHE.edgeType = 2 Then
                                                e.twinHE.nextHE.edgeType = 3
                                                e = e.twinHE.nextHE.nextHE
                                            ElseIf e.twinHE.nextHE.edgeType = 2 And _
                                               e.twinHE.nextHE.nextHE.edgeType = 2 Then

                                                'both remaining edges are banks
                                                e.twinHE.nextHE.edgeType = 1 'cross
                                                e.twinHE.nextHE.nextHE.edgeType = 1
                                                e = e.twinHE.nextHE

                                                mStart = True
                                                doneWhileFlag = True
                                            Else

                                                'no bank edge ahead
                                                doneWhileFlag = True
                                            End If

                                            ' Each step adds the midpoint of the edge it moved to,
                                            ' and the distance from the previous midpoint to it is
                                            ' added to m_stlen.
                                            If Not doneWhileFlag = True Then
                                                'add midpoint of the next edge
                                                xE = (_vList(e.DestinationVertex - 1).x + _
                                                     _vList(e.twinHE.DestinationVertex - 1).x) / 2
                                                yE = (_vList(e.DestinationVertex - 1).y + _
                                                   _vList(e.twinHE.DestinationVertex - 1).y) / 2
                                                stlen = Math.Sqrt((xE - xM) * _
                                                  (xE - xM) + (yE - yM) * _
                                                  (yE - yM))

                                                mPnts.Add(New clsPoint(xE, yE, 0.0F))
                                                xM = xE
                                                yM = yE
                                                m_stlen += stlen
                                            End If

                                            ' A walk that ends between two banks gets
                                            ' ChooseSnapPoint from the final edge and its points.
                                            ' If only the start midpoint exists, the destination
                                            ' vertex of e is used instead, and the end triangle is
                                            ' flagged 1.
                                            If mStart = True Then
                                                If mPnts.Count > 1 Then
                                                    mCenterPnt = ChooseSnapPoint(e, mPnts)
                                                    xE = mCenterPnt.X
                                                    yE = mCenterPnt.Y
                                                Else
                                                    xE = _vList(e.DestinationVertex - 1).x
                                                    yE = _vList(e.DestinationVertex - 1).y
                                                    mCenterPnt = New clsPoint(xE, yE, 0.0F)
                                                End If

                                                e.triangle.inDA = 1  'deactivate
                                                stlen = Math.Sqrt((xE - xM) * _
                                                   (xE - xM) + (yE - yM) * _
                                                (yE - yM))

                                                mPnts.Add(mCenterPnt)
                                                m_stlen += stlen
                                            End If

                                            If doneWhileFlag = True Then

                                                Exit Do
                                            End If
                                        Loop

                                        ' With m_maxSTLen 10, a walk of total length 6 that ended
                                        ' at banks becomes a single point at its snapped end and
                                        ' is left out of the average. A walk of 15 is kept with
                                        ' mSet True. A walk that did not end at banks is kept with
                                        ' mSet False, and both kept cases add their start to the
                                        ' average.
                                        If m_stlen < m_maxSTLen And mStart = True Then
                                            mPnts.Clear()
                                            mPnts.Add(New clsPoint( _
                                                xE, yE, 0.0F))
                                            mPnts1.Add(mPnts)
                                            mSet.Add(True)

                                        ElseIf mStart = True Then

                                            mPnts1.Add(mPnts)
                                            mSet.Add(True)
                                            sumX += mPnt.X
                                            sumY += mPnt.Y
                                            knt2 += 1

                                        Else
                                            'unique centerline
                                            'starting from single boundary edge
                                            mPnts1.Add(mPnts)
                                            mSet.Add(False)
                                            sumX += mPnt.X
                                            sumY += mPnt.Y
                                            knt2 += 1

                                        End If
                                    End If
                                Next

                                '' ensure a centerline point is located
                                '' within channel of multiple centerlines
                                If inIsland = True And knt2 = 3 Then

                                    step2ret = FindSmoothingPoint( _
                                      eList, mPnts1, mPntDict)

                                    If step2ret Is Nothing Then
                                        If knt2 = 1 Then
                                            ''must be in one stream
                                            sumX = 0.0
                                            sumY = 0.0
                                            knt2 = 0   'reinit for single stream
                                            For j = 0 To eList.Count - 1
                                                eE = eList(j)
                                                xM = (_vList(eE.DestinationVertex - 1).x + _
                                                    _vList(eE.twinHE.DestinationVertex - 1).x) / 2
                                                yM = (_vList(eE.DestinationVertex - 1).y + _
                                                    _vList(eE.twinHE.DestinationVertex - 1).y) / 2

                                                sumX += xM
                                                sumY += yM
                                                knt2 += 1
                                            Next
                                            isbX = sumX / knt2
                                            isbY = sumY / knt2
                                        Else
                                            isbX = sumX / knt2
                                            isbY = sumY / knt2
                                        End If
                                        step2ret = New clsPoint(isbX, isbY, 0.0F)
                                    End If
                                Else
                                    ' With a single contributing walk, the average is taken over
                                    ' the midpoints of every loop edge instead. For four edges,
                                    ' that is their four midpoints summed and divided by 4.
                                    If knt2 = 1 Then
                                        ''must be in one stream
                                        sumX = 0.0
                                        sumY = 0.0
                                        knt2 = 0   'reinit for single stream
                                        For j = 0 To eList.Count - 1
                                            eE = eList(j)
                                            xM = (_vList(eE.DestinationVertex - 1).x + _
                                                _vList(eE.twinHE.DestinationVertex - 1).x) / 2
                                            yM = (_vList(eE.DestinationVertex - 1).y + _
                                                _vList(eE.twinHE.DestinationVertex - 1).y) / 2

                                            sumX += xM
                                            sumY += yM
                                            knt2 += 1
                                        Next
                                        isbX = sumX / knt2
                                        isbY = sumY / knt2
                                    Else
                                        isbX = sumX / knt2
                                        isbY = sumY / knt2
                                    End If
                                    step2ret = New clsPoint(isbX, isbY, 0.0F)
                                End If

                                ' Attaches the junction point to each loop edge's polyline, either
                                ' closing an open one or opening a new one.
                                For j = 0 To eList.Count - 1

                                    ' A placeholder edge looks up the polyline keyed by its
                                    ' midpoint, appends the junction as that polyline's far end,
                                    ' writes it, and drops the key.
                                    If mPnts1(j) Is Nothing Then
                                        eF = eList(j)
                                        xM = (_vList(eF.DestinationVertex - 1).x + _
                                            _vList(eF.twinHE.DestinationVertex - 1).x) / 2
                                        yM = (_vList(eF.DestinationVertex - 1).y + _
                                            _vList(eF.twinHE.DestinationVertex - 1).y) / 2

                                        segKey = xM.ToString("0") & "_" & _
                                            yM.ToString("0")

                                        If mPntDict.ContainsKey(segKey) Then
                                            mPnts = mPntDict.Item(segKey)
                                            mPnts.Add(step2ret)

                                            If mPnts.Count > 1 Then
                                                ' The count includes the trailing pair. Three points
                                                ' write 4, then six coordinates, then _dZero twice.
                                                bw.Write((mPnts.Count) + 1)

                                                For Each wPnt In mPnts
                                                    bw.Write(wPnt.X)
                                                    bw.Write(wPnt.Y)
                                                Next
                                                bw.Write(_dZero)
                                                bw.Write(_dZero)
                                                nLines += 1
                                            End If
                                            mPntDict.Remove(segKey)
                                        End If
                                    Else
                                        ' The junction becomes the first point. With mSet True,
                                        ' the polyline is keyed by index 1, the loop-edge midpoint
                                        ' the walk left from. With mSet False, it is keyed by its
                                        ' last point, where the walk ran out of banks.
                                        If mPnts1(j).Count > 1 Then
                                            mPnts1(j).Insert(0, step2ret)

                                            If mSet(j) = True Then
                                                mCenterPnt = mPnts1(j)(1)
                                            Else
                                                mCenterPnt = mPnts1(j)( _
                                                   mPnts1(j).Count - 1)
                                            End If

                                            segKey = mCenterPnt.X.ToString("0") & "_" & _
                                               mCenterPnt.Y.ToString("0")

                                            ' If the key already exists, the earlier entry is kept
                                            ' and this polyline is neither stored nor written.
                                            If mPntDict.ContainsKey(segKey) Then
                                            Else
                                                mPntDict.Add(segKey, _
                                                   mPnts1(j))
                                            End If
                                        Else
                                            ' A walk collapsed to one point can only close an open
                                            ' polyline at that point. If no polyline is open
                                            ' there, nothing is written for this edge.
                                            mCenterPnt = mPnts1(j)(0)

                                            segKey = mCenterPnt.X.ToString("0") & "_" & _
                                               mCenterPnt.Y.ToString("0")

                                            If mPntDict.ContainsKey(segKey) Then
                                                mPnts = mPntDict.Item(segKey)
                                                mPnts.Add(step2ret)

                                                If mPnts.Count > 1 Then
                                                    bw.Write((mPnts.Count) + 1)

                                                    For Each wPnt In mPnts
                                                        bw.Write(wPnt.X)
                                                        bw.Write(wPnt.Y)
                                                    Next
                                                    bw.Write(_dZero)
                                                    bw.Write(_dZero)
                                                    nLines += 1
                                                End If
                                                mPntDict.Remove(segKey)
                                            End If

                                        End If

                                    End If

                                Next

                            End If
                        End If

                    End If

                End If

            Next
            '---------------------------------------------------------------------
            ''write all centerline segments not yet closed
            For Each pnt1 In mPntDict
                mPnts = pnt1.Value

                If Not mPnts Is Nothing Then
                    If mPnts.Count > 1 Then
                        bw.Write((mPnts.Count) + 1)

                        For Each wPnt In mPnts
                            bw.Write(wPnt.X)
                            bw.Write(wPnt.Y)
                        Next
                        bw.Write(_dZero)
                        bw.Write(_dZero)

                        nLines += 1
                    End If
                End If
            Next

            mPntDict.Clear()
            mPnts1.Clear()

            '---------------------------------------------------------------------
            If s = True Then
                If frmProg.cancelPressed = True Then
                    Call ET_WriteLogEntry( _
                      "User canceled process.", _
                      "clsTIN.wCenterLinesIN Step I", _
                      False)

                    bw.Close()
                    wCenterLinesIn = 1000001
                    Exit Function
                Else
                    '' update messages
                    frmProg.updateProgress( _
                      "Step 2 Starting for all banks in stream.", _
                      "", 3)
                End If
            End If

            'now assign modified bank edges and resulting centerline segment
            'to list to ultimately write out centerline segment
            For i = 0 To _tList.Count - 1
                If _tList(i).he.DestinationVertex > 8 And _tList(i).he.nextHE.DestinationVertex > 8 And _
                   _tList(i).he.nextHE.nextHE.DestinationVertex > 8 Then

                    If _tList(i).inDA > 0 Then
                        t = _tList(i)

                        nChk = 0
                        If t.he.edgeType = 2 Then
                            nChk += 1
                        End If
                        If t.he.nextHE.edgeType = 2 Then
                            nChk += 1
                        End If
                        If t.he.nextHE.nextHE.edgeType = 2 Then
                            nChk += 1
                        End If

                        ' Takes the first type-0 edge as eStart, and the third edge whenever the
                        ' first two are not 0. vStart is the vertex opposite eStart, shared by
                        ' both banks. Both banks are set to 1, so this triangle no longer counts
                        ' as a two-bank corner.
                        If nChk = 2 Then
                            vStart = Nothing
                            eStart = Nothing

                            If t.he.edgeType = 0 Then
                                eStart = t.he
                                vStart = _vList(eStart.nextHE.DestinationVertex - 1)
                                m_eStart = eStart.nextHE
                                eStart.nextHE.edgeType = 1   'normal  cross
                                eStart.nextHE.nextHE.edgeType = 1
                            ElseIf t.he.nextHE.edgeType = 0 Then
                                eStart = t.he.nextHE
                                vStart = _vList(eStart.nextHE.DestinationVertex - 1)
                                m_eStart = eStart.nextHE
                                eStart.nextHE.edgeType = 1  'normal
                                eStart.nextHE.nextHE.edgeType = 1
                            Else
                                eStart = t.he.nextHE.nextHE
                                vStart = _vList(eStart.nextHE.DestinationVertex - 1)
                                m_eStart = eStart.nextHE
                                eStart.nextHE.edgeType = 1  'normal
                                eStart.nextHE.nextHE.edgeType = 1
                            End If

                            If Not eStart Is Nothing Then
                                ' The polyline begins at the corner vertex and continues with the
                                ' midpoint of eStart.
                                mEndPnt = New clsPoint(vStart.x, vStart.y, 0.0F)
                                n_mPnts = New clsPoint(vStart.x, vStart.y, 0.0F)

                                segKey = mEndPnt.X.ToString("0") & "_" & _
                                 mEndPnt.Y.ToString("0")
                                If mPntDict.ContainsKey(segKey) Then

                                Else
                                    m_bPnts = New List(Of clsPoint)
                                    m_bPnts.Add(mEndPnt)

                                    xE = (_vList(eStart.DestinationVertex - 1).x + _
                                          _vList(eStart.twinHE.DestinationVertex - 1).x) / 2
                                    yE = (_vList(eStart.DestinationVertex - 1).y + _
                                          _vList(eStart.twinHE.DestinationVertex - 1).y) / 2
                                    m_bPnts.Add(New clsPoint(xE, yE, 0.0F))
                                    mEnd = False
                                    mStart = False

                                    ' Uses the same walk rules as step 1, starting across eStart
                                    ' and marking passed banks 3.
                                    Do
                                        If eStart.twinHE.nextHE.edgeType = 0 And _
                                           eStart.twinHE.nextHE.nextHE.edgeType = 2 Then
                                            eStart.twinHE.nextHE.nextHE.edgeType = 3
                                            eStart = eStart.twinHE.nextHE
                                        ElseIf eStart.twinHE.nextHE.nextHE.edgeType = 0 And _
                                          eStart.twinHE.nextHE.edgeType = 2 Then
                                            eStart.twinHE.nextHE.edgeType = 3
                                            eStart = eStart.twinHE.nextHE.nextHE
                                        ElseIf eStart.twinHE.nextHE.edgeType = 2 And _
                                            eStart.twinHE.nextHE.nextHE.edgeType = 2 Then

                                            'both remaining edges are banks
                                            eStart.twinHE.nextHE.edgeType = 1
                                            eStart.twinHE.nextHE.nextHE.edgeType = 1
                                            eStart = eStart.twinHE.nextHE
                                            mStart = True
                                            mEnd = True
                                        Else

                                            'no bank edge ahead
                                            mEnd = True
                                        End If

                                        If Not mEnd = True Then

                                            xE = (_vList(eStart.DestinationVertex - 1).x + _
                                                  _vList(eStart.twinHE.DestinationVertex - 1).x) / 2
                                            yE = (_vList(eStart.DestinationVertex - 1).y + _
                                                  _vList(eStart.twinHE.DestinationVertex - 1).y) / 2
                                            m_bPnts.Add(New clsPoint(xE, yE, 0.0F))

                                            If m_bPnts.Count = 2 Then
                                                mEndPnt = PickClosestPoint(m_eStart, m_bPnts)
                                                m_bPnts.RemoveAt(0)
                                                m_bPnts.Insert(0, mEndPnt)
                                            End If
                                        End If

                                        ' As in step 1, a walk ending between two banks appends
                                        ' the ChooseSnapPoint result for its final edge.
                                        If mStart = True Then

                                            If m_bPnts.Count > 1 Then
                                                n_mPnts = ChooseSnapPoint(eStart, m_bPnts)
                                            Else
                                                n_mPnts = New clsPoint(xE, yE, 0.0F)
                                            End If

                                            m_bPnts.Add(n_mPnts)

                                        End If

                                        If mEnd = True Then
                                            Exit Do
                                        End If
                                    Loop

                                    'm_bPnts contains river center line segment for given river bank(s)
                                    If m_bPnts.Count >= 3 Then
                                        m_stlen = PolylineLength(m_bPnts)

                                        If Not m_stlen < minWidth Then
                                            segKey = n_mPnts.X.ToString("0") & "_" & _
                                               n_mPnts.Y.ToString("0")

                                            If mPntDict.ContainsKey(segKey) Then
                                                'do nothing
                                            Else
                                                mPnts1.Add(m_bPnts)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If  'end initiation triangle edge cond
                    End If  'end triangle in da
                End If  'end vertex > 8 triangle
            Next

            ' Writes every kept corner polyline, using the same record layout as above.
            For Each mPnts In mPnts1
                If Not mPnts Is Nothing Then
                    If mPnts.Count > 1 Then
                        bw.Write((mPnts.Count) + 1)

                        For Each wPnt In mPnts
                            bw.Write(wPnt.X)
                            bw.Write(wPnt.Y)
                        Next
                        bw.Write(_dZero)
                        bw.Write(_dZero)
                        nLines += 1
                    End If
                End If
            Next
            mPnts1.Clear()

            ' Cancel check between step 2 and step 3.
            If s = True Then
                If frmProg.cancelPressed = True Then
                    Call ET_WriteLogEntry( _
                      "User canceled process.", _
                      "clsTIN.wCenterLinesIN Step I", _
                      False)

                    bw.Close()
                    wCenterLinesIn = 1000001
                    Exit Function
                Else
                    '' update messages
                    frmProg.updateProgress( _
                      "Step 3 Starting for all banks in island.", _
                      "", 4)
                End If
            End If

            ''now build centerlines starting from triangles with a single bank edge
            For k1 = 0 To _tList.Count - 1
                If _tList(k1).he.DestinationVertex > 8 And _tList(k1).he.nextHE.DestinationVertex > 8 And _
                _tList(k1).he.nextHE.nextHE.DestinationVertex > 8 Then

                    If _tList(k1).inDA > 0 Then

                        tM = _tList(k1)

                        nChk = 0
                        If tM.he.edgeType = 2 Then
                            nChk += 1
                        End If
                        If tM.he.nextHE.edgeType = 2 Then
                            nChk += 1
                        End If
                        If tM.he.nextHE.nextHE.edgeType = 2 Then
                            nChk += 1
                        End If

                        ' eStart is the half-edge that follows the bank edge, and e is the one
                        ' after it, so the polyline begins with the midpoints of the two non-bank
                        ' edges. For example, a bank at he.nextHE gives eStart = he.nextHE.nextHE
                        ' and e = he.
                        If nChk = 1 Then
                            If tM.he.edgeType = 2 Then
                                eStart = tM.he.nextHE
                            ElseIf tM.he.nextHE.edgeType = 2 Then
                                eStart = tM.he.nextHE.nextHE
                            Else
                                eStart = tM.he
                            End If

                            mPnts = New List(Of clsPoint)

                            xM = (_vList(eStart.DestinationVertex - 1).x + _
                                 _vList(eStart.twinHE.DestinationVertex - 1).x) / 2
                            yM = (_vList(eStart.DestinationVertex - 1).y + _
                               _vList(eStart.twinHE.DestinationVertex - 1).y) / 2
                            mPnts.Add(New clsPoint(xM, yM, 0.0F))

                            e = eStart.nextHE
                            xE = (_vList(e.DestinationVertex - 1).x + _
                                 _vList(e.twinHE.DestinationVertex - 1).x) / 2
                            yE = (_vList(e.DestinationVertex - 1).y + _
                              _vList(e.twinHE.DestinationVertex - 1).y) / 2
                            mPnts.Add(New clsPoint(xE, yE, 0.0F))

                            inIsland = False
                            ' Uses the same stepping as before, but it stops at the first triangle
                            ' without the one-open one-bank pattern and adds no snap point.
                            ' inIsland serves here only as the stop flag.
                            Do
                                If e.twinHE.nextHE.edgeType = 0 And _
                                    e.twinHE.nextHE.nextHE.edgeType = 2 Then
                                    e.twinHE.nextHE.nextHE.edgeType = 3
                                    e = e.twinHE.nextHE
                                ElseIf e.twinHE.nextHE.nextHE.edgeType = 0 And _
                                e.twinHE.nextHE.edgeType = 2 Then
                                    e.twinHE.nextHE.edgeType = 3
                                    e = e.twinHE.nextHE.nextHE
                                Else
                                    inIsland = True
                                End If

                                If Not inIsland = True Then
                                    xE = (_vList(e.DestinationVertex - 1).x + _
                                          _vList(e.twinHE.DestinationVertex - 1).x) / 2
                                    yE = (_vList(e.DestinationVertex - 1).y + _
                                          _vList(e.twinHE.DestinationVertex - 1).y) / 2
                                    mPnts.Add(New clsPoint(xE, yE, 0.0F))
                                End If
                                If inIsland = True Then

                                    Exit Do
                                End If
                            Loop

                            ' Every seed adds a polyline of at least two points, so each one is
                            ' written below.
                            mPnts1.Add(mPnts)

                        End If
                    End If
                End If
            Next

            'write all points, including part banks
            For Each mPnts In mPnts1
                If Not mPnts Is Nothing Then
                    If mPnts.Count > 1 Then
                        bw.Write((mPnts.Count) + 1)

                        For Each wPnt In mPnts
                            bw.Write(wPnt.X)
                            bw.Write(wPnt.Y)
                        Next
                        bw.Write(_dZero)
                        bw.Write(_dZero)
                        nLines += 1
                    End If
                End If
            Next

            ' Cancel check between step 3 and the restore pass.
            If s = True Then
                If frmProg.cancelPressed = True Then
                    Call ET_WriteLogEntry( _
                      "User canceled process.", _
                      "clsTIN.wCenterLinesIN Step I", _
                      False)

                    bw.Close()
                    wCenterLinesIn = 1000001
                    Exit Function
                Else
                    '' update messages
                    frmProg.updateProgress( _
                      "Step 4 Starting, removing extraneous points.", _
                      "", 5)
                End If
            End If

            '' restore bank edge types and reset area flags
            For i = 0 To _tList.Count - 1
                ' Triangles failing the vertex-index test are reset to 0, and so are those at 0 or
                ' below. For flagged triangles, edges marked 3 or 4 go back to 2 on both
                ' half-edges. Edges set to 1 keep that value, and positive inDA flags are not
                ' cleared.
                If _tList(i).he.DestinationVertex < 9 Or _tList(i).he.nextHE.DestinationVertex < 9 Or _
                _tList(i).he.nextHE.nextHE.DestinationVertex < 9 Then
                    _tList(i).inDA = 0
                Else
                    If _tList(i).inDA <= 0 Then
                        _tList(i).inDA = 0
                    Else
                        t = _tList(i)
                        e = t.he
                        If e.edgeType = 3 Or e.edgeType = 4 Then
                            e.edgeType = 2
                            e.twinHE.edgeType = 2
                        End If
                        If e.nextHE.edgeType = 3 Or e.nextHE.edgeType = 4 Then

                            e.nextHE.edgeType = 2
                            e.nextHE.twinHE.edgeType = 2
                        End If
                        If e.nextHE.nextHE.edgeType = 3 Or _
                          e.nextHE.nextHE.edgeType = 4 Then
                            e.nextHE.nextHE.edgeType = 2
                            e.nextHE.nextHE.twinHE.edgeType = 2
                        End If
                    End If
                End If
            Next

            ' The writer is closed before the return so the file is complete on disk.
            bw.Close()
            If s = True Then
                frmProg.Hide()
            End If

            ' The count is negated, so 7 polylines return -7, which keeps it apart from the
            ' positive status codes.
            wCenterLinesIn = -nLines
            Exit Function

        Catch exErr As Exception
            ' Logs the message with ET_GetVerString and closes the writer. Edge types and inDA
            ' flags changed before the exception are left as they are.
            Call ET_WriteLogEntry( _
               "FATAL. clsTin.wCenterLinesIn: " & _
               exErr.Message & ET_GetVerString(), _
               "", False)

            bw.Close()
            wCenterLinesIn = 1000099
            Exit Function
        End Try
    End Function

#End Region

End Class
