' Exports parts of the triangulated surface to binary files: vertices, optionally classed as pits
' or peaks against their neighbours; each triangle edge once; and a concave outline made by
' cutting long boundary edges. All three methods walk the same half-edge structure, where twinHE,
' nextHE and the 1-based DestinationVertex into _vList link triangles, and triangle.inDA serves as
' the inside/outside flag. Each method returns the negated number of items written on success,
' 1000001 when cancelled from the optional progress form, and 1000099 after logging an exception.
' wEdges changes half-edge index and wConcaveHull changes triangle inDA, so later calls see what
' earlier ones left behind.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports MyHost

Partial Public Class TinSurface
    'holds the data for the TIN (mesh)

    'holds the numer of data nodes in the mesh

    'used to flag for no Z value

    'Zero Double value

    '*************  procedures start here ****************************

    Public Function wNodes(ByVal outFileName As String, ByVal bType As Boolean, ByVal bNoFlat As Boolean, ByRef frmProg As frmRun) As Integer
        ' Writes one record per qualifying vertex: an Int32 type followed by x, y, z. With bType
        ' False, a vertex qualifies when any triangle around it has nonzero inDA, and its type
        ' stays 0. With bType True, it qualifies only as a pit (1, no lower neighbour) or a peak
        ' (2, no higher neighbour), judged over edges that touch a flagged triangle. Vertices
        ' whose z equals DefaultZ are never written.
        Dim iProgMax, iProgStep As Integer
        Dim bDone As Boolean
        Dim bw As BinaryWriter
        Dim bPeak, bProgress, bPit, bWrite As Boolean
        Dim vtx As clsVertex
        Dim nbr As clsVertex = Nothing
        bw = New BinaryWriter(File.Open(outFileName, FileMode.Create))
        Dim iNodeType As Integer
        Dim iCount As Integer = 0
        iNodeType = 0
        bWrite = False
        bProgress = False
        Dim i As Integer
        Dim heCur, heStart As clsHEdge
        Try
            If Not frmProg Is Nothing Then
                bProgress = True
            End If
            If bProgress Then
                tCommon.GetOrderOfMagnitude(_dnodes, iProgMax, iProgStep)
                frmProg.initStep(EmbeddedData.ah(4515), "", 0, iProgMax, iProgStep)
                frmProg.Show()
                Application.DoEvents()
            End If
            For i = 0 To _vList.Count - 1
                If bProgress Then
                    ' Progress and the cancel check are keyed to iCount, the number of vertices
                    ' written so far, not to the loop index i.
                    If iCount Mod iProgStep = 0 Then
                        If frmProg.cancelPressed Then
                            tCommon.ET_WriteLogEntry(EmbeddedData.ah(3897), EmbeddedData.ah(4548), False)
                            bw.Close()
                            Return 1000001
                        End If
                        frmProg.updateProgress("", "", iCount)
                    End If
                End If
                ' Indices 0 to 3 of _vList are never exported.
                If i > 3 Then
                    vtx = _vList(i)
                    bDone = False
                    bWrite = False
                    ' Rotating with nextHE.twinHE keeps the same destination vertex, so the loop
                    ' visits every edge around one vertex and stops on returning to heStart.
                    heStart = vtx.he
                    heCur = heStart
                    bPeak = True
                    bPit = True
                    If vtx.z <> DefaultZ Then
                        Do While Not bDone
                            If bType Then
                                If fnNotZero(heCur.triangle.inDA) Or fnNotZero(heCur.twinHE.triangle.inDA) Then
                                    ' The twin's destination is the start of heCur, the far end of
                                    ' the edge; DestinationVertex is 1-based, hence the -1.
                                    ' Neighbours at DefaultZ leave both flags unchanged.
                                    nbr = _vList(heCur.twinHE.DestinationVertex - 1)
                                    ' Example with vtx.z = 10: neighbours 8 and 12 clear bPit and
                                    ' bPeak, so the vertex is dropped. With neighbours 8 and 10
                                    ' and bNoFlat True, the equal 10 clears both, so it is
                                    ' dropped. With bNoFlat False the 10 is ignored, and the
                                    ' vertex is written as a peak.
                                    If bNoFlat Then
                                        If nbr.z <> DefaultZ Then
                                            If vtx.z > nbr.z Then
                                                bPit = False
                                            ElseIf vtx.z < nbr.z Then
                                                bPeak = False
                                            ElseIf vtx.z = nbr.z Then
                                                bPit = False
                                                bPeak = False
                                            End If
                                        End If
                                        ' Once both flags are false, no later neighbour can set
                                        ' them again, so the walk stops early.
                                        If Not bPeak And Not bPit Then
                                            bWrite = False
                                            bDone = True
                                        End If
                                    Else
                                        If nbr.z <> DefaultZ Then
                                            If vtx.z > nbr.z Then
                                                bPit = False
                                            ElseIf vtx.z < nbr.z Then
                                                bPeak = False
                                            End If
                                        End If
                                        If Not bPeak And Not bPit Then
                                            bWrite = False
                                            bDone = True
                                        End If
                                    End If
                                End If
                                heCur = heCur.nextHE.twinHE
                                If heCur Is heStart Then
                                    If bPeak Or bPit Then
                                        bWrite = True
                                    Else
                                        bWrite = False
                                    End If
                                    bDone = True
                                End If
                            Else
                                ' Without bType, the first flagged triangle found around the
                                ' vertex is enough to write it.
                                If heCur.triangle.inDA <> 0 Then
                                    bWrite = True
                                    bDone = True
                                Else
                                    heCur = heCur.nextHE.twinHE
                                End If
                                If heCur Is heStart Then
                                    bDone = True
                                End If
                            End If
                        Loop
                        ' iNodeType is not reset per vertex. With bType False it stays 0. With
                        ' bType True, bWrite implies that one flag is set, so it is always
                        ' reassigned.
                        If bWrite Then
                            If bType Then
                                ' A vertex whose checked neighbours are all DefaultZ, or all equal
                                ' when bNoFlat is False, keeps both flags and is written as a pit,
                                ' because bPit is tested first.
                                If bPit Then
                                    iNodeType = 1
                                ElseIf bPeak Then
                                    iNodeType = 2
                                End If
                            End If
                            bw.Write(iNodeType)
                            bw.Write(vtx.x)
                            bw.Write(vtx.y)
                            bw.Write(vtx.z)
                            iCount = iCount + 1
                        End If
                    End If
                End If
            Next
            If bProgress Then
                frmProg.Hide()
            End If
            bw.Close()
            Return -iCount
        Catch ex As Exception
            tCommon.ET_WriteLogEntry(EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString.Invoke(), EmbeddedData.ah(4548), False)
            bw.Close()
            Return 1000099
        End Try
    End Function

    Private Shared Function fnNotZero(ByVal iValue As Integer) As Boolean
        Return Not (iValue = 0)
    End Function

    ''' <summary>
    ''' Writes each edge of the triangles with nonzero inDA as an Int32 type, then start x, y, z and
    ''' end x, y, z. sOption picks one edgeType (mapped to 0, 1 or 2). The option compared on each
    ''' edge accepts every edge, and records then carry whatever iEdgeType holds, which is 0 when no
    ''' mapping matched.
    ''' </summary>
    Public Function wEdges(ByVal outFileName As String, ByVal sOption As String, ByRef frmProg As frmRun) As Integer
        Dim iEdgeType As Integer
        Dim bw As New BinaryWriter(File.Open(outFileName, FileMode.Create))
        Dim bProgress As Boolean
        Dim he As clsHEdge
        Dim tri As clsTriangle
        Dim iCount As Integer = 0
        bProgress = False
        Dim i As Integer
        Try
            If Not frmProg Is Nothing Then
                bProgress = True
            End If
            If bProgress Then
                frmProg.initStep(EmbeddedData.ah(4561), EmbeddedData.ah(3876), 1, 2, 1)
                frmProg.Show()
                Application.DoEvents()
            End If
            If sOption = EmbeddedData.ah(4594) Then
                iEdgeType = 0
            ElseIf sOption = EmbeddedData.ah(4609) Then
                iEdgeType = 1
            ElseIf sOption = EmbeddedData.ah(4618) Then
                iEdgeType = 2
            End If
            For i = 0 To _tList.Count - 1
                tri = _tList(i)
                If tri.inDA <> 0 Then
                    ' The three half-edges of the triangle are he, he.nextHE and he.nextHE.nextHE;
                    ' the same test runs on each.
                    he = tri.he
                    ' index = 0 marks an edge not yet written. Setting -1 on both halves stops the
                    ' neighbouring flagged triangle from writing the shared edge again. Nothing
                    ' here resets index, so edges written by an earlier call are skipped.
                    If (sOption = EmbeddedData.ah(2439) Or he.edgeType = iEdgeType) And he.index = 0 Then
                        bw.Write(iEdgeType)
                        ' The start point is the twin's destination and the end point is the
                        ' half-edge's own destination.
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).x)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).y)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).z)
                        bw.Write(_vList(he.DestinationVertex - 1).x)
                        bw.Write(_vList(he.DestinationVertex - 1).y)
                        bw.Write(_vList(he.DestinationVertex - 1).z)
                        he.index = -1
                        he.twinHE.index = -1
                        iCount = iCount + 1
                    End If
                    he = he.nextHE
                    If (sOption = EmbeddedData.ah(2439) Or he.edgeType = iEdgeType) And he.index = 0 Then
                        bw.Write(iEdgeType)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).x)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).y)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).z)
                        bw.Write(_vList(he.DestinationVertex - 1).x)
                        bw.Write(_vList(he.DestinationVertex - 1).y)
                        bw.Write(_vList(he.DestinationVertex - 1).z)
                        he.index = -1
                        he.twinHE.index = -1
                        iCount = iCount + 1
                    End If
                    he = he.nextHE
                    If (sOption = EmbeddedData.ah(2439) Or he.edgeType = iEdgeType) And he.index = 0 Then
                        bw.Write(iEdgeType)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).x)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).y)
                        bw.Write(_vList(he.twinHE.DestinationVertex - 1).z)
                        bw.Write(_vList(he.DestinationVertex - 1).x)
                        bw.Write(_vList(he.DestinationVertex - 1).y)
                        bw.Write(_vList(he.DestinationVertex - 1).z)
                        he.index = -1
                        he.twinHE.index = -1
                        iCount = iCount + 1
                    End If
                End If
            Next
            If bProgress Then
                frmProg.Hide()
            End If
            bw.Close()
            Return -iCount
        Catch ex As Exception
            tCommon.ET_WriteLogEntry(EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString.Invoke(), EmbeddedData.ah(4627), False)
            bw.Close()
            Return 1000099
        End Try
    End Function

    ''' <summary>
    ''' Builds a concave outline of the flagged triangles in three phases. First it collects
    ''' boundary edges longer than dDist into a list sorted longest first. Then it keeps removing
    ''' the triangle behind the longest candidate, and finally it walks the resulting boundary and
    ''' writes its vertices. Removal clears inDA, so the flagged region itself shrinks.
    ''' </summary>
    Public Function wConcaveHull(ByVal dDist As Double, ByVal outFileName As String, ByRef frmProg As frmRun) As Integer
        Dim bProgress As Boolean
        Dim hullEdges As New List(Of clsHEdge)
        Dim iCount As Integer
        Dim edgeList As New List(Of clsEdge)
        iCount = 0
        bProgress = False
        Dim bEnd As Boolean
        Dim bw As BinaryWriter
        Dim dLen As Double
        Dim iVert, iStartV As Integer
        Dim he As clsHEdge
        Dim vtx As clsVertex
        Dim heNext As clsHEdge
        Dim firstEdge As clsEdge
        Dim bInserted As Boolean
        Dim hullEdge As clsEdge
        Dim j As Integer
        Dim bOpen, bFinished As Boolean
        Dim heCut, heFirst, heWalk As clsHEdge
        Dim heSide1, heSide2 As clsHEdge
        Dim bInserted1 As Boolean
        Dim edge1 As clsEdge
        Dim k1 As Integer
        Dim bInserted2 As Boolean
        Dim edge2 As clsEdge
        Dim k2, n As Integer
        Try
            If Not frmProg Is Nothing Then
                bProgress = True
            End If
            If bProgress Then
                frmProg.initStep(EmbeddedData.ah(4640), EmbeddedData.ah(3876), 1, 3, 1)
                frmProg.Show()
                Application.DoEvents()
            End If

            ' Starting at vertex index 1, rotate until a half-edge without a twin is reached; the
            ' loop ends only there.
            vtx = _vList(1)
            he = vtx.he
            Do While Not he.twinHE Is Nothing
                he = he.twinHE.nextHE.nextHE
            Loop
            he = he.nextHE
            ' iStartV, the destination of the next half-edge, marks where one full trip around the
            ' boundary ends.
            iStartV = he.DestinationVertex
            ' A boundary half-edge lies in an unflagged triangle (inDA = 0) while its twin lies in
            ' a flagged one (inDA > 0). twinHE.nextHE.nextHE keeps the destination, so this
            ' rotates around iStartV until such an edge turns up.
            Do Until he.triangle.inDA = 0 And he.twinHE.triangle.inDA > 0
                he = he.twinHE.nextHE.nextHE
            Loop
            dLen = EdgeLength(he)
            If dLen > dDist Then
                ' The twin is stored because it is the side inside the flagged region, so its
                ' triangle is the one a later cut removes.
                firstEdge = New clsEdge(he.twinHE)
                firstEdge.edgeLength = dLen
                edgeList.Add(firstEdge)
            End If
            bEnd = False
            ' Stepping to the twin moves to the other end of the current boundary edge, and the
            ' inner loop rotates there to the next boundary edge. The walk ends back at iStartV.
            heNext = he.twinHE
            Do Until bEnd
                Do Until heNext.triangle.inDA = 0 And heNext.twinHE.triangle.inDA > 0
                    heNext = heNext.twinHE.nextHE.nextHE
                Loop
                iVert = heNext.DestinationVertex
                If iVert = iStartV Then
                    bEnd = True
                Else
                    dLen = EdgeLength(heNext)
                    If dLen > dDist Then
                        hullEdge = New clsEdge(heNext.twinHE)
                        hullEdge.edgeLength = dLen
                        bInserted = False
                        ' Inserting before the first shorter entry keeps edgeList in descending
                        ' length, with equal lengths placed after existing ones. Example with
                        ' dDist = 5 and lengths 12, 7, 9 found in that order: the list becomes 12,
                        ' 9, 7, and an edge of length 4 is never added.
                        For j = 0 To edgeList.Count - 1
                            If hullEdge.edgeLength > edgeList(j).edgeLength Then
                                edgeList.Insert(j, hullEdge)
                                bInserted = True
                                Exit For
                            End If
                        Next
                        If Not bInserted Then
                            edgeList.Add(hullEdge)
                        End If
                    End If
                    heNext = heNext.twinHE
                End If
            Loop

            ' Cancel is checked only between phases, not inside the loops.
            If bProgress Then
                If frmProg.cancelPressed Then
                    tCommon.ET_WriteLogEntry(EmbeddedData.ah(3897), EmbeddedData.ah(4711), False)
                    Return 1000001
                End If
                frmProg.updateProgress(EmbeddedData.ah(4736), "", 2)
            End If

            Do While edgeList.Count > 0
                ' The longest remaining candidate is always taken first.
                heCut = edgeList(0).hEdge
                ' heFirst ends at the vertex opposite the cut edge, so rotating from it checks
                ' every triangle touching that vertex.
                heFirst = heCut.nextHE
                heWalk = heFirst
                bOpen = False
                bFinished = False
                ' If any of those triangles is unflagged, the candidate is only discarded. This
                ' includes heCut's own triangle when it was removed earlier. Only triangles whose
                ' opposite vertex is surrounded by flagged triangles get removed.
                If heWalk.triangle.inDA <= 0 Then
                    bOpen = True
                    bFinished = True
                End If
                Do Until bFinished
                    heWalk = heWalk.twinHE.nextHE.nextHE
                    If heWalk Is heFirst Then
                        bFinished = True
                    ElseIf heWalk.triangle.inDA <= 0 Then
                        bOpen = True
                        bFinished = True
                    End If
                Loop
                If bOpen Then
                    edgeList.RemoveAt(0)
                Else
                    edgeList.RemoveAt(0)
                    ' Clearing inDA moves the triangle outside, and its two other edges become
                    ' boundary edges. Their twins, inside the neighbouring triangles, are queued
                    ' when long enough; whether those neighbours are still flagged is checked when
                    ' they are popped.
                    heCut.triangle.inDA = 0
                    heSide1 = heCut.nextHE.twinHE
                    dLen = EdgeLength(heSide1)
                    If dLen > dDist Then
                        edge1 = New clsEdge(heSide1)
                        edge1.edgeLength = dLen
                        bInserted1 = False
                        For k1 = 0 To edgeList.Count - 1
                            If edge1.edgeLength > edgeList(k1).edgeLength Then
                                edgeList.Insert(k1, edge1)
                                bInserted1 = True
                                Exit For
                            End If
                        Next
                        If Not bInserted1 Then
                            edgeList.Add(edge1)
                        End If
                    End If
                    heSide2 = heCut.nextHE.nextHE.twinHE
                    dLen = EdgeLength(heSide2)
                    If dLen > dDist Then
                        edge2 = New clsEdge(heSide2)
                        edge2.edgeLength = dLen
                        bInserted2 = False
                        For k2 = 0 To edgeList.Count - 1
                            If edge2.edgeLength > edgeList(k2).edgeLength Then
                                edgeList.Insert(k2, edge2)
                                bInserted2 = True
                                Exit For
                            End If
                        Next
                        If Not bInserted2 Then
                            edgeList.Add(edge2)
                        End If
                    End If
                End If
            Loop

            If bProgress Then
                If frmProg.cancelPressed Then
                    tCommon.ET_WriteLogEntry(EmbeddedData.ah(3897), EmbeddedData.ah(4711), False)
                    Return 1000001
                End If
                frmProg.updateProgress(EmbeddedData.ah(4807), "", 3)
            End If

            ' A cut keeps both endpoints of the cut edge on the boundary, so iStartV is still on
            ' it. The walk rotates there to a boundary edge and goes round once, recording each
            ' half-edge until it returns to iStartV.
            he = _vList(iStartV - 1).he
            Do Until he.triangle.inDA = 0 And he.twinHE.triangle.inDA > 0
                he = he.twinHE.nextHE.nextHE
            Loop
            hullEdges.Add(he)
            heNext = he.twinHE
            bEnd = False
            Do Until bEnd
                Do Until heNext.triangle.inDA = 0 And heNext.twinHE.triangle.inDA > 0
                    heNext = heNext.twinHE.nextHE.nextHE
                Loop
                iVert = heNext.DestinationVertex
                If iVert = iStartV Then
                    bEnd = True
                Else
                    hullEdges.Add(heNext)
                    heNext = heNext.twinHE
                End If
            Loop

            bw = New BinaryWriter(File.Open(outFileName, FileMode.Create))
            ' The header counts the hull vertices plus the two zero points written after them, and
            ' each vertex is the destination of one recorded half-edge, starting with iStartV.
            ' Example: five hull vertices give a header of 7, five x/y pairs, then two pairs of
            ' _dZero.
            bw.Write(hullEdges.Count + 2)
            For n = 0 To hullEdges.Count - 1
                bw.Write(_vList(hullEdges(n).DestinationVertex - 1).x)
                bw.Write(_vList(hullEdges(n).DestinationVertex - 1).y)
            Next
            bw.Write(_dZero)
            bw.Write(_dZero)
            bw.Write(_dZero)
            bw.Write(_dZero)
            ' The whole hull counts as one item, so success returns -1.
            iCount = iCount + 1
            bw.Close()
            If bProgress Then
                frmProg.Hide()
            End If
            Return -iCount
        Catch ex As Exception
            tCommon.ET_WriteLogEntry(EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString.Invoke(), EmbeddedData.ah(4711), False)
            ' bw is unassigned if the failure came before the output file was opened.
            If Not bw Is Nothing Then bw.Close()
            Return 1000099
        End Try
    End Function

End Class
