' Selects and marks TIN half-edges around each vertex. The half-edge index field holds selection
' state (0 unused, -1 chosen, -2 taken or trimmed, -100 too long), and the vertex Z field is
' reused as a per-vertex count or a nearest-neighbour distance. Every selection method skips the
' first four entries of _vList and walks the half-edges ending at each later vertex through
' nextHE.twinHE. SelectCollapsibleEdges writes the -1 marks and Z counts that PruneEdges reads to
' trim over-full vertices. The three small helpers turn a half-edge into a polyline, vertex data
' or an angle difference. Half-edges store 1-based vertex numbers, so every _vList lookup
' subtracts one.
Imports System.Math
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

Namespace JalneVik
Partial Public Class Tin

    ''' <summary>
    ''' Builds a two-point 3D polyline from a half-edge. The origin is the twin's target and the end
    ''' is the edge's own target. By default the line runs from the target back to the origin, and
    ''' reverse = True runs it from origin to target. Any failure, such as a vertex number outside
    ''' _vList, returns Nothing instead of throwing.
    ''' </summary>
    Friend Function BuildEdgePolyline(ByVal edge As clsHEdge, Optional ByVal reverse As Boolean = False) As IPolyline
        Dim polyline As IPolyline = New PolylineClass
        Dim startPoint As IPoint = New PointClass
        Dim endPoint As IPoint = New PointClass
        Try
            startPoint.PutCoords(_vList.Item(edge.twinHE.TargetVertex - 1).X, _vList.Item(edge.twinHE.TargetVertex - 1).Y)
            startPoint.Z = _vList.Item(edge.twinHE.TargetVertex - 1).Z
            endPoint.PutCoords(_vList.Item(edge.TargetVertex - 1).X, _vList.Item(edge.TargetVertex - 1).Y)
            endPoint.Z = _vList.Item(edge.TargetVertex - 1).Z
            If reverse = False Then
                polyline.FromPoint = endPoint
                polyline.ToPoint = startPoint
            Else
                polyline.FromPoint = startPoint
                polyline.ToPoint = endPoint
            End If
            Return polyline
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies the Id, closestId and Z of the half-edge's target vertex into the ByRef arguments and
    ''' returns True. A bad edge or vertex number fails on the first lookup, so on False no argument
    ''' has been written. After FindShortestEdges or FindClosestVertices, Z holds a distance rather
    ''' than an elevation.
    ''' </summary>
    Friend Function TryGetVertexInfo(ByVal edge As clsHEdge, ByRef vertexId As Integer, ByRef nearestId As Integer, ByRef zValue As Double, Optional ByVal flag As Boolean = False) As Boolean
        Try
            vertexId = _vList.Item(edge.TargetVertex - 1).Id
            nearestId = _vList.Item(edge.TargetVertex - 1).closestId
            zValue = _vList.Item(edge.TargetVertex - 1).Z
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses firstEdge's target as the shared centre, so both edges are expected to end at the same
    ''' vertex. Each edge's origin is measured around that centre with CalculateAngle. The absolute
    ''' difference is returned without wrapping, so directions of 10 and 350 give 340, not 20. Any
    ''' failed lookup or calculation returns 0.
    ''' </summary>
    Friend Function GetAngleDifference(ByVal firstEdge As clsHEdge, ByVal secondEdge As clsHEdge) As Double
        Dim result, firstAngle, secondAngle, difference As Double
        Dim centerPoint, firstPoint, secondPoint As IPoint
        firstPoint = New PointClass
        secondPoint = New PointClass
        centerPoint = New PointClass
        Try
            firstPoint.PutCoords(_vList(firstEdge.twinHE.TargetVertex - 1).X, _vList(firstEdge.twinHE.TargetVertex - 1).Y)
            secondPoint.PutCoords(_vList(secondEdge.twinHE.TargetVertex - 1).X, _vList(secondEdge.twinHE.TargetVertex - 1).Y)
            centerPoint.PutCoords(_vList(firstEdge.TargetVertex - 1).X, _vList(firstEdge.TargetVertex - 1).Y)
            firstAngle = App.GeometryHelper.CalculateAngle(firstPoint, centerPoint)
            secondAngle = App.GeometryHelper.CalculateAngle(secondPoint, centerPoint)
            difference = Abs(firstAngle - secondAngle)
            result = difference
        Catch ex As Exception
            result = 0
        End Try
        Return result
    End Function

    ''' <summary>
    ''' For each vertex whose Z is below 2, picks its shortest incident edge that is unused on both
    ''' halves and whose far vertex also has Z below 2. The chosen edge is marked -2 on both halves,
    ''' adds one to each endpoint's Z and is appended to edges. Z acts as a count here, so a vertex
    ''' is served until it reaches 2. On an exception it shows a message and returns False, and
    ''' edges added before the failure stay in the list.
    ''' </summary>
    Friend Function CollectCandidateEdges(ByRef edges As List(Of clsHEdge), ByVal maxLength As Double) As Boolean
        Dim current As clsHEdge
        Dim vertex As clsVertex
        Dim candidate As clsHEdge
        Dim vertexIndex As Integer
        Dim tooLong As Boolean
        Dim other As clsVertex
        Dim firstEdge, twin As clsHEdge
        Try
            ' Z = 100 keeps these four out of every Z < 2 test, both as the vertex being served
            ' and as a neighbour; the loop also starts past them.
            _vList.Item(0).Z = 100
            _vList.Item(1).Z = 100
            _vList.Item(2).Z = 100
            _vList.Item(3).Z = 100
            For vertexIndex = 4 To _vList.Count - 1
                vertex = _vList.Item(vertexIndex)
                candidate = Nothing
                If vertex.Z < 2 Then
                    current = vertex.Edge
                    firstEdge = current
                    twin = current.twinHE
                    ' A first edge over maxLength still counts against the vertex (Z + 1). Through
                    ' tooLong it also skips the whole walk, so the vertex gets no edge in this
                    ' pass.
                    tooLong = current.edgeLength(_vList) > maxLength
                    If tooLong Then
                        vertex.Z += 1
                    ElseIf current.index = 0 And twin.index = 0 Then
                        other = _vList.Item(twin.TargetVertex - 1)
                        If other.Z < 2 Then
                            candidate = current
                        End If
                    End If
                    ' Stepping with nextHE.twinHE visits every half-edge that ends at this vertex,
                    ' so twin.TargetVertex is always the neighbour at the far end. The walk stops
                    ' once it is back at vertex.Edge, and is skipped when that first edge is too long.
                    current = current.nextHE.twinHE
                    Do Until current Is firstEdge Or tooLong
                        twin = current.twinHE
                        ' Any too-long incident edge voids the vertex for this pass: Z still rises
                        ' by one and the candidate found so far is dropped. Example: edges of 3, 5
                        ' and 12 with maxLength 10 add nothing.
                        If current.edgeLength(_vList) > maxLength Then
                            vertex.Z += 1
                            candidate = Nothing
                            Exit Do
                        End If
                        If current.index = 0 And twin.index = 0 Then
                            other = _vList.Item(twin.TargetVertex - 1)
                            If other.Z < 2 Then
                                If candidate Is Nothing Then
                                    candidate = current
                                Else
                                    ' Keeps the shorter edge, and on a tie the one met earlier in
                                    ' the walk. Example: lengths 5, 3 and 4 leave the 3 edge.
                                    If candidate.edgeLength(_vList) > current.edgeLength(_vList) Then
                                        candidate = current
                                    End If
                                End If
                            End If
                        End If
                        current = current.nextHE.twinHE
                    Loop
                    ' Adds at most one edge per vertex per call. Both counters rise, so a
                    ' neighbour that reaches 2 here is skipped when the loop gets to it.
                    If Not candidate Is Nothing Then
                        candidate.index = -2
                        candidate.twinHE.index = -2
                        other = _vList.Item(candidate.twinHE.TargetVertex - 1)
                        vertex.Z += 1
                        other.Z += 1
                        edges.Add(candidate)
                    End If
                End If
            Next vertexIndex
            Return True
        Catch ex As Exception
            ' The caller only sees False; the exception text goes to the dialog.
            Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(62936) & ex.Message & App.NativeMethods.GetNewLine(), App.ResourceLoader.GetString(199848), False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For each vertex whose Z count is above 2, finds the longest incident edge marked -1 on both
    ''' halves and longer than minLength. That edge is marked -2, and if it or its twin is in edges
    ''' it is removed and both endpoints' counts drop. Only one edge is trimmed per vertex per call,
    ''' so a vertex at 4 ends the pass at 3. On an exception it shows a message and returns False.
    ''' </summary>
    Friend Function PruneEdges(ByRef edges As List(Of clsHEdge), ByVal minLength As Double) As Boolean
        Dim current As clsHEdge
        Dim vertex As clsVertex
        Dim length, maxFound As Double
        Dim longest As clsHEdge
        Dim other As clsVertex
        Dim firstEdge, twin As clsHEdge
        Dim vertexIndex As Integer
        Try
            ' This is the same reset as in CollectCandidateEdges. Since the loop starts at 4,
            ' these vertices are never trimmed as centres, but their Z still drops when a trimmed
            ' edge reaches them.
            _vList.Item(0).Z = 100
            _vList.Item(1).Z = 100
            _vList.Item(2).Z = 100
            _vList.Item(3).Z = 100
            For vertexIndex = 4 To _vList.Count - 1
                vertex = _vList.Item(vertexIndex)
                longest = Nothing
                maxFound = 0
                If vertex.Z > 2 Then
                    current = vertex.Edge
                    firstEdge = current
                    twin = current.twinHE
                    If current.index = -1 And twin.index = -1 Then
                        other = _vList.Item(twin.TargetVertex - 1)
                        length = current.edgeLength(_vList)
                        ' The comparison is strict, so an edge exactly minLength long is never
                        ' trimmed.
                        If length > minLength Then
                            maxFound = length
                            longest = current
                        End If
                    End If
                    current = current.nextHE.twinHE
                    Do Until current Is firstEdge
                        twin = current.twinHE
                        If current.index = -1 And twin.index = -1 Then
                            length = current.edgeLength(_vList)
                            If length > minLength Then
                                ' Example: with minLength 4 and marked edges of 2, 7 and 5, only 7
                                ' and 5 qualify, and 7 is chosen.
                                If length > maxFound Then
                                    maxFound = length
                                    longest = current
                                End If
                            End If
                        End If
                        current = current.nextHE.twinHE
                    Loop
                    If Not longest Is Nothing Then
                        ' The -2 mark is set even when the edge is not in edges, which keeps it
                        ' out of the -1 test for every later vertex.
                        longest.index = -2
                        longest.twinHE.index = -2
                        other = _vList.Item(longest.twinHE.TargetVertex - 1)
                        If edges.Contains(longest) = True Then
                            edges.Remove(longest)
                            vertex.Z -= 1
                            other.Z -= 1
                        End If
                        ' The list may hold either half of the edge, so both halves are checked,
                        ' and each removal lowers the two counts by one.
                        If edges.Contains(longest.twinHE) = True Then
                            edges.Remove(longest.twinHE)
                            vertex.Z -= 1
                            other.Z -= 1
                        End If
                    End If
                End If
            Next vertexIndex
            Return True
        Catch ex As Exception
            Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(62936) & ex.Message & App.NativeMethods.GetNewLine(), App.ResourceLoader.GetString(199879), False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For each vertex from index 4, sorts its incident half-edges by length. If the shortest is
    ''' under maxDistance, its length goes into Z and the neighbour's Id into closestId. If that
    ''' shortest edge is unused, it is added to the result and marked -1, along with its twin unless
    ''' oneWay is True. Cancel or error shows a message and returns Nothing, and Finally closes the
    ''' progress dialog in every case.
    ''' </summary>
    Friend Function FindShortestEdges(ByVal maxDistance As Double, Optional ByVal oneWay As Boolean = False) As List(Of clsHEdge)
        Dim ok As Boolean
        Dim current As clsHEdge
        Dim vertex As clsVertex
        Dim length As Single
        Dim shortest As clsHEdge
        Dim count As Integer
        Dim nearest As clsVertex
        Dim pProgressDialog As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing
        shortest = Nothing
        Try
            Dim firstEdge As clsHEdge
            Dim lengths() As Double
            Dim hedges() As clsHEdge
            Dim result As List(Of clsHEdge)
            Dim total, stepSize, processed As Integer
            result = New List(Of clsHEdge)
            total = _vList.Count
            stepSize = App.NativeMethods.ComputeStepInterval(total)
            ok = App.AppPaths.InitProgressor(pProgressDialog, pStepProgressor, pTrackCancel, _
            total, stepSize, App.ResourceLoader.GetString(199491), App.ResourceLoader.GetString(199556), True)
            processed = 0
            Dim vertexIndex As Integer
            For vertexIndex = 4 To _vList.Count - 1
                ' processed starts at 0, so the first vertex already updates the dialog and polls
                ' for cancel; after that this happens once every stepSize vertices.
                If (processed Mod stepSize = 0) Then
                    pStepProgressor.Message = processed & App.ResourceLoader.GetString(64918) & total & App.ResourceLoader.GetString(199380)
                    ok = pTrackCancel.Continue
                    pStepProgressor.Step()
                    If ok = False Then
                        Exit For
                    End If
                End If
                count = 0
                ' Fresh buffers for each vertex hold up to 1001 incident half-edges. A vertex with
                ' more throws and ends the whole run in the Catch.
                ReDim lengths(1000)
                ReDim hedges(1000)
                vertex = _vList.Item(vertexIndex)
                current = vertex.Edge
                firstEdge = current
                length = current.edgeLength(_vList)
                lengths(count) = length
                hedges(count) = current
                count = count + 1
                current = current.nextHE.twinHE
                Do Until current Is firstEdge
                    length = current.edgeLength(_vList)
                    lengths(count) = length
                    hedges(count) = current
                    current = current.nextHE.twinHE
                    count = count + 1
                Loop
                ' Trimming to count keeps unused slots out of the sort; otherwise their zero
                ' lengths and empty half-edges would sort first.
                ReDim Preserve lengths(count - 1)
                ReDim Preserve hedges(count - 1)
                ' Sorts lengths ascending and reorders hedges in step, so index 0 is the shortest
                ' edge. Equal lengths have no guaranteed order.
                System.Array.Sort(Of Double, clsHEdge)(lengths, hedges)
                shortest = hedges(0)
                length = lengths(0)
                If length < maxDistance Then
                    nearest = _vList.Item(shortest.twinHE.TargetVertex - 1)
                    ' Z is overwritten with the distance, so later reads of Z see this value.
                    ' Vertices whose shortest edge is not under maxDistance keep their old Z and
                    ' closestId.
                    vertex.Z = length
                    vertex.closestId = nearest.Id
                    ' With oneWay False, the neighbour finds -1 on the same edge and does not add
                    ' it again. With oneWay True the twin stays 0, so two vertices that are each
                    ' other's nearest both add their half. Example: A and B 2 apart with nothing
                    ' closer give one half-edge by default and two with oneWay.
                    If shortest.index = 0 Then
                        result.Add(shortest)
                        shortest.index = -1
                        If oneWay = False Then
                            shortest.twinHE.index = -1
                        End If
                    End If
                End If
                processed = processed + 1
            Next vertexIndex
            ' A cancel leaves ok False. With four or fewer vertices the loop never runs, and ok
            ' still holds InitProgressor's result.
            If ok = False Then
                Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(65830), App.ResourceLoader.GetString(199902), False)
                Return Nothing
            End If
            Return result
        Catch ex As Exception
            Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(62936) & ex.Message & App.NativeMethods.GetNewLine(), App.ResourceLoader.GetString(199902), False)
            Return Nothing
        Finally
            ok = App.AppPaths.ShutProgressor(pProgressDialog, pStepProgressor, pTrackCancel)
        End Try
    End Function

    ''' <summary>
    ''' Runs the same per-vertex shortest-edge search as FindShortestEdges and writes the distance
    ''' into Z and the neighbour Id into closestId. Half-edge indexes are left untouched. It returns
    ''' the vertices whose nearest neighbour is under maxDistance, keyed by Id, or Nothing on cancel
    ''' or error.
    ''' </summary>
    Friend Function FindClosestVertices(ByVal maxDistance As Double, Optional ByVal oneWay As Boolean = False) As Dictionary(Of Integer, clsVertex)
        Dim ok As Boolean
        Dim current As clsHEdge
        Dim vertex As clsVertex
        Dim length As Single
        Dim shortest As clsHEdge
        Dim count As Integer
        Dim nearest As clsVertex
        Dim pProgressDialog As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing
        shortest = Nothing
        Try
            Dim firstEdge As clsHEdge
            Dim lengths() As Double
            Dim hedges() As clsHEdge
            Dim stepSize, processed As Integer
            Dim total As Integer
            Dim result As Dictionary(Of Integer, clsVertex)
            result = New Dictionary(Of Integer, clsVertex)
            total = _vList.Count
            stepSize = App.NativeMethods.ComputeStepInterval(total)
            ok = App.AppPaths.InitProgressor(pProgressDialog, pStepProgressor, pTrackCancel, _
            total, stepSize, App.ResourceLoader.GetString(199949), App.ResourceLoader.GetString(199671), True)
            processed = 0
            Dim vertexIndex As Integer
            For vertexIndex = 4 To _vList.Count - 1
                If (processed Mod stepSize = 0) Then
                    pStepProgressor.Message = processed & App.ResourceLoader.GetString(64918) & total & App.ResourceLoader.GetString(199380)
                    ok = pTrackCancel.Continue
                    pStepProgressor.Step()
                    If ok = False Then
                        Exit For
                    End If
                End If
                count = 0
                ReDim lengths(1000)
                ReDim hedges(1000)
                vertex = _vList.Item(vertexIndex)
                current = vertex.Edge
                firstEdge = current
                length = current.edgeLength(_vList)
                lengths(count) = length
                hedges(count) = current
                count = count + 1
                current = current.nextHE.twinHE
                Do Until current Is firstEdge
                    length = current.edgeLength(_vList)
                    lengths(count) = length
                    hedges(count) = current
                    current = current.nextHE.twinHE
                    count = count + 1
                Loop
                ReDim Preserve lengths(count - 1)
                ReDim Preserve hedges(count - 1)
                System.Array.Sort(Of Double, clsHEdge)(lengths, hedges)
                shortest = hedges(0)
                length = lengths(0)
                If length < maxDistance Then
                    nearest = _vList.Item(shortest.twinHE.TargetVertex - 1)
                    vertex.Z = length
                    vertex.closestId = nearest.Id
                    ' Add throws on a repeated Id, which lands in the Catch and returns Nothing
                    ' for the whole run.
                    result.Add(vertex.Id, vertex)
                End If
                processed = processed + 1
            Next vertexIndex
            If ok = False Then
                Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(65830), App.ResourceLoader.GetString(200018), False)
                Return Nothing
            End If
            Return result
        Catch ex As Exception
            Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(62936) & ex.Message & App.NativeMethods.GetNewLine(), App.ResourceLoader.GetString(200018), False)
            Return Nothing
        Finally
            ok = App.AppPaths.ShutProgressor(pProgressDialog, pStepProgressor, pTrackCancel)
        End Try
    End Function

    ''' <summary>
    ''' For each vertex, takes its shortest incident edge and at most one more. Without checkAngle
    ''' the extra one is the next in length order; with it, the first that passes the angle test.
    ''' Each chosen edge that is still unused is marked -1 on both halves and raises both endpoints'
    ''' Z counts. Edges over maxDistance are marked -100, which keeps them out of every index-0
    ''' test. Returns Nothing on cancel or error.
    ''' </summary>
    Friend Function SelectCollapsibleEdges(ByVal maxDistance As Double, ByVal checkAngle As Boolean) As List(Of clsHEdge)
        Dim ok As Boolean
        Dim candidateLength As Double
        Dim current, candidate As clsHEdge
        Dim vertex As clsVertex
        Dim length, angle As Double
        Dim result As List(Of clsHEdge)
        Dim shortest, secondEdge As clsHEdge
        Dim position, count As Integer
        Dim other As clsVertex
        Dim pProgressDialog As IProgressDialog2 = Nothing
        Dim pStepProgressor As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing
        ' secondEdge is not reset per vertex, so an earlier choice can still be held. Its index is
        ' no longer 0 by then, so the later check skips it.
        secondEdge = Nothing
        Try
            Dim firstEdge As clsHEdge
            Dim lengths() As Double
            Dim hedges() As clsHEdge
            Dim selected As List(Of clsHEdge)
            Dim stepSize, processed As Integer
            Dim total As Integer
            selected = New List(Of clsHEdge)
            total = _vList.Count
            stepSize = App.NativeMethods.ComputeStepInterval(total)
            ok = App.AppPaths.InitProgressor(pProgressDialog, pStepProgressor, pTrackCancel, _
            total, stepSize, App.ResourceLoader.GetString(199491), App.ResourceLoader.GetString(199556), True)
            processed = 0
            Dim vertexIndex As Integer
            For vertexIndex = 4 To _vList.Count - 1
                If (processed Mod stepSize = 0) Then
                    pStepProgressor.Message = processed & App.ResourceLoader.GetString(64918) & total & App.ResourceLoader.GetString(199380)
                    ok = pTrackCancel.Continue
                    pStepProgressor.Step()
                    If ok = False Then
                        Exit For
                    End If
                End If
                count = 0
                ReDim lengths(1000)
                ReDim hedges(1000)
                vertex = _vList.Item(vertexIndex)
                current = vertex.Edge
                firstEdge = current
                length = current.edgeLength(_vList)
                lengths(count) = length
                hedges(count) = current
                count = count + 1
                current = current.nextHE.twinHE
                Do Until current Is firstEdge
                    length = current.edgeLength(_vList)
                    lengths(count) = length
                    hedges(count) = current
                    current = current.nextHE.twinHE
                    count = count + 1
                Loop
                ReDim Preserve lengths(count - 1)
                ReDim Preserve hedges(count - 1)
                System.Array.Sort(Of Double, clsHEdge)(lengths, hedges)
                shortest = hedges(0)
                length = lengths(0)
                ' If even the shortest edge is too long, it is marked -100 and no second edge is
                ' sought.
                If length > maxDistance Then
                    shortest.index = -100
                Else
                    If count > 1 Then
                        candidate = Nothing
                        ' Walks the remaining edges in ascending length. The first one over
                        ' maxDistance is marked -100 and ends the search, since every later one is
                        ' at least as long.
                        For position = 1 To UBound(hedges, 1)
                            candidate = hedges(position)
                            candidateLength = lengths(position)
                            If candidateLength > maxDistance Then
                                candidate.index = -100
                                Exit For
                            End If
                            If checkAngle Then
                                angle = GetAngleDifference(shortest, candidate)
                                ' Only differences between 60 and 300 pass, and because the
                                ' difference is not wrapped, both 20 and 340 fail. Example:
                                ' shortest at 10 with candidates at 40 and then 200 gives 30
                                ' (skipped) and 190 (chosen).
                                If angle > 60 And angle < 300 Then
                                    secondEdge = candidate
                                    Exit For
                                End If
                            Else
                                secondEdge = candidate
                                Exit For
                            End If
                        Next position
                    End If
                End If
                ' This fails for a -100 edge or one already taken from its other end, so each edge
                ' enters selected and raises the counts at most once per call.
                If shortest.index = 0 Then
                    selected.Add(shortest)
                    shortest.index = -1
                    shortest.twinHE.index = -1
                    vertex.Z += 1
                    other = _vList.Item(shortest.twinHE.TargetVertex - 1)
                    other.Z += 1
                    count = count + 1
                End If
                If Not secondEdge Is Nothing Then
                    If secondEdge.index = 0 Then
                        selected.Add(secondEdge)
                        secondEdge.index = -1
                        secondEdge.twinHE.index = -1
                        vertex.Z += 1
                        other = _vList.Item(secondEdge.twinHE.TargetVertex - 1)
                        other.Z += 1
                        count = count + 1
                    End If
                End If
                processed = processed + 1
            Next vertexIndex
            If ok = False Then
                Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(65830), App.ResourceLoader.GetString(200047), False)
                result = Nothing
                Return result
            End If
            result = selected
            Return result
        Catch ex As Exception
            Call App.DialogHelper.ShowMessage(App.ResourceLoader.GetString(62936) & ex.Message & App.NativeMethods.GetNewLine(), App.ResourceLoader.GetString(200047), False)
            Return Nothing
        Finally
            ok = App.AppPaths.ShutProgressor(pProgressDialog, pStepProgressor, pTrackCancel)
        End Try
    End Function

End Class
End Namespace
