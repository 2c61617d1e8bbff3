' Traces centerline polylines through the triangle mesh in _tList and _vList and writes each one
' as a binary record to outFileName, returning the negated number of records written. Triangles
' are first classified through inDA (-1 excluded, 0 undecided, 1 kept) using their half-edge
' types, a flood fill and ProcessLongEdges. Open cells next to kept triangles then become
' star-shaped line sets joined at a central node, and term3Nodes pairs lines from neighbouring
' cells that meet at the same edge midpoint. Two further passes trace lines out of kept triangles
' with two or with one type-2 edge, and the last pass sets edge types above 2 back to 2 on kept
' triangles. Between phases an optional progress form is updated; a cancel returns 1000001 and any
' exception returns 1000099.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Collections
Imports App

Namespace JalneVik
Partial Public Class Tin


    '*****************************************************************************
    Friend Function ExportCenterlinesOutside(ByVal outFileName As String, ByVal pDist As Double, ByVal intv As Double, ByRef frmR As frmRun) As Integer
        'create stream and LJC isoline for general contours
        'assumption: coordinate system is meters; factor to use feet can be added for coordinate systems using feet
        Dim cx3 As Double = 0, cy3 As Double = 0
        ' The writer is created before the Try, so a failure to open the file goes to the caller
        ' instead of the Catch. Every return path below closes the writer, including the cancel
        ' and error paths.
        Dim mBW As System.IO.BinaryWriter
        mBW = New System.IO.BinaryWriter(System.IO.File.Open(outFileName, IO.FileMode.Create))
        Dim cancelled As Boolean = False
        Dim firstOne As Boolean
        Dim total As Integer = 0
        Dim step2 As String
        Dim title As String
        Dim numLines As Integer = 0
        ' firstOne only records whether a progress form was supplied. Every progress update and
        ' cancel check below is skipped when frmR is Nothing.
        firstOne = False
        Dim cx, cy As Double
        Try
            If Not frmR Is Nothing Then
                firstOne = True
            End If
            If firstOne Then
                ' The form is set up for five steps, and the later updateProgress calls move it to
                ' steps 2, 3, 4 and 5 as each phase ends. DoEvents lets the form paint before the
                ' long loops start.
                frmR.initStep(ResourceLoader.GetString(196417), ResourceLoader.GetString(69018), 1, 5, 1)
                frmR.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' inDA holds each triangle's class for this run: -1 excluded, 0 undecided, 1 kept. It
            ' must start at 0 because the flood fill and the later passes act only on triangles
            ' that are still 0.
            For i As Integer = 0 To _tList.Count - 1
                _tList(i).inDA = 0
            Next

            ' tempDist is intv times the square root of 5/4, about 1.118 * intv. For intv = 2 it
            ' is sqrt(5), about 2.236. It is used only as the threshold passed to
            ' ProcessLongEdges.
            Dim tempDist As Double = Math.Sqrt(intv * intv * 5 / 4)

            'find and tag LNC triangles' neighbors
            Dim cnt As Integer = 0
            ' cteList serves as a first-in, first-out queue for the breadth-first fill below. It
            ' is cleared and reused for each seed triangle.
            Dim cteList As New List(Of clsTriangle)
            For j As Integer = 0 To _tList.Count - 1
                ' Vertex numbers are 1-based, since _vList is indexed with TargetVertex - 1. This
                ' test therefore skips triangles that use any of vertices 1 to 8. The Else branch
                ' sets those to -1, and every later pass leaves them out.
                If _tList(j).Edge.TargetVertex > 8 And _tList(j).Edge.nextHE.TargetVertex > 8 And _tList(j).Edge.nextHE.nextHE.TargetVertex > 8 Then
                    ' A seed is a triangle whose neighbouring half-edges, the twins of its own
                    ' edges, include one with a type above 0. The seed is marked -1 even when an
                    ' earlier fill has already reached it.
                    If _tList(j).Edge.twinHE.edgeType > 0 Or _tList(j).Edge.nextHE.twinHE.edgeType > 0 Or _tList(j).Edge.nextHE.nextHE.twinHE.edgeType > 0 Then
                        Dim c4 As clsTriangle = _tList(j)

                        cteList.Clear()
                        cteList.Add(c4)
                        c4.inDA = -1
                        ' From the head triangle c4, the fill crosses an edge only when both
                        ' half-edges are type 0 and the neighbour is still 0. It marks the
                        ' neighbour -1 before queuing it, so no triangle is queued twice. The fill
                        ' stops at any typed edge and covers every triangle joined to the seed
                        ' through untyped edges.
                        Do While cteList.Count > 0
                            If c4.Edge.edgeType = 0 And c4.Edge.twinHE.edgeType = 0 And c4.Edge.twinHE.triangle.inDA = 0 Then
                                c4.Edge.twinHE.triangle.inDA = -1
                                cteList.Add(c4.Edge.twinHE.triangle)
                            End If
                            If c4.Edge.nextHE.edgeType = 0 And c4.Edge.nextHE.twinHE.edgeType = 0 And c4.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                                c4.Edge.nextHE.twinHE.triangle.inDA = -1
                                cteList.Add(c4.Edge.nextHE.twinHE.triangle)
                            End If
                            If c4.Edge.nextHE.nextHE.edgeType = 0 And c4.Edge.nextHE.nextHE.twinHE.edgeType = 0 And c4.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                c4.Edge.nextHE.nextHE.twinHE.triangle.inDA = -1
                                cteList.Add(c4.Edge.nextHE.nextHE.twinHE.triangle)
                            End If
                            ' RemoveAt(0) pops the processed head. c4 moves to the new head only
                            ' when the queue is not empty, so the Do While condition ends the fill
                            ' when it is empty.
                            cteList.RemoveAt(0)
                            If cteList.Count > 0 Then c4 = cteList(0)
                        Loop
                    End If
                Else
                    _tList(j).inDA = -1
                End If
                cnt += 1
            Next

            ' ProcessLongEdges runs between the flood fill and the classification pass. That pass
            ' reads inDA and the edge types as this call leaves them.
            Call ProcessLongEdges(tempDist)

            ' Among interior triangles still at 0, this pass decides only those with at least one
            ' typed edge of their own, based on how many of those edges are type 2.
            For j As Integer = 0 To _tList.Count - 1
                If _tList(j).Edge.TargetVertex > 8 And _tList(j).Edge.nextHE.TargetVertex > 8 And _tList(j).Edge.nextHE.nextHE.TargetVertex > 8 Then
                    If _tList(j).inDA = 0 Then
                        If _tList(j).Edge.edgeType > 0 Or _tList(j).Edge.nextHE.edgeType > 0 Or _tList(j).Edge.nextHE.nextHE.edgeType > 0 Then
                            Dim c5 As clsTriangle = _tList(j)

                            ' cnt5 counts the triangle's type-2 edges. Three gives -1, two leaves
                            ' the decision to the third edge, and zero or one gives 1.
                            Dim cnt5 As Integer = 0
                            If c5.Edge.edgeType = 2 Then cnt5 += 1
                            If c5.Edge.nextHE.edgeType = 2 Then cnt5 += 1
                            If c5.Edge.nextHE.nextHE.edgeType = 2 Then cnt5 += 1

                            If cnt5 = 3 Then
                                _tList(j).inDA = -1
                            ElseIf cnt5 = 2 Then
                                ' With two type-2 edges, the first type-0 edge in edge order is
                                ' the remaining one. If it is shorter than pDist, the triangle is
                                ' excluded and that edge becomes type 2 on both half-edges, which
                                ' closes it off; otherwise the triangle is kept. Example with
                                ' pDist = 5: a length of 3.2 gives -1 and a length of 7 gives 1.
                                ' If the remaining edge is not type 0, no branch runs and inDA
                                ' stays 0.
                                Dim d As Double
                                d = 0
                                If c5.Edge.edgeType = 0 Then
                                    d = c5.Edge.edgeLength(_vList)
                                    If d < pDist Then
                                        _tList(j).inDA = -1
                                        c5.Edge.edgeType = 2
                                        c5.Edge.twinHE.edgeType = 2
                                    Else
                                        _tList(j).inDA = 1
                                    End If

                                ElseIf c5.Edge.nextHE.edgeType = 0 Then
                                    d = c5.Edge.nextHE.edgeLength(_vList)
                                    If d < pDist Then
                                        _tList(j).inDA = -1
                                        c5.Edge.nextHE.edgeType = 2
                                        c5.Edge.nextHE.twinHE.edgeType = 2
                                    Else
                                        _tList(j).inDA = 1
                                    End If
                                ElseIf c5.Edge.nextHE.nextHE.edgeType = 0 Then
                                    d = c5.Edge.nextHE.nextHE.edgeLength(_vList)
                                    If d < pDist Then
                                        _tList(j).inDA = -1
                                        c5.Edge.nextHE.nextHE.edgeType = 2
                                        c5.Edge.nextHE.nextHE.twinHE.edgeType = 2
                                    Else
                                        _tList(j).inDA = 1
                                    End If
                                End If
                            Else
                                _tList(j).inDA = 1
                            End If
                        End If
                    End If
                End If
            Next
            ' term3Nodes maps a key built from an edge midpoint's formatted x and y to a polyline
            ' that ends there and waits for the cell on the other side to attach its central node.
            ' It persists across all cells of the next pass and is flushed after it.
            Dim term3Nodes As New Generic.Dictionary(Of String, List(Of clsPoint))
            ' linesOrig and linesOrigIsStream are parallel lists. Entry i belongs to the i-th
            ' boundary edge of the current cell and is Nothing when that edge's midpoint was
            ' already in term3Nodes. Clearing them per cell drops only the outer references, so
            ' lists already stored in term3Nodes stay intact.
            Dim linesOrig As New Generic.List(Of List(Of clsPoint))
            Dim linesOrigIsStream As New Generic.List(Of Boolean)
            If firstOne Then
                ' On cancel the user is told, the file is closed and 1000001 is returned. The file
                ' stays on disk with whatever it holds so far.
                If frmR.cancelPressed Then
                    step2 = ResourceLoader.GetString(65830)
                    title = ResourceLoader.GetString(196820)
                    cancelled = False
                    Call DialogHelper.ShowMessage(step2, title, cancelled)
                    mBW.Close()
                    Return 1000001
                Else
                    frmR.updateProgress(ResourceLoader.GetString(196515), "", 2)
                End If
            End If
            Dim mtri As Integer
            Dim eStream As clsHEdge
            Dim e As clsHEdge
            ' Each interior triangle still at 0 that touches a kept triangle across a type-0 edge
            ' becomes kept and seeds one call to GetRegionBoundaryEdges. The half-edges that call
            ' returns form the cell's boundary.
            For j As Integer = 0 To _tList.Count - 1
                If _tList(j).Edge.TargetVertex > 8 And _tList(j).Edge.nextHE.TargetVertex > 8 And _tList(j).Edge.nextHE.nextHE.TargetVertex > 8 Then
                    If _tList(j).inDA = 0 Then
                        Dim cStream As clsTriangle = _tList(j)
                        Dim streams As New List(Of clsHEdge)
                        Dim isExtContour As Boolean = False

                        ' Only an unclassified triangle that borders an already classified one
                        ' across a type-0 edge is treated. The first matching edge, in edge order,
                        ' is the one passed to GetRegionBoundaryEdges.
                        If cStream.Edge.twinHE.edgeType = 0 And cStream.Edge.twinHE.triangle.inDA > 0 Then
                            ' The triangle is marked kept before GetRegionBoundaryEdges runs, so
                            ' later iterations of this loop see it as a kept neighbour.
                            cStream.inDA = 1
                            e = cStream.Edge
                            streams = GetRegionBoundaryEdges(e, isExtContour)
                        ElseIf cStream.Edge.nextHE.twinHE.edgeType = 0 And cStream.Edge.nextHE.twinHE.triangle.inDA > 0 Then
                            cStream.inDA = 1
                            e = cStream.Edge.nextHE
                            streams = GetRegionBoundaryEdges(e, isExtContour)
                        ElseIf cStream.Edge.nextHE.nextHE.twinHE.edgeType = 0 And cStream.Edge.nextHE.nextHE.twinHE.triangle.inDA > 0 Then
                            cStream.inDA = 1
                            e = cStream.Edge.nextHE.nextHE
                            streams = GetRegionBoundaryEdges(e, isExtContour)
                        End If
                        ' GetRegionBoundaryEdges may return Nothing. That case and an empty list both leave the
                        ' cell with no lines.
                        If Not streams Is Nothing Then
                            If streams.Count > 0 Then
                                '***** treat streams here
                                linesOrig.Clear()
                                linesOrigIsStream.Clear()
                                ' sumX, sumY and nodeC accumulate the start midpoints of the lines
                                ' that count toward the cell's central node.
                                Dim sumX As Double = 0, sumY As Double = 0
                                Dim recoveryLine As Boolean = False
                                Dim nodeC As Integer = 0
                                ' maxLen is the length of the longest boundary edge. A recovery
                                ' line whose total length fa stays below it is reduced to its end
                                ' point.
                                Dim maxLen As Double = 0
                                For mtri = 0 To streams.Count - 1
                                    maxLen = Math.Max(maxLen, streams(mtri).edgeLength(_vList))
                                Next
                                For mtri = 0 To streams.Count - 1
                                    eStream = streams(mtri)
                                    ' Each boundary edge contributes the midpoint of its two end
                                    ' vertices as the line start pStart.
                                    cx = (_vList(eStream.TargetVertex - 1).X + _vList(eStream.twinHE.TargetVertex - 1).X) / 2
                                    cy = (_vList(eStream.TargetVertex - 1).Y + _vList(eStream.twinHE.TargetVertex - 1).Y) / 2

                                    ' Keys come from formatted coordinates, so two midpoints match
                                    ' only when they format to the same text. The twin edge seen
                                    ' from a neighbouring cell averages the same two vertices, so
                                    ' it gives the same midpoint and the same key.
                                    Dim term3NodeQ As String = cx.ToString(ResourceLoader.GetString(176148)) & ResourceLoader.GetString(63065) & cy.ToString(ResourceLoader.GetString(176148))
                                    Dim lineOrig As New List(Of clsPoint)
                                    Dim pStart As clsPoint = New clsPoint(cx, cy, 0.0F)
                                    Dim fa As Double = 0
                                    Dim recoveryStream As Boolean = False
                                    ' If the start is already in term3Nodes, a neighbouring cell
                                    ' left a line waiting here. No new line is traced, and the
                                    ' slot gets Nothing so it can be joined later.
                                    If Not term3Nodes.ContainsKey(term3NodeQ) Then
                                        lineOrig.Add(pStart)
                                        recoveryLine = False

                                        ' The walk looks into the triangle across eOrig's twin. If
                                        ' one of the two other edges is type 0 and the other is
                                        ' type 2, it steps onto the type-0 edge. If both are type
                                        ' 2, the walk ends in recovery, and any other case ends it
                                        ' plainly.
                                        Dim eOrig As clsHEdge = eStream
                                        Do While recoveryLine = False
                                            'line will be recovered if an open line is encountered
                                            If eOrig.twinHE.nextHE.edgeType = 0 And eOrig.twinHE.nextHE.nextHE.edgeType = 2 Then
                                                ' Only this half-edge becomes type 3, so the walk
                                                ' never takes it again. Its twin keeps type 2.
                                                eOrig.twinHE.nextHE.nextHE.edgeType = 3
                                                eOrig = eOrig.twinHE.nextHE
                                            ElseIf eOrig.twinHE.nextHE.nextHE.edgeType = 0 And eOrig.twinHE.nextHE.edgeType = 2 Then
                                                eOrig.twinHE.nextHE.edgeType = 3
                                                eOrig = eOrig.twinHE.nextHE.nextHE
                                            ElseIf eOrig.twinHE.nextHE.edgeType = 2 And eOrig.twinHE.nextHE.nextHE.edgeType = 2 Then
                                                '***recovery edge
                                                eOrig.twinHE.nextHE.edgeType = 1
                                                ' On recovery, both type-2 half-edges of that
                                                ' triangle become type 1 while their twins stay
                                                ' unchanged. eOrig moves to the first of them, and
                                                ' recoveryStream ends the walk.
                                                eOrig.twinHE.nextHE.nextHE.edgeType = 1
                                                eOrig = eOrig.twinHE.nextHE
                                                recoveryStream = True
                                                recoveryLine = True
                                            Else
                                                recoveryLine = True
                                            End If

                                            ' Each plain step appends the new edge's midpoint and
                                            ' adds the straight distance from the previous point
                                            ' to fa. Example: from (0,0), steps to (3,4) and then
                                            ' (3,10) give fa = 5 + 6 = 11.
                                            If recoveryLine = False Then
                                                Dim d3 As Double
                                                cx3 = (_vList(eOrig.TargetVertex - 1).X + _vList(eOrig.twinHE.TargetVertex - 1).X) / 2
                                                cy3 = (_vList(eOrig.TargetVertex - 1).Y + _vList(eOrig.twinHE.TargetVertex - 1).Y) / 2
                                                d3 = Math.Sqrt((cx3 - cx) * (cx3 - cx) + (cy3 - cy) * (cy3 - cy))
                                                lineOrig.Add(New clsPoint(cx3, cy3, 0.0F))
                                                cx = cx3 : cy = cy3
                                                fa += d3
                                            End If

                                            ' On recovery, the last point comes from
                                            ' FindCandidatePoint when the line already has more
                                            ' than its start. If the walk recovered at once, the
                                            ' last point is eOrig's target vertex. Either way the
                                            ' distance is measured from the last midpoint (cx,
                                            ' cy).
                                            If recoveryStream = True Then
                                                Dim ptOrig As clsPoint
                                                If lineOrig.Count > 1 Then
                                                    ptOrig = FindCandidatePoint(eOrig, lineOrig)
                                                    cx3 = ptOrig.x
                                                    cy3 = ptOrig.y
                                                Else
                                                    cx3 = _vList(eOrig.TargetVertex - 1).X
                                                    cy3 = _vList(eOrig.TargetVertex - 1).Y
                                                    ptOrig = New clsPoint(cx3, cy3, 0.0F)
                                                End If
                                                Dim d3 As Double = Math.Sqrt((cx3 - cx) * (cx3 - cx) + (cy3 - cy) * (cy3 - cy))
                                                lineOrig.Add(ptOrig)
                                                fa += d3
                                            End If
                                        Loop
                                        ' A recovery line with fa below maxLen becomes a single
                                        ' point at cx3, cy3, is flagged as a stream and does not
                                        ' count toward the node. Every other line is kept whole,
                                        ' and its start counts toward the node. Example with
                                        ' maxLen = 10: fa = 7 keeps one point, while fa = 12 keeps
                                        ' the whole polyline.
                                        If fa < maxLen And recoveryStream = True Then
                                            lineOrig.Clear()
                                            lineOrig.Add(New clsPoint(cx3, cy3, 0.0F))
                                            linesOrig.Add(lineOrig)
                                            linesOrigIsStream.Add(True)
                                        Else
                                            If recoveryStream = True Then
                                                linesOrig.Add(lineOrig)
                                                linesOrigIsStream.Add(True)
                                                sumX += pStart.x : sumY += pStart.y
                                                nodeC += 1
                                            Else
                                                linesOrig.Add(lineOrig)
                                                linesOrigIsStream.Add(False)
                                                sumX += pStart.x : sumY += pStart.y
                                                nodeC += 1
                                            End If
                                        End If
                                    Else
                                        ' A start that was already waiting in term3Nodes still
                                        ' counts toward the central node.
                                        sumX += pStart.x : sumY += pStart.y
                                        nodeC += 1
                                        linesOrig.Add(Nothing)
                                        linesOrigIsStream.Add(False)
                                    End If
                                Next
                                Dim avgNode As clsPoint
                                ' For a cell flagged isExtContour, the node comes from
                                ' NextContourPoint. When that returns Nothing, the same centroid
                                ' rule as for other cells is used.
                                If isExtContour Then
                                    avgNode = NextContourPoint(streams, linesOrig, term3Nodes)
                                    If avgNode Is Nothing Then
                                        ' With no counted start the average has no divisor, and
                                        ' with one it would equal that start, so the centroid is
                                        ' taken over all boundary midpoints instead. streams is
                                        ' not empty here, so nodeC ends above 0. Example: counted
                                        ' starts (0,0), (4,0) and (2,6) give (2,2).
                                        If nodeC <= 1 Then
                                            sumX = 0 : sumY = 0 : nodeC = 0
                                            For mtri = 0 To streams.Count - 1
                                                e = streams(mtri)
                                                cx = (_vList(e.TargetVertex - 1).X + _vList(e.twinHE.TargetVertex - 1).X) / 2
                                                cy = (_vList(e.TargetVertex - 1).Y + _vList(e.twinHE.TargetVertex - 1).Y) / 2
                                                sumX += cx : sumY += cy
                                                nodeC += 1
                                            Next
                                            cx = sumX / nodeC : cy = sumY / nodeC
                                        Else
                                            cx = sumX / nodeC : cy = sumY / nodeC
                                        End If
                                        avgNode = New clsPoint(cx, cy, 0.0F)
                                    End If
                                Else
                                    ' Same centroid rule as above for cells without the
                                    ' isExtContour flag.
                                    If nodeC <= 1 Then
                                        sumX = 0 : sumY = 0 : nodeC = 0
                                        For mtri = 0 To streams.Count - 1
                                            eStream = streams(mtri)
                                            cx = (_vList(eStream.TargetVertex - 1).X + _vList(eStream.twinHE.TargetVertex - 1).X) / 2
                                            cy = (_vList(eStream.TargetVertex - 1).Y + _vList(eStream.twinHE.TargetVertex - 1).Y) / 2
                                            sumX += cx : sumY += cy
                                            nodeC += 1
                                        Next
                                        cx = sumX / nodeC : cy = sumY / nodeC
                                    Else
                                        cx = sumX / nodeC : cy = sumY / nodeC
                                    End If
                                    avgNode = New clsPoint(cx, cy, 0.0F)
                                End If


                                ' This joining pass visits the boundary slots in the same order as
                                ' streams, so linesOrig(i1) belongs to streams(i1).
                                For i1 As Integer = 0 To streams.Count - 1
                                    ' For a Nothing slot, the key is rebuilt from the midpoint.
                                    ' The neighbour's waiting line gets this cell's node appended,
                                    ' which links the two nodes through the shared midpoint. The
                                    ' line is then written and removed from term3Nodes.
                                    If linesOrig(i1) Is Nothing Then
                                        eStream = streams(i1)
                                        cx = (_vList(eStream.TargetVertex - 1).X + _vList(eStream.twinHE.TargetVertex - 1).X) / 2
                                        cy = (_vList(eStream.TargetVertex - 1).Y + _vList(eStream.twinHE.TargetVertex - 1).Y) / 2
                                        Dim nodeq As String = cx.ToString(ResourceLoader.GetString(176148)) & ResourceLoader.GetString(63065) & cy.ToString(ResourceLoader.GetString(176148))
                                        If term3Nodes.ContainsKey(nodeq) Then
                                            Dim list1 As List(Of clsPoint) = term3Nodes(nodeq)
                                            list1.Add(avgNode)
                                            If list1.Count > 1 Then
                                                ' Record layout: an Integer point count, then x and
                                                ' y for each point, then _dZero written twice as one
                                                ' extra pair, which the +1 counts. Example: a
                                                ' three-point line writes 4, then three x/y pairs,
                                                ' then the _dZero pair.
                                                mBW.Write(list1.Count + 1)
                                                For Each pP As clsPoint In list1
                                                    mBW.Write(pP.x)
                                                    mBW.Write(pP.y)
                                                Next
                                                mBW.Write(_dZero) : mBW.Write(_dZero)
                                                numLines += 1
                                            End If
                                            ' Removing the key lets a later boundary edge with
                                            ' this midpoint trace a fresh line instead of reusing
                                            ' this one.
                                            term3Nodes.Remove(nodeq)
                                        End If
                                    ElseIf linesOrig(i1).Count > 1 Then
                                        ' A traced line gets the node as its first point, so it
                                        ' runs node, start midpoint, then walk points. It is
                                        ' registered under the key of one point: for stream lines
                                        ' the point at index 1, which is the start midpoint,
                                        ' otherwise the last point. An existing key is kept, and
                                        ' the line is not written here.
                                        linesOrig(i1).Insert(0, avgNode)
                                        Dim lastP As clsPoint
                                        If linesOrigIsStream(i1) Then
                                            lastP = linesOrig(i1)(1)
                                        Else
                                            lastP = linesOrig(i1)(linesOrig(i1).Count - 1)
                                        End If
                                        Dim nodeq As String = lastP.x.ToString(ResourceLoader.GetString(176148)) & ResourceLoader.GetString(63065) & lastP.y.ToString(ResourceLoader.GetString(176148))
                                        If Not term3Nodes.ContainsKey(nodeq) Then
                                            term3Nodes.Add(nodeq, linesOrig(i1))
                                        End If
                                    Else
                                        ' A single-point line from a short recovery is joined only
                                        ' when a waiting line already ends at that point.
                                        ' Otherwise it is dropped.
                                        Dim lastP As clsPoint = linesOrig(i1)(0)
                                        Dim nodeq As String = lastP.x.ToString(ResourceLoader.GetString(176148)) & ResourceLoader.GetString(63065) & lastP.y.ToString(ResourceLoader.GetString(176148))
                                        If term3Nodes.ContainsKey(nodeq) Then
                                            Dim list1 As List(Of clsPoint) = term3Nodes(nodeq)
                                            list1.Add(avgNode)
                                            If list1.Count > 1 Then
                                                mBW.Write(list1.Count + 1)
                                                For Each pP As clsPoint In list1
                                                    mBW.Write(pP.x)
                                                    mBW.Write(pP.y)
                                                Next
                                                mBW.Write(_dZero) : mBW.Write(_dZero)
                                                numLines += 1
                                            End If
                                            term3Nodes.Remove(nodeq)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
            ' Lines still waiting after every cell has been handled have no partner. Each one with
            ' more than one point is written as it stands.
            For Each st As Generic.KeyValuePair(Of String, List(Of clsPoint)) In term3Nodes
                Dim lP As List(Of clsPoint) = st.Value
                If Not lP Is Nothing Then
                    If lP.Count > 1 Then
                        mBW.Write(lP.Count + 1)
                        For Each p As clsPoint In lP
                            mBW.Write(p.x)
                            mBW.Write(p.y)
                        Next
                        mBW.Write(_dZero) : mBW.Write(_dZero)
                        numLines += 1
                    End If
                End If
            Next
            ' Clearing term3Nodes here leaves it empty for the two passes that follow.
            term3Nodes.Clear()
            linesOrig.Clear()

            If firstOne Then
                If frmR.cancelPressed Then
                    step2 = ResourceLoader.GetString(65830)
                    title = ResourceLoader.GetString(196820)
                    cancelled = False
                    Call DialogHelper.ShowMessage(step2, title, cancelled)
                    mBW.Close()
                    Return 1000001
                Else
                    frmR.updateProgress(ResourceLoader.GetString(196584), "", 3)
                End If
            End If

            ' This pass covers kept interior triangles with exactly two type-2 edges. Each line
            ' starts at the vertex opposite the third edge e2 and leaves the triangle through e2.
            For j As Integer = 0 To _tList.Count - 1
                If _tList(j).Edge.TargetVertex > 8 And _tList(j).Edge.nextHE.TargetVertex > 8 And _tList(j).Edge.nextHE.nextHE.TargetVertex > 8 Then
                    If _tList(j).inDA > 0 Then
                        Dim c As clsTriangle = _tList(j)
                        Dim cnt1 As Integer = 0

                        If c.Edge.edgeType = 2 Then cnt1 += 1
                        If c.Edge.nextHE.edgeType = 2 Then cnt1 += 1
                        If c.Edge.nextHE.nextHE.edgeType = 2 Then cnt1 += 1

                        If cnt1 = 2 Then
                            Dim lineFirst As clsVertex = Nothing
                            Dim e2 As clsHEdge = Nothing
                            Dim pEdge As clsHEdge
                            ' The first type-0 edge in order becomes e2; if neither of the first
                            ' two is type 0, the third edge is taken whatever its type. This
                            ' triangle's other two half-edges become type 1 while their twins stay
                            ' unchanged. The triangle then has no type-2 edge, so the one-edge
                            ' pass below skips it.
                            If c.Edge.edgeType = 0 Then
                                e2 = c.Edge
                                ' e2.nextHE runs from e2's target to the third vertex, so its
                                ' target is the vertex opposite e2.
                                lineFirst = _vList(e2.nextHE.TargetVertex - 1)
                                pEdge = e2.nextHE
                                e2.nextHE.edgeType = 1
                                e2.nextHE.nextHE.edgeType = 1
                            ElseIf c.Edge.nextHE.edgeType = 0 Then
                                e2 = c.Edge.nextHE
                                lineFirst = _vList(e2.nextHE.TargetVertex - 1)
                                pEdge = e2.nextHE
                                e2.nextHE.edgeType = 1
                                e2.nextHE.nextHE.edgeType = 1
                            Else
                                e2 = c.Edge.nextHE.nextHE
                                lineFirst = _vList(e2.nextHE.TargetVertex - 1)
                                pEdge = e2.nextHE
                                e2.nextHE.edgeType = 1
                                e2.nextHE.nextHE.edgeType = 1
                            End If
                            If Not e2 Is Nothing Then
                                ' avgNode and lineX are separate points at that vertex. lineX is
                                ' replaced by the recovery point if the walk ends that way, and
                                ' that point supplies the key computed after the walk.
                                Dim avgNode, lineX As New clsPoint(lineFirst.X, lineFirst.Y, 0.0F)
                                Dim term2NodeQ As String = lineX.x.ToString(ResourceLoader.GetString(176148)) & ResourceLoader.GetString(63065) & lineX.y.ToString(ResourceLoader.GetString(176148))
                                Dim te As Double
                                cx = lineX.x : cy = lineX.y
                                te = 0
                                If Not term3Nodes.ContainsKey(term2NodeQ) Then
                                    Dim Olines As New List(Of clsPoint)
                                    Olines.Add(lineX)
                                    ' The line starts with the vertex and the midpoint of e2, and
                                    ' te sums the segment lengths along it.
                                    cx3 = (_vList(e2.TargetVertex - 1).X + _vList(e2.twinHE.TargetVertex - 1).X) / 2
                                    cy3 = (_vList(e2.TargetVertex - 1).Y + _vList(e2.twinHE.TargetVertex - 1).Y) / 2
                                    Dim d As Double = Math.Sqrt((cx3 - cx) * (cx3 - cx) + (cy3 - cy) * (cy3 - cy))
                                    te += d : cx = cx3 : cy = cy3
                                    Olines.Add(New clsPoint(cx3, cy3, 0.0F))
                                    Dim isNotContour As Boolean = False
                                    Dim recoveryStream As Boolean = False
                                    Do While isNotContour = False
                                        ' The walk goes on only while the triangle across e2 is
                                        ' not excluded (inDA >= 0). It uses the same stepping,
                                        ' marking and recovery rules as the cell pass.
                                        If e2.twinHE.triangle.inDA >= 0 Then
                                            If e2.twinHE.nextHE.edgeType = 0 And e2.twinHE.nextHE.nextHE.edgeType = 2 Then
                                                e2.twinHE.nextHE.nextHE.edgeType = 3
                                                e2 = e2.twinHE.nextHE
                                            ElseIf e2.twinHE.nextHE.nextHE.edgeType = 0 And e2.twinHE.nextHE.edgeType = 2 Then
                                                e2.twinHE.nextHE.edgeType = 3
                                                e2 = e2.twinHE.nextHE.nextHE
                                            ElseIf e2.twinHE.nextHE.edgeType = 2 And e2.twinHE.nextHE.nextHE.edgeType = 2 Then
                                                '***recovery edge
                                                e2.twinHE.nextHE.edgeType = 1
                                                e2.twinHE.nextHE.nextHE.edgeType = 1
                                                e2 = e2.twinHE.nextHE
                                                recoveryStream = True
                                                isNotContour = True
                                            Else
                                                isNotContour = True
                                            End If
                                        Else
                                            isNotContour = True
                                        End If
                                        If isNotContour = False Then
                                            cx3 = (_vList(e2.TargetVertex - 1).X + _vList(e2.twinHE.TargetVertex - 1).X) / 2
                                            cy3 = (_vList(e2.TargetVertex - 1).Y + _vList(e2.twinHE.TargetVertex - 1).Y) / 2
                                            Olines.Add(New clsPoint(cx3, cy3, 0.0F))
                                            d = Math.Sqrt((cx3 - cx) * (cx3 - cx) + (cy3 - cy) * (cy3 - cy))
                                            te += d
                                            If Olines.Count = 2 Then
                                                avgNode = PickNearestEdgePoint(pEdge, Olines)
                                                Olines.Insert(0, avgNode)
                                            End If
                                            cx = cx3 : cy = cy3
                                        End If
                                        ' Olines holds at least two points here, so
                                        ' FindCandidatePoint supplies the recovery end point, and
                                        ' its distance from the last midpoint is added to te.
                                        If recoveryStream = True Then
                                            If Olines.Count > 1 Then
                                                lineX = FindCandidatePoint(e2, Olines)
                                                cx3 = lineX.x
                                                cy3 = lineX.y
                                            Else
                                                cx3 = _vList(e2.TargetVertex - 1).X
                                                cy3 = _vList(e2.TargetVertex - 1).Y
                                                lineX = New clsPoint(cx3, cy3, 0.0F)
                                            End If
                                            Olines.Add(lineX)
                                            d = Math.Sqrt((cx3 - cx) * (cx3 - cx) + (cy3 - cy) * (cy3 - cy))
                                            te += d
                                        End If
                                    Loop
                                    ' Only lines with more than two points whose length te reaches
                                    ' pDist are kept. Example with pDist = 5: segments of 2 and
                                    ' 2.5 (te = 4.5) are dropped, while an added 1.5 segment (te =
                                    ' 6) keeps the line.
                                    If Olines.Count > 2 Then
                                        If Not (te < pDist) Then
                                            term2NodeQ = lineX.x.ToString(ResourceLoader.GetString(176148)) & ResourceLoader.GetString(63065) & lineX.y.ToString(ResourceLoader.GetString(176148))
                                            If Not term3Nodes.ContainsKey(term2NodeQ) Then linesOrig.Add(Olines)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Lines from this pass are written in the record layout used above, and numLines
            ' counts each one.
            For Each lP As List(Of clsPoint) In linesOrig
                If Not lP Is Nothing Then
                    If lP.Count > 1 Then
                        mBW.Write(lP.Count + 1)
                        For Each p As clsPoint In lP
                            mBW.Write(p.x)
                            mBW.Write(p.y)
                        Next
                        mBW.Write(_dZero)
                        mBW.Write(_dZero)
                        numLines += 1
                    End If
                End If
            Next
            linesOrig.Clear()

            If firstOne Then
                If frmR.cancelPressed Then
                    step2 = ResourceLoader.GetString(65830)
                    title = ResourceLoader.GetString(196820)
                    cancelled = False
                    Call DialogHelper.ShowMessage(step2, title, cancelled)
                    mBW.Close()
                    Return 1000001
                Else
                    frmR.updateProgress(ResourceLoader.GetString(196653), "", 4)
                End If
            End If

            ' This pass covers kept interior triangles with exactly one type-2 edge.
            For j As Integer = 0 To _tList.Count - 1
                If _tList(j).Edge.TargetVertex > 8 And _tList(j).Edge.nextHE.TargetVertex > 8 And _tList(j).Edge.nextHE.nextHE.TargetVertex > 8 Then
                    If _tList(j).inDA > 0 Then
                        Dim c4 As clsTriangle = _tList(j)
                        Dim cnt5 As Integer = 0

                        If c4.Edge.edgeType = 2 Then cnt5 += 1
                        If c4.Edge.nextHE.edgeType = 2 Then cnt5 += 1
                        If c4.Edge.nextHE.nextHE.edgeType = 2 Then cnt5 += 1

                        If cnt5 = 1 Then
                            Dim te As Double = 0
                            Dim e3 As clsHEdge
                            ' e3 is the edge that follows the type-2 edge around the triangle, and
                            ' eN2 is the edge after e3, so neither is type 2. The line starts at
                            ' e3's midpoint, goes to eN2's midpoint and then walks on across eN2's
                            ' twin.
                            If c4.Edge.edgeType = 2 Then
                                e3 = c4.Edge.nextHE
                            ElseIf c4.Edge.nextHE.edgeType = 2 Then
                                e3 = c4.Edge.nextHE.nextHE
                            Else
                                e3 = c4.Edge
                            End If

                            Dim list1 As New List(Of clsPoint)
                            cx = (_vList(e3.TargetVertex - 1).X + _vList(e3.twinHE.TargetVertex - 1).X) / 2
                            cy = (_vList(e3.TargetVertex - 1).Y + _vList(e3.twinHE.TargetVertex - 1).Y) / 2
                            list1.Add(New clsPoint(cx, cy, 0.0F))
                            Dim eN2 As clsHEdge = e3.nextHE
                            cx3 = (_vList(eN2.TargetVertex - 1).X + _vList(eN2.twinHE.TargetVertex - 1).X) / 2
                            cy3 = (_vList(eN2.TargetVertex - 1).Y + _vList(eN2.twinHE.TargetVertex - 1).Y) / 2
                            Dim d2 As Double = Math.Sqrt((cx3 - cx) * (cx3 - cx) + (cy3 - cy) * (cy3 - cy))
                            te += d2 : cx = cx3 : cy = cy3
                            list1.Add(New clsPoint(cx3, cy3, 0.0F))
                            Dim isStream5 As Boolean = False
                            ' This walk has no recovery case and no inDA check. It steps while it
                            ' finds one type-0 and one type-2 edge, marks the type-2 one as 3, and
                            ' stops otherwise.
                            Do While isStream5 = False
                                If eN2.twinHE.nextHE.edgeType = 0 And eN2.twinHE.nextHE.nextHE.edgeType = 2 Then
                                    eN2.twinHE.nextHE.nextHE.edgeType = 3
                                    eN2 = eN2.twinHE.nextHE
                                ElseIf eN2.twinHE.nextHE.nextHE.edgeType = 0 And eN2.twinHE.nextHE.edgeType = 2 Then
                                    eN2.twinHE.nextHE.edgeType = 3
                                    eN2 = eN2.twinHE.nextHE.nextHE
                                Else
                                    isStream5 = True
                                End If
                                If isStream5 = False Then
                                    cx3 = (_vList(eN2.TargetVertex - 1).X + _vList(eN2.twinHE.TargetVertex - 1).X) / 2
                                    cy3 = (_vList(eN2.TargetVertex - 1).Y + _vList(eN2.twinHE.TargetVertex - 1).Y) / 2
                                    list1.Add(New clsPoint(cx3, cy3, 0.0F))
                                    d2 = Math.Sqrt((cx3 - cx) * (cx3 - cx) + (cy3 - cy) * (cy3 - cy))
                                    te += d2 : cx = cx3 : cy = cy3
                                End If
                            Loop
                            ' Lines are kept only if they pass the same point-count and pDist
                            ' filter as in the previous pass.
                            If list1.Count > 2 Then
                                If Not (te < pDist) Then
                                    linesOrig.Add(list1)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Lines from this pass are written in the same record layout.
            For Each lx As List(Of clsPoint) In linesOrig
                If Not lx Is Nothing Then
                    If lx.Count > 1 Then
                        mBW.Write(lx.Count + 1)
                        For Each p As clsPoint In lx
                            mBW.Write(p.x)
                            mBW.Write(p.y)
                        Next
                        mBW.Write(_dZero)
                        mBW.Write(_dZero)
                        numLines += 1
                    End If
                End If
            Next
            If firstOne Then
                If frmR.cancelPressed Then
                    step2 = ResourceLoader.GetString(65830)
                    title = ResourceLoader.GetString(196820)
                    cancelled = False
                    Call DialogHelper.ShowMessage(step2, title, cancelled)
                    mBW.Close()
                    Return 1000001
                Else
                    frmR.updateProgress(ResourceLoader.GetString(196722), "", 5)
                End If
            End If
            ' On kept interior triangles, every edge type above 2, such as the walks' type-3
            ' marks, goes back to 2 on both half-edges. Triangles that use the first eight
            ' vertices get inDA 0 again. Type-1 changes from recovery steps and the inDA of all
            ' other triangles are left as they are.
            For j As Integer = 0 To _tList.Count - 1
                If _tList(j).Edge.TargetVertex > 8 And _tList(j).Edge.nextHE.TargetVertex > 8 And _tList(j).Edge.nextHE.nextHE.TargetVertex > 8 Then
                    If _tList(j).inDA > 0 Then
                        Dim c5 As clsTriangle = _tList(j)
                        Dim e1 As clsHEdge = c5.Edge
                        If e1.edgeType > 2 Then
                            e1.edgeType = 2
                            e1.twinHE.edgeType = 2
                        End If
                        If e1.nextHE.edgeType > 2 Then
                            e1.nextHE.edgeType = 2
                            e1.nextHE.twinHE.edgeType = 2
                        End If
                        If e1.nextHE.nextHE.edgeType > 2 Then
                            e1.nextHE.nextHE.edgeType = 2
                            e1.nextHE.nextHE.twinHE.edgeType = 2
                        End If
                    End If
                Else
                    _tList(j).inDA = 0
                End If
            Next
            ' Success returns zero or a negative number, the negated record count, while cancel
            ' and error return the positive codes 1000001 and 1000099.
            mBW.Close()
            Return 0 - numLines
        Catch ex As Exception
            ' Any exception shows its message with the native error info, closes the file and
            ' returns 1000099. Records already written stay in the file.
            step2 = ResourceLoader.GetString(62936) & ex.Message & NativeMethods.GetErrorInfo()
            title = ResourceLoader.GetString(196851)
            cancelled = False
            Call DialogHelper.ShowMessage(step2, title, cancelled)
            mBW.Close()
            Return 1000099
        End Try
    End Function
End Class
End Namespace
