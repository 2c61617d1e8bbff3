' Imports a binary point file into the triangulation and reads point data into it. ImportFromFile
' opens the file and calls BuildBoundingGrid. It calls ReadTopology on the same reader only when
' that returns -1, then closes the streams and runs ComputeConvexHull when the result is still
' negative. Results follow one scheme: -1 or another negative value means success, 1000001 means
' cancelled, 1000098 means a failed insert or a missing file, and 1000099 means an exception that
' was already reported in a message. The readers come in two kinds. ReadPointRecords and
' ReadPointRecordsCounted insert flat 20-byte point records one at a time. ReadPointBlocks and
' ReadPointBlocksFromFile read blocks of points and join consecutive valid points into typed break
' edges. The four readers each set _epsilon, widen _zmin/MaxZ and show progress with a cancel
' check when a frmRun is passed.
Imports System.IO
Namespace JalneVik
Partial Public Class Tin
#Region "Class Level Variables"
#End Region
    ''' <summary>
    ''' Returns the status code from the steps it runs, so a caller can tell a missing file
    ''' (1000098) from an exception (1000099) and from a negative success value.
    ''' </summary>
    Friend Function ImportFromFile(ByVal dataFileName As String, ByVal epsilon As Double, ByVal edgeSide As String, ByVal breakType As String, ByRef pp As frmRun) As Integer
        Dim ii As Integer
        Dim fis1 As FileStream
        Dim rv As Integer
        Dim fi1 As System.IO.FileInfo
        Dim fileLength As Long
        Dim br1 As BinaryReader
        Try
            ' A missing file returns 1000098 before any stream is opened or any TIN state changes.
            If System.IO.File.Exists(dataFileName) = True Then
                ' The file length is taken before the stream is opened and passed to ReadTopology
                ' as its byte limit.
                fi1 = App.AppServices.ComputerInstance.FileSystem.GetFileInfo(dataFileName)
                fileLength = fi1.Length
                fis1 = New System.IO.FileStream(dataFileName, IO.FileMode.Open, IO.FileAccess.Read)
                br1 = New System.IO.BinaryReader(fis1)
                ' BuildBoundingGrid reads first from the same reader, so ReadTopology starts at
                ' whatever position the grid read left. Any result other than -1 skips topology
                ' and is kept in rv.
                rv = BuildBoundingGrid(br1)
                If rv = -1 Then
                    rv = ReadTopology(br1, fileLength, epsilon, edgeSide, breakType, pp)
                End If
                ' The reader is closed before the stream, and both are closed before the hull is
                ' computed, so the file is released even when ComputeConvexHull fails.
                br1.Close()
                fis1.Close()
                ' Only a negative result leads to the hull step, and the hull result replaces it.
                ' A positive error code passes through unchanged: if BuildBoundingGrid returns
                ' 1000098, no hull is computed and 1000098 is returned.
                If rv < 0 Then
                    rv = ComputeConvexHull()
                End If
                ii = rv
            Else
                ii = 1000098
            End If
        Catch ex As Exception
            ' br1 and fis1 are still Nothing if the exception came before they were assigned, so
            ' each is closed only when set. The error is shown to the user, then 1000099 is
            ' returned.
            If br1 IsNot Nothing Then br1.Close()
            If fis1 IsNot Nothing Then fis1.Close()
            Dim cts As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim sBS As String
            Dim ct As Boolean
            sBS = App.ResourceLoader.ane(195356)
            ct = App.DialogHelper.ShowMessage(cts, sBS, False)
            ii = 1000099
        End Try
        Return ii
    End Function
    ''' <summary>
    ''' Reads nRecords point records from the reader's current position and adds each point to the
    ''' TIN. The reader must already be at the first record. Returns -1 when all records were
    ''' handled, 1000001 on cancel, 1000098 when an insertion fails, an Integer returned by
    ''' LocateContainingTriangle as is, or 1000099 after an exception.
    ''' </summary>
    Private Function ReadPointRecords(ByRef br1 As BinaryReader, _
                            ByVal epsilon As Double, _
                            ByVal nRecords As Integer, _
                            ByRef pp As frmRun) As Integer
        Dim progressMax As Integer
        Dim percentStep As Integer
        Dim percentShown As Integer
        Dim showProgress As Boolean
        Dim inserted As Boolean
        Dim pt1 As clsPoint = Nothing
        showProgress = False
        Try
            ' epsilon is stored on the instance before any vertex is inserted, and it stays set after
            ' this function returns.
            Me._epsilon = epsilon
            ' Progress and cancel handling happen only when a progress form is passed. With pp
            ' Nothing the loop reads and inserts without any UI calls.
            If (pp Is Nothing = False) Then
                showProgress = True
            End If
            If (showProgress = True) Then
                Dim io As Integer = 100
                runTIN.GetMagnitudeDivisor(io, progressMax, percentStep)
                pp.initStep(App.ResourceLoader.ane(195383), _
                            App.ResourceLoader.ane(195418), _
                            0, progressMax, percentStep)
                pp.Show()
                ' DoEvents lets the progress form paint before the read loop starts holding the UI
                ' thread.
                System.Windows.Forms.Application.DoEvents()
            End If
            Dim recordsRead As Integer = 0
            Dim x As Double
            Dim y As Double
            Dim z As Single
            Dim percentDone As Integer
            ' When nRecords is 0 the loop does not run, so the division above never sees zero and
            ' the function returns -1.
            For i As Integer = 1 To nRecords
                If (showProgress = True) Then
                    ' percentDone counts the records finished before this one, so the first pass
                    ' is always 0. For example, with nRecords = 200 and recordsRead = 30 it is 30
                    ' * 100 \ 200 = 15.
                    percentDone = recordsRead * 100 \ nRecords
                    ' Progress updates only when the whole percent crosses a step of percentStep past the
                    ' last reported value. For example, with percentStep = 5 and percentShown = 10, a value of 13
                    ' does nothing and 15 reports 15. Cancel is checked only at these steps.
                    If (percentDone - percentShown >= percentStep) Then
                        ' On cancel, the points inserted so far stay in the TIN and only the
                        ' status 1000001 tells the caller the read stopped early.
                        If (pp.cancelPressed = True) Then
                            Dim s1 As String = App.ResourceLoader.ane(65830)
                            Dim s2 As String = App.ResourceLoader.ane(195443)
                            Dim rt1 As Boolean = App.DialogHelper.ShowMessage(s1, s2, False)
                            ReadPointRecords = 1000001
                            Exit Function
                        End If
                        ' This rounds down to a multiple of percentStep. For example, with percentStep = 5 and percentDone =
                        ' 17, percentShown becomes 15.
                        percentShown = (percentDone \ percentStep) * percentStep
                        Dim s As String = percentShown.ToString
                        pp.updateProgress("", s & App.ResourceLoader.ane(195470), percentShown)
                    End If
                End If
                ' Each record is 20 bytes: two 8-byte doubles for x and y, then a 4-byte single
                ' for z. A file shorter than nRecords * 20 bytes ends in the Catch block.
                x = br1.ReadDouble()
                y = br1.ReadDouble()
                z = br1.ReadSingle()
                ' On the first record, _zmin and MaxZ are reset to its z only when _vList holds
                ' exactly four vertices. Otherwise the first z widens the existing range like
                ' every later one. The range includes points that land on an existing vertex and
                ' are not inserted.
                If (i = 1) Then
                    If (_vList.Count = 4) Then
                        _zmin = z
                        MaxZ = z
                    Else
                        _zmin = Math.Min(_zmin, z)
                        MaxZ = Math.Max(MaxZ, z)
                    End If
                Else
                    _zmin = Math.Min(_zmin, z)
                    MaxZ = Math.Max(MaxZ, z)
                End If
                ' The located object picks the action: a triangle or half-edge gets the point
                ' inserted, an existing vertex means no insertion, and an Integer is passed back
                ' as the result. Any other result, such as Nothing, inserts nothing and the record
                ' still counts toward progress.
                Dim location As Object = Me.LocateContainingTriangle(x, y)
                pt1 = New clsPoint(x, y, z)
                Dim tt As clsTriangle = Nothing
                Dim thE As clsHEdge = Nothing
                Dim v1 As clsVertex = Nothing
                If (TypeOf location Is clsTriangle) = True Then
                    tt = location
                    If (tt Is Nothing = False) Then
                        ' A refused insertion stops the whole read with 1000098. Points inserted
                        ' before it are not removed.
                        inserted = Me.TryInsertPoint(pt1, tt, -1)
                        If (inserted = False) Then
                            ReadPointRecords = 1000098
                            Exit Function
                        End If
                    End If
                ElseIf (TypeOf location Is clsHEdge) = True Then
                    thE = location
                    If (thE Is Nothing = False) Then
                        inserted = Me.TryInsertOnEdge(pt1, thE, -1)
                        If (inserted = False) Then
                            ReadPointRecords = 1000098
                            Exit Function
                        End If
                    End If
                ElseIf (TypeOf (location) Is clsVertex) = True Then
                    ' A point that coincides with an existing vertex is dropped, and only
                    ' _lastTriangle changes, to the triangle of that vertex's edge.
                    v1 = CType(location, clsVertex)
                    Me._lastTriangle = v1.Edge.triangle
                ElseIf (TypeOf location Is Integer) = True Then
                    ' An Integer from the locate step becomes this function's return value
                    ' unchanged, ending the loop.
                    ReadPointRecords = CInt(location) : Exit Function
                End If
                recordsRead = recordsRead + 1
            Next
            If (showProgress = True) Then pp.Hide()
            ' Success is always -1 regardless of how many points were actually inserted.
            ReadPointRecords = -1
        Catch ex As Exception
            ' The exception text is shown to the user and 1000099 is returned. Points already
            ' added stay in the TIN.
            Dim cts As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim sBS As String = App.ResourceLoader.ane(195443)
            Dim ct1 As Boolean = App.DialogHelper.ShowMessage(cts, sBS, False)
            ReadPointRecords = 1000099
        End Try
    End Function
    ''' <summary>
    ''' Works like ReadPointRecords, with the same record layout, locate step and error codes, but
    ''' on success it returns the negated number of points actually inserted.
    ''' </summary>
    Private Function ReadPointRecordsCounted(ByRef br1 As BinaryReader, _
                            ByVal epsilon As Double, _
                            ByVal nRecords As Integer, _
                            ByRef pp As frmRun) As Integer
        Dim i As Integer
        Dim progressMax As Integer
        Dim percentStep As Integer
        Dim percentShown As Integer
        Dim showProgress As Boolean
        Dim inserted As Boolean
        Dim pt1 As clsPoint = Nothing
        ' i counts only successful insertions. Records that coincide with an existing vertex or
        ' locate to nothing are read but not counted.
        i = 0
        showProgress = False
        Try
            Me._epsilon = epsilon
            If (pp Is Nothing = False) Then
                showProgress = True
            End If
            If (showProgress = True) Then
                Dim io As Integer = 100
                runTIN.GetMagnitudeDivisor(io, progressMax, percentStep)
                pp.initStep(App.ResourceLoader.ane(195383), _
                            App.ResourceLoader.ane(195418), _
                            0, progressMax, percentStep)
                pp.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            Dim recordsRead As Integer = 0
            Dim x As Double
            Dim y As Double
            Dim z As Single
            Dim percentDone As Integer
            ' When nRecords is 0 nothing is read and the success value is -(0) = 0.
            For ik As Integer = 1 To nRecords
                If (showProgress = True) Then
                    percentDone = recordsRead * 100 \ nRecords
                    If (percentDone - percentShown >= percentStep) Then
                        If (pp.cancelPressed = True) Then
                            Dim s1 As String = App.ResourceLoader.ane(65830)
                            Dim s2 As String = App.ResourceLoader.ane(195443)
                            App.DialogHelper.ShowMessage(s1, s2, False)
                            ReadPointRecordsCounted = 1000001
                            Exit Function
                        End If
                        percentShown = (percentDone \ percentStep) * percentStep
                        Dim s As String = percentShown.ToString
                        pp.updateProgress("", s & App.ResourceLoader.ane(195470), percentShown)
                    End If
                End If
                x = br1.ReadDouble()
                y = br1.ReadDouble()
                z = br1.ReadSingle()
                If (ik = 1) Then
                    If (_vList.Count = 4) Then
                        _zmin = z
                        MaxZ = z
                    Else
                        _zmin = Math.Min(_zmin, z)
                        MaxZ = Math.Max(MaxZ, z)
                    End If
                Else
                    _zmin = Math.Min(_zmin, z)
                    MaxZ = Math.Max(MaxZ, z)
                End If
                Dim location As Object = Me.LocateContainingTriangle(x, y)
                pt1 = New clsPoint(x, y, z)
                Dim tt As clsTriangle = Nothing
                Dim thE As clsHEdge = Nothing
                Dim v1 As clsVertex = Nothing
                If (TypeOf location Is clsTriangle) = True Then
                    tt = location
                    If (tt Is Nothing = False) Then
                        inserted = Me.TryInsertPoint(pt1, tt, -1) '' check if new point does not exist in the tin
                        If (inserted = False) Then
                            ReadPointRecordsCounted = 1000098
                            Exit Function
                        Else
                            ' Insertions on a triangle interior and on an edge are counted alike.
                            i = i + 1
                        End If
                    End If
                ElseIf (TypeOf location Is clsHEdge) = True Then
                    thE = location
                    If (thE Is Nothing = False) Then
                        inserted = Me.TryInsertOnEdge(pt1, thE, -1)
                        If (inserted = False) Then
                            ReadPointRecordsCounted = 1000098
                            Exit Function
                        Else
                            i = i + 1
                        End If
                    End If
                ElseIf (TypeOf (location) Is clsVertex) = True Then
                    v1 = CType(location, clsVertex)
                    ' A coinciding vertex is not counted, since no new point enters the TIN.
                    Me._lastTriangle = v1.Edge.triangle
                ElseIf (TypeOf location Is Integer) = True Then
                    ReadPointRecordsCounted = CInt(location) : Exit Function
                End If
                recordsRead = recordsRead + 1
            Next
            If (showProgress = True) Then pp.Hide()
            ' For example, 50 records of which 3 hit existing vertices return -47. The value is 0
            ' when no point was inserted.
            ReadPointRecordsCounted = -(i)
        Catch ex As Exception
            Dim cts As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim sBS As String = App.ResourceLoader.ane(195443)
            Dim ct1 As Boolean = App.DialogHelper.ShowMessage(cts, sBS, False)
            ReadPointRecordsCounted = 1000099
        End Try
    End Function
    ''' <summary>
    ''' Reads blocks of points until the byte count reaches fileLength. Each block has an Int32 id,
    ''' an Int32 point count and then 20-byte points. Valid points become vertices, and each
    ''' consecutive pair is joined with WalkBoundary. The edges walked get the edge type chosen from
    ''' breakType on both half-edges. Returns the negated vertex count on success, or 1000001,
    ''' 1000098, a negative WalkBoundary result or 1000099.
    ''' </summary>
    Private Function ReadPointBlocks(ByRef br1 As BinaryReader, _
                            ByVal fileLength As Long, _
                            ByVal epsilon As Double, _
                            ByVal edgeSide As String, _
                            ByVal breakType As String, _
                            ByRef pp As frmRun) As Integer
        Dim showProgress As Boolean
        Dim v1 As clsVertex = Nothing
        Dim v2 As clsVertex = Nothing
        Dim thE As List(Of clsHEdge)
        Dim walkResult As Integer
        Dim blockTag As Integer
        Dim breakEdgeType As Integer
        Dim blockId As Integer
        Dim pList As List(Of clsPoint)
        Dim v As List(Of clsVertex) = Nothing
        Const headerSize As Long = 40
        ' The count starts at 40, so the 40-byte header is treated as already read and the loop
        ' stops when the counted bytes reach the file length.
        Dim bytesRead As Long = headerSize
        Dim progressMax As Integer
        Dim percentStep As Integer
        Dim percentShown As Integer
        showProgress = False
        Try
            Me._epsilon = epsilon
            ' breakEdgeType stays 0 if breakType matches neither resource string. Edges are then marked with edge
            ' type 0.
            If (breakType = App.ResourceLoader.ane(195493)) Then
                breakEdgeType = 1
            ElseIf (breakType = App.ResourceLoader.ane(195322)) Then
                breakEdgeType = 2
            End If
            If (pp Is Nothing = False) Then showProgress = True
            If (showProgress = True) Then
                Dim io As Integer = 100
                runTIN.GetMagnitudeDivisor(io, progressMax, percentStep)
                pp.initStep(App.ResourceLoader.ane(195383), _
                            App.ResourceLoader.ane(195418), _
                            0, progressMax, percentStep)
                pp.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' bytesRead is advanced by hand to follow the reader. Each block adds 8 + 20 *
            ' pointCount, so a block of 3 points adds 68 bytes.
            Do While (bytesRead < fileLength)
                Dim percentDone As Integer
                If (showProgress = True) Then
                    ' Progress here is by bytes, not blocks. For example, with fileLength = 10040,
                    ' bytesRead = 5060 gives 50.
                    percentDone = (bytesRead * 100) \ fileLength
                    If (percentDone - percentShown >= percentStep) Then
                        If (pp.cancelPressed = True) Then
                            Dim s1 As String = App.ResourceLoader.ane(65830)
                            Dim s2 As String = App.ResourceLoader.ane(195502)
                            App.DialogHelper.ShowMessage(s1, s2, False)
                            ReadPointBlocks = 1000001
                            Exit Function
                        End If
                        percentShown = (percentDone \ percentStep) * percentStep
                        pp.progressMessage = percentShown.ToString + App.ResourceLoader.ane(195470)
                        pp.updateProgress("", "", percentShown)
                    End If
                End If
                ' The block id is read before the point count. Both are 4-byte integers, which is
                ' the 8 added just below.
                blockId = br1.ReadInt32()
                Dim pointCount As Integer = br1.ReadInt32()
                bytesRead = bytesRead + 8
                ' Edges walked for this block are tagged with blockId + 3 in their index, so the
                ' loop further down can tell which edges of the collected runs belong to this
                ' block.
                blockTag = blockId + 3
                pList = New List(Of clsPoint)
                For iv As Integer = 1 To pointCount 'Get Point Info
                    Dim x As Double = br1.ReadDouble()
                    Dim y As Double = br1.ReadDouble()
                    Dim z As Single = br1.ReadSingle()
                    '
                    bytesRead = bytesRead + 20
                    '
                    'Check Valid Point
                    If (x <> 0 And y <> 0 And z <> 2147483648.0F) Then
                        ' Only points passing the validity test widen _zmin/MaxZ, with the same
                        ' first-point reset rule as the record readers when _vList holds exactly
                        ' four vertices.
                        If iv = 1 Then
                            If Me._vList.Count = 4 Then
                                Me._zmin = z
                                Me.MaxZ = z
                            Else
                                Me._zmin = Math.Min(Me._zmin, z)
                                Me.MaxZ = Math.Max(Me.MaxZ, z)
                            End If
                        Else
                            Me._zmin = Math.Min(Me._zmin, z)
                            Me.MaxZ = Math.Max(Me.MaxZ, z)
                        End If
                    End If
                    ' Invalid points are still added to pList, so each position in pList matches
                    ' the same position in v, where they become gaps.
                    pList.Add(New clsPoint(x, y, z))
                Next
                Dim i As Integer = 0

                '
                'CALC VERTICES
                '
                v = New List(Of clsVertex)
                Dim bLoop As Boolean = False
                Dim pvList As New List(Of clsPoint)
                Do Until bLoop = True
                    Dim p As clsPoint = pList(i)
                    If (p.x <> 0 And p.y <> 0 And p.z <> 2147483648.0F) Then
                        ' InsertVertex either adds a vertex or returns the one already at that
                        ' point. Nothing from it stops the read with 1000098.
                        v1 = Me.InsertVertex(p.x, p.y, p.z) 'creates new vertex if needed
                        If v1 Is Nothing Then ReadPointBlocks = 1000098 : Exit Function
                        pvList.Add(p) 'New List to save row info that should match info on v list
                        v.Add(v1)
                    Else
                        ' A Nothing entry marks an invalid point. It later splits the block into
                        ' separate runs of edges instead of joining across it.
                        v.Add(Nothing)
                    End If
                    i = i + 1
                    If (i = pList.Count) Then bLoop = True
                Loop
                '
                If (v.Count > 1) Then
                    ' Blocks that yield at most one vertex entry walk no edges and only add their
                    ' vertex.
                    Dim prvV As clsVertex = Nothing
                    Dim v0 As New List(Of clsVertex)
                    ' This collapses consecutive repeats of the same vertex object, so no
                    ' zero-length segment is walked. Since InsertVertex returns an existing vertex for a
                    ' repeated point, a block of A, A, B gives A, B. Adjacent Nothing entries also
                    ' collapse into one gap.
                    For Each v1 In v
                        If Not v1 Is prvV Then
                            v0.Add(v1)
                            prvV = v1
                        End If
                    Next
                    '
                    'ADD POLY Or CURVE or sequence of holes
                    '
                    thE = New List(Of clsHEdge)
                    Dim clcThE As New Collection
                    ' After collapsing repeats, at least two entries are needed for any segment. A
                    ' block of A, A collapses to A and is skipped.
                    If (v0.Count > 1) Then
                        v1 = v0(0)
                        For iv As Integer = 1 To v0.Count - 1
                            v2 = v0(iv)
                            If Not v2 Is Nothing Then
                                If Not v1 Is Nothing Then
                                    If Not v1 Is v2 Then
                                        ' WalkBoundary adds the edges between v1 and v2 to thE.
                                        ' Walked edges carry blockTag as their index. A negative
                                        ' result ends the whole read and becomes the return value.
                                        walkResult = Me.WalkBoundary(v1, v2, blockTag, thE)
                                        If walkResult < 0 Then
                                            ReadPointBlocks = walkResult : Exit Function
                                        End If
                                    End If
                                End If
                                ' The end vertex becomes the start of the next segment, so A, B, C
                                ' walks A-B and then B-C.
                                v1 = v2
                            Else
                                ' A gap closes the current run and starts a new one. For example,
                                ' A, B, Nothing, C, D gives two runs, A-B and C-D, and nothing
                                ' joins B to C.
                                v1 = Nothing
                                If thE.Count > 0 Then
                                    clcThE.Add(thE)
                                End If
                                thE = New List(Of clsHEdge)
                            End If
                        Next
                        ' The last run has no gap after it, so it is saved here.
                        If thE.Count > 0 Then
                            clcThE.Add(thE)
                        End If
                        '
                        For Each lEdges As List(Of clsHEdge) In clcThE ' change edge type for pid
                            If lEdges.Count > 0 Then
                                For i = 0 To lEdges.Count - 1
                                    ' Only edges still carrying this block's tag are changed.
                                    ' Their index goes back to 0 and both half-edges get
                                    ' breakEdgeType. Edges collected with any other index keep
                                    ' their values.
                                    If (lEdges(i).index = blockTag) Then
                                        lEdges(i).index = 0 'read
                                        lEdges(i).edgeType = breakEdgeType
                                        lEdges(i).twinHE.edgeType = breakEdgeType
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Loop
            If (showProgress = True) Then
                pp.Hide()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' The success value is the negated size of the whole _vList, including vertices from
            ' earlier blocks and earlier imports. For example, 120 vertices give -120.
            ReadPointBlocks = -(_vList.Count)
        Catch ex As Exception
            Dim cts As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim sBS As String = App.ResourceLoader.ane(195502)
            Dim ct1 As Boolean = App.DialogHelper.ShowMessage(cts, sBS, False)
            ' Blocks processed before the exception keep their vertices and typed edges.
            ReadPointBlocks = 1000099
        End Try
    End Function
    ''' <summary>
    ''' Works like ReadPointBlocks, but the bytes already consumed are given by myIfileVertex
    ''' instead of a fixed 40-byte header. The block layout, validity test, edge typing and result
    ''' codes are the same.
    ''' </summary>
    Private Function ReadPointBlocksFromFile(ByRef br1 As BinaryReader, _
                            ByVal fileLength As Long, _
                            ByVal myIfileVertex As Long, _
                            ByVal epsilon As Double, _
                            ByVal edgeSide As String, _
                            ByVal breakType As String, _
                            ByRef pp As frmRun) As Integer
        Dim blockId As Integer
        Dim showProgress As Boolean
        Dim v1 As clsVertex = Nothing
        Dim v2 As clsVertex = Nothing
        Dim thE As List(Of clsHEdge)
        Dim walkResult As Integer
        Dim blockTag As Integer
        Dim breakEdgeType As Integer
        Dim pList As List(Of clsPoint)
        Dim v As List(Of clsVertex) = Nothing
        Dim progressMax As Integer
        Dim percentStep As Integer
        showProgress = False
        Try
            Me._epsilon = epsilon
            ' breakType is compared with two resource strings to give edge type 1 or 2. No match
            ' leaves 0.
            If (breakType = App.ResourceLoader.ane(195493)) Then
                breakEdgeType = 1
            ElseIf (breakType = App.ResourceLoader.ane(195322)) Then
                breakEdgeType = 2
            End If
            If (pp Is Nothing = False) Then showProgress = True
            If (showProgress = True) Then
                Dim io As Integer = 100
                runTIN.GetMagnitudeDivisor(io, progressMax, percentStep)
                pp.initStep(App.ResourceLoader.ane(195383), _
                            App.ResourceLoader.ane(195418), _
                            0, progressMax, percentStep)
                pp.Show()
                System.Windows.Forms.Application.DoEvents()
            End If
            Dim percentShown As Integer
            ' myIfileVertex is a ByVal copy, so advancing it here counts this method's bytes
            ' without changing the caller's value.
            Do While (myIfileVertex < fileLength)
                Dim percentDone As Integer
                If (showProgress = True) Then
                    ' For example, starting at myIfileVertex = 1000 in a 4000-byte file, the first
                    ' pass reports 25 percent.
                    percentDone = (myIfileVertex * 100) \ fileLength
                    If (percentDone - percentShown >= percentStep) Then
                        If (pp.cancelPressed = True) Then
                            Dim s1 As String = App.ResourceLoader.ane(65830)
                            Dim s2 As String = App.ResourceLoader.ane(195502)
                            Dim rt1 As Boolean = App.DialogHelper.ShowMessage(s1, s2, False)
                            ReadPointBlocksFromFile = 1000001
                            Exit Function
                        End If
                        percentShown = (percentDone \ percentStep) * percentStep
                        pp.progressMessage = percentShown.ToString + App.ResourceLoader.ane(195470)
                        pp.updateProgress("", "", percentShown)
                    End If
                End If
                blockId = br1.ReadInt32()
                Dim pointCount As Integer = br1.ReadInt32()
                ' The block header adds 8 bytes. Each point below adds 20, matching two doubles
                ' and one single.
                myIfileVertex = myIfileVertex + 8
                blockTag = blockId + 3
                pList = New List(Of clsPoint)
                For iv As Integer = 1 To pointCount 'Get Point Info
                    Dim x As Double = br1.ReadDouble()
                    Dim y As Double = br1.ReadDouble()
                    Dim z As Single = br1.ReadSingle()
                    myIfileVertex = myIfileVertex + 20
                    'Check Valid Point
                    If (x <> 0 And y <> 0 And z <> 2147483648.0F) Then
                        ' The z range is widened only for valid points, and the first point of a
                        ' block resets it only when _vList holds exactly four vertices.
                        If iv = 1 Then
                            If Me._vList.Count = 4 Then
                                Me._zmin = z
                                Me.MaxZ = z
                            Else
                                Me._zmin = Math.Min(Me._zmin, z)
                                Me.MaxZ = Math.Max(Me.MaxZ, z)
                            End If
                        Else
                            Me._zmin = Math.Min(Me._zmin, z)
                            Me.MaxZ = Math.Max(Me.MaxZ, z)
                        End If
                    End If
                    ' Invalid points stay in pList so they line up with Nothing gaps in v.
                    pList.Add(New clsPoint(x, y, z))
                Next
                Dim i As Integer = 0
                '
                'CALC VERTICES
                '
                v = New List(Of clsVertex)
                Dim bLoop As Boolean = False
                Dim pvList As New List(Of clsPoint)
                Do Until bLoop = True
                    Dim p As clsPoint = pList(i)
                    If (p.x <> 0 And p.y <> 0 And p.z <> 2147483648.0F) Then
                        v1 = Me.InsertVertex(p.x, p.y, p.z) 'creates new vertex if needed
                        ' A vertex that cannot be created or found stops the read with 1000098.
                        ' Earlier blocks stay in the TIN.
                        If v1 Is Nothing Then ReadPointBlocksFromFile = 1000098 : Exit Function
                        pvList.Add(p) 'New List to save row info that should match info on v list
                        v.Add(v1)
                    Else
                        v.Add(Nothing)
                    End If
                    i = i + 1
                    If (i = pList.Count) Then bLoop = True
                Loop
                '
                If (v.Count > 1) Then
                    Dim prvV As clsVertex = Nothing
                    Dim v0 As New List(Of clsVertex)
                    ' Consecutive identical vertices or gaps collapse to one entry. A, A, B
                    ' becomes A, B, and Nothing, Nothing becomes a single gap.
                    For Each v1 In v
                        If Not v1 Is prvV Then
                            v0.Add(v1)
                            prvV = v1
                        End If
                    Next
                    '
                    'ADD POLY Or CURVE or sequence of holes
                    '
                    thE = New List(Of clsHEdge)
                    Dim clcThE As New Collection
                    If (v0.Count > 1) Then
                        v1 = v0(0)
                        For iv As Integer = 1 To v0.Count - 1
                            v2 = v0(iv)
                            If Not v2 Is Nothing Then
                                If Not v1 Is Nothing Then
                                    If Not v1 Is v2 Then
                                        ' Edges walked here are tagged with blockTag. A negative
                                        ' WalkBoundary result is returned at once as this method's
                                        ' result.
                                        walkResult = Me.WalkBoundary(v1, v2, blockTag, thE)
                                        If walkResult < 0 Then
                                            ReadPointBlocksFromFile = walkResult : Exit Function
                                        End If
                                    End If
                                End If
                                v1 = v2
                            Else
                                ' A gap ends the current run of edges and starts a new one, so the
                                ' segments on each side of an invalid point are never joined.
                                v1 = Nothing
                                If thE.Count > 0 Then
                                    clcThE.Add(thE)
                                End If
                                thE = New List(Of clsHEdge)
                            End If
                        Next
                        If thE.Count > 0 Then
                            clcThE.Add(thE)
                        End If
                        '
                        'ASSIGN FILE ID TO EDGE
                        '
                        For Each lEdges As List(Of clsHEdge) In clcThE ' change edge type for pid
                            If lEdges.Count > 0 Then
                                For i = 0 To lEdges.Count - 1
                                    ' Both half-edges of each tagged edge get the same break type,
                                    ' and the index is reset to 0 so the tag no longer matches.
                                    If (lEdges(i).index = blockTag) Then
                                        lEdges(i).index = 0 'read
                                        lEdges(i).edgeType = breakEdgeType
                                        lEdges(i).twinHE.edgeType = breakEdgeType
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Loop
            If (showProgress = True) Then
                pp.Hide()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' Returns the negated total vertex count of the TIN, not just the vertices added by
            ' this call.
            ReadPointBlocksFromFile = -(_vList.Count)
        Catch ex As Exception
            Dim cts As String = App.ResourceLoader.ane(62936) & ex.Message & App.NativeMethods.GetNewLine()
            Dim sBS As String = App.ResourceLoader.ane(195502)
            Dim ct1 As Boolean = App.DialogHelper.ShowMessage(cts, sBS, False)
            ' The error is shown with the block-read caption and 1000099 is returned.
            ReadPointBlocksFromFile = 1000099
        End Try
    End Function
End Class
End Namespace
