' Builds centrelines from the triangulation held in _tList and _vList and writes them as polylines
' into a binary file at iPath. It returns the negated number of polylines written, 1000001 when
' the user cancels at a progress checkpoint, or 1000099 after an exception. The inDA triangle
' flags are reset, seeded by a flood fill and a classification pass, and then read by three
' tracing phases in turn: junction triangles join edge-midpoint chains at a central point, spurs
' are traced from triangles with two type-2 edges, and corridors are traced from triangles with
' one type-2 edge. Chains are matched through a dictionary keyed by rounded coordinates, so a
' chain left open at one junction is closed when another junction reaches the same edge midpoint.
' Edge types are rewritten during the walks (3 for passed edges, 1 for cut edges), and at the end
' only types 3 and 4 are turned back to 2, so the phases depend on running in this order within
' one call.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.OleDb

Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports JalneVik
Imports App

Namespace JalneVik

    Partial Public Class Tin

        ''' <summary>
        ''' fProgress may be Nothing, in which case the method runs with no progress display and no
        ''' cancel checks. dTolerance is read only in the spur phase, as the minimum polyline length
        ''' kept there.
        ''' </summary>
        Friend Function ExportCenterlinesInside(ByVal iPath As String, ByVal dTolerance As Double, ByVal iSnap As Double, ByRef fProgress As frmRun) As Integer
            ' FileMode.Create truncates any existing file. The writer is closed in the Finally
            ' block, so after a cancel or an error the file keeps whatever records were written
            ' before that point.
            Dim bw As New System.IO.BinaryWriter(File.Open(iPath, FileMode.Create))

            Dim bRet As Boolean = False
            Dim runIn As Boolean = False
            Dim iKey As String

            Dim pK As Integer = 0
            Dim lMid As Double = 0
            Dim xMid, yMid As Double
            Dim nX, nY As Double
            Dim o As String
            Dim t As String
            Dim iType As Boolean

            Try
                ' runIn gates every later progress update and cancel check, so every fProgress
                ' call below is skipped when no form is passed in.
                If Not fProgress Is Nothing Then
                    runIn = True
                End If

                If runIn Then
                    ' Only stage 1 is set up here. updateProgress later reports stages 2 to 5 at
                    ' each cancel checkpoint.
                    fProgress.initStep("Processing Triangles...", "Processing Triangles...", 1, 5, 1)
                    fProgress.Show()
                    System.Windows.Forms.Application.DoEvents()
                End If

                ' Flags are cleared first because the flood fill below treats any non-zero inDA as
                ' already visited, so stale flags from an earlier run would block it.
                For i As Integer = 0 To _
                    _tList.Count - 1

                    'initialize the inDA variable to 0 (0 is default, 1 is constrained triangle,
                    '-1 is used to flag triangles that are either all flexible or all constrained edges.
                    _tList(i).inDA = 0

                Next

                Dim cCount As Integer = 0
                For i As Integer = 0 To _tList.Count - 1
                    ' Only triangles whose three target vertex numbers are all above 8 are touched
                    ' here. The same vertex-number test gates every later phase.
                    If _tList(i).Edge.TargetVertex > 8 And _
                        _tList(i).Edge.nextHE.TargetVertex > 8 And _
                        _tList(i).Edge.nextHE.nextHE.TargetVertex > 8 Then
                        Dim ts = _tList(i)
                        ' An edge whose two halves are both type 2 is demoted to 0 on both halves.
                        ' The flood fill and the walks then treat it as passable. cCount only
                        ' tallies these demotions.
                        If ts.Edge.edgeType = 2 And ts.Edge.twinHE.edgeType = 2 Then
                            ts.Edge.edgeType = 0
                            ts.Edge.twinHE.edgeType = 0
                            cCount += 1
                        End If
                        If ts.Edge.nextHE.edgeType = 2 And ts.Edge.nextHE.twinHE.edgeType = 2 Then
                            ts.Edge.nextHE.edgeType = 0
                            ts.Edge.nextHE.twinHE.edgeType = 0
                            cCount += 1
                        End If
                        If ts.Edge.nextHE.nextHE.edgeType = 2 And ts.Edge.nextHE.nextHE.twinHE.edgeType = 2 Then
                            ts.Edge.nextHE.nextHE.edgeType = 0
                            ts.Edge.nextHE.nextHE.twinHE.edgeType = 0
                            cCount += 1
                        End If
                    End If
                Next

                ' Breadth-first flood fill over triangles. The List is used as a FIFO queue, with
                ' items added at the end and removed from index 0.
                Dim queue As New List(Of clsTriangle)
                Dim _v As clsVertex
                ' The seed is the triangle of the edge stored on the second entry of _vList.
                _v = _vList(1)
                Dim _t As clsTriangle = _v.Edge.triangle

                queue.Add(_t)
                ' A triangle is flagged -1 before it is queued. Only neighbours still at 0 are
                ' queued, so no triangle enters the queue twice.
                _t.inDA = -1
                Do While queue.Count > 0

                    If Not _t.Edge.twinHE Is Nothing Then
                        ' The test reads the neighbour's half-edge type and flag, not the type of
                        ' the current triangle's own half-edge.
                        If _t.Edge.twinHE.edgeType = 0 And _
                            _t.Edge.twinHE.triangle.inDA = 0 Then
                            Dim tT = _t.Edge.twinHE.triangle
                            ' A neighbour with any type-2 edge is left at 0 and not entered, so
                            ' the fill stops one triangle short of type-2 edges. Those triangles
                            ' are picked up by the classification pass below.
                            If tT.Edge.edgeType = 2 Or _
                                tT.Edge.nextHE.edgeType = 2 Or _
                                tT.Edge.nextHE.nextHE.edgeType = 2 Then
                            Else
                                _t.Edge.twinHE.triangle.inDA = -1
                                queue.Add(_t.Edge.twinHE.triangle)
                            End If
                        End If
                    End If


                    If Not _t.Edge.nextHE.twinHE Is Nothing Then
                        If _t.Edge.nextHE.twinHE.edgeType = 0 And _
                            _t.Edge.nextHE.twinHE.triangle.inDA = 0 Then

                            Dim tT = _t.Edge.nextHE.twinHE.triangle
                            If tT.Edge.edgeType = 2 Or _
                                tT.Edge.nextHE.edgeType = 2 Or _
                                tT.Edge.nextHE.nextHE.edgeType = 2 Then
                            Else
                                _t.Edge.nextHE.twinHE.triangle.inDA = -1
                                queue.Add(_t.Edge.nextHE.twinHE.triangle)
                            End If
                        End If


                    End If


                    If Not _t.Edge.nextHE.nextHE.twinHE Is Nothing Then
                        If _t.Edge.nextHE.nextHE.twinHE.edgeType = 0 And _
                            _t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                            Dim tT = _t.Edge.nextHE.nextHE.twinHE.triangle
                            If tT.Edge.edgeType = 2 Or _
                                tT.Edge.nextHE.edgeType = 2 Or _
                                tT.Edge.nextHE.nextHE.edgeType = 2 Then
                            Else
                                _t.Edge.nextHE.nextHE.twinHE.triangle.inDA = -1
                                queue.Add(_t.Edge.nextHE.nextHE.twinHE.triangle)
                            End If
                        End If


                    End If

                    ' Removing the head after its three neighbours are examined is what makes the
                    ' loop terminate once no new triangles are added.
                    queue.RemoveAt(0)

                    If queue.Count > 0 Then
                        ' _t always tracks the head of the queue. When the queue empties, _t keeps
                        ' the last triangle processed, and the loop condition ends the fill.
                        _t = queue(0)
                    End If

                Loop

                'Next is to remove the remaining small triangles with constraints 
                'on two sides sandwich style in between? (made as a result of the previous remove faces)

                For i As Integer = 0 To _tList.Count - 1
                    ' This pass classifies every triangle the fill did not reach. A triangle with
                    ' no edge above type 0 stays 0 and becomes a junction candidate later.
                    ' Example: types 2,2,2 give -1; types 2,0,0 or 1,0,0 give 1; types 0,0,0 stay
                    ' 0.
                    If Not tList(i).inDA = -1 Then
                        If tList(i).Edge.edgeType > 0 Or _
                            tList(i).Edge.nextHE.edgeType > 0 Or _
                            tList(i).Edge.nextHE.nextHE.edgeType > 0 Then
                        Else
                            Continue For
                        End If
                        Dim tT = _tList(i)
                        Dim cP As Integer = 0
                        If tT.Edge.edgeType = 2 Then
                            cP += 1
                        End If
                        If tT.Edge.nextHE.edgeType = 2 Then
                            cP += 1
                        End If
                        If tT.Edge.nextHE.nextHE.edgeType = 2 Then
                            cP += 1
                        End If
                        If cP = 3 Then
                            _tList(i).inDA = -1
                        Else
                            _tList(i).inDA = 1
                        End If
                    End If
                Next


                ' pl holds polylines still waiting for their other end, keyed by the "x,y" string
                ' of the point they wait on. ccList and isCut are parallel per-edge lists, rebuilt
                ' for each junction region and indexed like _tn.
                Dim pl As New Dictionary(Of String, List(Of clsPoint))
                Dim ccList As New List(Of List(Of clsPoint))
                Dim isCut As New List(Of Boolean)

                ' First cancel checkpoint. Returning 1000001 skips the end-of-run edge-type
                ' restore, so a cancelled run leaves types 1 and 3 in the mesh.
                If runIn Then
                    If fProgress.cancelPressed = True Then
                        o = ResourceLoader.GetString(65830)
                        t = ResourceLoader.GetString(196486)
                        iType = False
                        DialogHelper.ShowMessage(o, t, iType)
                        Return 1000001
                    Else
                        fProgress.updateProgress(ResourceLoader.GetString(196515), "", 2)
                    End If
                End If

                For i As Integer = 0 To _
                   _tList.Count - 1

                    ' Triangles with any vertex numbered 8 or below are never used as junction
                    ' starts.
                    If _tList(i).Edge.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.nextHE.TargetVertex < 9 Then
                        Continue For
                    End If

                    ' Junction candidates are triangles still at 0: those neither reached by the
                    ' fill nor having any edge above type 0.
                    If _tList(i).inDA = 0 Then
                        Dim ts = _tList(i)
                        _t = ts
                        Dim _tn As New List(Of clsHEdge)
                        Dim b2 As Boolean = False
                        ' The first edge, in half-edge order, whose neighbour lies across a type-0
                        ' edge and is flagged above 0 starts the region. Setting ts.inDA to 1
                        ' stops this triangle from being taken as a start again. b2 is passed to
                        ' CollectRegionEdges alongside the edge.
                        If ts.Edge.twinHE.edgeType = 0 And _
                            ts.Edge.twinHE.triangle.inDA > 0 Then
                            ts.inDA = 1
                            _tn = CollectRegionEdges(ts.Edge, b2)


                        ElseIf ts.Edge.nextHE.twinHE.edgeType = 0 And _
                                ts.Edge.nextHE.twinHE.triangle.inDA > 0 Then
                            ts.inDA = 1

                            _tn = CollectRegionEdges(ts.Edge.nextHE, b2)

                        ElseIf ts.Edge.nextHE.nextHE.twinHE.edgeType = 0 And _
                                ts.Edge.nextHE.nextHE.twinHE.triangle.inDA > 0 Then
                            ts.inDA = 1
                            _tn = CollectRegionEdges(ts.Edge.nextHE.nextHE, b2)

                        End If

                        ' When no edge matched, _tn stays the empty list created above, and the
                        ' Count test below skips it. This test only covers a Nothing result from
                        ' CollectRegionEdges.
                        If Not _tn Is Nothing Then
                        Else
                            Continue For
                        End If

                        If _tn.Count > 0 Then

                            ' Both lists are cleared for each region, so index k in ccList and
                            ' isCut always refers to _tn(k).
                            ccList.Clear()
                            isCut.Clear()
                            Dim lLine As Double = 0 'this is for the length of the longest edge
                            Dim iMidXTot As Double = 0 'running total of mid pt x
                            Dim iMidYTot As Double = 0 'running total of mid pt y
                            Dim cutPt As Boolean = False
                            Dim cutCount As Integer = 0
                            ' lLine, the longest edge in the region, is the threshold that decides
                            ' whether a cut branch is too short to keep.
                            For j As Integer = 0 To _tn.Count - 1
                                lLine = Math.Max(lLine, _tn(j).edgeLength(_vList))
                            Next

                            For m As Integer = 0 To _tn.Count - 1

                                Dim mHE = _tn(m)
                                ' Vertex numbers are 1-based while _vList is 0-based, hence the
                                ' -1. The target of a half-edge and the target of its twin are the
                                ' two ends of the edge.
                                xMid = (_vList(mHE.TargetVertex - 1).X + _vList(mHE.twinHE.TargetVertex - 1).X) / 2
                                yMid = (_vList(mHE.TargetVertex - 1).Y + _vList(mHE.twinHE.TargetVertex - 1).Y) / 2
                                ' Keys round to three decimals, so points closer than about 0.0005
                                ' share a key. Example: x = 12.3449 and x = 12.3454 both format as
                                ' "12.345".
                                iKey = xMid.ToString("0.000") + "," + yMid.ToString("0.000")
                                Dim cL As New List(Of clsPoint)
                                Dim sp As New clsPoint(xMid, yMid, 0)
                                Dim lNext As Double
                                lMid = 0
                                cutPt = False

                                ' A midpoint not yet in pl starts a new chain walked outward from
                                ' this edge. A midpoint already in pl means another region left a
                                ' chain ending here.
                                If Not pl.ContainsKey(iKey) Then
                                    cL.Add(sp)
                                    Dim bDone As Boolean = False
                                    Dim testHE = mHE

                                    Do
                                        ' Each step crosses into the twin's triangle. If exactly
                                        ' one of its other two edges is 0 and the other is 2, the
                                        ' walk continues through the 0 edge. The type-2 half is
                                        ' marked 3, so that triangle no longer counts it as type
                                        ' 2.
                                        If testHE.twinHE.nextHE.edgeType = 0 And _
                                            testHE.twinHE.nextHE.nextHE.edgeType = 2 Then

                                            testHE.twinHE.nextHE.nextHE.edgeType = 3
                                            testHE = testHE.twinHE.nextHE
                                        ElseIf testHE.twinHE.nextHE.nextHE.edgeType = 0 And _
                                                testHE.twinHE.nextHE.edgeType = 2 Then

                                            testHE.twinHE.nextHE.edgeType = 3
                                            testHE = testHE.twinHE.nextHE.nextHE
                                        ElseIf testHE.twinHE.nextHE.edgeType = 2 And _
                                            testHE.twinHE.nextHE.nextHE.edgeType = 2 Then
                                            testHE.twinHE.nextHE.edgeType = 1
                                            testHE.twinHE.nextHE.nextHE.edgeType = 1
                                            testHE = testHE.twinHE.nextHE
                                            cutPt = True
                                            bDone = True
                                        Else
                                            bDone = True
                                        End If

                                        If Not bDone Then
                                            ' The new edge's midpoint is appended, and the
                                            ' straight distance from the previous midpoint is
                                            ' added to lMid. Example: stepping from (0,0) to (3,4)
                                            ' adds 5.
                                            nX = (_vList(testHE.TargetVertex - 1).X + _vList(testHE.twinHE.TargetVertex - 1).X) / 2
                                            nY = (_vList(testHE.TargetVertex - 1).Y + _vList(testHE.twinHE.TargetVertex - 1).Y) / 2
                                            lNext = Math.Sqrt((nX - xMid) * (nX - xMid) + (nY - yMid) * (nY - yMid))
                                            cL.Add(New clsPoint(nX, nY, 0))
                                            xMid = nX
                                            yMid = nY
                                            lMid += lNext
                                        End If

                                        ' cutPt is only set together with bDone, so this block
                                        ' runs once, in the walk's final iteration.
                                        If cutPt Then
                                            Dim nP As clsPoint
                                            ' A chain longer than its start midpoint asks
                                            ' FindCandidatePoint for the end point. A walk that
                                            ' cut at the first step ends at the target vertex of
                                            ' testHE instead.
                                            If cL.Count > 1 Then
                                                nP = FindCandidatePoint(testHE, cL)
                                                nX = nP.x
                                                nY = nP.y
                                            Else
                                                nX = _vList(testHE.TargetVertex - 1).X
                                                nY = _vList(testHE.TargetVertex - 1).Y
                                                nP = New clsPoint(nX, nY, 0)
                                            End If
                                            ' The cut triangle is flagged 1, so the later phases
                                            ' see it as a triangle flagged above 0.
                                            testHE.triangle.inDA = 1

                                            lNext = Math.Sqrt((nX - xMid) * (nX - xMid) + (nY - yMid) * (nY - yMid))
                                            cL.Add(nP)

                                            lMid += lNext
                                        End If

                                    Loop Until bDone

                                    ' A cut branch shorter than the longest region edge collapses
                                    ' to just its end point and adds nothing to the midpoint
                                    ' average. Example: with lLine = 10 and lMid = 6, only the cut
                                    ' point is kept.
                                    If lMid < lLine And cutPt Then
                                        cL.Clear()
                                        cL.Add(New clsPoint(nX, nY, 0))
                                        ccList.Add(cL)
                                        isCut.Add(True)
                                    Else
                                        ' Kept branches, cut or not, add their start midpoint to
                                        ' the running totals for the central point.
                                        If cutPt Then
                                            ccList.Add(cL)
                                            isCut.Add(True)

                                            iMidXTot += sp.x
                                            iMidYTot += sp.y
                                            cutCount += 1

                                        Else
                                            ccList.Add(cL)
                                            isCut.Add(False)
                                            iMidXTot += sp.x
                                            iMidYTot += sp.y
                                            cutCount += 1
                                        End If
                                    End If

                                Else
                                    ' This edge's midpoint is already a key in pl. The slot is
                                    ' left Nothing, so the linking loop below appends the central
                                    ' point to that pending chain.
                                    iMidXTot += sp.x
                                    iMidYTot += sp.y
                                    cutCount += 1
                                    ccList.Add(Nothing)
                                    isCut.Add(False)

                                End If

                            Next

                            'give everything a common midpoint.  could be improved.  should be the center of a line through the midpoints

                            Dim cPoint As clsPoint
                            ' With b2 set and exactly three contributing edges, NextContourPoint
                            ' supplies the central point. If it returns Nothing, the average of
                            ' the contributing midpoints is used instead.
                            If b2 And cutCount = 3 Then
                                cPoint = NextContourPoint(_tn, ccList, pl)

                                If cPoint Is Nothing Then
                                    Dim cX, cY As Double

                                    If cutCount = 1 Then   'if there is only one cut try the centroid like before

                                        iMidXTot = 0
                                        iMidYTot = 0
                                        cutCount = 0
                                        For j As Integer = 0 To _tn.Count - 1
                                            Dim xT = _tn(j)
                                            xMid = (_vList(xT.TargetVertex - 1).X + _vList(xT.twinHE.TargetVertex - 1).X) / 2
                                            yMid = (_vList(xT.TargetVertex - 1).Y + _vList(xT.twinHE.TargetVertex - 1).Y) / 2
                                            iMidXTot += xMid
                                            iMidYTot += yMid
                                            cutCount += 1
                                        Next

                                        cX = iMidXTot / cutCount
                                        cY = iMidYTot / cutCount
                                    Else
                                        ' Fallback central point: the mean of the start midpoints
                                        ' counted in cutCount.
                                        cX = iMidXTot / cutCount '... and if that doesn't work, try the way we used to do it.
                                        cY = iMidYTot / cutCount
                                    End If
                                    cPoint = New clsPoint(cX, cY, 0)
                                End If
                            Else
                                Dim mX, mY As Double
                                ' With zero or one contributing midpoint, the average is taken
                                ' over all region edge midpoints instead, which also avoids
                                ' dividing by zero. Example: midpoints (0,0), (4,0) and (2,6) give
                                ' (2,2).
                                If cutCount <= 1 Then
                                    iMidXTot = 0
                                    iMidYTot = 0
                                    cutCount = 0
                                    For j As Integer = 0 To _tn.Count - 1
                                        Dim xT = _tn(j)
                                        xMid = (_vList(xT.TargetVertex - 1).X + _vList(xT.twinHE.TargetVertex - 1).X) / 2
                                        yMid = (_vList(xT.TargetVertex - 1).Y + _vList(xT.twinHE.TargetVertex - 1).Y) / 2
                                        iMidXTot += xMid
                                        iMidYTot += yMid
                                        cutCount += 1
                                    Next

                                    mX = iMidXTot / cutCount
                                    mY = iMidYTot / cutCount
                                Else
                                    mX = iMidXTot / cutCount
                                    mY = iMidYTot / cutCount
                                End If
                                cPoint = New clsPoint(mX, mY, 0)

                            End If

                            ' This loop links each edge's chain to the central point and either
                            ' stores the result in pl or closes a chain already waiting in pl.
                            For k As Integer = 0 To _tn.Count - 1

                                ' A Nothing slot closes the chain stored under this edge's
                                ' midpoint by appending cPoint. If the key has gone since the
                                ' first loop, nothing is written for this edge.
                                If ccList(k) Is Nothing Then
                                    Dim kHE = _tn(k)

                                    xMid = (_vList(kHE.TargetVertex - 1).X + _vList(kHE.twinHE.TargetVertex - 1).X) / 2
                                    yMid = (_vList(kHE.TargetVertex - 1).Y + _vList(kHE.twinHE.TargetVertex - 1).Y) / 2
                                    iKey = xMid.ToString("0.000") + "," + yMid.ToString("0.000")
                                    If pl.ContainsKey(iKey) Then
                                        Dim tList1 = pl(iKey)
                                        tList1.Add(cPoint)
                                        If tList1.Count > 1 Then

                                            ' Record layout: an Integer that is the point count
                                            ' plus one, then x and y for each point, then two
                                            ' _dZero values counted as one more pair. Example: a
                                            ' 3-point polyline writes 4 followed by 8 values.
                                            bw.Write(tList1.Count + 1)
                                            For Each p As clsPoint In tList1
                                                bw.Write(p.x)
                                                bw.Write(p.y)
                                            Next
                                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                                            pK += 1
                                        End If
                                        ' The key is removed so the polyline is written exactly
                                        ' once and is not written again by the final flush of pl.
                                        pl.Remove(iKey)

                                    End If
                                    Continue For
                                End If

                                Dim firstPoint As clsPoint
                                ' More than one point means either a walk that moved or a long cut
                                ' branch. A single point is either a collapsed short cut or a walk
                                ' that stopped at once.
                                If ccList(k).Count > 1 Then 'if the count here is one, no points were pulled off the end for this line

                                    ' cPoint is put at the front, so every stored chain runs from
                                    ' the central point outward.
                                    ccList(k).Insert(0, cPoint)
                                    If isCut(k) Then
                                        firstPoint = ccList(k)(1) 'if there was a cut, the second point in the ccList is the first point of the triangle edge (pointed to by the newly added cPoint)
                                    Else
                                        firstPoint = ccList(k)(ccList(k).Count - 1) 'if no cut, the first original point is at the end of the ccList
                                    End If
                                    iKey = firstPoint.x.ToString("0.000") + "," + firstPoint.y.ToString("0.000")
                                    ' The chain is stored under its far end: the start midpoint
                                    ' after the central point when cut, or the last midpoint when
                                    ' not. If that key is already present, the existing entry is
                                    ' kept and this chain is not stored.
                                    If Not pl.ContainsKey(iKey) Then 'if the key is not in the list, then add the key and the point list
                                        pl.Add(iKey, ccList(k))
                                    End If
                                Else 'if no points were pulled off, then we have the end of a line 'the second point in the ccList, we replace with the cpoint and look to match the first point
                                    ' A single-point chain only closes a pending chain keyed on
                                    ' that point. If no such chain exists, the point produces no
                                    ' output.
                                    firstPoint = ccList(k)(0) 'the last point in ccList[k] is the one to key on
                                    iKey = firstPoint.x.ToString("0.000") + "," + firstPoint.y.ToString("0.000")
                                    If pl.ContainsKey(iKey) Then 'if the key is not in the list, then we have the middle of a line length one, we just pass this one
                                        Dim tList1 = pl(iKey)
                                        tList1.Add(cPoint)
                                        If tList1.Count > 1 Then

                                            bw.Write(tList1.Count + 1)
                                            For Each p As clsPoint In tList1
                                                bw.Write(p.x)
                                                bw.Write(p.y)
                                            Next
                                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                                            pK += 1
                                        End If
                                        pl.Remove(iKey)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                ' Chains still pending after all regions are handled are written as they stand.
                ' Entries with fewer than two points are skipped.
                For Each kv As KeyValuePair(Of String, List(Of clsPoint)) In pl
                    Dim pList = kv.Value

                    If Not pList Is Nothing Then
                        If pList.Count > 1 Then
                            bw.Write(pList.Count + 1)
                            For Each p As clsPoint In pList
                                bw.Write(p.x)
                                bw.Write(p.y)
                            Next
                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                            pK += 1
                        End If
                    End If
                Next

                ' Both containers are emptied before the spur phase reuses them.
                pl.Clear()
                ccList.Clear()


                If runIn Then
                    ' Second cancel checkpoint, between the junction output and the spur phase.
                    If fProgress.cancelPressed = True Then
                        t = ResourceLoader.GetString(65830)
                        o = ResourceLoader.GetString(196486)
                        iType = False
                        DialogHelper.ShowMessage(t, o, iType)
                        Return 1000001
                    Else
                        fProgress.updateProgress(ResourceLoader.GetString(196584), "", 3)
                    End If
                End If

                ' Spur phase: start from triangles flagged above 0 that have exactly two type-2
                ' edges.
                For i As Integer = 0 To _tList.Count - 1
                    If _tList(i).Edge.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.nextHE.TargetVertex < 9 Then
                    Else
                        If _tList(i).inDA > 0 Then
                            Dim ts = _tList(i)
                            Dim cP As Integer = 0

                            If ts.Edge.edgeType = 2 Then
                                cP += 1
                            End If
                            If ts.Edge.nextHE.edgeType = 2 Then
                                cP += 1
                            End If
                            If ts.Edge.nextHE.nextHE.edgeType = 2 Then
                                cP += 1
                            End If
                            If cP = 2 Then

                                Dim xPoint1 As clsVertex = Nothing
                                Dim theHE As clsHEdge = Nothing
                                Dim zeHE As clsHEdge
                                ' The first type-0 edge in half-edge order becomes theHE. Its next
                                ' half-edge's target is the vertex opposite theHE, where the two
                                ' type-2 edges meet. Setting both of those edges to 1 means this
                                ' triangle no longer shows two type-2 edges, so it is not taken as
                                ' a start again.
                                If ts.Edge.edgeType = 0 Then
                                    theHE = ts.Edge
                                    xPoint1 = _vList(theHE.nextHE.TargetVertex - 1)
                                    zeHE = theHE.nextHE
                                    theHE.nextHE.edgeType = 1
                                    theHE.nextHE.nextHE.edgeType = 1
                                ElseIf ts.Edge.nextHE.edgeType = 0 Then
                                    theHE = ts.Edge.nextHE
                                    xPoint1 = _vList(theHE.nextHE.TargetVertex - 1)
                                    zeHE = theHE.nextHE
                                    theHE.nextHE.edgeType = 1
                                    theHE.nextHE.nextHE.edgeType = 1
                                Else
                                    theHE = ts.Edge.nextHE.nextHE
                                    xPoint1 = _vList(theHE.nextHE.TargetVertex - 1)
                                    zeHE = theHE.nextHE
                                    theHE.nextHE.edgeType = 1
                                    theHE.nextHE.nextHE.edgeType = 1
                                End If
                                If Not theHE Is Nothing Then
                                    Dim cP1 As New clsPoint(xPoint1.X, xPoint1.Y, 0)
                                    Dim lineEnd As New clsPoint(xPoint1.X, xPoint1.Y, 0)

                                    ' The opposite vertex is used as the polyline's first point
                                    ' and as its key.
                                    iKey = cP1.x.ToString("0.000") + "," + cP1.y.ToString("0.000")
                                    If Not pl.ContainsKey(iKey) Then

                                        Dim ll As New List(Of clsPoint)
                                        ll.Add(cP1)

                                        ' The second point is the midpoint of theHE, the open edge
                                        ' the walk leaves through.
                                        nX = (_vList(theHE.TargetVertex - 1).X + _vList(theHE.twinHE.TargetVertex - 1).X) / 2
                                        nY = (_vList(theHE.TargetVertex - 1).Y + _vList(theHE.twinHE.TargetVertex - 1).Y) / 2
                                        ll.Add(New clsPoint(nX, nY, 0))
                                        Dim bBreak As Boolean = False
                                        Dim bCut As Boolean = False
                                        Do

                                            ' Same walk rule as in the junction phase: continue
                                            ' through the single type-0 edge, mark the type-2 edge
                                            ' 3, and cut where the next triangle shows two type-2
                                            ' edges.
                                            If theHE.twinHE.nextHE.edgeType = 0 And theHE.twinHE.nextHE.nextHE.edgeType = 2 Then
                                                theHE.twinHE.nextHE.nextHE.edgeType = 3
                                                theHE = theHE.twinHE.nextHE
                                            ElseIf theHE.twinHE.nextHE.nextHE.edgeType = 0 And theHE.twinHE.nextHE.edgeType = 2 Then
                                                theHE.twinHE.nextHE.edgeType = 3
                                                theHE = theHE.twinHE.nextHE.nextHE
                                            ElseIf theHE.twinHE.nextHE.edgeType = 2 And theHE.twinHE.nextHE.nextHE.edgeType = 2 Then
                                                theHE.twinHE.nextHE.edgeType = 1
                                                theHE.twinHE.nextHE.nextHE.edgeType = 1
                                                theHE = theHE.twinHE.nextHE
                                                bCut = True
                                                bBreak = True
                                            Else
                                                bBreak = True
                                            End If

                                            If bBreak = False Then

                                                nX = (_vList(theHE.TargetVertex - 1).X + _vList(theHE.twinHE.TargetVertex - 1).X) / 2
                                                nY = (_vList(theHE.TargetVertex - 1).Y + _vList(theHE.twinHE.TargetVertex - 1).Y) / 2
                                                ll.Add(New clsPoint(nX, nY, 0))
                                                If ll.Count = 2 Then
                                                    cP1 = PickNearestEdgePoint(zeHE, ll)
                                                    ll.RemoveAt(0)
                                                    ll.Insert(0, cP1)
                                                End If
                                            End If

                                            ' On a cut, FindCandidatePoint picks the end point.
                                            ' Otherwise lineEnd keeps its starting value, the
                                            ' opposite vertex.
                                            If bCut Then
                                                If ll.Count > 1 Then
                                                    lineEnd = FindCandidatePoint(theHE, ll)
                                                Else
                                                    lineEnd = New clsPoint(nX, nY, 0)
                                                End If

                                                ll.Add(lineEnd)
                                            End If
                                        Loop Until bBreak

                                        ' Fewer than three points means the walk stopped at once
                                        ' without a cut, leaving only the vertex and one midpoint,
                                        ' so the spur is dropped.
                                        If ll.Count < 3 Then Continue For

                                        ' Spurs shorter than dTolerance are dropped. Example: with
                                        ' dTolerance = 2, a spur of total length 1.5 is not
                                        ' written.
                                        lMid = PolylineLength(ll)
                                        If Not (lMid < dTolerance) Then
                                            iKey = lineEnd.x.ToString("0.000") + "," + lineEnd.y.ToString("0.000")
                                            If Not pl.ContainsKey(iKey) Then
                                                ccList.Add(ll)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' Spur polylines are written in the same record layout as the junction chains.
                For Each lineList As List(Of clsPoint) In ccList
                    If Not lineList Is Nothing Then
                        If lineList.Count > 1 Then
                            'Write the length of the array or list (this case array) to the file first
                            'and then write a pair of doubles to the file for each point
                            bw.Write(lineList.Count + 1)

                            For Each p As clsPoint In lineList
                                bw.Write(p.x)
                                bw.Write(p.y)
                            Next
                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                            pK += 1
                        End If
                    End If
                Next
                ccList.Clear()


                If runIn Then
                    ' Third cancel checkpoint, between the spur output and the corridor phase.
                    If fProgress.cancelPressed = True Then
                        t = ResourceLoader.GetString(65830)
                        o = ResourceLoader.GetString(196486)
                        iType = False
                        DialogHelper.ShowMessage(t, o, iType)
                        Return 1000001
                    Else
                        fProgress.updateProgress(ResourceLoader.GetString(196653), "", 4)
                    End If
                End If

                ' Corridor phase: start from triangles flagged above 0 that still have exactly one
                ' type-2 edge. Triangles passed by earlier walks had a type-2 edge turned to 3, so
                ' they no longer qualify.
                For i As Integer = 0 To _
                    _tList.Count - 1
                    If _tList(i).Edge.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.nextHE.TargetVertex < 9 Then
                        Continue For
                    End If
                    If _tList(i).inDA > 0 Then
                        Dim ts = _tList(i)
                        Dim cP As Integer = 0

                        If ts.Edge.edgeType = 2 Then
                            cP += 1
                        End If
                        If ts.Edge.nextHE.edgeType = 2 Then
                            cP += 1
                        End If
                        If ts.Edge.nextHE.nextHE.edgeType = 2 Then
                            cP += 1
                        End If
                        If cP = 1 Then
                            Dim bBreak As Boolean

                            Dim beHE As clsHEdge
                            ' beHE is the half-edge that follows the type-2 edge, so beHE and
                            ' beHE.nextHE are the triangle's two non-type-2 edges.
                            If ts.Edge.edgeType = 2 Then
                                beHE = ts.Edge.nextHE
                            ElseIf ts.Edge.nextHE.edgeType = 2 Then
                                beHE = ts.Edge.nextHE.nextHE
                            Else
                                beHE = ts.Edge
                            End If


                            Dim tl As New List(Of clsPoint)

                            ' The polyline starts at the midpoint of beHE, then the midpoint of
                            ' beHE.nextHE, and continues out through beHE.nextHE.
                            xMid = (_vList(beHE.TargetVertex - 1).X + _vList(beHE.twinHE.TargetVertex - 1).X) / 2
                            yMid = (_vList(beHE.TargetVertex - 1).Y + _vList(beHE.twinHE.TargetVertex - 1).Y) / 2
                            tl.Add(New clsPoint(xMid, yMid, 0))


                            Dim teHE As clsHEdge = beHE.nextHE
                            nX = (_vList(teHE.TargetVertex - 1).X + _vList(teHE.twinHE.TargetVertex - 1).X) / 2
                            nY = (_vList(teHE.TargetVertex - 1).Y + _vList(teHE.twinHE.TargetVertex - 1).Y) / 2
                            tl.Add(New clsPoint(nX, nY, 0))
                            bBreak = False
                            ' This walk has no cut case. It stops at the first triangle that does
                            ' not show exactly one type-0 and one type-2 edge among its other two
                            ' edges, and marks passed type-2 edges 3 as before.
                            Do
                                If teHE.twinHE.nextHE.edgeType = 0 And teHE.twinHE.nextHE.nextHE.edgeType = 2 Then
                                    teHE.twinHE.nextHE.nextHE.edgeType = 3
                                    teHE = teHE.twinHE.nextHE
                                ElseIf teHE.twinHE.nextHE.nextHE.edgeType = 0 And teHE.twinHE.nextHE.edgeType = 2 Then
                                    teHE.twinHE.nextHE.edgeType = 3
                                    teHE = teHE.twinHE.nextHE.nextHE

                                Else
                                    bBreak = True
                                End If

                                If bBreak = False Then
                                    nX = (_vList(teHE.TargetVertex - 1).X + _vList(teHE.twinHE.TargetVertex - 1).X) / 2
                                    nY = (_vList(teHE.TargetVertex - 1).Y + _vList(teHE.twinHE.TargetVertex - 1).Y) / 2
                                    tl.Add(New clsPoint(nX, nY, 0))

                                End If
                            Loop Until bBreak
                            ' Corridor polylines always hold at least two points and have no
                            ' length filter.
                            ccList.Add(tl)
                        End If
                    End If
                Next

                ''then, write out the .tri file points
                For Each lineList As List(Of clsPoint) In ccList
                    If Not lineList Is Nothing Then
                        'Write the length of the array or list (this case array) to the file first
                        'and then write a pair of doubles to the file for each point
                        If lineList.Count > 1 Then
                            bw.Write(lineList.Count + 1)
                            For Each p As clsPoint In lineList
                                bw.Write(p.x)
                                bw.Write(p.y)
                            Next
                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                            bw.Write(_dZero) 'always write out a zero at the start y val and z val
                            pK += 1
                        End If
                    End If
                Next
                If runIn Then
                    ' Fourth and last cancel checkpoint, before the restore pass.
                    If fProgress.cancelPressed = True Then
                        t = ResourceLoader.GetString(65830)
                        o = ResourceLoader.GetString(196486)
                        iType = False
                        DialogHelper.ShowMessage(t, o, iType)
                        Return 1000001
                    Else
                        fProgress.updateProgress(ResourceLoader.GetString(196722), "", 5)
                    End If
                End If

                ' Restore pass: flags go back to 0, and edge types 3 and 4 become 2 on both
                ' halves. Type-1 marks made at cuts and spur starts are left as they are.
                For i As Integer = 0 To _tList.Count - 1
                    If _tList(i).Edge.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.TargetVertex < 9 Or _
                        _tList(i).Edge.nextHE.nextHE.TargetVertex < 9 Then
                        _tList(i).inDA = 0
                        Continue For
                    End If
                    If _tList(i).inDA > 0 Then
                        Dim ts = _tList(i)
                        Dim th As clsHEdge = ts.Edge

                        If th.edgeType = 3 Or th.edgeType = 4 Then
                            ' The walks marked only one half as 3, so both halves are set here to
                            ' keep the two halves of each edge in agreement.
                            th.edgeType = 2
                            th.twinHE.edgeType = 2

                        End If
                        If th.nextHE.edgeType = 3 Or th.nextHE.edgeType = 4 Then
                            th.nextHE.edgeType = 2
                            th.nextHE.twinHE.edgeType = 2

                        End If
                        If th.nextHE.nextHE.edgeType = 3 Or th.nextHE.nextHE.edgeType = 4 Then
                            th.nextHE.nextHE.edgeType = 2
                            th.nextHE.nextHE.twinHE.edgeType = 2

                        End If
                    Else
                        ' Flags -1 and 0 are both cleared to 0 here.
                        _tList(i).inDA = 0
                    End If
                Next

                If runIn Then
                    fProgress.Hide()
                End If
                ' A negative return reports success with the count of polylines written. Example:
                ' 12 polylines return -12, and a mesh producing none returns 0.
                Return (0 - pK)
            Catch ex As Exception
                ' Any exception is shown to the user with its message and the native error
                ' details, and the method returns 1000099.
                t = ResourceLoader.GetString(62936) + ex.Message + NativeMethods.GetErrorDetails()
                o = ResourceLoader.GetString(196791)
                iType = False
                DialogHelper.ShowMessage(t, o, iType)
                Return 1000099
            Finally
                ' The writer is closed on every path, including the early returns on cancel.
                bw.Close()
            End Try
        End Function

    End Class

End Namespace
