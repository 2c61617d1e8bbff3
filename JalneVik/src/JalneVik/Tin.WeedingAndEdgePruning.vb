' Thins a triangulated surface by picking edges from each vertex's spokes, pruning that edge list,
' and flagging vertices for weeding. Each vertex's spokes are reached by stepping from v.Edge
' along nextHE.twinHE until the walk returns to its start. GatherEdgesByLength or
' CollectEdgesForRemoval runs first: it builds the edge list, marks both halves of each chosen
' edge with index -1, and adds one to the Z of both end vertices. PruneEdgeList and
' RemoveFlatTriangles then drop entries from that list and subtract from Z to match.
' removeDataPointsByWeight reads the resulting Z counts to set or clear each vertex's bHull flag.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports System.Windows.Forms


Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Partial Public Class Tin

    ''' <summary>
    ''' Sets bHull on every vertex from index 4 up, using the Z counts left by the edge passes as
    ''' weights. bHull is cleared when the vertex's shortest spoke is longer than dMaxGap. It is
    ''' also cleared when Z is at most iWeed, the neighbours across a short opposite edge outweigh
    ''' the vertex, and that edge is shorter than dIntesectionTol. Nothing is removed from the model
    ''' here; only the flags change. Returns True when every vertex is visited, and False after a
    ''' cancel or an exception, each of which shows a message.
    ''' </summary>
    Public Function removeDataPointsByWeight(ByVal outFileName As String, ByVal dIntesectionTol As Double, ByVal dMaxGap As Double, ByVal iWeed As Integer, ByVal bAggressive As Boolean) As Boolean
        '***Gap should be the shortest edge length which it is ever likely to make sense to produce an edge.  In some cases this will be less than the 
        '	minimum intended density of the output model
        Dim l, iLast As Integer
        Dim bStatus, bEdgeDel As Boolean
        Dim dCurr, dIntersectionEdgeLength As Double
        Dim dCurrAngle As Single
        Dim hEdge, nextNext, smallestSpoke, twinNextNext As clsHEdge
        Dim elList As List(Of clsHEdge)
        Dim pProgDialog As ESRI.ArcGIS.Framework.IProgressDialog2 = Nothing
        Dim pStepProg As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
        Dim pTrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
        Dim sMsg As String, sCaption As String, bDisplayHelp As Boolean
        bStatus = False

        Try
            elList = New List(Of clsHEdge)
            Dim dReportScale As Double = Floor(Log10(_tList.Count - 4))
            Dim iMax, iCounter, iReport As Integer
            iMax = _vList.Count
            ' Progress is reported once every iReport vertices, so the cancel check also runs only
            ' that often.
            iReport = NativeMethods.GetProgressStep(iMax)

            bStatus = AppPaths.ShowProgressDialog(pProgDialog, pStepProg, pTrackCancel, iMax, iReport, ResourceLoader.ane(199298), ResourceLoader.ane(199357), True)
            iCounter = 0
            Dim v As clsVertex
            ' Vertices 0 to 3 are skipped, here and in the other vertex passes.
            For l = 4 To _vList.Count - 1
                If iCounter Mod iReport = 0 Then
                    pStepProg.Message = CStr(iCounter) & ResourceLoader.ane(64918) & CStr(iMax) & ResourceLoader.ane(199380)
                    bStatus = pTrackCancel.Continue
                    pStepProg.Step()
                    If Not bStatus Then Exit For
                End If
                iLast = 0
                Dim dSmallestSpokeLength() As Double
                ' Each vertex's spokes go into buffers of 1001 slots, which are cut down to the
                ' number actually found once the walk ends.
                ReDim dSmallestSpokeLength(1000)
                Dim smallestSpoke_array() As clsHEdge
                ReDim smallestSpoke_array(1000)
                v = _vList(l)
                ' The flag starts set on every visited vertex, and the tests below can only clear
                ' it.
                v.bHull = True
                ' Z is the vertex's count of chosen edges, which is compared with iWeed and with
                ' the counts of its neighbours.
                dCurrAngle = v.Z
                hEdge = v.Edge
                nextNext = hEdge
                dCurr = hEdge.edgeLength(_vList)
                dSmallestSpokeLength(iLast) = dCurr
                smallestSpoke_array(iLast) = hEdge
                iLast = iLast + 1
                ' Each spoke's target is v and its twin's target is the neighbour, so
                ' nextHE.twinHE is the next spoke around v. The walk stops when it comes back to
                ' the first spoke.
                hEdge = hEdge.nextHE.twinHE

                Do Until (hEdge Is nextNext)
                    dCurr = hEdge.edgeLength(_vList)
                    dSmallestSpokeLength(iLast) = dCurr
                    smallestSpoke_array(iLast) = hEdge
                    hEdge = hEdge.nextHE.twinHE
                    iLast = iLast + 1
                Loop
                ReDim Preserve dSmallestSpokeLength(iLast - 1)
                ReDim Preserve smallestSpoke_array(iLast - 1)

                ' Sorts the lengths in ascending order and reorders the edge array the same way,
                ' so index 0 holds the shortest spoke.
                Array.Sort(dSmallestSpokeLength, smallestSpoke_array)
                smallestSpoke = smallestSpoke_array(0)
                dCurr = dSmallestSpokeLength(0)
                bEdgeDel = False
                ' A vertex whose closest neighbour is farther than dMaxGap gets its flag cleared
                ' and is not weeded.
                If dCurr > dMaxGap Then
                    v.bHull = False
                    GoTo get_out
                End If
                ' Only vertices with a low weight are weeding candidates. For example, with iWeed
                ' = 2 a vertex with Z = 3 keeps its flag.
                If dCurrAngle <= iWeed Then
                    ' The shortest spoke runs a->v, so its nextHE.nextHE is the edge from the
                    ' triangle's third vertex back to a. That edge is the side of the triangle
                    ' that does not touch v.
                    nextNext = smallestSpoke.nextHE.nextHE
                    Dim v1 As clsVertex = _vList(nextNext.TargetVertex - 1)
                    Dim v2 As clsVertex = _vList(nextNext.twinHE.TargetVertex - 1)
                    If bAggressive Then
                        ' The aggressive test compares the neighbours' mean with v's weight, while
                        ' the normal test requires each neighbour to be heavier. For example, with
                        ' v.Z = 1 and neighbours 3 and 0, the sum 3 > 2 passes here, but the
                        ' normal test fails because 0 is not greater than 1.
                        If v1.Z + v2.Z > 2 * dCurrAngle Then
                            dIntersectionEdgeLength = nextNext.edgeLength(_vList)
                            If dIntersectionEdgeLength < dIntesectionTol Then
                                v.bHull = False
                                bEdgeDel = True
                            End If
                        End If
                    Else
                        If v1.Z > dCurrAngle And v2.Z > dCurrAngle Then
                            dIntersectionEdgeLength = nextNext.edgeLength(_vList)
                            If dIntersectionEdgeLength < dIntesectionTol Then
                                v.bHull = False
                                bEdgeDel = True
                            End If
                        End If
                    End If

                    ' The same test is repeated on the triangle on the other side of the shortest
                    ' spoke. There the edge after the twin (a to the far vertex) is the side that
                    ' avoids v.
                    If Not bEdgeDel Then
                        twinNextNext = smallestSpoke.twinHE.nextHE
                        v1 = _vList(twinNextNext.TargetVertex - 1)
                        v2 = _vList(twinNextNext.twinHE.TargetVertex - 1)
                        If bAggressive Then
                            If v1.Z + v2.Z > 2 * dCurrAngle Then
                                dIntersectionEdgeLength = twinNextNext.edgeLength(_vList)
                                If dIntersectionEdgeLength < dIntesectionTol Then
                                    v.bHull = False
                                    bEdgeDel = True
                                End If
                            End If
                        Else
                            If v1.Z > dCurrAngle And v2.Z > dCurrAngle Then
                                dIntersectionEdgeLength = twinNextNext.edgeLength(_vList)
                                If dIntersectionEdgeLength < dIntesectionTol Then
                                    v.bHull = False
                                    bEdgeDel = True
                                End If
                            End If
                        End If
                    End If
                End If
get_out:
                iCounter = iCounter + 1
            Next
            ' bStatus is still False only if the user cancelled, because the loop leaves early
            ' only in that case.
            If Not bStatus Then
                sMsg = ResourceLoader.ane(65830)
                sCaption = ResourceLoader.ane(199415)
                bDisplayHelp = False
                DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
                removeDataPointsByWeight = False
                Exit Function
            Else
                removeDataPointsByWeight = True
            End If
        Catch ex As Exception
            sMsg = ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine()
            sCaption = ResourceLoader.ane(199442)
            bDisplayHelp = False
            DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
            Return False
        Finally
            ' The progress dialog is closed on every path out of the Try block, including the
            ' early Exit Function.
            bStatus = AppPaths.CloseProgressDialog(pProgDialog, pStepProg, pTrackCancel)
        End Try

    End Function
    ''' <summary>
    ''' Builds a list of edges by choosing up to two spokes at each vertex from index 4 up. The
    ''' first is the shortest spoke. The second is the first spoke in length order whose angle from
    ''' the shortest lies strictly between 60 and 300, or the second-longest spoke if none does. A
    ''' chosen edge is added only if its index is still 0. Both halves are then set to -1, so a
    ''' neighbour reaching the same edge cannot add it again, and the Z of both end vertices goes up
    ''' by one. Returns Nothing after a cancel or an exception.
    ''' </summary>
    Friend Function CollectEdgesForRemoval(ByVal gap_tol As Double) As List(Of clsHEdge)
        '***Gap should be the shortest edge length which it is ever likely to make sense to produce an edge.  In some cases this will be less than the 
        '	minimum intended density of the output model
        Dim l, k, lLast As Integer
        Dim bStatus As Boolean
        Dim dCurr As Double
        Dim hEdge, nextNext, smallestSpoke As clsHEdge
        Dim elList As List(Of clsHEdge)
        Dim pProgDialog As ESRI.ArcGIS.Framework.IProgressDialog2 = Nothing
        Dim pStepProg As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
        Dim pTrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
        Dim sMsg As String, sCaption As String, bDisplayHelp As Boolean
        Dim smallestSpoke_index As Integer = Nothing
        bStatus = False
        Dim rtnclGoodEdges As List(Of clsHEdge)

        Try
            elList = New List(Of clsHEdge)
            Dim dReportScale As Double = Floor(Log10(_tList.Count - 4))
            Dim iMax, iCounter, iReport As Integer
            iMax = _vList.Count
            iReport = NativeMethods.GetProgressStep(iMax)

            bStatus = AppPaths.ShowProgressDialog(pProgDialog, pStepProg, pTrackCancel, iMax, iReport, ResourceLoader.ane(199491), ResourceLoader.ane(199556), True)

            iCounter = 0
            For l = 4 To _vList.Count - 1
                If iCounter Mod iReport = 0 Then
                    pStepProg.Message = CStr(iCounter) & ResourceLoader.ane(64918) & CStr(iMax) & ResourceLoader.ane(199380)
                    bStatus = pTrackCancel.Continue
                    pStepProg.Step()
                    If Not bStatus Then Exit For
                End If

                lLast = 0

                Dim dSmallestSpokeLength() As Double
                ReDim dSmallestSpokeLength(1000)
                Dim smallestSpoke_array() As clsHEdge
                ReDim smallestSpoke_array(1000)
                Dim v As clsVertex = _vList(l)
                hEdge = v.Edge
                nextNext = hEdge
                dCurr = hEdge.edgeLength(_vList)
                dSmallestSpokeLength(lLast) = dCurr
                smallestSpoke_array(lLast) = hEdge
                lLast = lLast + 1
                hEdge = hEdge.nextHE.twinHE
                Do Until hEdge Is nextNext
                    dCurr = hEdge.edgeLength(_vList)
                    dSmallestSpokeLength(lLast) = dCurr
                    smallestSpoke_array(lLast) = hEdge
                    hEdge = hEdge.nextHE.twinHE
                    lLast = lLast + 1
                Loop
                ReDim Preserve dSmallestSpokeLength(lLast - 1)
                ReDim Preserve smallestSpoke_array(lLast - 1)

                Array.Sort(dSmallestSpokeLength, smallestSpoke_array)
                smallestSpoke = smallestSpoke_array(0)
                dCurr = dSmallestSpokeLength(0)
                ' A shortest spoke longer than gap_tol is set to -100, so the index test below
                ' does not add it. Only this half is set; its twin keeps its own index.
                If dCurr > gap_tol Then
                    smallestSpoke.index = -100
                End If
                Dim kHE As clsHEdge = Nothing
                Dim dBoundSpokeLength As Double
                ' The loop skips the longest spoke. For example, with spokes 2, 3, 5 and 8,
                ' gap_tol 6, and angles 30 and 120 from the shortest spoke, the loop stops at k =
                ' 2 and kHE is the spoke of length 5. The 8 is never set to -100. With only two
                ' spokes the loop does not run and kHE stays Nothing.
                For k = 1 To UBound(smallestSpoke_array) - 1
                    kHE = smallestSpoke_array(k)
                    dBoundSpokeLength = dSmallestSpokeLength(k)

                    If dBoundSpokeLength > gap_tol Then
                        kHE.index = -100 'At present the gap_tol represents the shortest spokelength we would consider.
                    End If
                    Dim dInclusionAngle As Double = GetAngleDifference(smallestSpoke, kHE)
                    If dInclusionAngle > 60 And dInclusionAngle < 300 Then
                        Exit For
                    End If
                Next
                ' Adding an edge raises the Z of both end vertices. These counts are what
                ' PruneEdgeList, RemoveFlatTriangles and removeDataPointsByWeight read and adjust
                ' later.
                If smallestSpoke.index = 0 Then
                    elList.Add(smallestSpoke)
                    smallestSpoke.index = -1
                    smallestSpoke.twinHE.index = -1
                    v.Z += 1
                    Dim v1 As clsVertex = _vList(smallestSpoke.twinHE.TargetVertex - 1)
                    v1.Z += 1
                    lLast += 1
                End If
                ' A second spoke that was set to -100 above, or that a neighbour chose earlier, is
                ' not added.
                If Not kHE Is Nothing Then
                    If kHE.index = 0 Then
                        elList.Add(kHE)
                        kHE.index = -1
                        kHE.twinHE.index = -1
                        v.Z += 1
                        Dim v1 As clsVertex = _vList(kHE.twinHE.TargetVertex - 1)
                        v1.Z += 1
                        lLast += 1
                    End If
                End If
                iCounter = iCounter + 1
            Next
            If Not bStatus Then
                sMsg = ResourceLoader.ane(65830)
                sCaption = ResourceLoader.ane(199585)
                bDisplayHelp = False
                DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
                ' A cancelled run returns Nothing rather than a partial list.
                rtnclGoodEdges = Nothing
            Else
                rtnclGoodEdges = elList
            End If
        Catch ex As Exception
            sMsg = ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine()
            sCaption = ResourceLoader.ane(199585)
            bDisplayHelp = False
            DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
            rtnclGoodEdges = Nothing
        Finally
            bStatus = AppPaths.CloseProgressDialog(pProgDialog, pStepProg, pTrackCancel)
        End Try
        Return rtnclGoodEdges

    End Function
    ''' <summary>
    ''' Thins an edge list built by the collection passes, at each vertex from index 4 whose Z is
    ''' above 2. Spokes whose index is -1 are sorted by length. An edge to a neighbour with Z of 1
    ''' is dropped. An edge to a neighbour with Z of 3 is dropped only if it is longer than dGapTol.
    ''' In aggressive mode, a vertex whose longest chosen spoke matched neither Z test can also lose
    ''' the spoke closest to perpendicular to its shortest one. Each removal from the list takes one
    ''' off the Z of both ends. Index marks stay at -1.
    ''' </summary>
    Friend Function PruneEdgeList(ByRef edgeList As List(Of clsHEdge), ByVal dGapTol As Double, ByVal bAggressive As Boolean) As Boolean
        '***Gap should be the shortest edge length which it is ever likely to make sense to produce an edge.  In some cases this will be less than the 
        '	minimum intended density of the output model
        Dim spokeDeletable As Boolean
        Dim l, k, lLast As Integer
        Dim v As clsVertex
        Dim h1 As clsHEdge
        Dim bStatus As Boolean
        Dim dCurr As Double
        Dim hEdge, nextNext As clsHEdge
        Dim pProgDialog As ESRI.ArcGIS.Framework.IProgressDialog2 = Nothing
        Dim pStepProg As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
        Dim pTrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
        Dim sMsg As String, sCaption As String, bDisplayHelp As Boolean
        Dim iNext As Integer = 0

        Try
            Dim dReportScale As Double = Floor(Log10(_tList.Count - 4))
            Dim iMax, iCount, iReport As Integer
            iMax = _vList.Count
            iReport = NativeMethods.GetProgressStep(iMax)

            bStatus = AppPaths.ShowProgressDialog(pProgDialog, pStepProg, pTrackCancel, iMax, iReport, ResourceLoader.ane(199610), ResourceLoader.ane(199671), True)
            iCount = 0
            For l = 4 To _vList.Count - 1
                If iCount Mod iReport = 0 Then
                    pStepProg.Message = CStr(iCount) & ResourceLoader.ane(64918) & CStr(iMax) & ResourceLoader.ane(199380)
                    bStatus = pTrackCancel.Continue
                    pStepProg.Step()
                    If Not bStatus Then Exit For
                End If
                lLast = 0

                Dim dEdgeLength() As Double
                ReDim dEdgeLength(1000)
                Dim EdgeLength_objected() As clsHEdge
                ReDim EdgeLength_objected(1000)

                v = _vList(l)
                ' A vertex with two or fewer chosen edges is left as it is.
                If v.Z <= 2 Then GoTo loop_out
                Dim dSmallestSpokeLength As Double
                hEdge = v.Edge
                nextNext = hEdge
                ' Only spokes set to -1, meaning edges chosen earlier, are gathered. Both halves
                ' of a chosen edge carry -1, so the incoming half seen from v qualifies.
                If hEdge.index = -1 Then
                    dCurr = hEdge.edgeLength(_vList)
                    dEdgeLength(lLast) = dCurr
                    EdgeLength_objected(lLast) = hEdge
                    lLast = lLast + 1
                End If
                hEdge = hEdge.nextHE.twinHE
                Do Until hEdge Is nextNext
                    If hEdge.index = -1 Then
                        dCurr = hEdge.edgeLength(_vList)
                        dEdgeLength(lLast) = dCurr
                        EdgeLength_objected(lLast) = hEdge
                        lLast = lLast + 1
                    End If
                    hEdge = hEdge.nextHE.twinHE
                Loop

                ReDim Preserve dEdgeLength(lLast - 1)
                ReDim Preserve EdgeLength_objected(lLast - 1)

                Array.Sort(dEdgeLength, EdgeLength_objected)

                ' Z values change as this loop runs, so later spokes are tested against counts
                ' already lowered by earlier removals. spokeDeletable is reset for each spoke, so
                ' after the loop it holds the result for the longest spoke only.
                For k = 0 To UBound(EdgeLength_objected)
                    spokeDeletable = False
                    Dim smallestSpokeLen As Double
                    Dim kHE As clsHEdge = EdgeLength_objected(k)
                    smallestSpokeLen = dEdgeLength(k)
                    Dim v1 As clsVertex = _vList(kHE.twinHE.TargetVertex - 1)
                    ' Either half may be the one stored in the list, so both are checked. Each
                    ' half actually removed lowers both counts once.
                    If v1.Z = 1 Then
                        spokeDeletable = True
                        If edgeList.Contains(kHE) Then
                            Dim bRemove As Boolean = edgeList.Remove(kHE)
                            v.Z -= 1
                            v1.Z -= 1
                        End If
                        If edgeList.Contains(kHE.twinHE) Then
                            Dim bRemove As Boolean = edgeList.Remove(kHE.twinHE)
                            v.Z -= 1
                            v1.Z -= 1
                        End If
                    ElseIf v1.Z = 3 Then
                        spokeDeletable = True
                        If smallestSpokeLen > dGapTol Then
                            If edgeList.Contains(kHE) Then
                                Dim bRemove As Boolean = edgeList.Remove(kHE)
                                v.Z -= 1
                                v1.Z -= 1
                            End If
                            If edgeList.Contains(kHE.twinHE) Then
                                edgeList.Remove(kHE.twinHE)
                                v.Z -= 1
                                v1.Z -= 1
                            End If
                        End If
                    End If
                Next
                ' spokeDeletable follows the Z test alone, so a spoke to a Z-of-3 vertex that is within
                ' dGapTol still blocks the aggressive pass.
                If Not spokeDeletable Then
                    ' sh0 is the shortest chosen spoke. If it is the only one, no candidate is
                    ' found and nothing is removed.
                    If bAggressive Then
                        Dim dAngMin, dAngCurr As Double
                        Dim sh0, sh1 As clsHEdge
                        sh0 = EdgeLength_objected(0)
                        dSmallestSpokeLength = dEdgeLength(0)
                        dAngMin = 999999
                        sh1 = Nothing
                        For k = 1 To UBound(EdgeLength_objected)
                            h1 = EdgeLength_objected(k)
                            dAngCurr = GetAngleDifference(sh0, h1)
                            ' The angle is folded into the range 0 to 180, so spokes pointing
                            ' opposite ways score the same.
                            If dAngCurr > 180 Then
                                dAngCurr = dAngCurr - 180
                            End If
                            ' The spoke whose folded angle is nearest 90 wins, and ties keep the
                            ' earlier, shorter spoke. For example, folded angles 100 and 70 score
                            ' 10 and 20, so the 100 spoke is chosen. The large starting value
                            ' ensures the first candidate is always taken.
                            If Abs(90 - dAngCurr) < dAngMin Then
                                dAngMin = Abs(90 - dAngCurr)
                                sh1 = h1
                            End If

                        Next
                        If Not sh1 Is Nothing Then
                            Dim dSpokeLen As Double = sh1.edgeLength(_vList)
                            ' The perpendicular spoke is removed only if it is longer than
                            ' dGapTol.
                            If dSpokeLen > dGapTol Then
                                Dim v1 As clsVertex = _vList(sh1.twinHE.TargetVertex - 1)
                                If edgeList.Contains(sh1) Then
                                    Dim bRemove As Boolean = edgeList.Remove(sh1)
                                    v.Z -= 1
                                    v1.Z -= 1
                                End If
                                If edgeList.Contains(sh1.twinHE) Then
                                    edgeList.Remove(sh1.twinHE)
                                    v.Z -= 1
                                    v1.Z -= 1
                                End If
                            End If
                        End If

                    End If
                End If


loop_out:
                iCount = iCount + 1
            Next
            If Not bStatus Then
                sMsg = ResourceLoader.ane(65830)
                sCaption = ResourceLoader.ane(199698)
                bDisplayHelp = False
                DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
                PruneEdgeList = False
            Else
                PruneEdgeList = True
            End If
        Catch ex As Exception
            sMsg = ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine()
            sCaption = ResourceLoader.ane(199698)
            bDisplayHelp = False
            DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
            Return False
        Finally
            bStatus = AppPaths.CloseProgressDialog(pProgDialog, pStepProg, pTrackCancel)
        End Try

    End Function
    ''' <summary>
    ''' Goes over every triangle whose inDA is not 0 and picks out those whose three half-edges are
    ''' all set to -1. In each such triangle it sets the longest side to -2 and removes that side,
    ''' or its twin, from edgeList. Each half removed lowers the Z of both end vertices. Returns
    ''' False after a cancel or an exception.
    ''' </summary>
    Friend Function RemoveFlatTriangles(ByRef edgeList As List(Of clsHEdge)) As Boolean
        Dim bStatus As Boolean
        Dim h0, h1, h2, first_h As clsHEdge 'three edges of a triangle
        Dim firstHedge, twinHedge As clsHEdge
        Dim dLongEdge As clsTriangle
        Dim l As Integer
        Dim iCounter As Integer = 0
        Dim pProgDialog As ESRI.ArcGIS.Framework.IProgressDialog2 = Nothing
        Dim pStepProg As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
        Dim pTrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
        Dim sMsg As String, sCaption As String, bDisplayHelp As Boolean

        Try
            Dim dReportScale As Double = Floor(Log10(_tList.Count - 4))
            Dim iMax, iCount, iReport As Integer
            iMax = _tList.Count
            iReport = NativeMethods.GetProgressStep(iMax)

            bStatus = AppPaths.ShowProgressDialog(pProgDialog, pStepProg, pTrackCancel, iMax, iReport, ResourceLoader.ane(199741), ResourceLoader.ane(199671), True)
            iCount = 0
            ' Unlike the vertex passes, this loop starts at triangle 0.
            For l = 0 To _tList.Count - 1
                If iCount Mod iReport = 0 Then
                    pStepProg.Message = CStr(iCount) & ResourceLoader.ane(64918) & CStr(iMax) & ResourceLoader.ane(199380)
                    bStatus = pTrackCancel.Continue
                    pStepProg.Step()
                    If Not bStatus Then Exit For
                End If

                dLongEdge = _tList(l)
                If dLongEdge.inDA = 0 Then GoTo NextL
                first_h = dLongEdge.Edge
                h0 = first_h
                h1 = h0.nextHE
                h2 = h1.nextHE
                ' Triangles with all three sides chosen are the ones thinned, by dropping their
                ' longest side.
                If h0.index = -1 And h1.index = -1 And h2.index = -1 Then

                    Dim hyp0, hyp1, hyp2 As Double
                    hyp0 = EdgeLength(h0)
                    hyp1 = EdgeLength(h1)
                    hyp2 = EdgeLength(h2)
                    ' On ties the later side wins. For example, lengths 5, 3 and 4 pick h0.
                    ' Lengths 3, 4 and 4 fall to the else branches and pick h2.
                    If hyp0 > hyp1 Then
                        If hyp0 > hyp2 Then
                            ' The -2 mark is set on this half only. The twin stays at -1, so the
                            ' neighbouring triangle can still qualify and pick the same edge.
                            h0.index = -2
                            firstHedge = h0 'Each of these is one side of a long thin triangle
                            twinHedge = firstHedge.twinHE
                        Else
                            h2.index = -2
                            firstHedge = h2
                            twinHedge = firstHedge.twinHE
                        End If
                    Else
                        If hyp1 > hyp2 Then
                            h1.index = -2
                            firstHedge = h1
                            twinHedge = firstHedge.twinHE
                        Else
                            h2.index = -2
                            firstHedge = h2
                            twinHedge = firstHedge.twinHE
                        End If
                    End If
                    ' Contains guards the counts. If the neighbouring triangle later picks the
                    ' same edge, it is no longer in the list and Z is not lowered twice.
                    If edgeList.Contains(firstHedge) Then
                        Dim bRemove As Boolean = edgeList.Remove(firstHedge)
                        Dim v1 As clsVertex = _vList(firstHedge.TargetVertex - 1)
                        v1.Z -= 1
                        Dim v2 As clsVertex = _vList(twinHedge.TargetVertex - 1)
                        v2.Z -= 1
                    End If
                    If edgeList.Contains(twinHedge) Then
                        edgeList.Remove(twinHedge)
                        Dim v1 As clsVertex = _vList(firstHedge.TargetVertex - 1)
                        v1.Z -= 1
                        Dim v2 As clsVertex = _vList(twinHedge.TargetVertex - 1)
                        v2.Z -= 1
                    End If
                End If
NextL:
                iCount = iCount + 1
            Next

            If Not bStatus Then
                sMsg = ResourceLoader.ane(65830)
                sCaption = ResourceLoader.ane(199796)
                bDisplayHelp = False
                DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
                RemoveFlatTriangles = False
            Else
                RemoveFlatTriangles = True
            End If

        Catch ex As Exception
            sMsg = ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine()
            sCaption = ResourceLoader.ane(199796)
            bDisplayHelp = False
            DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
            Return False
        Finally
            bStatus = AppPaths.CloseProgressDialog(pProgDialog, pStepProg, pTrackCancel)
        End Try
    End Function
    ''' <summary>
    ''' Builds an edge list from the two shortest spokes of each vertex from index 4 up, with no
    ''' angle test and no progress dialog. Each chosen edge whose index is still 0 is added. Both
    ''' halves are then set to -1, and the Z of both end vertices goes up by one. Returns the list,
    ''' or Nothing after an exception.
    ''' </summary>
    Friend Function GatherEdgesByLength(ByVal sBasePath As String, ByVal dLengthTol As Double) As List(Of clsHEdge)
        Dim l As Integer, iCounter As Integer = 0
        Dim iBoundSpokeCount As Integer
        Dim v As clsVertex
        Dim h0, h1 As clsHEdge
        Dim bStatus As Boolean
        Dim hEdge, nextNext As clsHEdge
        Dim currHedgeRecord As clsHEdge
        Dim hedge_array As List(Of clsHEdge)
        Dim sMsg As String, sCaption As String, bDisplayHelp As Boolean

        bStatus = False

        Try
            hedge_array = New List(Of clsHEdge)
            Dim dReportScale As Double = Floor(Log10(_tList.Count - 4))
            For l = 4 To _vList.Count - 1
                iBoundSpokeCount = 0
                Dim v3 As clsVertex
                v = _vList(l)
                h0 = v.Edge
                ' iBoundSpokeCount counts spokes already set to -1 as the walk passes them.
                If h0.index = -1 Then
                    iBoundSpokeCount += 1
                End If
                currHedgeRecord = h0
                hEdge = h0
                h1 = h0.nextHE.twinHE
                If h1.index = -1 Then
                    iBoundSpokeCount += 1
                End If
                ' The first two spokes around v seed the shortest (hEdge) and the second-shortest
                ' (nextNext).
                If h1.edgeLength(_vList) < h0.edgeLength(_vList) Then
                    hEdge = h1
                    nextNext = h0
                Else
                    hEdge = h0
                    nextNext = h1
                End If
                Dim dSmallestSpoke As Double = hEdge.edgeLength(_vList)
                Dim dSecondSpoke As Double = nextNext.edgeLength(_vList)
                h0 = h1
                ' The walk continues from the second spoke and stops just before it would return
                ' to v.Edge, so each spoke is measured once.
                Do Until h1 Is currHedgeRecord
                    h1 = h0.nextHE.twinHE
                    If h1 Is currHedgeRecord Then Exit Do
                    If h1.index = -1 Then
                        iBoundSpokeCount += 1
                    End If
                    Dim dDum As Double = h1.edgeLength(_vList)
                    ' Strict comparisons mean a spoke equal to the current second does not replace
                    ' it. For example, with lengths 4, 6, 3 and 5 in walk order, the seeds are 4
                    ' and 6. Then 3 moves 4 into second place, and 5 changes nothing, leaving 3
                    ' and 4.
                    If dDum < dSecondSpoke Then
                        If dDum < dSmallestSpoke Then
                            dSecondSpoke = dSmallestSpoke
                            nextNext = hEdge
                            dSmallestSpoke = dDum
                            hEdge = h1
                        Else
                            dSecondSpoke = dDum
                            nextNext = h1
                        End If
                    End If
                    h0 = h1
                Loop
                ' The shortest spoke is added unless a neighbour already chose the same edge,
                ' which would have set its index to -1.
                If hEdge.index = 0 Then
                    hedge_array.Add(hEdge)
                    hEdge.index = -1
                    hEdge.twinHE.index = -1
                    v.Z += 1
                    v3 = _vList(hEdge.twinHE.TargetVertex - 1)
                    v3.Z += 1
                    iBoundSpokeCount += 1
                End If
                'second block - capture nextNext
                If nextNext.index = 0 Then
                    ' Both spokes may be added, so a vertex can gain up to two to its Z here, on
                    ' top of the counts added by neighbours choosing edges to it.
                    hedge_array.Add(nextNext)
                    nextNext.index = -1
                    nextNext.twinHE.index = -1
                    v.Z += 1
                    v3 = _vList(nextNext.twinHE.TargetVertex - 1)
                    v3.Z += 1
                    iBoundSpokeCount += 1
                End If
            Next
            GatherEdgesByLength = hedge_array
        Catch ex As Exception
            sMsg = ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine()
            sCaption = ResourceLoader.ane(199831)
            bDisplayHelp = False
            DialogHelper.ShowMessage(sMsg, sCaption, bDisplayHelp)
            Return Nothing
        End Try

    End Function

End Class
End Namespace
