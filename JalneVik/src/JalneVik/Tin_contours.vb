' Exports parts of the triangulated surface to binary files: selected vertices as point records,
' triangle edges as segment records, and a trimmed outline as one polygon record. All three walk
' the half-edge structure, where nextHE steps around a triangle, twinHE crosses to the neighbour
' and TargetVertex is a 1-based index into _vList. They consider only triangles whose inDA is
' nonzero, so inDA must be set before any of them runs. ExportConcaveHull rewrites inDA and
' ExportEdges rewrites index, which changes what later calls see. Each method can drive a frmRun
' progress form, returns the negated record count on success and 1000099 after showing an error,
' and closes its writer in Finally.
Namespace JalneVik
Partial Public Class Tin

    ''' <summary>
    ''' Writes one record per vertex that has a real Z and touches a triangle with nonzero inDA.
    ''' With flags set, only local minima (type 1) and maxima (type 2) are written, and flagz makes
    ''' an equal-height neighbour disqualify the vertex. A cancel returns 1000001.
    ''' </summary>
    Friend Function ExportFacets(ByVal fileName As String, ByVal flags As Boolean, ByVal flagz As Boolean, ByRef pForm As frmRun) As Integer
        ' File.Open with Create truncates any existing file, so a cancelled or failed export
        ' leaves a partial file, and Finally closes the writer on every path inside Try, including
        ' the cancel return.
        Dim fstr As New IO.BinaryWriter(IO.File.Open(fileName, IO.FileMode.Create))

        Dim cnt As Integer = 0
        ' type1 is never reset per vertex: with flags off every record carries 0, and with flags
        ' on each written vertex sets it to 1 or 2 before writing.
        Dim type1 As Integer = 0
        Dim nt As Integer
        Dim m As Integer
        Try
            Dim vz As Double
            Dim i As Integer
            Dim useVal As Boolean = False

            If Not pForm Is Nothing Then useVal = True

            If useVal = True Then
                ' GetMagnitudeDivisor fills nt and m, which serve as the progress range and as the
                ' step between cancel checks; m must be nonzero for the Mod test below.
                runTIN.GetMagnitudeDivisor(_dnodes, nt, m)
                pForm.initStep(App.ResourceLoader.ane(195665), "", 0, nt, m)
                pForm.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            vz = Math.Floor(Math.Log10(_vList.Count - 4))
            For i = 0 To _vList.Count - 1
                If useVal = True Then
                    ' The test uses cnt, the count of written records, not i, so while cnt is 0
                    ' the cancel flag is read on every vertex, and later it is read again on each
                    ' skipped vertex while cnt sits on a multiple of m.
                    If cnt Mod m = 0 Then
                        If pForm.cancelPressed = True Then
                            Dim title As String
                            Dim msg2 As String
                            Dim iconYesNo As Boolean
                            title = App.ResourceLoader.ane(195698)
                            msg2 = App.ResourceLoader.ane(65830)
                            iconYesNo = False
                            Dim answer As Boolean = App.DialogHelper.ShowMessage(msg2, title, iconYesNo)
                            ExportFacets = 1000001
                            Exit Function
                        End If
                        pForm.updateProgress(, , cnt)
                    End If
                End If
                ' The first four entries of _vList are never exported.
                If i > 3 Then
                    Dim vert As clsVertex = _vList(i)

                    Dim foundCompletely As Boolean = False
                    Dim he As clsHEdge = vert.Edge
                    Dim iHE As clsHEdge = he
                    Dim foundData As Boolean = False
                    Dim foundMax As Boolean = True
                    Dim foundMin As Boolean = True
                    ' A vertex without data is skipped even when it borders data triangles.
                    If vert.Z <> NoDataZ Then
                        ' The fan around the vertex is walked with iHE = iHE.nextHE.twinHE until
                        ' it returns to he or a decision is reached.
                        Do
                            If flags = True Then
                                ' Only edges with a nonzero-inDA triangle on at least one side
                                ' take part in the extremum test.
                                If iHE.triangle.inDA <> 0 Or iHE.twinHE.triangle.inDA <> 0 Then
                                    Dim vertex As clsVertex = _vList(iHE.twinHE.TargetVertex - 1)
                                    If flagz = True Then
                                        ' A neighbour without data clears neither flag.
                                        If vertex.Z = NoDataZ Then
                                        ElseIf vert.Z > vertex.Z Then
                                            foundMin = False
                                        ElseIf vert.Z < vertex.Z Then
                                            foundMax = False
                                        ElseIf vert.Z = vertex.Z Then
                                            foundMin = False
                                            foundMax = False
                                        End If
                                        ' Once the vertex is neither minimum nor maximum the walk
                                        ' stops early and nothing is written.
                                        If foundMin = False And foundMax = False Then
                                            foundData = False
                                            foundCompletely = True
                                        End If

                                    Else
                                        ' Without flagz an equal neighbour is ignored: a vertex at
                                        ' Z 5 with neighbours at 5, 7 and 8 keeps foundMin and is
                                        ' written as type 1.
                                        If vertex.Z = NoDataZ Then
                                        ElseIf vert.Z > vertex.Z Then
                                            foundMin = False
                                        ElseIf vert.Z < vertex.Z Then
                                            foundMax = False
                                        End If
                                        If foundMin = False And foundMax = False Then
                                            foundData = False
                                            foundCompletely = True
                                        End If
                                    End If
                                End If
                                iHE = iHE.nextHE.twinHE
                                If iHE Is he Then
                                    ' After a full turn, a surviving flag means the vertex is
                                    ' written; if no neighbour qualified, both flags stay True and
                                    ' the vertex becomes type 1.
                                    If foundMin = True Or foundMax = True Then
                                        foundData = True
                                    Else
                                        foundData = False
                                    End If
                                    foundCompletely = True
                                End If
                            Else
                                ' With flags off, the first fan triangle with nonzero inDA is
                                ' enough to write the vertex; a full turn without one ends the
                                ' walk with nothing written.
                                If iHE.triangle.inDA <> 0 Then
                                    foundData = True
                                    foundCompletely = True
                                Else
                                    iHE = iHE.nextHE.twinHE
                                End If
                                If iHE Is he Then
                                    foundCompletely = True
                                End If
                            End If

                        Loop Until foundCompletely = True
                        If foundData = True Then
                            If flags = True Then
                                ' When both flags survive, the minimum type wins.
                                If foundMin = True Then
                                    type1 = 1
                                Else
                                    If foundMax = True Then
                                        type1 = 2
                                    End If
                                End If
                            End If
                            'write record
                            fstr.Write(type1)
                            ' Each record is the Int32 type code followed by X, Y and Z in
                            ' BinaryWriter's encoding of their declared types.
                            fstr.Write(vert.X)
                            fstr.Write(vert.Y)
                            fstr.Write(vert.Z)
                            cnt += 1
                        End If

                    End If
                End If
            Next


            If useVal = True Then
                pForm.Hide()
            End If

            ' The negative count keeps success apart from the codes 1000001 and 1000099; an export
            ' that writes nothing returns 0.
            ExportFacets = -cnt
        Catch ex As Exception
            Dim title As String
            Dim msg2 As String
            Dim iconYesNo As Boolean
            msg2 = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            title = App.ResourceLoader.ane(195698)
            iconYesNo = False
            Dim answer As Boolean = App.DialogHelper.ShowMessage(msg2, title, iconYesNo)

            ExportFacets = 1000099

        Finally
            fstr.Close()
        End Try

    End Function
    ''' <summary>
    ''' Writes each qualifying edge of the nonzero-inDA triangles once, as a type code plus the
    ''' coordinates of both ends. It has no cancel check, so it returns only -count or 1000099.
    ''' </summary>
    Friend Function ExportEdges(ByVal fileName As String, ByVal type As String, ByRef pForm As frmRun) As Integer
        Dim fstr As New System.IO.BinaryWriter(System.IO.File.Open(fileName, IO.FileMode.Create))
        Dim cnt As Integer = 0
        Dim useVal As Boolean = False
        Try
            If Not pForm Is Nothing Then useVal = True
            Dim typeCode As Integer
            If useVal = True Then
                pForm.initStep(App.ResourceLoader.ane(195711), App.ResourceLoader.ane(69018), 1, 2, 1)
                pForm.Show()
                System.Windows.Forms.Application.DoEvents()
            End If

            Dim vz As Double = Math.Floor(Math.Log10(_tList.Count - 4))
            ' If type matches none of the three strings, typeCode keeps its default of 0, and that
            ' 0 is what the catch-all case writes.
            If type = App.ResourceLoader.ane(57137) Then
                typeCode = 0
            ElseIf type = App.ResourceLoader.ane(195744) Then
                typeCode = 1
            ElseIf type = App.ResourceLoader.ane(195753) Then
                typeCode = 2
            End If
            For i As Integer = 0 To _tList.Count - 1
                Dim tr As clsTriangle = _tList(i)
                Dim found As Boolean = False
                Dim foundIncomplete As Boolean = False

                ' Edges between an inside and an outside triangle are still written, from the
                ' inside triangle's pass.
                If tr.inDA <> 0 Then
                    Dim he As clsHEdge = tr.Edge
                    ' An edge qualifies under the catch-all string or a matching edgeType, and
                    ' only while index is 0. If triangles A and B share an edge, A's pass writes
                    ' it and marks both halves -1, so B's pass skips it.
                    If (type = App.ResourceLoader.ane(111004) Or he.edgeType = typeCode) And he.index = 0 Then
                        ' The record is typeCode, then X, Y, Z of the start vertex (the twin's
                        ' target), then X, Y, Z of the end vertex.
                        fstr.Write(typeCode)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).X)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).Y)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).Z)
                        fstr.Write(_vList(he.TargetVertex - 1).X)
                        fstr.Write(_vList(he.TargetVertex - 1).Y)
                        fstr.Write(_vList(he.TargetVertex - 1).Z)
                        ' These marks are not cleared here, so a second call over the same TIN
                        ' skips every edge written by the first.
                        he.index = -1
                        he.twinHE.index = -1
                        cnt += 1
                    End If
                    ' Two nextHE steps reach the triangle's other two half-edges, each handled by
                    ' an identical block.
                    he = he.nextHE
                    If (type = App.ResourceLoader.ane(111004) Or he.edgeType = typeCode) And he.index = 0 Then
                        fstr.Write(typeCode)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).X)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).Y)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).Z)
                        fstr.Write(_vList(he.TargetVertex - 1).X)
                        fstr.Write(_vList(he.TargetVertex - 1).Y)
                        fstr.Write(_vList(he.TargetVertex - 1).Z)
                        he.index = -1
                        he.twinHE.index = -1
                        cnt += 1
                    End If
                    he = he.nextHE
                    If (type = App.ResourceLoader.ane(111004) Or he.edgeType = typeCode) And he.index = 0 Then
                        fstr.Write(typeCode)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).X)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).Y)
                        fstr.Write(_vList(he.twinHE.TargetVertex - 1).Z)
                        fstr.Write(_vList(he.TargetVertex - 1).X)
                        fstr.Write(_vList(he.TargetVertex - 1).Y)
                        fstr.Write(_vList(he.TargetVertex - 1).Z)
                        he.index = -1
                        he.twinHE.index = -1
                        cnt += 1
                    End If
                End If

            Next
            If useVal = True Then pForm.Hide()
            ExportEdges = -cnt
            Exit Function
        Catch ex As Exception
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine(), App.ResourceLoader.ane(195762), False)
            ExportEdges = 1000099
        Finally
            fstr.Close()
        End Try
    End Function
    ''' <summary>
    ''' Trims outline edges longer than distance, longest first, by turning the inside triangle
    ''' behind each one to outside. It then writes the resulting outline. Returns the negated
    ''' count of records written on success (one outline, so -1), 1000001 on cancel and 1000099
    ''' on error. The changed inDA values remain after the call.
    ''' </summary>
    Friend Function ExportConcaveHull(ByVal distance As Double, ByVal fileName As String, ByRef pForm As frmRun) As Integer
        'creates a temporary point feature class that can be used to generate the breaklines
        'if there is collision with the current layout by means of vertices included in the contour lines
        Dim useVal As Boolean = False
        ' totalLines receives the final outline half-edges in walk order, and ditches holds
        ' candidate edges sorted longest first.
        Dim totalLines As New List(Of clsHEdge)
        Dim ditches As New List(Of clsEdge)
        Dim dCnt As Integer = 0
        Dim fstr As System.IO.BinaryWriter = Nothing
        Try
            If Not pForm Is Nothing Then
                useVal = True
            End If
            If useVal = True Then
                pForm.initStep(App.ResourceLoader.ane(195775), App.ResourceLoader.ane(69018), 1, 3, 1)
                pForm.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            Dim hl As clsHEdge
            Dim v As clsVertex
            ' Stepping hl.twinHE.nextHE.nextHE keeps the target vertex fixed and rotates around
            ' it, here until a half-edge with no twin, which lies on the mesh border.
            v = _vList(1)
            hl = v.Edge
            Do While Not hl.twinHE Is Nothing
                hl = hl.twinHE.nextHE.nextHE
            Loop
            hl = hl.nextHE
            Dim vFirst As Integer = hl.TargetVertex
            Dim v1 As Integer = vFirst
            'find first ditch line
            Do Until hl.triangle.inDA = 0 And hl.twinHE.triangle.inDA > 0
                hl = hl.twinHE.nextHE.nextHE
            Loop
            Dim di As Double
            di = EdgeLength(hl)
            If di > distance Then
                ' The entry stores the twin, the inside half-edge, whose triangle is the one that
                ' may later be removed.
                Dim et As New clsEdge(hl.twinHE)
                et.edgeLength = di
                ditches.Add(et)
            End If
            Dim l As clsHEdge
            Dim endFan As Boolean = False
            ' Moving to the twin shifts the target to the next outline vertex, and rotation there
            ' finds the following outline edge. The walk stops when the target is vFirst again,
            ' because that edge was queued first.
            l = hl.twinHE
            Do While endFan = False
                'find first ditch line
                Do Until l.triangle.inDA = 0 And l.twinHE.triangle.inDA > 0
                    l = l.twinHE.nextHE.nextHE
                Loop

                v1 = l.TargetVertex
                If v1 = vFirst Then
                    Exit Do
                End If
                di = EdgeLength(l)
                If di > distance Then
                    Dim et As New clsEdge(l.twinHE)
                    et.edgeLength = di
                    Dim bDone1 As Boolean = False
                    ' Insertion keeps descending order with equal lengths after existing ones: 30,
                    ' 20, 15 plus a new 20 gives 30, 20, 20, 15.
                    For i As Integer = 0 To ditches.Count - 1
                        If et.edgeLength > ditches(i).edgeLength Then
                            ditches.Insert(i, et)
                            bDone1 = True
                            Exit For
                        End If
                    Next
                    If bDone1 = False Then ditches.Add(et)
                End If
                l = l.twinHE
            Loop

            ' Cancel is checked only between phases, not inside the walks.
            If useVal = True Then
                If pForm.cancelPressed = True Then
                    Dim answer As Boolean
                    Dim title As String
                    Dim msg2 As String
                    Dim iconYesNo As Boolean
                    title = App.ResourceLoader.ane(195846)
                    msg2 = App.ResourceLoader.ane(65830)
                    iconYesNo = False
                    answer = App.DialogHelper.ShowMessage(msg2, title, iconYesNo)
                    ExportConcaveHull = 1000001
                    Exit Function
                End If
                pForm.updateProgress(App.ResourceLoader.ane(195871), , 2)
            End If

            ' Each pass takes the longest remaining candidate.
            Do While ditches.Count > 0

                Dim he As clsHEdge
                Dim v0 As Integer
                he = ditches(0).hEdge
                ' he.nextHE ends at the apex opposite the candidate edge, and rotating rl around
                ' it inspects every triangle sharing the apex. rl starts in he's own triangle, so
                ' a candidate whose triangle is already outside is dropped here too.
                v0 = he.nextHE.TargetVertex
                Dim rl As clsHEdge = he.nextHE
                Dim found As Boolean = False
                Dim hasOutsideTriangle As Boolean = False

                'removed inner triangle opposite to ditch
                If rl.triangle.inDA <= 0 Then found = True : hasOutsideTriangle = True

                Do While found = False
                    rl = rl.twinHE.nextHE.nextHE
                    If rl Is he.nextHE Then
                        found = True
                    ElseIf rl.triangle.inDA <= 0 Then
                        found = True : hasOutsideTriangle = True
                    End If
                Loop
                ' An apex that already touches an outside triangle lies on the outline, and
                ' removing this triangle would make the outline meet itself there, so the
                ' candidate is discarded for good.
                If hasOutsideTriangle = True Then

                    ditches.RemoveAt(0)
                Else
                    ditches.RemoveAt(0)
                    ' Every triangle around the apex had inDA above 0, so both neighbours across
                    ' the newly exposed edges are inside, and their half-edges are queued when
                    ' long enough. With distance 10, removing a triangle whose other edges measure
                    ' 14 and 9 queues only the 14.
                    he.triangle.inDA = 0
                    Dim hel As clsHEdge = he.nextHE.twinHE
                    di = EdgeLength(hel)
                    If di > distance Then
                        Dim et As New clsEdge(hel)
                        et.edgeLength = di
                        Dim bDone1 As Boolean = False
                        For i As Integer = 0 To ditches.Count - 1
                            If et.edgeLength > ditches(i).edgeLength Then
                                ditches.Insert(i, et)
                                bDone1 = True
                                Exit For
                            End If
                        Next
                        If bDone1 = False Then ditches.Add(et)
                    End If
                    hel = he.nextHE.nextHE.twinHE
                    di = EdgeLength(hel)
                    If di > distance Then
                        Dim et As New clsEdge(hel)
                        et.edgeLength = di
                        Dim bDone1 As Boolean = False
                        For i As Integer = 0 To ditches.Count - 1
                            If et.edgeLength > ditches(i).edgeLength Then
                                ditches.Insert(i, et)
                                bDone1 = True
                                Exit For
                            End If
                        Next
                        If bDone1 = False Then ditches.Add(et)
                    End If
                End If
            Loop

            If useVal = True Then
                If pForm.cancelPressed = True Then
                    Dim title As String
                    Dim msg2 As String
                    Dim iconYesNo As Boolean
                    title = App.ResourceLoader.ane(195846)
                    msg2 = App.ResourceLoader.ane(65830)
                    iconYesNo = False
                    Dim answer As Boolean = App.DialogHelper.ShowMessage(msg2, title, iconYesNo)
                    ExportConcaveHull = 1000001
                    Exit Function
                End If
                pForm.updateProgress(App.ResourceLoader.ane(195942), , 3)
            End If

            'find the entry edge
            Dim he2 As clsHEdge = _vList(vFirst - 1).Edge
            Do Until he2.triangle.inDA = 0 And he2.twinHE.triangle.inDA > 0
                he2 = he2.twinHE.nextHE.nextHE
            Loop
            'we have found the outer triangle
            totalLines.Add(he2) 'first triangle ditch line 
            'now find the others
            Dim l1 As clsHEdge = he2.twinHE
            Dim endFan1 As Boolean = False
            Do Until endFan1 = True
                'find first ditch line
                Do Until l1.triangle.inDA = 0 And l1.twinHE.triangle.inDA > 0
                    l1 = l1.twinHE.nextHE.nextHE
                Loop
                v1 = l1.TargetVertex
                If v1 = vFirst Then
                    endFan1 = True
                Else
                    ' The edge ending at vFirst is he2, already added, so reaching it ends the
                    ' walk.
                    totalLines.Add(l1)
                End If
                l1 = l1.twinHE

            Loop
            'write to record
            fstr = New System.IO.BinaryWriter(System.IO.File.Open(fileName, IO.FileMode.Create))

            Dim cnt As Integer = 1
            'write points

            fstr.Write(totalLines.Count + 2)
            ' The leading Int32 counts the points, including the two X,Y pairs written from _dZero
            ' after the loop; each outline vertex appears once as a target, and vFirst comes
            ' first.
            For i As Integer = 0 To totalLines.Count - 1
                fstr.Write(_vList(totalLines(i).TargetVertex - 1).X)
                fstr.Write(_vList(totalLines(i).TargetVertex - 1).Y)
            Next
            'close record
            fstr.Write(_dZero)
            fstr.Write(_dZero)
            fstr.Write(_dZero)
            fstr.Write(_dZero)
            dCnt += 1

            If useVal = True Then
                pForm.Hide()
            End If
            ExportConcaveHull = -dCnt
        Catch ex As Exception
            Dim answer As Boolean
            Dim title As String
            Dim msg2 As String
            Dim iconYesNo As Boolean
            msg2 = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            title = App.ResourceLoader.ane(195846)
            iconYesNo = False
            answer = App.DialogHelper.ShowMessage(msg2, title, iconYesNo)

            ExportConcaveHull = 1000099

        Finally
            If fstr IsNot Nothing Then fstr.Close()
        End Try
    End Function
End Class
End Namespace
