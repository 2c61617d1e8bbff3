' Tags the triangles of the triangulation through their inDA value and the edgeType of their
' half-edges, merges neighbouring tagged triangles into groups, and writes each group's outline as
' runs of vertex coordinates to a binary file. ExportTriangles makes a fixed sequence of passes
' over _tList: two flood fills that set inDA, two passes that absorb triangles lying against typed
' edges, a boundary walk that grows each group and splits its outline into runs, and a last pass
' that normalises tags and edge types. Each pass reads the inDA and edgeType values left by the
' passes before it, so their order matters. The result is minus the number of groups written,
' 1000001 on cancel, or 1000099 after an exception.
Imports System.Math
Imports System.IO

Namespace JalneVik
    Partial Public Class Tin

        ''' <summary>
        ''' theFrm may be Nothing, which turns off both the progress steps and the cancel checks.
        ''' inDABreakLength is the strict upper bound on edge length in the absorption pass. Vertex
        ''' numbers in half-edges are one higher than their index in _vList, as the TargetVertex - 1
        ''' lookups show.
        ''' </summary>
        Friend Function ExportTriangles(ByVal theShapeFileFullName As String,
                                        ByVal inDABreakLength As Double,
                                        ByRef theFrm As frmRun) As Integer
            ' FileMode.Create empties an existing file. The file is opened before the Try, so an
            ' exception from opening it reaches the caller instead of the error dialog below.
            Dim fs As BinaryWriter = New BinaryWriter(File.Open(theShapeFileFullName, FileMode.Create))
            ' Used as a FIFO queue by the second flood fill: the head is processed, new neighbours
            ' are appended, then the head is removed.
            Dim dueList As New List(Of clsTriangle)
            Dim bAddedEdge As Boolean = False
            Dim t As clsTriangle = Nothing
            Dim t2 As clsTriangle = Nothing
            Dim bProgress As Boolean = False
            Dim triExtractCount As Integer = 0
            Dim hE As clsHEdge
            Dim v1 As clsVertex
            Dim tempList As List(Of clsTriangle)
            Dim triInTriList As KeyValuePair(Of Integer, List(Of clsHEdge))
            Dim tList As Dictionary(Of Integer, List(Of clsHEdge))
            Dim bInSegment As Boolean
            Dim bFound As Boolean
            Dim v2 As clsVertex
            Dim m As Integer
            Dim n As Integer
            Dim mark As Integer
            Dim mark2 As Integer
            Dim itm As KeyValuePair(Of Integer, List(Of clsHEdge))
            Dim itm2 As KeyValuePair(Of Integer, List(Of clsHEdge))
            Dim itm3 As KeyValuePair(Of Integer, List(Of clsHEdge))
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim iWS As Integer
            Dim iC As Integer
            Dim tri As clsTriangle
            Try
                If Not theFrm Is Nothing Then
                    bProgress = True
                End If
                If bProgress = True Then
                    ' Starts a five-step progress display; the updateProgress calls after each
                    ' pass move it to steps 2 through 5.
                    theFrm.initStep(App.ResourceLoader.GetString(196882), App.ResourceLoader.GetString(69018), 1, 5, 1)
                    theFrm.Show()
                    Application.DoEvents()
                End If

                triExtractCount = 0
                ' clear inDA
                For j = 0 To _tList.Count - 1
                    ' Every later test treats inDA = 0 as untouched, so tags from an earlier
                    ' export must be cleared before any flood fill runs.
                    _tList(j).inDA = 0
                Next
                '------------------ Deal with Region Boundaries--------------------
                tempList = New List(Of clsTriangle)
                ' Identify and tag all of the triangles along the region boundary
                v1 = _vList(1)
                ' The fill is seeded with the triangle of the edge of _vList(1). That seed is
                ' tagged -1 without the type-2 test that its neighbours must pass.
                t = v1.Edge.triangle
                tempList.Add(t)
                t.inDA = -1
                ' tempList is a FIFO queue. A neighbour joins only if the twin exists, the twin
                ' half-edge has type 0, the neighbour is still 0, and none of its three edges has
                ' type 2. Triangles touching a type-2 edge therefore stop the fill and keep inDA
                ' 0.
                Do While tempList.Count > 0
                    If Not t.Edge.twinHE Is Nothing Then
                        ' VB's And evaluates both operands, so the null test on the twin has to
                        ' sit in the outer If, before the twin's triangle is read.
                        If t.Edge.twinHE.edgeType = 0 And t.Edge.twinHE.triangle.inDA = 0 Then
                            t2 = t.Edge.twinHE.triangle
                            ' The empty Then branch rejects the neighbour; only the Else branch
                            ' tags and enqueues it.
                            If t2.Edge.edgeType = 2 Or t2.Edge.nextHE.edgeType = 2 Or t2.Edge.nextHE.nextHE.edgeType = 2 Then
                            Else
                                t.Edge.twinHE.triangle.inDA = -1
                                tempList.Add(t.Edge.twinHE.triangle)
                            End If
                        End If
                    End If
                    If Not t.Edge.nextHE.twinHE Is Nothing Then
                        If t.Edge.nextHE.twinHE.edgeType = 0 And t.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                            t2 = t.Edge.nextHE.twinHE.triangle
                            If t2.Edge.edgeType = 2 Or t2.Edge.nextHE.edgeType = 2 Or t2.Edge.nextHE.nextHE.edgeType = 2 Then
                            Else
                                t.Edge.nextHE.twinHE.triangle.inDA = -1
                                tempList.Add(t.Edge.nextHE.twinHE.triangle)
                            End If
                        End If
                    End If
                    If Not t.Edge.nextHE.nextHE.twinHE Is Nothing Then
                        If t.Edge.nextHE.nextHE.twinHE.edgeType = 0 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                            t2 = t.Edge.nextHE.nextHE.twinHE.triangle
                            If t2.Edge.edgeType = 2 Or t2.Edge.nextHE.edgeType = 2 Or t2.Edge.nextHE.nextHE.edgeType = 2 Then
                            Else
                                t.Edge.nextHE.nextHE.twinHE.triangle.inDA = -1
                                tempList.Add(t.Edge.nextHE.nextHE.twinHE.triangle)
                            End If
                        End If
                    End If

                    ' The head is dropped only after its three neighbours are queued. t moves on
                    ' only while the queue is not empty, which ends the loop.
                    tempList.RemoveAt(0)
                    If tempList.Count > 0 Then
                        t = tempList(0)
                    End If
                Loop

                ' Second flood fill. Seeds are triangles with all three vertex numbers above
                ' _initNum, at least one edge with a positive type, and inDA still 0. Each seed
                ' spreads through its own type-0 edges and tags every reached triangle 1.
                ' Triangles tagged -1 above are never entered because they are not 0.
                For j = 0 To _tList.Count - 1
                    If _tList(j).Edge.TargetVertex > _initNum And _tList(j).Edge.nextHE.TargetVertex > _initNum And _tList(j).Edge.nextHE.nextHE.TargetVertex > _initNum Then
                        If _tList(j).Edge.edgeType > 0 Or _tList(j).Edge.nextHE.edgeType > 0 Or _tList(j).Edge.nextHE.nextHE.edgeType > 0 Then
                            t = _tList(j)
                            If t.inDA = 0 Then
                                dueList.Add(t)
                                t2 = t
                                t.inDA = 1
                                bAddedEdge = True
                                Do While bAddedEdge
                                    ' Only the triangle's own edge type is tested before the
                                    ' twin's triangle is read. Every type-0 edge reached here must
                                    ' therefore have a twin.
                                    If t.Edge.edgeType = 0 And t.Edge.twinHE.triangle.inDA = 0 Then
                                        t.Edge.twinHE.triangle.inDA = 1
                                        dueList.Add(t.Edge.twinHE.triangle)
                                    End If
                                    If t.Edge.nextHE.edgeType = 0 And t.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                                        t.Edge.nextHE.twinHE.triangle.inDA = 1
                                        dueList.Add(t.Edge.nextHE.twinHE.triangle)
                                    End If
                                    If t.Edge.nextHE.nextHE.edgeType = 0 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                        t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 1
                                        dueList.Add(t.Edge.nextHE.nextHE.twinHE.triangle)
                                    End If

                                    ' dueList is drained completely for each seed. When it
                                    ' empties, bAddedEdge ends the fill and the outer For looks
                                    ' for the next seed.
                                    dueList.RemoveAt(0)
                                    If dueList.Count > 0 Then
                                        t = dueList(0)
                                    Else
                                        bAddedEdge = False
                                    End If
                                Loop
                            End If
                        End If
                    End If
                Next
                ' The -1 tags served only as a barrier for the second fill. Setting them back to 0
                ' makes those triangles candidates for the absorption pass.
                For j = 0 To _tList.Count - 1
                    If _tList(j).inDA = -1 Then
                        _tList(j).inDA = 0
                    End If
                Next
                If bProgress = True Then
                    If theFrm.cancelPressed Then
                        Dim rsl As Boolean = App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(65830), App.ResourceLoader.GetString(196929), False)
                        ' Cancelling closes the created file as it stands and returns 1000001,
                        ' with triangle tags left as they are at this point.
                        fs.Close()
                        Return 1000001
                    End If
                    theFrm.updateProgress(App.ResourceLoader.GetString(196966), "", 2)
                End If

                '---------- Hide the triangles within the barriers from the shapefile -------------------
                t = Nothing
                ' Absorption pass over untagged interior triangles. iWS counts edges whose twin
                ' has a positive type. Edge types changed here are seen by triangles later in
                ' _tList during the same loop, so the outcome follows the list order.
                For i = 0 To _tList.Count - 1
                    If _tList(i).Edge.TargetVertex > _initNum And _tList(i).Edge.nextHE.TargetVertex > _initNum And _tList(i).Edge.nextHE.nextHE.TargetVertex > _initNum Then
                        If _tList(i).inDA = 0 Then
                            t = _tList(i)

                            iWS = 0

                            If t.Edge.twinHE.edgeType > 0 Or t.Edge.nextHE.twinHE.edgeType > 0 Or t.Edge.nextHE.nextHE.twinHE.edgeType > 0 Then
                                If t.Edge.twinHE.edgeType > 0 Then iWS = iWS + 1
                                If t.Edge.nextHE.twinHE.edgeType > 0 Then iWS = iWS + 1
                                If t.Edge.nextHE.nextHE.twinHE.edgeType > 0 Then iWS = iWS + 1
                                ' A triangle closed in on all three sides is tagged 2 and all six
                                ' half-edges are cleared, so it merges with its neighbours when
                                ' groups are built.
                                If iWS = 3 Then
                                    t.inDA = 2
                                    t.Edge.edgeType = 0
                                    t.Edge.nextHE.edgeType = 0
                                    t.Edge.nextHE.nextHE.edgeType = 0
                                    t.Edge.twinHE.edgeType = 0
                                    t.Edge.nextHE.twinHE.edgeType = 0
                                    t.Edge.nextHE.nextHE.twinHE.edgeType = 0


                                ElseIf iWS = 2 Then

                                    ' With two closed sides, only the open edge (twin type 0) is
                                    ' measured. With threshold 10, an open edge of 7 is absorbed:
                                    ' the triangle is tagged 2, that edge takes type 2 as the new
                                    ' outline, and the other edges and their twins are cleared. An
                                    ' edge of 10 or more leaves it unchanged.
                                    If t.Edge.twinHE.edgeType = 0 Then
                                        Dim d1 As Double = t.Edge.edgeLength(_vList)
                                        If d1 < inDABreakLength Then
                                            t.inDA = 2
                                            t.Edge.edgeType = 2
                                            t.Edge.nextHE.edgeType = 0
                                            t.Edge.nextHE.nextHE.edgeType = 0
                                            t.Edge.nextHE.twinHE.edgeType = 0
                                            t.Edge.nextHE.nextHE.twinHE.edgeType = 0
                                        End If
                                    ElseIf t.Edge.nextHE.twinHE.edgeType = 0 Then
                                        Dim d2 As Double = t.Edge.nextHE.edgeLength(_vList)
                                        If d2 < inDABreakLength Then
                                            t.inDA = 2
                                            t.Edge.nextHE.edgeType = 2
                                            t.Edge.edgeType = 0
                                            t.Edge.nextHE.nextHE.edgeType = 0
                                            t.Edge.twinHE.edgeType = 0
                                            t.Edge.nextHE.nextHE.twinHE.edgeType = 0
                                        End If
                                    ElseIf t.Edge.nextHE.nextHE.twinHE.edgeType = 0 Then
                                        Dim d3 As Double = t.Edge.nextHE.nextHE.edgeLength(_vList)
                                        If d3 < inDABreakLength Then
                                            t.inDA = 2
                                            t.Edge.nextHE.nextHE.edgeType = 2
                                            t.Edge.edgeType = 0
                                            t.Edge.nextHE.edgeType = 0
                                            t.Edge.twinHE.edgeType = 0
                                            t.Edge.nextHE.twinHE.edgeType = 0
                                        End If
                                    End If


                                ElseIf iWS = 1 Then
                                    'compare the distance of part of three edges, whether hide is based on the criteria. 
                                    If t.Edge.twinHE.edgeType > 0 And t.Edge.nextHE.twinHE.edgeType = 0 And t.Edge.nextHE.nextHE.twinHE.edgeType = 0 Then
                                        ' With one closed side, the longer of the two open edges
                                        ' must be shorter than the threshold. For lengths 3 and 4
                                        ' and a threshold of 5, Max gives 4 < 5, so it is
                                        ' absorbed. For 3 and 6 it is not. Only the closed edge's
                                        ' twin is cleared; the triangle's own edge on that side
                                        ' keeps its type.
                                        Dim d4 As Double = t.Edge.nextHE.edgeLength(_vList)
                                        Dim d5 As Double = t.Edge.nextHE.nextHE.edgeLength(_vList)
                                        Dim d6 As Double = Max(d4, d5)
                                        If d6 < inDABreakLength Then
                                            t.Edge.nextHE.edgeType = 2
                                            t.Edge.nextHE.nextHE.edgeType = 2
                                            t.Edge.twinHE.edgeType = 0
                                            t.inDA = 2
                                        End If
                                    ElseIf t.Edge.twinHE.edgeType = 0 And t.Edge.nextHE.twinHE.edgeType > 0 And t.Edge.nextHE.nextHE.twinHE.edgeType = 0 Then
                                        Dim d7 As Double = t.Edge.edgeLength(_vList)
                                        Dim d8 As Double = t.Edge.nextHE.nextHE.edgeLength(_vList)
                                        Dim d9 As Double = Max(d7, d8)
                                        If d9 < inDABreakLength Then
                                            t.Edge.edgeType = 2
                                            t.Edge.nextHE.nextHE.edgeType = 2
                                            t.Edge.nextHE.twinHE.edgeType = 0
                                            t.inDA = 2
                                        End If
                                    ElseIf t.Edge.twinHE.edgeType = 0 And t.Edge.nextHE.twinHE.edgeType = 0 And t.Edge.nextHE.nextHE.twinHE.edgeType > 0 Then
                                        Dim d10 As Double = t.Edge.edgeLength(_vList)
                                        Dim d11 As Double = t.Edge.nextHE.edgeLength(_vList)
                                        Dim d12 As Double = Max(d10, d11)
                                        If d12 < inDABreakLength Then
                                            t.Edge.edgeType = 2
                                            t.Edge.nextHE.edgeType = 2
                                            t.Edge.nextHE.nextHE.twinHE.edgeType = 0
                                            t.inDA = 2
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                If bProgress = True Then
                    If theFrm.cancelPressed Then
                        Dim rsl As Boolean = App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(65830), App.ResourceLoader.GetString(196929), False)
                        fs.Close()
                        Return 1000001
                    End If
                    theFrm.updateProgress(App.ResourceLoader.GetString(197013), "", 3)
                End If

                '-------------------------------------------             
                For i = 0 To _tList.Count - 1
                    ' Third pass. Untagged triangles are tested again because the previous pass
                    ' may have typed twins after their turn had passed. Triangles tagged 2 may be
                    ' released again here.
                    If _tList(i).Edge.TargetVertex > _initNum And _tList(i).Edge.nextHE.TargetVertex > _initNum And _tList(i).Edge.nextHE.nextHE.TargetVertex > _initNum Then
                        If _tList(i).inDA = 0 Then
                            t = _tList(i)
                            ' Unlike iWS = 3 above, only the three twins are cleared here and the
                            ' triangle's own edge types are kept.
                            If t.Edge.twinHE.edgeType > 0 And t.Edge.nextHE.twinHE.edgeType > 0 And t.Edge.nextHE.nextHE.twinHE.edgeType > 0 Then
                                t.inDA = 2
                                t.Edge.twinHE.edgeType = 0
                                t.Edge.nextHE.twinHE.edgeType = 0
                                t.Edge.nextHE.nextHE.twinHE.edgeType = 0
                            End If
                        ElseIf _tList(i).inDA = 2 Then
                            ' A triangle tagged 2 whose neighbours are all 0 or 1, with one or two
                            ' of them 1, goes back to 0. The twins of edges facing 1-neighbours
                            ' become type 2, and its own edges facing 0-neighbours are cleared.
                            ' For neighbours (1,0,0), the first twin becomes 2 and edges two and
                            ' three become 0. Any other mix, including a neighbour tagged 2,
                            ' leaves it tagged.
                            t = _tList(i)
                            If t.Edge.twinHE.triangle.inDA = 1 And t.Edge.nextHE.twinHE.triangle.inDA = 0 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                t.inDA = 0
                                t.Edge.twinHE.edgeType = 2
                                t.Edge.nextHE.edgeType = 0
                                t.Edge.nextHE.nextHE.edgeType = 0
                            ElseIf t.Edge.twinHE.triangle.inDA = 0 And t.Edge.nextHE.twinHE.triangle.inDA = 1 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                t.inDA = 0
                                t.Edge.nextHE.twinHE.edgeType = 2
                                t.Edge.edgeType = 0
                                t.Edge.nextHE.nextHE.edgeType = 0
                            ElseIf t.Edge.twinHE.triangle.inDA = 0 And t.Edge.nextHE.twinHE.triangle.inDA = 0 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 1 Then
                                t.inDA = 0
                                t.Edge.nextHE.nextHE.twinHE.edgeType = 2
                                t.Edge.edgeType = 0
                                t.Edge.nextHE.edgeType = 0

                            ElseIf t.Edge.twinHE.triangle.inDA = 1 And t.Edge.nextHE.twinHE.triangle.inDA = 1 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                t.inDA = 0
                                t.Edge.twinHE.edgeType = 2
                                t.Edge.nextHE.twinHE.edgeType = 2
                                t.Edge.nextHE.nextHE.edgeType = 0
                            ElseIf t.Edge.twinHE.triangle.inDA = 0 And t.Edge.nextHE.twinHE.triangle.inDA = 1 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 1 Then
                                t.inDA = 0
                                t.Edge.edgeType = 0
                                t.Edge.nextHE.twinHE.edgeType = 2
                                t.Edge.nextHE.nextHE.twinHE.edgeType = 2
                            ElseIf t.Edge.twinHE.triangle.inDA = 1 And t.Edge.nextHE.twinHE.triangle.inDA = 0 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 1 Then
                                t.inDA = 0
                                t.Edge.nextHE.edgeType = 0
                                t.Edge.twinHE.edgeType = 2
                                t.Edge.nextHE.nextHE.twinHE.edgeType = 2
                            End If

                        End If
                    End If
                Next

                If bProgress = True Then
                    If theFrm.cancelPressed Then
                        App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(65830), App.ResourceLoader.GetString(196929), False)
                        fs.Close()
                        ' Same cancel path as after the earlier passes, returning 1000001 with the
                        ' file closed.
                        Return 1000001
                    End If
                    theFrm.updateProgress(App.ResourceLoader.GetString(197060), "", 4)
                End If

                ' group triangles
                Dim triangleIDList As New List(Of clsHEdge)
                Dim edgeID As clsHEdge = Nothing
                Dim nextEdgeID As clsHEdge = Nothing
                Dim previousEdgeID As clsHEdge = Nothing
                Dim startEdgeID As clsHEdge = Nothing
                bAddedEdge = False

                ' Grouping pass. Each interior triangle still tagged 1 or 2 seeds a group.
                ' triangleIDList holds the group's outer half-edges as a cycle, starting with the
                ' seed's three edges. The walk starts at the last slot, iC = 2.
                For i = 0 To _tList.Count - 1
                    If _tList(i).Edge.TargetVertex > _initNum And _tList(i).Edge.nextHE.TargetVertex > _initNum And _tList(i).Edge.nextHE.nextHE.TargetVertex > _initNum Then
                        If _tList(i).inDA > 0 Then

                            t = _tList(i)
                            ' the neighbouring valid triangles   
                            triangleIDList = New List(Of clsHEdge)
                            triangleIDList.Add(t.Edge)
                            triangleIDList.Add(t.Edge.nextHE)
                            triangleIDList.Add(t.Edge.nextHE.nextHE)
                            iC = 2

                            ' -2 marks a triangle as already in a group, so neither the walk nor
                            ' the outer For takes it again.
                            t.inDA = -2
                            bAddedEdge = True
                        End If

                        ' bAddedEdge is True here only when this iteration started a group,
                        ' because each finished walk leaves it False.
                        If bAddedEdge = True Then

                            ' iWS counts consecutive outline edges examined without growth. Once
                            ' it exceeds the cycle length, a full lap found nothing to absorb and
                            ' the walk stops.
                            iWS = 0
                            Do While bAddedEdge = True
                                edgeID = triangleIDList(iC)
                                ' The triangle across outline edge iC joins the group when its
                                ' inDA is positive. Its two other half-edges then take the place
                                ' of the shared edge in the cycle.
                                If edgeID.twinHE.triangle.inDA > 0 Then
                                    startEdgeID = triangleIDList(iC).twinHE
                                    t = startEdgeID.triangle
                                    If t.inDA > 0 Then
                                        ' The neighbouring triangle is also valid
                                        If iC > 0 Then
                                            ' If the neighbour's first other edge is the twin of
                                            ' the previous outline edge, that edge is now interior
                                            ' too. Slot iC takes the neighbour's last edge, the
                                            ' previous slot is removed, and iC steps back so it
                                            ' still points at the replaced element.
                                            If triangleIDList(iC - 1).twinHE Is startEdgeID.nextHE Then
                                                ' Overlap with the last element, connect the last element to the third next element
                                                triangleIDList(iC) = startEdgeID.nextHE.nextHE
                                                triangleIDList.RemoveAt(iC - 1)
                                                iC = iC - 1
                                            Else
                                                ' Otherwise nextHE fills slot iC. The neighbour's
                                                ' last edge then either cancels against the
                                                ' following outline edge, which is removed, or is
                                                ' inserted after iC, and iC moves onto it.
                                                triangleIDList(iC) = startEdgeID.nextHE
                                                ' When iC is the last slot, the following edge in
                                                ' the cycle is element 0. Removing it shifts every
                                                ' element left by one, which is why iC is
                                                ' decremented.
                                                If iC = triangleIDList.Count - 1 Then
                                                    nextEdgeID = triangleIDList(0)
                                                    If startEdgeID.nextHE.nextHE.twinHE Is nextEdgeID Then
                                                        Dim rsl2 As Boolean = triangleIDList.Remove(nextEdgeID)
                                                        iC = iC - 1
                                                    Else
                                                        iC = iC + 1
                                                        triangleIDList.Insert(iC, startEdgeID.nextHE.nextHE)
                                                    End If
                                                Else
                                                    ' For a middle slot the following edge is at iC + 1,
                                                    ' and removing it does not shift iC.
                                                    nextEdgeID = triangleIDList(iC + 1)
                                                    If startEdgeID.nextHE.nextHE.twinHE Is nextEdgeID Then
                                                        triangleIDList.Remove(nextEdgeID)
                                                    Else
                                                        iC = iC + 1
                                                        triangleIDList.Insert(iC, startEdgeID.nextHE.nextHE)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' At slot 0 the previous edge in the cycle is the last
                                            ' element. Removing that element leaves index 0 in
                                            ' place, so iC needs no adjustment.
                                            If triangleIDList(triangleIDList.Count - 1).twinHE Is startEdgeID.nextHE Then
                                                triangleIDList(iC) = startEdgeID.nextHE.nextHE
                                                triangleIDList.RemoveAt(triangleIDList.Count - 1)
                                            Else
                                                triangleIDList(iC) = startEdgeID.nextHE
                                                If iC = triangleIDList.Count - 1 Then
                                                    nextEdgeID = triangleIDList(0)
                                                    If startEdgeID.nextHE.nextHE.twinHE Is nextEdgeID Then
                                                        triangleIDList.Remove(nextEdgeID)
                                                        iC = iC - 1
                                                    Else
                                                        iC = iC + 1
                                                        triangleIDList.Insert(iC, startEdgeID.nextHE.nextHE)
                                                    End If
                                                Else
                                                    nextEdgeID = triangleIDList(iC + 1)
                                                    If startEdgeID.nextHE.nextHE.twinHE Is nextEdgeID Then
                                                        triangleIDList.Remove(nextEdgeID)
                                                    Else
                                                        iC = iC + 1
                                                        triangleIDList.Insert(iC, startEdgeID.nextHE.nextHE)
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' Any growth restarts the lap count, and the absorbed
                                        ' triangle is tagged -2.
                                        iWS = 0
                                        t.inDA = -2
                                    Else
                                        If iC = triangleIDList.Count - 1 Then
                                            iC = 0
                                        Else
                                            iC = iC + 1
                                        End If
                                    End If
                                Else
                                    ' A neighbour that cannot join moves the walk one step around
                                    ' the cycle and adds to the lap count.
                                    If iC = triangleIDList.Count - 1 Then
                                        iC = 0
                                    Else
                                        iC = iC + 1
                                    End If
                                    iWS = iWS + 1
                                End If
                                If iWS > triangleIDList.Count Then
                                    bAddedEdge = False
                                End If
                            Loop

                            For k = 0 To triangleIDList.Count - 1
                                edgeID = triangleIDList(k)
                                ' Every edge left on the final outline takes type 2. This also
                                ' lets the run splitting below detect half-edge pairs that both
                                ' lie on this outline.
                                edgeID.edgeType = 2
                            Next

                            ' the triangle group is found.
                            Dim sList As New List(Of clsHEdge)
                            ' tList maps the vertex number where a run ends to that run's list of
                            ' half-edges.
                            tList = New Dictionary(Of Integer, List(Of clsHEdge))
                            bInSegment = False
                            If triangleIDList.Count > 0 Then
                                Dim e0 As clsHEdge = triangleIDList(0)
                                Do While triangleIDList.Count > 0
                                    edgeID = triangleIDList(0)
                                    If Not edgeID.twinHE.edgeType = 2 Then
                                        If bInSegment = True Then
                                            sList.Add(edgeID)
                                        ElseIf tList.ContainsKey(edgeID.twinHE.TargetVertex) Then
                                            sList = tList(edgeID.twinHE.TargetVertex)
                                            tList.Remove(edgeID.twinHE.TargetVertex)
                                            sList.Add(edgeID)
                                            bInSegment = True
                                        Else
                                            sList = New List(Of clsHEdge)
                                            sList.Add(edgeID)
                                            bInSegment = True
                                        End If
                                        triangleIDList.RemoveAt(0)
                                    Else
                                        If bInSegment = True Then
                                            ' Dictionary.Add throws on a duplicate end vertex. The
                                            ' exception is reported by the Catch below and the
                                            ' method returns 1000099.
                                            tList.Add(sList(sList.Count - 1).TargetVertex, sList)
                                            sList = New List(Of clsHEdge)
                                            bInSegment = False
                                        End If
                                        triangleIDList.RemoveAt(0)
                                    End If
                                Loop
                                If sList.Count > 0 Then
                                    ' A final chain that ends where the first chain starts is
                                    ' joined in front of it. A final chain whose end vertex is
                                    ' already a key is not stored.
                                    If JoinedToFirstRun(tList, sList, e0) Then
                                        ' The last run now leads the first run.
                                    ElseIf Not tList.ContainsKey(sList(sList.Count - 1).TargetVertex) Then
                                        tList.Add(sList(sList.Count - 1).TargetVertex, sList)
                                    End If
                                End If
                            End If

                            m = 0
                            v2 = Nothing
                            bFound = False
                            n = 0
                            ' With two or more runs, one run is chosen to be written first. With
                            ' one run or none, m stays 0.
                            If tList.Count > 1 Then
                                For Each triInTriList In tList
                                    m = triInTriList.Key
                                    ' v2 is the vertex whose number is key m. If ContainsPoint
                                    ' reports v2 for another run, m moves to that run's key and
                                    ' the test repeats. The loop stops at a run whose end vertex
                                    ' no other run reports. Only the first key seeds this search,
                                    ' because bFound exits the For.
                                    Do While Not bFound
                                        v2 = _vList(m - 1)
                                        bFound = True

                                        For Each itm In tList
                                            If Not itm.Key = m Then
                                                sList = itm.Value
                                                If ContainsPoint(v2, sList) = True Then
                                                    m = itm.Key
                                                    bFound = False
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Loop
                                    If bFound = True Then Exit For
                                Next
                            End If

                            For Each itm2 In tList
                                sList = itm2.Value
                                n = n + sList.Count + 1
                            Next

                            n = n + 1
                            ' The count is written first, through the BinaryWriter Integer
                            ' overload, ahead of the coordinates it describes.
                            fs.Write(n)
                            If tList.Count > 1 Then
                                ' The chosen run is written before all others. Each edge
                                ' contributes the coordinates of its target vertex.
                                sList = tList(m)
                                For mark = 0 To sList.Count - 1
                                    fs.Write(_vList(sList(mark).TargetVertex - 1).X)
                                    fs.Write(_vList(sList(mark).TargetVertex - 1).Y)
                                Next

                                fs.Write(_dZero)
                                fs.Write(_dZero)
                            End If

                            For Each itm3 In tList
                                ' With a single run, m is still 0, so that run is written here
                                ' unless its key equals 0.
                                If Not itm3.Key = m Then
                                    sList = itm3.Value
                                    For mark2 = 0 To sList.Count - 1
                                        fs.Write(_vList(sList(mark2).TargetVertex - 1).X)
                                        fs.Write(_vList(sList(mark2).TargetVertex - 1).Y)
                                    Next

                                    fs.Write(_dZero)
                                    fs.Write(_dZero)
                                End If
                            Next

                            ' A closing _dZero pair ends the group's record. triExtractCount
                            ' counts the groups written.
                            fs.Write(_dZero)
                            fs.Write(_dZero)
                            triExtractCount = triExtractCount + 1
                        End If
                    End If
                Next
                If bProgress = True Then
                    If theFrm.cancelPressed Then
                        Dim rsl As Boolean = App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(65830), App.ResourceLoader.GetString(196929), False)
                        fs.Close()
                        Return 1000001
                    End If
                    theFrm.updateProgress(App.ResourceLoader.GetString(197107), "", 5)
                End If

                For j = 0 To _tList.Count - 1
                    ' This filter uses vertex numbers above 4 rather than _initNum. Tags -2 and 2
                    ' from the grouping pass are set back to 1.
                    If _tList(j).Edge.TargetVertex > 4 And _tList(j).Edge.nextHE.TargetVertex > 4 And _tList(j).Edge.nextHE.nextHE.TargetVertex > 4 Then
                        If _tList(j).inDA < 0 Or _tList(j).inDA > 1 Then
                            _tList(j).inDA = 1
                        End If
                        ' On every triangle still tagged, any edge with a positive type becomes 2
                        ' on both of its half-edges.
                        If _tList(j).inDA > 0 Then
                            tri = _tList(j)

                            hE = tri.Edge
                            If hE.edgeType > 0 Then
                                hE.edgeType = 2
                                hE.twinHE.edgeType = 2
                            End If
                            If hE.nextHE.edgeType > 0 Then
                                hE.nextHE.edgeType = 2
                                hE.nextHE.twinHE.edgeType = 2
                            End If
                            If hE.nextHE.nextHE.edgeType > 0 Then
                                hE.nextHE.nextHE.edgeType = 2
                                hE.nextHE.nextHE.twinHE.edgeType = 2
                            End If
                        End If
                    End If
                Next
                If bProgress = True Then
                    theFrm.Hide()
                End If
                fs.Close()
                ' The count is negated so that success (0 or less) cannot be confused with the
                ' positive codes 1000001 and 1000099. When no group is found, the result is 0.
                Return -triExtractCount
            Catch ex As Exception
                ' The error text is shown, and the file is closed with whatever part of the output
                ' was already written.
                Dim rsl As Boolean = App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(62936) & ex.Message & App.NativeMethods.NewLine(), App.ResourceLoader.GetString(196929), False)
                fs.Close()
                Return 1000099
            End Try
        End Function

    End Class
End Namespace
