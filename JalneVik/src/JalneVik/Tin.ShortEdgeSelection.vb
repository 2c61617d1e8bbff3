' Picks edges of a triangulated network for collapsing by walking every vertex from index 4
' upward. Both functions circle each vertex through nextHE.twinHE, sort the half-edges they meet
' by length with Array.Sort, and mark what they take: a chosen half-edge and its twin get index
' -1, and both end vertices get Z raised by 1. Either function takes an edge only while its index
' is 0, so marks left by one call (-1, or -100 for edges GetCollapsibleEdges rejects as too long)
' keep later calls from taking it again. Both show a cancellable progress dialog that is closed in
' Finally.
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile

Namespace JalneVik
Partial Public Class Tin


    ''' <summary>
    ''' Adds to selectedEdges, shortest first around each vertex, each unmarked edge no longer than
    ''' maxLength whose near vertex had Z of exactly 1 when reached and whose far vertex still has Z
    ''' of 1. Returns False on cancel or error, leaving whatever was already added in the list.
    ''' </summary>
    Friend Function SelectShortEdges(ByRef selectedEdges As List(Of clsHEdge), ByVal maxLength As Double) As Boolean
        Dim isContinuing As Boolean, result As Boolean
        Dim edge As clsHEdge
        Dim vertex As clsVertex
        Dim length As Double
        Dim candidate As clsHEdge
        Dim edgeIndex As Integer, count As Integer
        Dim otherVertex As clsVertex
        Dim swProgress As IProgressDialog2 = Nothing
        Dim pStepProg As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing
        Dim text1 As String, text2 As String
        Dim optionFlag As Boolean
        count = 0
        Try
            Dim startEdge As clsHEdge
            Dim lengths() As Double
            Dim edges() As clsHEdge
            Dim stepSize As Integer, checkedCount As Integer
            Dim logScale As Double
            Dim vertexCount As Integer
            Dim dialogMessage As String, dialogTitle As String
            Dim vertexIndex As Integer

            logScale = Math.Floor(Math.Log10(_tList.Count - 4))
            vertexCount = _vList.Count

            stepSize = NativeMethods.GetProgressStep(vertexCount)
            dialogTitle = ResourceLoader.ane(199610)
            dialogMessage = ResourceLoader.ane(199671)
            isContinuing = AppPaths.ShowProgressDialog(swProgress, pStepProg, pTrackCancel, vertexCount, stepSize, dialogTitle, dialogMessage, True)

            checkedCount = 0
            ' Starts at index 4, so the first four entries of _vList are never visited.
            For vertexIndex = 4 To _vList.Count - 1
                ' The message, the cancel check and the bar step happen once every stepSize
                ' vertices, not on each vertex.
                If checkedCount Mod stepSize = 0 Then
                    pStepProg.Message = checkedCount & ResourceLoader.ane(64918) & vertexCount & ResourceLoader.ane(199380)
                    isContinuing = pTrackCancel.Continue()
                    pStepProg.Step()
                    If Not isContinuing Then
                        Exit For
                    End If
                End If
                count = 0

                ' Fresh buffers for the half-edges around this vertex, with room for 1001; they
                ' are trimmed to the real count after the walk.
                ReDim lengths(1000)
                ReDim edges(1000)

                vertex = _vList(vertexIndex)
                ' Z works as a counter here: a vertex whose Z was already raised by an earlier
                ' selection is passed over.
                If vertex.Z = 1.0F Then
                    edge = vertex.Edge
                    startEdge = edge

                    ' The starting half-edge joins the candidates only when it is already marked
                    ' -1; since selection below needs index 0, it can then never be picked, and an
                    ' unmarked start edge is left out.
                    If edge.index = -1 Then
                        length = edge.edgeLength(_vList)
                        lengths(count) = length
                        edges(count) = edge
                        count += 1
                    End If
                    ' Taking nextHE and then its twin turns to the next half-edge around the same
                    ' vertex; the loop ends on returning to startEdge.
                    edge = edge.nextHE.twinHE

                    Do While Not edge Is startEdge
                        length = edge.edgeLength(_vList)
                        lengths(count) = length
                        edges(count) = edge
                        count += 1
                        edge = edge.nextHE.twinHE
                    Loop

                    ' With count 0 the buffers become empty arrays, and the selection loop below
                    ' does not run.
                    ReDim Preserve lengths(count - 1)
                    ReDim Preserve edges(count - 1)
                    ' Sorts lengths ascending and reorders edges in step with them, so lengths 5,
                    ' 2, 8 become 2, 5, 8 and the shortest candidate is tried first.
                    System.Array.Sort(lengths, edges)

                    If vertex.Z = 1.0F Then
                        For edgeIndex = 0 To UBound(edges)

                            candidate = edges(edgeIndex)
                            length = lengths(edgeIndex)
                            ' The twin's TargetVertex is used as a one-based position in _vList,
                            ' hence the -1.
                            otherVertex = _vList(candidate.twinHE.TargetVertex - 1)
                            If otherVertex.Z = 1.0F Then
                                ' Contains is a linear search, so this check costs more as the
                                ' list grows.
                                If Not selectedEdges.Contains(candidate) Then
                                    If length <= maxLength Then
                                        If candidate.index = 0 Then
                                            selectedEdges.Add(candidate)
                                            ' Marking both half-edges -1 keeps the edge from being
                                            ' chosen again; raising Z at both ends makes later
                                            ' candidates ending at the far vertex fail the Z test,
                                            ' and makes the outer loop skip that vertex.
                                            candidate.index = -1
                                            candidate.twinHE.index = -1
                                            vertex.Z = vertex.Z + 1.0F
                                            otherVertex = _vList(candidate.twinHE.TargetVertex - 1)
                                            otherVertex.Z = otherVertex.Z + 1.0F
                                            count = count + 1
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                checkedCount += 1
            Next

            ' On cancel the user is told and False is returned, but the edges picked so far stay
            ' in selectedEdges.
            If Not isContinuing Then
                text1 = ResourceLoader.ane(65830)
                text2 = ResourceLoader.ane(200076)
                optionFlag = False
                DialogHelper.ShowMessage(text1, text2, optionFlag)
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            text2 = ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine()
            text1 = ResourceLoader.ane(200076)
            optionFlag = False
            DialogHelper.ShowMessage(text2, text1, optionFlag)
            result = False
        Finally
            ' Runs on success, cancel and error alike, so the dialog never stays open.
            isContinuing = AppPaths.CloseProgressDialog(swProgress, pStepProg, pTrackCancel)
        End Try

        SelectShortEdges = result
    End Function

    ''' <summary>
    ''' Builds a new list holding, per vertex, its shortest edge if that is no longer than
    ''' maxLength, and then the lowest-weighted other edge within maxLength. Returns Nothing on
    ''' cancel or error.
    ''' </summary>
    Friend Function GetCollapsibleEdges(ByVal maxLength As Double) As List(Of clsHEdge)
        Dim isContinuing As Boolean, flag As Boolean
        Dim candidateLength As Double
        Dim edge As clsHEdge, candidate As clsHEdge
        Dim vertex As clsVertex
        Dim length As Double, angleDifference As Double
        Dim result As List(Of clsHEdge)
        Dim shortestEdge As clsHEdge, secondEdge As clsHEdge
        Dim candidateIndex, count, pairCount As Integer
        Dim otherVertex As clsVertex
        Dim swProgress As IProgressDialog2 = Nothing
        Dim pStepProg As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing
        Dim text1 As String, text2 As String
        Dim optionFlag As Boolean

        pairCount = 0
        flag = False
        ' secondEdge is cleared only here, not per vertex, so it can carry over into later
        ' vertices; the index = 0 test at AddEdges keeps a carried edge from being added twice.
        secondEdge = Nothing
        Try
            Dim startEdge As clsHEdge
            Dim lengths() As Double, weights() As Double
            Dim edges() As clsHEdge
            Dim collapsible As List(Of clsHEdge)
            Dim candidates() As clsHEdge
            Dim stepSize As Integer, checkedCount As Integer
            Dim logScale As Double
            Dim vertexCount As Integer
            Dim dialogMessage As String, dialogTitle As String
            Dim vertexIndex As Integer, lastIndex As Integer

            collapsible = New List(Of clsHEdge)()
            logScale = Math.Floor(Math.Log10(_tList.Count - 4))

            vertexCount = _vList.Count
            stepSize = NativeMethods.GetProgressStep(vertexCount)
            dialogTitle = ResourceLoader.ane(199491)
            dialogMessage = ResourceLoader.ane(199556)
            isContinuing = AppPaths.ShowProgressDialog(swProgress, pStepProg, pTrackCancel, vertexCount, stepSize, dialogTitle, dialogMessage, True)

            checkedCount = 0
            For vertexIndex = 4 To _vList.Count - 1
                If checkedCount Mod stepSize = 0 Then
                    pStepProg.Message = (checkedCount & ResourceLoader.ane(64918) & vertexCount & ResourceLoader.ane(199380))
                    isContinuing = pTrackCancel.Continue()
                    pStepProg.Step()
                    If Not isContinuing Then
                        Exit For
                    End If
                End If

                count = 0
                ReDim lengths(1000)
                ReDim edges(1000)

                vertex = _vList(vertexIndex)
                ' Unlike SelectShortEdges, the starting half-edge is always included, and vertices
                ' are not filtered by Z.
                edge = vertex.Edge
                startEdge = edge

                length = edge.edgeLength(_vList)
                lengths(count) = length
                edges(count) = edge

                count += 1

                edge = edge.nextHE.twinHE

                Do While Not edge Is startEdge
                    length = edge.edgeLength(_vList)
                    lengths(count) = length
                    edges(count) = edge
                    edge = edge.nextHE.twinHE
                    count += 1
                Loop

                ReDim Preserve lengths(count - 1)
                ReDim Preserve edges(count - 1)
                System.Array.Sort(lengths, edges)
                shortestEdge = edges(0)
                length = lengths(0)

                ' If even the shortest edge is too long, none around this vertex qualifies:
                ' marking it -100 keeps it from being taken later, and the jump skips the
                ' second-edge search.
                If length > maxLength Then
                    shortestEdge.index = -100
                    GoTo AddEdges
                End If

                If count > 1 Then
                    ReDim weights(count - 2)
                    ReDim candidates(count - 2)
                    lastIndex = UBound(edges)
                    For candidateIndex = 1 To UBound(edges)

                        candidate = edges(candidateIndex)
                        candidateLength = lengths(candidateIndex)

                        angleDifference = GetAngleDifference(shortestEdge, candidate)
                        ' Weight scales length by how far the angle difference is from 180: length
                        ' 10 at 180 weighs 10, at 90 weighs 10 × (1 − 90/225) = 6, and at 0 weighs
                        ' 10 × 0.2 = 2, so differences far from 180 sort earlier.
                        weights(candidateIndex - 1) = (candidateLength * (1 - Math.Abs(180 - angleDifference) / 225))
                        candidates(candidateIndex - 1) = candidate
                    Next

                    System.Array.Sort(weights, candidates)

                    For candidateIndex = 0 To UBound(candidates)
                        candidate = candidates(candidateIndex)
                        ' The length is recomputed because the sorted weights no longer hold it;
                        ' candidates over the limit are marked -100 and skipped until one fits.
                        candidateLength = candidate.edgeLength(_vList)
                        If candidateLength > maxLength Then
                            candidate.index = -100
                        Else
                            secondEdge = candidate
                            Exit For
                        End If
                    Next
                End If
AddEdges:
                ' Only an unmarked edge is added, and adding it marks both half-edges -1 and
                ' raises Z at both ends, as in SelectShortEdges.
                If shortestEdge.index = 0 Then
                    collapsible.Add(shortestEdge)
                    shortestEdge.index = -1
                    shortestEdge.twinHE.index = -1
                    vertex.Z = vertex.Z + 1.0F
                    otherVertex = _vList(shortestEdge.twinHE.TargetVertex - 1)
                    otherVertex.Z = otherVertex.Z + 1.0F
                    count += 1
                End If
                If Not secondEdge Is Nothing Then
                    If secondEdge.index = 0 Then
                        collapsible.Add(secondEdge)
                        secondEdge.index = -1
                        secondEdge.twinHE.index = -1
                        vertex.Z = vertex.Z + 1.0F
                        otherVertex = _vList(secondEdge.twinHE.TargetVertex - 1)
                        otherVertex.Z = otherVertex.Z + 1.0F
                        count += 1
                    End If
                End If
                checkedCount += 1
            Next

            If Not isContinuing Then
                text1 = ResourceLoader.ane(65830)
                text2 = ResourceLoader.ane(200105)
                optionFlag = False
                DialogHelper.ShowMessage(text1, text2, optionFlag)
                ' Cancel and error both yield Nothing, which callers must tell apart from an empty
                ' list.
                result = Nothing
            Else
                result = collapsible
            End If
        Catch ex As Exception
            text2 = ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine()
            text1 = ResourceLoader.ane(200105)
            optionFlag = False
            DialogHelper.ShowMessage(text2, text1, optionFlag)
            result = Nothing
        Finally
            isContinuing = AppPaths.CloseProgressDialog(swProgress, pStepProg, pTrackCancel)
        End Try

        GetCollapsibleEdges = result
    End Function


End Class
End Namespace
