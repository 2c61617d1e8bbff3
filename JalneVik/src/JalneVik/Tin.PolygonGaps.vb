' Exports regions of the Tin's triangulation that are fenced in by marked edges, writing each
' one's outline as points in a binary file. ExportMesh labels every triangle through its inDA
' field in three flood fills that cross only half-edges whose edgeType is 0. It then grows each
' remaining region from a seed triangle into a cyclic chain of boundary half-edges, splits that
' chain into runs joined by shared vertices, picks one run and writes it ahead of the others. The
' inDA and edgeType fields of the shared _tList triangles are overwritten along the way. A frmRun,
' when given, is stepped through five progress phases, and each one can end the export on cancel.
Imports System.IO

Namespace JalneVik
Partial Public Class Tin


#Region "Variables"

#End Region

#Region "Conversion Functions"

    ''' <summary>
    ''' Returns -101 on cancel, -99 on any exception, and otherwise minus the number of regions
    ''' written, so exporting three polygons returns -3. The file starts with one Integer, then
    ''' holds, for each written region, an Integer count of coordinate pairs followed by those
    ''' pairs. On success the inDA values end as 0 for the first flood fill's triangles and 1 for
    ''' all others; after a cancel they stay as the interrupted phase left them.
    ''' </summary>
    Friend Function ExportMesh(ByVal _sFileName As String, ByRef _frm As frmRun) As Integer


        Dim i, j, id, iLoop As Integer
        Dim bContinue As Boolean = False
        Dim iBadTriangle As Integer = 0
        Dim binWriter As BinaryWriter = Nothing

        Try

            ' Without a form, bContinue stays False and every progress and cancel step is skipped.
            If Not _frm Is Nothing Then
                bContinue = True
                _frm.initStep("removing vertices", "One Time", 1, 5, 1)
                _frm.Show()
                Application.DoEvents()
            End If

            ' inDA is the per-triangle label for all passes: 0 means not yet reached, -1 the first
            ' fill, -2 a boundary region or an already exported triangle, and 3 upward a region
            ' id.
            For i = 0 To _tList.Count - 1
                _tList(i).inDA = 0
            Next

            Dim _queue As New List(Of clsTriangle)
            Dim _currentTri As clsTriangle
            Dim _currentVert As clsVertex

            ' Phase 1 seeds a breadth-first fill at the triangle of the half-edge held by
            ' _vList(1). _queue works as the queue: its head is the triangle being processed and
            ' is removed once its three neighbours are checked.
            _currentVert = _vList(1)
            _currentTri = _currentVert.Edge.triangle
            _queue.Add(_currentTri)
            _currentTri.inDA = -1

            Do While _queue.Count > 0
                ' A neighbour is entered only across an edge whose two halves both have edgeType
                ' 0, and only if it is still unlabelled, so marked edges act as walls and each
                ' triangle is queued once. Here an edge without a twin is simply passed over.
                If Not _currentTri.Edge.twinHE Is Nothing Then
                    If _currentTri.Edge.edgeType = 0 And _currentTri.Edge.twinHE.edgeType = 0 And _currentTri.Edge.twinHE.triangle.inDA = 0 Then
                        _currentTri.Edge.twinHE.triangle.inDA = -1
                        _queue.Add(_currentTri.Edge.twinHE.triangle)
                    End If
                End If
                If Not _currentTri.Edge.nextHE.twinHE Is Nothing Then
                    If _currentTri.Edge.nextHE.edgeType = 0 And _currentTri.Edge.nextHE.twinHE.edgeType = 0 And _currentTri.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                        _currentTri.Edge.nextHE.twinHE.triangle.inDA = -1
                        _queue.Add(_currentTri.Edge.nextHE.twinHE.triangle)
                    End If
                End If
                If Not _currentTri.Edge.nextHE.nextHE.twinHE Is Nothing Then
                    If _currentTri.Edge.nextHE.nextHE.edgeType = 0 And _currentTri.Edge.nextHE.nextHE.twinHE.edgeType = 0 And _currentTri.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                        _currentTri.Edge.nextHE.nextHE.twinHE.triangle.inDA = -1
                        _queue.Add(_currentTri.Edge.nextHE.nextHE.twinHE.triangle)
                    End If
                End If

                ' Removing the head and then reading the new head keeps _currentTri in step with
                ' the queue; when the queue empties, _currentTri is left as the last triangle
                ' processed.
                _queue.RemoveAt(0)
                If _queue.Count > 0 Then
                    _currentTri = _queue(0)
                End If

            Loop


            ' After each phase the form is hidden and cancelPressed is polled; a cancel shows a
            ' message and returns -101, leaving the labels as they are.
            If bContinue Then
                _frm.Hide()
            End If

            If bContinue Then
                If _frm.cancelPressed Then

                    App.DialogHelper.ShowMessage("terminating the process", "", False)
                    Return -101
                Else
                    _frm.updateProgress("identifying Boundary Triangles", "", 2)
                End If
            End If

            Dim iValue As Integer = 0
            ' Phase 2 floods with -2 every still-unlabelled region that holds a triangle with an
            ' edge whose edgeType is above 0, so those regions get no id. Unlike phase 1, twins
            ' are read here without a Nothing check.
            For i = 0 To _tList.Count - 1
                If _tList(i).inDA = 0 Then
                    If _tList(i).Edge.edgeType > 0 Or _tList(i).Edge.nextHE.edgeType > 0 Or _tList(i).Edge.nextHE.nextHE.edgeType > 0 Then
                        _currentTri = _tList(i)
                        _queue.Clear()
                        _queue.Add(_currentTri)
                        _currentTri.inDA = -2
                        Do While _queue.Count > 0

                            If _currentTri.Edge.edgeType = 0 And _currentTri.Edge.twinHE.edgeType = 0 And _currentTri.Edge.twinHE.triangle.inDA = 0 Then
                                _currentTri.Edge.twinHE.triangle.inDA = -2
                                _queue.Add(_currentTri.Edge.twinHE.triangle)
                            End If
                            If _currentTri.Edge.nextHE.edgeType = 0 And _currentTri.Edge.nextHE.twinHE.edgeType = 0 And _currentTri.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                                _currentTri.Edge.nextHE.twinHE.triangle.inDA = -2
                                _queue.Add(_currentTri.Edge.nextHE.twinHE.triangle)
                            End If
                            If _currentTri.Edge.nextHE.nextHE.edgeType = 0 And _currentTri.Edge.nextHE.nextHE.twinHE.edgeType = 0 And _currentTri.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                _currentTri.Edge.nextHE.nextHE.twinHE.triangle.inDA = -2
                                _queue.Add(_currentTri.Edge.nextHE.nextHE.twinHE.triangle)
                            End If

                            _queue.RemoveAt(0)
                            If _queue.Count > 0 Then
                                _currentTri = _queue(0)
                            End If

                        Loop
                    End If
                End If
                iValue = iValue + 1

            Next

            If bContinue Then
                _frm.Hide()
            End If

            If bContinue Then
                If _frm.cancelPressed Then
                    App.DialogHelper.ShowMessage("terminating the process", "", False)
                    Return -101
                Else
                    _frm.updateProgress("assigning ID's to triangles", "", 3)
                End If
            End If

            ' Phase 3 gives each remaining connected region its own id, starting at 3, using the
            ' same wall rule. After the loop, id is one past the last id given: two regions get 3
            ' and 4, and id ends at 5.
            id = 3
            Dim jValue As Integer = 0

            For i = 0 To _tList.Count - 1
                If _tList(i).inDA = 0 Then

                    _currentTri = _tList(i)
                    _queue.Clear()
                    _queue.Add(_currentTri)
                    _currentTri.inDA = id
                    Do While _queue.Count > 0

                        If _currentTri.Edge.edgeType = 0 And _currentTri.Edge.twinHE.edgeType = 0 And _currentTri.Edge.twinHE.triangle.inDA = 0 Then
                            _currentTri.Edge.twinHE.triangle.inDA = id
                            _queue.Add(_currentTri.Edge.twinHE.triangle)
                        End If
                        If _currentTri.Edge.nextHE.edgeType = 0 And _currentTri.Edge.nextHE.twinHE.edgeType = 0 And _currentTri.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                            _currentTri.Edge.nextHE.twinHE.triangle.inDA = id
                            _queue.Add(_currentTri.Edge.nextHE.twinHE.triangle)
                        End If
                        If _currentTri.Edge.nextHE.nextHE.edgeType = 0 And _currentTri.Edge.nextHE.nextHE.twinHE.edgeType = 0 And _currentTri.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                            _currentTri.Edge.nextHE.nextHE.twinHE.triangle.inDA = id
                            _queue.Add(_currentTri.Edge.nextHE.nextHE.twinHE.triangle)
                        End If

                        _queue.RemoveAt(0)
                        If _queue.Count > 0 Then
                            _currentTri = _queue(0)
                        End If

                    Loop

                    id = id + 1
                End If
                jValue = jValue + 1
            Next

            If bContinue Then
                _frm.Hide()
            End If

            If bContinue Then
                If _frm.cancelPressed Then
                    App.DialogHelper.ShowMessage("terminating the process", "", False)
                    Return -101
                Else
                    _frm.updateProgress("preparing the Edges", "", 4)
                End If
            End If

            Dim chain As New List(Of clsHEdge)
            Dim currentHE, adjacentHE, nextHE As clsHEdge
            currentHE = Nothing
            adjacentHE = Nothing
            nextHE = Nothing
            Dim bSuccess As Boolean = False

            Dim iEdge As Integer = 0

            ' FileMode.Create replaces any existing file. The header is id - 1, which is 2 plus
            ' the number of regions numbered in phase 3 (4 in the two-region example).
            binWriter = New BinaryWriter(File.Open(_sFileName, FileMode.Create))
            binWriter.Write(id - 1)

            jValue = 0
            For i = 0 To _tList.Count - 1
                ' A region is exported from the first triangle in _tList order that has a label
                ' above 0 and none of its three target vertices numbered 1 to 4; a region with no
                ' such triangle is never written.
                If _tList(i).Edge.TargetVertex > 4 And _tList(i).Edge.nextHE.TargetVertex > 4 And _tList(i).Edge.nextHE.nextHE.TargetVertex > 4 Then
                    If _tList(i).inDA > 0 Then


                        _currentTri = _tList(i)
                        id = _currentTri.inDA

                        ' The chain starts as the seed triangle's three half-edges in next order
                        ' and is treated as cyclic. iLoop is the cursor, and j counts consecutive
                        ' cursor steps that found nothing to absorb.
                        chain = New List(Of clsHEdge)
                        chain.Add(_currentTri.Edge)
                        chain.Add(_currentTri.Edge.nextHE)
                        chain.Add(_currentTri.Edge.nextHE.nextHE)

                        iLoop = 2
                        ' Setting the seed to -2 keeps the outer loop from seeding the same region
                        ' again; every absorbed triangle is set to -2 as well.
                        _currentTri.inDA = -2
                        bSuccess = True
                    End If
                    ' bSuccess is True here only right after a seed was set, because the growth
                    ' loop always exits with it False.
                    If bSuccess Then
                        j = 0
                        Do While bSuccess

                            currentHE = chain(iLoop)
                            ' When the triangle across the cursor edge belongs to this region, it
                            ' is absorbed. The cursor edge is replaced by that triangle's other
                            ' two half-edges, nextHE.nextHE and then nextHE.nextHE.nextHE, which
                            ' keeps the chain's orientation.
                            If currentHE.twinHE.triangle.inDA = id Then
                                nextHE = chain(iLoop).twinHE
                                _currentTri = nextHE.triangle
                                If _currentTri.inDA = id Then

                                    ' When an inserted edge is the twin of the chain neighbour on
                                    ' that side, both become interior, so the neighbour is removed
                                    ' and only the other edge stays. For example, with chain
                                    ' [a,b,c], the cursor on c and b's twin equal to
                                    ' nextHE.nextHE, c becomes nextHE.nextHE.nextHE and b is
                                    ' dropped, leaving two edges with the cursor moved back to 1.
                                    If iLoop > 0 Then
                                        If chain(iLoop - 1).twinHE Is nextHE.nextHE Then
                                            chain(iLoop) = nextHE.nextHE.nextHE
                                            chain.RemoveAt(iLoop - 1)
                                            iLoop = iLoop - 1
                                        Else
                                            chain(iLoop) = nextHE.nextHE
                                            ' At the last position the following neighbour is
                                            ' chain(0), so the check wraps around. Removing
                                            ' chain(0) shifts every element left, which is why the
                                            ' cursor also moves back by one.
                                            If iLoop = chain.Count - 1 Then
                                                adjacentHE = chain(0)
                                                If nextHE.nextHE.nextHE.twinHE Is adjacentHE Then
                                                    chain.Remove(adjacentHE)
                                                    iLoop = iLoop - 1
                                                Else
                                                    iLoop = iLoop + 1
                                                    chain.Insert(iLoop, nextHE.nextHE.nextHE)
                                                End If
                                            Else
                                                adjacentHE = chain(iLoop + 1)
                                                If nextHE.nextHE.nextHE.twinHE Is adjacentHE Then
                                                    chain.Remove(adjacentHE)
                                                Else
                                                    iLoop = iLoop + 1
                                                    chain.Insert(iLoop, nextHE.nextHE.nextHE)
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' At position 0 the preceding neighbour is the last
                                        ' element, so it is checked in place of chain(iLoop - 1).
                                        If chain(chain.Count - 1).twinHE Is nextHE.nextHE Then
                                            chain(iLoop) = nextHE.nextHE.nextHE
                                            chain.RemoveAt(chain.Count - 1)
                                        Else
                                            chain(iLoop) = nextHE.nextHE
                                            If iLoop = chain.Count - 1 Then
                                                adjacentHE = chain(0)
                                                If nextHE.nextHE.nextHE.twinHE Is adjacentHE Then
                                                    chain.Remove(adjacentHE)
                                                    iLoop = iLoop - 1
                                                Else
                                                    iLoop = iLoop + 1
                                                    chain.Insert(iLoop, nextHE.nextHE.nextHE)
                                                End If
                                            Else
                                                adjacentHE = chain(iLoop + 1)
                                                If nextHE.nextHE.nextHE.twinHE Is adjacentHE Then
                                                    chain.Remove(adjacentHE)
                                                Else
                                                    iLoop = iLoop + 1
                                                    chain.Insert(iLoop, nextHE.nextHE.nextHE)
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Any growth resets j, so the loop stops only after more than
                                    ' chain.Count steps in a row find no triangle of this region
                                    ' across the cursor edge.
                                    j = 0
                                    _currentTri.inDA = -2
                                Else
                                    If iLoop = chain.Count - 1 Then
                                        iLoop = 0
                                    Else
                                        iLoop = iLoop + 1
                                    End If

                                End If

                            Else
                                If iLoop = chain.Count - 1 Then
                                    iLoop = 0
                                Else
                                    iLoop = iLoop + 1
                                End If
                                j = j + 1

                            End If

                            If j > chain.Count Then
                                bSuccess = False


                            End If
                        Loop

                        ' Stamping the finished chain with the region id lets the split below
                        ' recognise edges whose twin is also on this chain. Such edges are the
                        ' ones left in both directions where growth met the chain at positions
                        ' that were not neighbours.
                        For Each currentHE In chain
                            currentHE.edgeType = id
                        Next

                        Dim newChain As New List(Of clsHEdge)
                        Dim subChains As New Dictionary(Of Integer, List(Of clsHEdge))
                        Dim bStarted As Boolean = False

                        ' The chain is consumed from its start into runs of edges whose twin is
                        ' not on the chain. A run ends at a twinned edge and is stored under the
                        ' target vertex of its last edge, while e0 keeps the first edge for the
                        ' final join.
                        If chain.Count > 0 Then
                            Dim e0 As clsHEdge = chain(0)

                            Do While chain.Count > 0

                                currentHE = chain(0)
                                ' This parses as (twinHE.edgeType = id) = False, meaning the twin
                                ' is not on this region's chain.
                                If currentHE.twinHE.edgeType = id = False Then
                                    If bStarted Then
                                        newChain.Add(currentHE)
                                    Else
                                        ' twinHE.TargetVertex is the vertex this edge starts from,
                                        ' so a stored run that ends there is taken back and
                                        ' extended instead of a new run being started.
                                        If subChains.ContainsKey(currentHE.twinHE.TargetVertex) Then
                                            newChain = subChains(currentHE.twinHE.TargetVertex)
                                            subChains.Remove(currentHE.twinHE.TargetVertex)
                                            newChain.Add(currentHE)
                                            bStarted = True
                                        Else

                                            newChain = New List(Of clsHEdge)
                                            newChain.Add(currentHE)
                                            bStarted = True
                                        End If
                                    End If
                                    chain.RemoveAt(0)
                                Else
                                    If bStarted Then
                                        ' Dictionary.Add throws if another run already ends at the
                                        ' same vertex; that leads to the Catch and a return of
                                        ' -99.
                                        subChains.Add(newChain(newChain.Count - 1).TargetVertex, newChain)
                                        newChain = New List(Of clsHEdge)
                                        bStarted = False
                                    End If
                                    chain.RemoveAt(0)
                                End If
                            Loop

                            ' A last run that ends where the first run starts is joined in front
                            ' of it. If it ends where another stored run already ends, it is only
                            ' printed to the debug output and not written.
                            If newChain.Count > 0 Then
                                If JoinedToFirstRun(subChains, newChain, e0) Then
                                    ' The last run now leads the first run.
                                ElseIf subChains.ContainsKey(newChain(newChain.Count - 1).TargetVertex) Then
                                    Debug.Print("this one has to be a hole" & CStr(newChain(newChain.Count - 1).TargetVertex))
                                    Debug.Print(CStr(_vList(newChain(newChain.Count - 1).TargetVertex - 1).X) & " " & CStr(_vList(newChain(newChain.Count - 1).TargetVertex - 1).Y))
                                Else
                                    subChains.Add(newChain(newChain.Count - 1).TargetVertex, newChain)

                                End If

                            End If
                        End If


                        ' Being declared inside the loop body, these values are reset for each
                        ' exported region.
                        Dim iStar As Integer = 0
                        Dim iHole As Integer
                        Dim startV As clsVertex = Nothing
                        Dim bFirst As Boolean = False
                        Dim vCount As Integer = 0
                        ' Keys are 1-based vertex indices into _vList. With several runs, iStar
                        ' starts at the first key and moves to any other run for which
                        ' ContainsPoint reports the current run's end vertex, repeating until no
                        ' other run does.
                        If subChains.Count > 1 Then

                            For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In subChains
                                iStar = kvp.Key
                                Do While bFirst = False
                                    startV = _vList(iStar - 1)
                                    bFirst = True

                                    For Each kvp2 As KeyValuePair(Of Integer, List(Of clsHEdge)) In subChains
                                        If kvp2.Key <> iStar Then

                                            newChain = kvp2.Value
                                            If ContainsPoint(startV, newChain) Then
                                                iStar = kvp2.Key
                                                bFirst = False
                                                Exit For

                                            End If

                                        End If
                                    Next
                                Loop

                                ' bFirst is never reset, so only the first key of the outer loop
                                ' is ever tried; this exit ends the search there.
                                If bFirst Then

                                    Exit For
                                End If
                            Next

                        End If


                        ' Each run contributes its edge count in coordinate pairs plus one
                        ' separator pair, and one more pair ends the region; runs of 5 and 3 edges
                        ' give 6 + 4 + 1 = 11.
                        For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In subChains
                            newChain = kvp.Value
                            vCount = vCount + (newChain.Count + 1)
                        Next

                        vCount = vCount + 1
                        binWriter.Write(vCount)

                        ' The iStar run is written first. With a single run iStar stays 0, which
                        ' matches no key, so that run is written by the next loop.
                        If subChains.Count > 1 Then
                            newChain = subChains(iStar)



                            For iHole = 0 To newChain.Count - 1
                                ' Each edge writes the X and Y of its target vertex, so a run's
                                ' points follow the chain order.
                                binWriter.Write(_vList(newChain(iHole).TargetVertex - 1).X)
                                binWriter.Write(_vList(newChain(iHole).TargetVertex - 1).Y)
                            Next
                            ' A pair of _dZero values separates one run from the next.
                            binWriter.Write(_dZero)
                            binWriter.Write(_dZero)

                        End If
                        For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In subChains
                            If kvp.Key <> iStar Then
                                newChain = kvp.Value
                                For iHole = 0 To newChain.Count - 1
                                    binWriter.Write(_vList(newChain(iHole).TargetVertex - 1).X)
                                    binWriter.Write(_vList(newChain(iHole).TargetVertex - 1).Y)
                                Next
                                binWriter.Write(_dZero)
                                binWriter.Write(_dZero)
                            End If

                        Next

                        ' A final pair of _dZero values closes the region's point list.
                        binWriter.Write(_dZero)
                        binWriter.Write(_dZero)

                        ' iEdge counts the regions written and becomes the negated return value.
                        iEdge = iEdge + 1
                    End If
                End If
                jValue = jValue + 1
            Next

            If bContinue Then
                If _frm.cancelPressed Then
                    App.DialogHelper.ShowMessage("terminating the process", "", False)
                    binWriter.Close()
                    Return -101
                Else
                    _frm.updateProgress("cleaning the International Boundary Vertices", "", 5)
                End If
            End If


            ' Labels are collapsed: triangles from the phase 1 fill get 0, and every other
            ' triangle gets 1, including exported ones now at -2.
            For i = 0 To _tList.Count - 1
                If _tList(i).inDA = -1 Then
                    _tList(i).inDA = 0
                Else
                    _tList(i).inDA = 1
                End If
            Next


            If bContinue Then
                _frm.Hide()
            End If
            binWriter.Close()
            Return -iEdge

        Catch ex As Exception
            ' The writer is closed only if it was opened; any exception shows its message with the
            ' footer and returns -99.
            If Not binWriter Is Nothing Then
                binWriter.Close()
            End If
            App.DialogHelper.ShowMessage("can't delete feature class" & ex.Message & App.NativeMethods.GetMessageFooter(), "", False)
            Return -99
        End Try
    End Function


#End Region

End Class
End Namespace
