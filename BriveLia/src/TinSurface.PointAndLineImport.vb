Option Strict On

Partial Public Class TinSurface
#Region "Private (protected) subroutines"

#Region "add lines to TIN"


    ''' <summary>
    ''' Each record is read, located and inserted before the next one is read, so a failure part way
    ''' through leaves the earlier points in the TIN. Success is always -1, however many points were
    ''' new; InsertPointStreamCounted reports that count instead.
    ''' </summary>
    Private Function InsertPointStream(ByRef br As System.IO.BinaryReader, _
                              ByVal epsilon As Double, _
                              ByVal nRecords As Integer, _
                              ByRef frmProg As frmRun) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        '   read simple point features from a binary file and insert
        '   the points into the TIN
        '
        '   the binary file contains:
        '
        '   points                  20 bytes per record:
        '       double      x           ( 8 bytes)
        '       double      y           ( 8 bytes)
        '       float       z           ( 4 bytes)
        '
        '   input:
        '       br          - (in) binary file reader
        '                           assumed to be positioned at start
        '                             of vertex list
        '       nRecords    - (in) number of point records in file
        '       epsilon     - (in) tolerance value for point snapping
        '       frmProg     - (in) form for displaying progress
        '                          bar or nothing if no form
        '   returns:
        '                       -1 success
        '           1000001     processing cancelled by user
        '           1000098     unable to add point to TIN
        '           1000099     unexpected error
        '           otherwise the value returned by the point lookup
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' used for progress bar
        Dim pctDone As Integer
        ' pctOld starts at 0 and only ever holds multiples of nSteps.
        Dim pctOld As Integer
        Dim pctTick As Integer
        Dim nSteps As Integer

        Dim useForm As Boolean = False
        Dim p As clsPoint = Nothing
        Try
            _epsilon = epsilon
            If Not frmProg Is Nothing Then
                useForm = True
            End If

            If useForm Then
                ' initialize progress bar
                pctTick = 100
                ' set smallest increment as .1%
                Call tCommon.GetOrderOfMagnitude(pctTick, pctDone, nSteps)
                frmProg.initStep("Adding points", "Point", _
                                    0, pctDone, nSteps)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            Dim nPts As Integer
            Dim bInTin As Boolean
            Dim x, y As Double
            Dim z As Single
            Dim i As Integer
            Dim location As Object
            Dim pE As clsHEdge
            Dim pT As clsTriangle
            Dim pVx As clsVertex
            Dim pctNew As Integer

            ' count of points read
            nPts = 0

            ' With nRecords of 0 or less the loop body never runs, nothing is divided by nRecords,
            ' and the result is -1.
            For i = 1 To nRecords
                If useForm Then
                    ' nPts * 100 is Integer arithmetic; with the default VB overflow checks, more
                    ' than about 21.4 million records raises OverflowException and ends in the
                    ' 1000099 path.
                    pctNew = nPts * 100 \ nRecords
                    ' Cancel is polled only when progress has moved at least nSteps percent, so a
                    ' press on a small file may not be seen before the loop ends.
                    If pctNew - pctOld >= nSteps Then
                        If frmProg.cancelPressed Then
                            tCommon.ET_WriteLogEntry("user cancelled", _
                                "addPoints", False)
                            InsertPointStream = 1000001
                            Exit Function
                        Else
                            ' Rounds down to a multiple of nSteps so the bar moves in even steps;
                            ' e.g. nSteps 5 and pctNew 13 give pctOld 10.
                            pctOld = pctNew \ nSteps * nSteps
                            frmProg.updateProgress("", _
                                                   pctOld.ToString & "% complete", _
                                                   pctOld)
                        End If
                    End If

                End If

                ' read point
                x = br.ReadDouble
                y = br.ReadDouble
                z = br.ReadSingle

                ' Only the first record can reset the range. The range is updated before the point
                ' is located, so a point that turns out to be an existing vertex, or that fails to
                ' insert, still widens it.
                If i = 1 Then
                    If _vList.Count = 4 Then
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
                ' find triangle containing point
                location = LocatePoint(x, y)

                p = New clsPoint(x, y, z)
                pT = Nothing
                pE = Nothing
                pVx = Nothing
                ' The type of the LocatePoint result picks the insertion: a triangle or a
                ' half-edge inserts p, a vertex inserts nothing, an Integer ends the read. Any
                ' other result, Nothing included, matches no branch and the record is counted as
                ' read without being inserted.
                If TypeOf location Is clsTriangle Then
                    pT = CType(location, clsTriangle)
                    If Not pT Is Nothing Then
                        ' follow triangle
                        bInTin = InsertPointInTriangle(p, pT)
                        If Not bInTin Then
                            InsertPointStream = 1000098
                            Exit Function
                        End If
                    End If
                ElseIf TypeOf location Is clsHEdge Then
                    pE = CType(location, clsHEdge)
                    If Not pE Is Nothing Then
                        ' follow edge
                        bInTin = InsertPointOnEdge(p, pE)
                        If Not bInTin Then
                            InsertPointStream = 1000098
                            Exit Function
                        End If
                    End If
                ElseIf TypeOf location Is clsVertex Then
                    ' A coincident vertex keeps its own z; the z just read is not applied to it.
                    pVx = CType(location, clsVertex)
                    _lastTriangle = pVx.he.triangle
                ElseIf TypeOf location Is Integer Then
                    ' The Integer is returned unchanged as this function's result.
                    InsertPointStream = CInt(location)
                    Exit Function
                End If

                ' nPts counts every record handled, duplicates included, and drives only the
                ' progress percentage.
                nPts += 1

            Next

            If useForm Then
                frmProg.Hide()
            End If
            InsertPointStream = -1

        Catch ex As System.Exception
            tCommon.ET_WriteLogEntry(MyHost.EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString(), _
                    "addPoints", False)
            InsertPointStream = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Same reading and insertion as InsertPointStream, but only points that became new vertices
    ''' are counted. Coincident points are not counted, so a file of nothing but existing points
    ''' returns 0, not -1.
    ''' </summary>
    Private Function InsertPointStreamCounted(ByRef br As System.IO.BinaryReader, _
                              ByVal epsilon As Double, _
                              ByVal nRecords As Integer, _
                              ByRef frmProg As frmRun) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        '   read simple point features from a binary file 
        '   and insert the points into the TIN
        '
        '   the binary file contains:
        '
        '   points                  20 bytes per record:
        '       double		x           ( 8 bytes)
        '       double		y           ( 8 bytes)
        '       Single      z           ( 4 bytes)
        '
        '   input:
        '       br          - (in) binary file reader
        '                           assumed to be positioned at start
        '                             of vertex list
        '       epsilon     - (in) snap point epsilon tolerance
        '       nRecords    - (in) number of point records in file
        '       frmProg     - (in) form for displaying progress
        '                          bar or nothing if no form
        '   returns:     if success <= 0, negative number of points
        '                          added to triangles or edges
        '           1000001     processing cancelled by user
        '           1000098     unable to add point to TIN
        '           1000099     unexpected error
        '           otherwise the value returned by the point lookup
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' used for progress bar
        Dim pctDone As Integer
        Dim pctOld As Integer
        Dim pctNew As Integer
        Dim pctTick As Integer
        Dim nSteps As Integer

        Dim nPts As Integer = 0
        Dim useForm As Boolean = False
        Dim p As clsPoint = Nothing

        Try
            _epsilon = epsilon
            If Not frmProg Is Nothing Then
                useForm = True
            End If

            If useForm Then
                ' initialize progress bar
                pctTick = 100
                ' set smallest increment as .1%
                Call tCommon.GetOrderOfMagnitude(pctTick, pctDone, nSteps)
                frmProg.initStep("Adding points", "Point", _
                                    0, pctDone, nSteps)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            Dim nRead As Integer
            Dim bInTin As Boolean
            Dim x, y As Double
            Dim z As Single
            Dim i As Integer
            Dim location As Object
            Dim pE As clsHEdge
            Dim pT As clsTriangle
            Dim pVx As clsVertex

            ' count of points read
            nRead = 0

            For i = 1 To nRecords
                If useForm Then
                    pctNew = nRead * 100 \ nRecords
                    If pctNew - pctOld >= nSteps Then
                        If frmProg.cancelPressed Then
                            tCommon.ET_WriteLogEntry("user cancelled", _
                                "addPoints", False)
                            InsertPointStreamCounted = 1000001
                            Exit Function
                        Else
                            pctOld = pctNew \ nSteps * nSteps
                            frmProg.updateProgress("", _
                                                   pctOld.ToString & "% complete", _
                                                   pctOld)
                        End If
                    End If

                End If


                ' read point
                x = br.ReadDouble
                y = br.ReadDouble
                z = br.ReadSingle

                If i = 1 Then
                    If _vList.Count = 4 Then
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
                ' find triangle containing point
                location = LocatePoint(x, y)

                p = New clsPoint(x, y, z)
                pT = Nothing
                pE = Nothing
                pVx = Nothing
                If TypeOf location Is clsTriangle Then
                    pT = CType(location, clsTriangle)
                    If Not pT Is Nothing Then
                        ' follow triangle
                        bInTin = InsertPointInTriangle(p, pT)
                        If Not bInTin Then
                            InsertPointStreamCounted = 1000098
                            Exit Function
                        Else
                            ' nPts counts inserted points only; nRead counts every record and
                            ' drives the progress bar.
                            nPts += 1
                        End If
                    End If
                ElseIf TypeOf location Is clsHEdge Then
                    pE = CType(location, clsHEdge)
                    If Not pE Is Nothing Then
                        ' follow edge
                        bInTin = InsertPointOnEdge(p, pE)
                        If Not bInTin Then
                            InsertPointStreamCounted = 1000098
                            Exit Function
                        Else
                            nPts += 1
                        End If
                    End If
                ElseIf TypeOf location Is clsVertex Then
                    pVx = CType(location, clsVertex)
                    _lastTriangle = pVx.he.triangle
                ElseIf TypeOf location Is Integer Then
                    InsertPointStreamCounted = CInt(location)
                    Exit Function
                End If

                nRead += 1

            Next

            If useForm Then
                frmProg.Hide()
            End If
            ' Negated so that any count, including 0, is at most 0 and stays apart from the
            ' positive error codes; e.g. 250 new points give -250.
            InsertPointStreamCounted = -nPts

        Catch ex As System.Exception
            tCommon.ET_WriteLogEntry(MyHost.EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString(), _
                    "addPoints", False)
            InsertPointStreamCounted = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Record layout: Int32 nPoints, Int32 seg, then seg points of 20 bytes each. Only seg decides
    ''' how many bytes are read; nPoints only feeds the edge marker. Records are read until the byte
    ''' count reaches flen.
    ''' </summary>
    Private Function ReadBreakLines(ByRef br As System.IO.BinaryReader, _
                                ByVal flen As Long, _
                                ByVal epsilon As Double, _
                                ByVal edgeSide As String, _
                                ByVal breaktype As String, _
                            ByRef frmProg As frmRun) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        '   read Lines from a binary file and add them to the TIN
        '   as constrained edges
        '
        '   each line record holds a point count, a segment point count
        '   and the points (x, y double, z single).  Each Line read 
        '   from the file is added to the TIN and the edge type of
        '   its edges updated.
        '
        '   input:
        '           br          - (in) binary file reader
        '                           assumed to be positioned at start 
        '                             of the first Line record (byte 40)
        '           flen        - (in) length (in bytes) of file
        '           epsilon     - (in) point comparison threshold
        '           edgeSide    - (in) side of the line (not used)
        '           breakType   - (in) selects the edge type set on
        '                           the edges of the lines
        '           frmProg     - (in) form for displaying progress
        '                          bar or nothing if no form
        '   returns:
        '       success:
        '           negative number of vertices in TIN
        '       error:
        '           1000001     processing cancelled by user
        '           1000098     unable to add a vertex to TIN
        '           1000099     Unexpected Error
        '           < 0         error from collecting the line edges
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' used for progress bar
        Dim pctDone As Integer
        Dim pctOld As Integer
        Dim pctTick As Integer
        Dim nSteps As Integer

        Dim eType1 As Integer

        ' manage verticies of the line
        Dim pVx1 As clsVertex = Nothing
        Dim pVx As clsVertex = Nothing

        ' count of bytes read
        Dim lengthInt As Long = 40

        Dim _ptList As List(Of clsVertex) = Nothing

        Dim useForm As Boolean = False
        Try
            _epsilon = epsilon
            ' "RIGHT" gives edge type 1 and the ah(1331) string gives 2; any other breakType
            ' leaves eType1 at 0, and 0 is then written to the marked edges.
            If breaktype = "RIGHT" Then
                eType1 = 1
            ElseIf breaktype = MyHost.EmbeddedData.ah(1331) Then
                eType1 = 2
            End If
            If Not frmProg Is Nothing Then
                useForm = True
            End If

            If useForm Then
                ' initialize progress bar
                pctTick = 100
                ' set smallest increment as .1%
                Call tCommon.GetOrderOfMagnitude(pctTick, pctDone, nSteps)
                frmProg.initStep("Adding points", "Point", _
                                 0, pctDone, nSteps)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            Dim nPtsInLine As Integer
            Dim nPoints As Integer
            Dim seg As Integer
            Dim eFlag As Integer

            Dim y As Double
            Dim x As Double
            Dim z As Single

            Dim pt As clsPoint
            Dim pV As clsVertex
            Dim i As Integer
            Dim j As Integer
            Dim pctNew As Integer
            ' lengthInt starts at 40 to match a reader already past the header and grows only by
            ' the bytes each record reads, so it tracks the stream position without seeking.
            ' Trailing bytes shorter than a record make ReadInt32 throw and end in 1000099.
            While lengthInt < flen
                If useForm Then
                    ' Long arithmetic, so no overflow; inside the loop flen exceeds lengthInt, so
                    ' it is never zero here.
                    pctNew = CInt(lengthInt * 100 \ flen)
                    If pctNew - pctOld >= nSteps Then
                        If frmProg.cancelPressed Then
                            tCommon.ET_WriteLogEntry("user cancelled", _
                                "addLines", False)
                            ReadBreakLines = 1000001
                            Exit Function
                        Else
                            pctOld = pctNew \ nSteps * nSteps
                            frmProg.progressMessage = pctOld.ToString & "% complete"
                            frmProg.updateProgress("", "", pctOld)
                        End If
                    End If

                End If
                ' get line point count
                nPoints = br.ReadInt32
                ' seg is the number of 20-byte point records that follow.
                seg = br.ReadInt32

                ' add number of bytes
                lengthInt += 8
                ' nPtsInLine is a per-line marker, not a count of points read: CollectSegmentEdges
                ' receives it, and the loop at the end selects edges whose index equals it. E.g.
                ' nPoints 5 gives marker 8.
                nPtsInLine = nPoints + 3

                Dim objList As New List(Of clsPoint)
                Dim ptCounter As Integer
                For ptCounter = 1 To seg
                    x = br.ReadDouble
                    y = br.ReadDouble
                    z = br.ReadSingle
                    lengthInt += 20
                    ' A point with x or y exactly 0, or z equal to Integer.MaxValue (compared as
                    ' Single), is a gap marker: it leaves the elevation range alone and later
                    ' splits the line into separate runs.
                    If x <> 0 And y <> 0 And z <> Integer.MaxValue Then
                        ' The range resets on the first point of a line only while _vList still
                        ' holds four vertices. All points of a line are read before any is
                        ' inserted, so at most the first line resets it. If that first point is a
                        ' gap marker, no reset happens and the old range is widened instead.
                        If ptCounter = 1 Then
                            If _vList.Count = 4 Then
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
                    End If

                    ' Gap points stay in objList so their positions still split the line below.
                    objList.Add(New clsPoint(x, y, z))

                Next

                ' add the line points to the TIN
                j = 0
                _ptList = New List(Of clsVertex)
                Dim notDone As Boolean = False
                Dim usedPts As New List(Of clsPoint)
                ' The body runs before the test, so seg must be at least 1: a record with seg 0
                ' reads objList(0), throws, and ends in 1000099.
                While Not notDone
                    pt = objList(j)
                    If pt.X <> 0 And pt.Y <> 0 And pt.Z <> Integer.MaxValue Then
                        ' If consecutive points yield the same clsVertex object, the pass below
                        ' keeps only one of them.
                        pVx = InsertVertex(pt.X, pt.Y, pt.Z)
                        ' A failed insert returns at once; vertices already added for this line
                        ' and for earlier lines stay in the TIN.
                        If pVx Is Nothing Then
                            ReadBreakLines = 1000098
                            Exit Function
                        End If

                        usedPts.Add(pt)
                        _ptList.Add(pVx)
                    Else
                        ' Nothing holds the gap's place in the sequence.
                        _ptList.Add(Nothing)
                    End If

                    j += 1
                    If j = objList.Count Then
                        notDone = True
                    End If
                End While

                If _ptList.Count > 1 Then
                    Dim pVxLast As clsVertex
                    pVxLast = Nothing

                    Dim verticies As New List(Of clsVertex)
                    For Each pV In _ptList
                        ' Reference comparison: drops consecutive repeats of one vertex and also
                        ' collapses a run of gap markers into a single Nothing, so each gap splits
                        ' the line once. E.g. A, A, Nothing, Nothing, B gives A, Nothing, B.
                        If Not pV Is pVxLast Then
                            verticies.Add(pV)
                            pVxLast = pV
                        End If
                    Next

                    Dim esToDo As New List(Of clsHEdge)
                    Dim hedges As New Collection
                    If verticies.Count > 1 Then
                        pVx1 = verticies(0)
                        For i = 1 To verticies.Count - 1
                            pVx = verticies(i)
                            ' A segment is collected only between two non-null, distinct vertices,
                            ' and pVx1 then moves on; A, B, C gives the segments A-B and B-C.
                            If Not pVx Is Nothing Then
                                If Not pVx1 Is Nothing Then
                                    If Not pVx1 Is pVx Then
                                        ' find edge
                                        eFlag = CollectSegmentEdges(pVx1, pVx, nPtsInLine, esToDo)
                                        If eFlag < 0 Then
                                            ReadBreakLines = eFlag
                                            Exit Function
                                        End If
                                    End If
                                End If
                                pVx1 = pVx
                            Else
                                ' A gap ends the current run: its edge list is stored in hedges
                                ' and a fresh list is started, so no segment crosses the gap.
                                pVx1 = Nothing
                                If esToDo.Count > 0 Then
                                    hedges.Add(esToDo, Nothing, Nothing, Nothing)
                                End If
                                esToDo = New List(Of clsHEdge)
                            End If
                        Next
                        If esToDo.Count > 0 Then
                            hedges.Add(esToDo, Nothing, Nothing, Nothing)
                        End If
                    End If

                    ''' set the edgeType of the line edges
                    For Each hedgelist As List(Of clsHEdge) In hedges
                        For h As Integer = 0 To hedgelist.Count - 1
                            ' Only edges whose index equals this line's marker are changed. The
                            ' index is cleared to 0 and both half-edges get the same type, so the
                            ' pair stays consistent.
                            If hedgelist.Item(h).index = nPtsInLine Then
                                hedgelist.Item(h).index = 0
                                hedgelist.Item(h).edgeType = eType1
                                hedgelist.Item(h).twinHE.edgeType = eType1
                            End If
                        Next
                    Next

                End If

            End While
            If useForm Then
                frmProg.Hide()
                System.Windows.Forms.Application.DoEvents()
            End If
            ' The success value is the vertex count of the whole TIN, not of this file, negated to
            ' keep it below the error codes.
            ReadBreakLines = -_vList.Count

        Catch ex As System.Exception
            tCommon.ET_WriteLogEntry(MyHost.EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString(), _
                    "addLines", False)
            ReadBreakLines = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Same as ReadBreakLines except for position: fstart is passed ByVal, so the caller's value is
    ''' unchanged, and it serves as both the start offset and the running byte count. With fstart 0
    ''' the whole stream is line records with no header.
    ''' </summary>
    Private Function ReadSoftLines(ByRef br As System.IO.BinaryReader, _
                                ByVal flen As Long, _
                                ByVal fstart As Long, _
                                ByVal epsilon As Double, _
                                ByVal edgeSide As String, _
                                ByVal breaktype As String, _
                            ByRef frmProg As frmRun) As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        '   read Lines from a binary file and add them to the TIN
        '   as constrained edges
        '
        '   each line record holds a point count, a segment point count
        '   and the points (x, y double, z single).  Each Line read 
        '   from the file is added to the TIN and the edge type of
        '   its edges updated.
        '
        '   input:
        '           br          - (in) binary file reader
        '                           assumed to be positioned at fstart
        '           flen        - (in) length (in bytes) of file
        '           fstart      - (in) starting position in file of Lines
        '           epsilon     - (in) point comparison threshold
        '           edgeSide    - (in) side of the line (not used)
        '           breakType   - (in) selects the edge type set on
        '                           the edges of the lines
        '           frmProg     - (in) form for displaying progress
        '                          bar or nothing if no form
        '   returns:
        '       success:
        '           negative number of vertices in TIN
        '       error:
        '           1000001     processing cancelled by user
        '           1000098     unable to add a vertex to TIN
        '           1000099     Unexpected Error
        '           < 0         error from collecting the line edges
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' used for progress bar
        Dim pctDone As Integer
        Dim pctOld As Integer
        Dim pctTick As Integer
        Dim nSteps As Integer

        Dim eType1 As Integer

        ' manage verticies of the line
        Dim pVx1 As clsVertex = Nothing
        Dim pVx As clsVertex = Nothing

        Dim _ptList As List(Of clsVertex) = Nothing

        Dim useForm As Boolean = False
        Try
            _epsilon = epsilon
            If breaktype = "RIGHT" Then
                eType1 = 1
            ElseIf breaktype = MyHost.EmbeddedData.ah(1331) Then
                eType1 = 2
            End If
            If Not frmProg Is Nothing Then
                useForm = True
            End If

            If useForm Then
                ' initialize progress bar
                pctTick = 100
                ' set smallest increment as .1%
                Call tCommon.GetOrderOfMagnitude(pctTick, pctDone, nSteps)
                frmProg.initStep("Adding points", "Point", _
                                 0, pctDone, nSteps)
                frmProg.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            Dim nPtsInLine As Integer
            Dim nPoints As Integer
            Dim seg As Integer
            Dim eFlag As Integer

            Dim y As Double
            Dim x As Double
            Dim z As Single

            Dim pt As clsPoint
            Dim pV As clsVertex
            Dim i As Integer
            Dim j As Integer
            Dim pctNew As Integer
            ' When fstart is already at or past flen (e.g. an empty file), the loop is skipped and
            ' the current vertex count is returned.
            While fstart < flen
                If useForm Then
                    pctNew = CInt(fstart * 100 \ flen)
                    If pctNew - pctOld >= nSteps Then
                        If frmProg.cancelPressed Then
                            tCommon.ET_WriteLogEntry("user cancelled", _
                                "addLines", False)
                            ReadSoftLines = 1000001
                            Exit Function
                        Else
                            pctOld = pctNew \ nSteps * nSteps
                            frmProg.progressMessage = pctOld.ToString & "% complete"
                            frmProg.updateProgress("", "", pctOld)
                        End If
                    End If

                End If
                ' get line point count
                nPoints = br.ReadInt32
                seg = br.ReadInt32

                ' add number of bytes
                fstart += 8
                nPtsInLine = nPoints + 3

                Dim objList As New List(Of clsPoint)
                Dim ptCounter As Integer
                For ptCounter = 1 To seg
                    x = br.ReadDouble
                    y = br.ReadDouble
                    z = br.ReadSingle
                    fstart += 20
                    If x <> 0 And y <> 0 And z <> Integer.MaxValue Then
                        If ptCounter = 1 Then
                            If _vList.Count = 4 Then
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
                    End If

                    objList.Add(New clsPoint(x, y, z))

                Next

                ' add the line points to the TIN
                j = 0
                _ptList = New List(Of clsVertex)
                Dim notDone As Boolean = False
                Dim usedPts As New List(Of clsPoint)
                While Not notDone
                    pt = objList(j)
                    If pt.X <> 0 And pt.Y <> 0 And pt.Z <> Integer.MaxValue Then
                        pVx = InsertVertex(pt.X, pt.Y, pt.Z)
                        If pVx Is Nothing Then
                            ReadSoftLines = 1000098
                            Exit Function
                        End If

                        usedPts.Add(pt)
                        _ptList.Add(pVx)
                    Else
                        _ptList.Add(Nothing)
                    End If

                    j += 1
                    If j = objList.Count Then
                        notDone = True
                    End If
                End While

                If _ptList.Count > 1 Then
                    Dim pVxLast As clsVertex
                    pVxLast = Nothing

                    Dim verticies As New List(Of clsVertex)
                    For Each pV In _ptList
                        If Not pV Is pVxLast Then
                            verticies.Add(pV)
                            pVxLast = pV
                        End If
                    Next

                    Dim esToDo As New List(Of clsHEdge)
                    Dim hedges As New Collection
                    If verticies.Count > 1 Then
                        pVx1 = verticies(0)
                        For i = 1 To verticies.Count - 1
                            pVx = verticies(i)
                            If Not pVx Is Nothing Then
                                If Not pVx1 Is Nothing Then
                                    If Not pVx1 Is pVx Then
                                        ' find edge
                                        eFlag = CollectSegmentEdges(pVx1, pVx, nPtsInLine, esToDo)
                                        If eFlag < 0 Then
                                            ReadSoftLines = eFlag
                                            Exit Function
                                        End If
                                    End If
                                End If
                                pVx1 = pVx
                            Else
                                pVx1 = Nothing
                                If esToDo.Count > 0 Then
                                    hedges.Add(esToDo, Nothing, Nothing, Nothing)
                                End If
                                esToDo = New List(Of clsHEdge)
                            End If
                        Next
                        If esToDo.Count > 0 Then
                            hedges.Add(esToDo, Nothing, Nothing, Nothing)
                        End If
                    End If

                    ''' set the edgeType of the line edges
                    For Each hedgelist As List(Of clsHEdge) In hedges
                        For h As Integer = 0 To hedgelist.Count - 1
                            If hedgelist.Item(h).index = nPtsInLine Then
                                hedgelist.Item(h).index = 0
                                hedgelist.Item(h).edgeType = eType1
                                hedgelist.Item(h).twinHE.edgeType = eType1
                            End If
                        Next
                    Next

                End If

            End While
            If useForm Then
                frmProg.Hide()
                System.Windows.Forms.Application.DoEvents()
            End If
            ReadSoftLines = -_vList.Count

        Catch ex As System.Exception
            tCommon.ET_WriteLogEntry(MyHost.EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString(), _
                    "addLines", False)
            ReadSoftLines = 1000099
        End Try

    End Function

#End Region


#End Region


    ''' <summary>
    ''' Two passes: ExportPoints reads the input from byte 40 into a temporary file, then
    ''' ReadSoftLines reads that file from byte 0.
    ''' </summary>
    Public Function addSoftLines(ByVal dataFileName As String, _
                                 ByVal dTol As Double, _
                                 ByVal edgeSide As String, _
                                 ByVal breakType As String, _
                            ByRef frmProg As frmRun) As Integer
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   add soft lines to the TIN from a binary file
    '
    '   the file contains:
    '       two header points, each x, y (double) and z (single)
    '                                           - 40 bytes
    '       the line records
    '
    '   the points of the file are exported to a temporary file, from
    '   which the lines are read and added to the TIN
    '
    '   input:
    '       dataFileName - (in) full path name of binary file
    '       dTol        - (in) distance units tolerence value used to
    '                       snap selected adjacent coincident points
    '                       to one point.  the value should be the
    '                       length from one raster cell
    '                       center to the adjacent cell center.
    '       edgeSide    - (in) side of the lines
    '       breakType   - (in) selects the edge type of the lines
    '       frmProg     - (in) form for displaying progress
    '                          bar or nothing if no form
    '   returns:    
    '       success:
    '                   the value returned by ComputeConvexHull
    '       error:
    '                   1000001     processing cancelled by user
    '                   1000098     file not found or unable to add
    '                               lines to TIN
    '                   1000099     Unexpected Error
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        
        Dim br As System.IO.BinaryReader = Nothing
        Dim fs As System.IO.FileStream = Nothing
        Try
            ' A missing file returns 1000098 before anything is opened.
            If System.IO.File.Exists(dataFileName) = False Then
                addSoftLines = 1000098
                Exit Function
            End If

            ' open input file
            Dim flen As Long
            Dim finfo As System.IO.FileInfo = _
                My.Computer.FileSystem.GetFileInfo(dataFileName)
            flen = finfo.Length

            ' open file and create binary reader
            fs = New System.IO.FileStream(dataFileName, _
                                          IO.FileMode.Open, _
                                          IO.FileAccess.Read)
            br = New System.IO.BinaryReader(fs)

            Dim xRead As Double
            Dim yRead As Double
            Dim zRead As Single
            Dim x1, y1, x2, y2 As Double
            Dim start As Long
            Dim rslt As Integer
            Dim tempFile As String

            ' read header points
            xRead = br.ReadDouble
            yRead = br.ReadDouble
            zRead = br.ReadSingle
            x1 = xRead
            y1 = yRead
            xRead = br.ReadDouble
            yRead = br.ReadDouble
            zRead = br.ReadSingle
            x2 = xRead
            y2 = yRead

            ' The two header points take 2 × 20 = 40 bytes, so start matches the reader's
            ' position.
            start = 40

            ' GetTempFileName creates an empty file, so the Exists test below fails only if that
            ' file is removed after the export.
            tempFile = My.Computer.FileSystem.GetTempFileName
            ' export points to temporary file
            rslt = ExportPoints(br, flen, start, tempFile, dTol, frmProg)
            ' The input reader is closed before the temporary file is opened.
            br.Close()

            fs.Close()

            If rslt > 0 Then
                System.IO.File.Delete(tempFile)
                addSoftLines = rslt
                Exit Function
            End If

            If System.IO.File.Exists(tempFile) Then
                finfo = My.Computer.FileSystem.GetFileInfo(tempFile)
                flen = finfo.Length

                ' open temporary file and create binary reader
                fs = New System.IO.FileStream(tempFile, _
                                              IO.FileMode.Open, _
                                              IO.FileAccess.Read)
                br = New System.IO.BinaryReader(fs)

                ' The temporary file has no header, so reading starts at byte 0.
                start = 0

                rslt = ReadSoftLines(br, flen, start, dTol, edgeSide, breakType, frmProg)
                br.Close()

                fs.Close()
                System.IO.File.Delete(tempFile)

                ' A negative result is success; only then is the TIN finalised. Positive error
                ' codes pass through unchanged.
                If rslt < 0 Then
                    rslt = ComputeConvexHull()
                End If
                addSoftLines = rslt

            Else
                addSoftLines = 1000098
            End If

        Catch ex As Exception
            Call tCommon.ET_WriteLogEntry(MyHost.EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString(), MyHost.EmbeddedData.ah(4173), False)
            If Not br Is Nothing Then
                br.Close()
            End If
            If Not fs Is Nothing Then
                fs.Close()
            End If
            addSoftLines = 1000099
        End Try


    End Function

    ''' <summary>
    ''' Bounds and frame are read first and the TIN second, from the same reader, so LoadTin starts
    ''' wherever ReadBoundsAndFrame leaves the stream.
    ''' </summary>
    Public Function createNBPolys(ByVal dataFileName As String, _
                                  ByVal dTol As Double, _
                                  ByVal edgeSide As String, _
                                  ByVal breakType As String, _
                                  ByRef frmProg As frmRun) As Integer
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   create a TIN from a binary file
    '
    '   input:
    '       dataFileName - (in) full path name of binary file
    '       dTol        - (in) distance units tolerence value used to
    '                       snap selected adjacent coincident points
    '                       to one point.  the value should be the
    '                       length from one raster cell
    '                       center to the adjacent cell center.
    '       edgeSide    - (in) side of the edges
    '       breakType   - (in) selects the edge type
    '       frmProg     - (in) form for displaying progress
    '                          bar or nothing if no form
    '   returns:    
    '       success:
    '                   the value returned by ComputeConvexHull
    '       error:
    '                   1000001     processing cancelled by user
    '                   1000098     file not found or unable to add
    '                               data to TIN
    '                   1000099     Unexpected Error
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Dim br As System.IO.BinaryReader = Nothing
    Dim fs As System.IO.FileStream = Nothing
    Try
        If System.IO.File.Exists(dataFileName) = False Then
            createNBPolys = 1000098
            Exit Function
        End If

        ' open input file
        Dim flen As Long
        Dim finfo As System.IO.FileInfo = _
            My.Computer.FileSystem.GetFileInfo(dataFileName)
        flen = finfo.Length

        ' open file and create binary reader
        fs = New System.IO.FileStream(dataFileName, _
                                      IO.FileMode.Open, _
                                      IO.FileAccess.Read)
        br = New System.IO.BinaryReader(fs)

        Dim n As Integer


        ' read bounds and frame
        n = ReadBoundsAndFrame(br)
        ' -1 is taken as success from ReadBoundsAndFrame; any other value skips LoadTin and goes
        ' through the finalise test below as is.
        If n = -1 Then
            ' load the TIN
            n = LoadTin(br, flen, dTol, edgeSide, breakType, frmProg)

        End If

        br.Close()
        fs.Close()


        ' A negative result is success; ComputeConvexHull runs only after the input file has been closed.
        If n < 0 Then
            n = ComputeConvexHull()
        End If


        createNBPolys = n

    Catch ex As Exception
        Call tCommon.ET_WriteLogEntry(MyHost.EmbeddedData.ah(3755) & ex.Message & tCommon.ET_GetVerString(), MyHost.EmbeddedData.ah(4227), False)
        If Not br Is Nothing Then
            br.Close()
        End If
        If Not fs Is Nothing Then
            fs.Close()
        End If
        createNBPolys = 1000099
    End Try

    End Function


End Class
