' Writes the boundaries of labelled regions of a triangulated mesh to a binary file, as rings of
' X/Y vertex coordinates. ExportBuiltPolygons makes four passes over _tList and uses each
' triangle's inDA field as shared state across them. The passes mark the part reachable from a
' seed triangle, label the remaining regions that touch a typed edge, trace and write each
' labelled region's boundary, and finally set inDA to 0 or 1. Boundary tracing also stamps region
' labels into the edgeType of boundary half-edges, so the mesh itself is changed. JoinedToFirstRun
' stitches a run that wrapped past the start of the walk back onto the first run.
Imports ESRI.ArcGIS.Geometry
Imports System.Math
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Interop
Imports System.Windows.Forms
Imports ESRI.ArcGIS.DataSourcesFile
Imports JalneVik.ELBETROReports
Imports System.Runtime.InteropServices
Imports App

Namespace JalneVik
Partial Public Class Tin

    ''' <summary>
    ''' Returns minus the number of regions written, so 0 means none. 1000001 means the user
    ''' cancelled in the progress form, and 1000099 means an exception was caught and shown. The
    ''' progress form o is optional; when it is Nothing, every progress and cancel step is skipped.
    ''' The output file at path e is created or truncated.
    ''' </summary>
    Friend Function ExportBuiltPolygons(ByVal e As String, ByRef o As frmRun) As Integer
        Dim q As Boolean = False 'needed if we pass the form
        Dim x As System.IO.BinaryWriter = Nothing
        Try
            x = New System.IO.BinaryWriter(System.IO.File.Open(e, System.IO.FileMode.Create))
            If Not o Is Nothing Then q = True
            If q Then o.initStep("Renumbering Vertices sequentially", "Creating level assignment dictionary", 1, 4, 1)
            If q Then o.Show()
            If q Then System.Windows.Forms.Application.DoEvents()
            ' inDA is reset to 0 on every triangle, so 0 means unvisited for both flood fills
            ' below.
            For vrbl As Integer = 0 To _tList.Count - 1
                _tList.Item(vrbl).inDA = 0
            Next vrbl
            Dim tQueue As New List(Of clsTriangle)
            Dim v1 As clsVertex
            Dim t As clsTriangle
            Dim he, li As Integer
            ' The first fill starts from the triangle of the half-edge held by the vertex at list
            ' index 1. Its triangles are left out of labelling and are set back to 0 in the last
            ' pass.
            v1 = _vList.Item(1)
            t = v1.Edge.triangle
            tQueue.Add(t)
            ' -1 marks triangles reachable from the start across type-0 edges. tQueue is a FIFO
            ' queue, and marking on enqueue keeps a triangle from being queued twice.
            t.inDA = -1
            ' t is always the queue head. Each of its three half-edges is crossed only when it has
            ' a twin, its edgeType is 0 and the neighbour is still unvisited.
            Do While tQueue.Count > 0
                If Not (t.Edge.twinHE Is Nothing) Then
                    If t.Edge.edgeType = 0 And t.Edge.twinHE.triangle.inDA = 0 Then
                        t.Edge.twinHE.triangle.inDA = -1
                        tQueue.Add(t.Edge.twinHE.triangle)
                    End If
                End If
                If Not (t.Edge.nextHE.twinHE Is Nothing) Then
                    If t.Edge.nextHE.edgeType = 0 And t.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                        t.Edge.nextHE.twinHE.triangle.inDA = -1
                        tQueue.Add(t.Edge.nextHE.twinHE.triangle)
                    End If
                End If
                If Not (t.Edge.nextHE.nextHE.twinHE Is Nothing) Then
                    If t.Edge.nextHE.nextHE.edgeType = 0 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                        t.Edge.nextHE.nextHE.twinHE.triangle.inDA = -1
                        tQueue.Add(t.Edge.nextHE.nextHE.twinHE.triangle)
                    End If
                End If
                ' Dequeue the head and move t to the new head; when the queue empties, t keeps the
                ' last triangle and the loop ends.
                tQueue.RemoveAt(0)
                If tQueue.Count > 0 Then t = tQueue.Item(0)
            Loop
            If q Then o.Hide()
            If q Then
                ' Cancel is checked only between passes, so a pass already under way always
                ' finishes first.
                If o.cancelPressed Then
                    DialogHelper.ShowMessage(ResourceLoader.GetString(65830), ResourceLoader.GetString(197217), False)
                    Return 1000001
                End If
                o.updateProgress("Assigning levels to convex sides", "", 2)
            End If
            ' Region labels start at 3, so they never equal the markers 0, -1, -2 and 1 that this
            ' method also stores in inDA.
            he = 3
            li = 0
            For vrbl As Integer = 0 To _tList.Count - 1
                ' A seed is an unvisited triangle with at least one edge whose edgeType is above
                ' 0. Its region is every triangle reachable across type-0 edges, and all of them
                ' get the same label he. For example, the first such seed gets label 3 and the
                ' next unconnected one gets 4.
                If _tList.Item(vrbl).inDA = 0 Then
                    If _tList.Item(vrbl).Edge.edgeType > 0 Or _tList.Item(vrbl).Edge.nextHE.edgeType > 0 Or _tList.Item(vrbl).Edge.nextHE.nextHE.edgeType > 0 Then
                        t = _tList.Item(vrbl)
                        tQueue.Clear()
                        tQueue.Add(t)
                        t.inDA = he
                        Do While tQueue.Count > 0
                            If t.Edge.edgeType = 0 And t.Edge.twinHE.triangle.inDA = 0 Then
                                t.Edge.twinHE.triangle.inDA = he
                                tQueue.Add(t.Edge.twinHE.triangle)
                            End If
                            If t.Edge.nextHE.edgeType = 0 And t.Edge.nextHE.twinHE.triangle.inDA = 0 Then
                                t.Edge.nextHE.twinHE.triangle.inDA = he
                                tQueue.Add(t.Edge.nextHE.twinHE.triangle)
                            End If
                            If t.Edge.nextHE.nextHE.edgeType = 0 And t.Edge.nextHE.nextHE.twinHE.triangle.inDA = 0 Then
                                t.Edge.nextHE.nextHE.twinHE.triangle.inDA = he
                                tQueue.Add(t.Edge.nextHE.nextHE.twinHE.triangle)
                            End If
                            tQueue.RemoveAt(0)
                            If tQueue.Count > 0 Then t = tQueue.Item(0)
                        Loop
                        ' he moves on only after a fill, so each region gets its own label.
                        he += 1
                    End If
                End If
                li += 1
            Next vrbl
            If q Then o.Hide()
            If q Then
                If o.cancelPressed Then
                    DialogHelper.ShowMessage(ResourceLoader.GetString(65830), ResourceLoader.GetString(197217), False)
                    Return 1000001
                End If
                o.updateProgress("Compiling convex hull list", "", 3)
            End If
            ' Create the objects and start to compile the data lists
            Dim el As New List(Of clsHEdge)
            Dim c As Integer
            Dim con As clsHEdge = Nothing 'current edge
            Dim eb As clsHEdge = Nothing
            Dim es As clsHEdge = Nothing 'start edge
            Dim eo As clsHEdge = Nothing 'opposite edge to current
            Dim flag As Boolean = False
            Dim cnt As Integer = 0
            Dim gap As Integer
            li = 0
            For vrbl As Integer = 0 To _tList.Count - 1
                ' Only triangles whose three target vertex numbers are all above 4 can start a
                ' boundary trace.
                If _tList.Item(vrbl).Edge.TargetVertex > 4 And _tList.Item(vrbl).Edge.nextHE.TargetVertex > 4 And _tList.Item(vrbl).Edge.nextHE.nextHE.TargetVertex > 4 Then
                    ' A labelled triangle starts a trace: its three half-edges form the initial
                    ' closed loop el, c points at its last edge, and it is marked -2. Each
                    ' absorbed triangle is also set to -2, so absorbed triangles fail the inDA > 0
                    ' test later and start no second trace.
                    If _tList.Item(vrbl).inDA > 0 Then
                        t = _tList.Item(vrbl)
                        he = t.inDA
                        el = New List(Of clsHEdge)
                        el.Add(t.Edge)
                        el.Add(t.Edge.nextHE)
                        el.Add(t.Edge.nextHE.nextHE)
                        c = 2
                        t.inDA = -2
                        flag = True
                    End If
                    If flag Then
                        gap = 0
                        ' The loop el grows one triangle at a time. When the half-edge at c has a
                        ' neighbour with the same label, that neighbour is absorbed: the edge is
                        ' replaced by the neighbour's other two edges, in loop order. gap counts
                        ' steps since the last absorption, and the walk stops after more than a
                        ' full lap without one.
                        Do While flag
                            con = el.Item(c)
                            If con.twinHE.triangle.inDA = he Then ' to hull
                                eo = el(c).twinHE
                                t = eo.triangle
                                If t.inDA = he Then
                                    If c > 0 Then
                                        ' If the previous loop edge is the twin of eo.nextHE, both
                                        ' of those sides are shared with the new triangle.
                                        ' Example: with el(c) = A->B, eo = B->A, eo.nextHE = A->C
                                        ' and el(c-1) = C->A, the path C->A->B collapses to the
                                        ' single edge eo.nextHE.nextHE = C->B.
                                        If el(c - 1).twinHE Is eo.nextHE Then
                                            el(c) = eo.nextHE.nextHE
                                            el.RemoveAt(c - 1)
                                            c = (c - 1)
                                        Else
                                            ' Otherwise el(c) becomes A->C, and C->B is inserted
                                            ' after it. If the next loop edge is B->C, the twin of
                                            ' C->B, that edge is removed instead of inserting.
                                            el(c) = eo.nextHE
                                            If c = el.Count - 1 Then
                                                ' At the end of the list the next edge wraps to
                                                ' el(0). Removing el(0) shifts every index down by
                                                ' one, so c is decremented to stay on the same edge.
                                                eb = el(0)
                                                If eo.nextHE.nextHE.twinHE Is eb Then
                                                    el.Remove(eb)
                                                    c = (c - 1)
                                                Else
                                                    c = c + 1
                                                    el.Insert(c, eo.nextHE.nextHE)
                                                End If
                                            Else
                                                eb = el(c + 1)
                                                If eo.nextHE.nextHE.twinHE Is eb Then
                                                    el.Remove(eb)
                                                Else
                                                    c = (c + 1)
                                                    el.Insert(c, eo.nextHE.nextHE)
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' At c = 0 the previous loop edge wraps to the last
                                        ' element; removing it leaves c unchanged.
                                        If el(el.Count - 1).twinHE Is eo.nextHE Then
                                            el(c) = eo.nextHE.nextHE
                                            el.RemoveAt(el.Count - 1)
                                        Else
                                            el(c) = eo.nextHE
                                            If c = el.Count - 1 Then
                                                eb = el(0)
                                                If eo.nextHE.nextHE.twinHE Is eb Then
                                                    el.Remove(eb)
                                                    c = (c - 1)
                                                Else
                                                    c = c + 1
                                                    el.Insert(c, eo.nextHE.nextHE)
                                                End If
                                            Else
                                                eb = el(c + 1)
                                                If eo.nextHE.nextHE.twinHE Is eb Then
                                                    el.Remove(eb)
                                                Else
                                                    c = (c + 1)
                                                    el.Insert(c, eo.nextHE.nextHE)
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Any absorption restarts the lap count, because the changed
                                    ' loop must be checked again in full.
                                    gap = 0
                                    t.inDA = -2
                                Else
                                    If c = el.Count - 1 Then c = 0 Else c = c + 1
                                End If
                            Else
                                If c = el.Count - 1 Then
                                    c = 0
                                Else
                                    c = c + 1
                                End If
                                gap += 1
                            End If
                            ' Example: a loop of 6 edges needs 7 steps in a row with no absorption
                            ' before the trace ends.
                            If gap > el.Count Then flag = False
                        Loop
                        ' Every half-edge of the finished loop is stamped with the region label
                        ' he. This writes the label into the mesh, and the run split below relies
                        ' on it.
                        For k As Integer = 0 To el.Count - 1
                            con = el(k)
                            con.edgeType = he
                        Next
                        Dim sg As New List(Of clsHEdge)
                        Dim rl As New Dictionary(Of Integer, List(Of clsHEdge))
                        Dim inc As Boolean = False
                        If el.Count > 0 Then
                            ' e0 is kept because el is consumed below; it identifies the run that
                            ' began the walk.
                            Dim e0 As clsHEdge = el(0)
                            ' The loop is cut into runs of consecutive edges. An edge whose twin
                            ' also carries he, as happens when the boundary passes along that edge
                            ' in both directions, closes the current run and is dropped. Each
                            ' closed run is stored in rl, keyed by the target vertex of its last
                            ' edge.
                            Do While el.Count > 0
                                con = el(0)
                                If Not (con.twinHE.edgeType = he) Then
                                    If inc Then
                                        sg.Add(con)
                                    Else
                                        ' con.twinHE.TargetVertex is the start vertex of con. When
                                        ' a stored run ended at that vertex, the run is taken out
                                        ' of rl and continued, so runs that meet at a vertex
                                        ' become one chain.
                                        If rl.ContainsKey(con.twinHE.TargetVertex) Then
                                            sg = rl(con.twinHE.TargetVertex)
                                            rl.Remove(con.twinHE.TargetVertex)
                                            sg.Add(con)
                                            inc = True
                                        Else
                                            sg = New List(Of clsHEdge)
                                            sg.Add(con)
                                            inc = True
                                        End If
                                    End If
                                    el.RemoveAt(0)
                                Else
                                    If inc Then
                                        rl.Add(sg(sg.Count - 1).TargetVertex, sg)
                                        sg = New List(Of clsHEdge)
                                        inc = False
                                    End If
                                    el.RemoveAt(0)
                                End If
                            Loop
                            ' sg can still hold an open run here, because the loop may end in the
                            ' middle of a run.
                            If sg.Count > 0 Then
                                ' A leftover run that ends where the first run starts is joined in
                                ' front of it. Any other leftover run whose end vertex is already a
                                ' key is only logged and is not written.
                                If JoinedToFirstRun(rl, sg, e0) Then
                                    ' The last run now leads the first run.
                                ElseIf rl.ContainsKey(sg(sg.Count - 1).TargetVertex) Then
                                    Debug.Print(ResourceLoader.GetString(196204) & sg(sg.Count - 1).TargetVertex)
                                    Debug.Print(ResourceLoader.GetString(196253) & _vList(sg(sg.Count - 1).TargetVertex - 1).X & ResourceLoader.GetString(66455) & _vList(sg(sg.Count - 1).TargetVertex - 1).Y)
                                Else
                                    rl.Add(sg(sg.Count - 1).TargetVertex, sg)
                                End If
                            End If
                        End If
                        ' With more than one run, the run to write first is chosen here. brk is
                        ' not reset between outer iterations, so only the first key of rl is ever
                        ' used as the starting point.
                        Dim startKey As Integer = 0
                        Dim v As clsVertex = Nothing
                        Dim brk As Boolean = False
                        Dim tv As Integer = 0
                        If rl.Count > 1 Then
                            For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In rl
                                startKey = kvp.Key
                                ' From that key, the search moves to another run's key whenever
                                ' ContainsPoint accepts the current run's end vertex for that
                                ' other run. It stops at a run whose end vertex no other run
                                ' accepts.
                                Do While Not brk
                                    ' Vertex numbers are 1-based, so vertex n is at _vList index n
                                    ' - 1.
                                    v = _vList(startKey - 1)
                                    brk = True
                                    For Each kvp1 As KeyValuePair(Of Integer, List(Of clsHEdge)) In rl
                                        If kvp1.Key = startKey Then Continue For
                                        sg = kvp1.Value
                                        If ContainsPoint(v, sg) Then
                                            startKey = kvp1.Key
                                            brk = False
                                            Exit For
                                        End If
                                    Next kvp1
                                Loop
                                If brk Then Exit For
                            Next kvp
                        End If
                        ' tv is the number of X/Y pairs written for this region: each run's points
                        ' plus its end marker, plus one final marker. Example: runs of 5 and 3
                        ' edges give 6 + 4 + 1 = 11.
                        For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In rl
                            sg = kvp.Value
                            tv += sg.Count + 1
                        Next kvp
                        tv += 1 ' Add 1 for the last point which needs to be set as the end of the shape.
                        x.Write(tv)
                        ' Each edge contributes its target vertex, so a run of n edges writes n
                        ' points. The chosen start run is written first.
                        If rl.Count > 1 Then
                            sg = rl.Item(startKey)
                            For j As Integer = 0 To sg.Count - 1
                                x.Write(_vList(sg.Item(j).TargetVertex - 1).X)
                                x.Write(_vList(sg.Item(j).TargetVertex - 1).Y)
                            Next
                            x.Write(_dZero) ' Write bogus x coord to mark the end of the hull
                            x.Write(_dZero) ' Write bogus y coord to mark the end of the hull
                        End If
                        ' With only one run, startKey keeps its initial 0, so this loop writes
                        ' that run. With no runs, only the final marker follows the count.
                        For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In rl
                            If kvp.Key = startKey Then Continue For
                            sg = kvp.Value
                            For j As Integer = 0 To sg.Count - 1
                                x.Write(_vList(sg.Item(j).TargetVertex - 1).X)
                                x.Write(_vList(sg.Item(j).TargetVertex - 1).Y)
                            Next
                            x.Write(_dZero) ' Write bogus x coord to mark the end of the hull
                            x.Write(_dZero) ' Write bogus y coord to mark the end of the hull
                        Next kvp
                        ' A second marker pair directly after a run's marker ends the region's
                        ' record.
                        x.Write(_dZero) ' Write bogus x coord to mark the end of the hull & end of thes hapes
                        x.Write(_dZero) ' Write bogus y coord to mark the end of the hull & end of the shapes
                        ' cnt counts every region record written, including one with no runs.
                        cnt += 1
                    End If
                End If
                li += 1
            Next vrbl
            If q Then
                If o.cancelPressed Then
                    DialogHelper.ShowMessage(ResourceLoader.GetString(65830), ResourceLoader.GetString(197217), False)
                    Return 1000001
                End If
                o.updateProgress("Resetting triangle convex hull values", "", 4)
            End If
            ' The final pass leaves inDA at 0 only for the triangles of the first fill; every
            ' other triangle, labelled, traced or not, gets 1.
            For vrbl As Integer = 0 To _tList.Count - 1
                If _tList.Item(vrbl).inDA = -1 Then ' If we've visited this triangle and it's convex side in the past
                    _tList.Item(vrbl).inDA = 0 ' Set indicator to indicate that we've not yet visited this triangle & side
                Else
                    _tList.Item(vrbl).inDA = 1 ' indicates side has already been done and should not be repeated
                End If
            Next
            If q Then o.Hide()
            x.Close()
            ' Negating the count keeps success values at 0 or below, apart from the positive codes
            ' returned on cancel or error.
            Return (-cnt)
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.GetErrorInfo(), ResourceLoader.GetString(197217), False)
            Return 1000099
        Finally
            ' Finally also closes the writer on the cancel returns and after an exception.
            If x IsNot Nothing Then x.Close()
        End Try
    End Function

    ' A last run of boundary edges that ends where the first run (the one starting with e0) begins
    ' is joined in front of that run, under the first run's key. Returns True when it was joined.
    Private Shared Function JoinedToFirstRun(ByVal runs As Dictionary(Of Integer, List(Of clsHEdge)), ByVal lastRun As List(Of clsHEdge), ByVal e0 As clsHEdge) As Boolean
        Dim fk As Integer = -1
        For Each kvp As KeyValuePair(Of Integer, List(Of clsHEdge)) In runs
            ' fk becomes the key of the run whose first edge is e0, provided e0's start vertex,
            ' e0.twinHE.TargetVertex, equals the last run's end vertex.
            If kvp.Value(0) Is e0 AndAlso e0.twinHE.TargetVertex = lastRun(lastRun.Count - 1).TargetVertex Then fk = kvp.Key
        Next kvp
        If fk = -1 Then Return False
        ' lastRun ends where the first run starts, so appending the first run after it gives one
        ' continuous chain. The chain stays under fk, which is the first run's end vertex and is
        ' still its end.
        lastRun.AddRange(runs(fk))
        runs(fk) = lastRun
        Return True
    End Function
End Class
End Namespace
