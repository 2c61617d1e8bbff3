' Reads a triangulated surface from a set of binary files that share one base name, and writes it
' back out to a directory. Loading starts with the header, because the node, triangle and hull
' counts it stores set the length of every later loop. LoadVertices fills _vList, LoadTriangles
' builds three linked half-edges per triangle into _tList and then links twins, and LoadMask and
' LoadHull mark the triangles and vertices already loaded. Saving runs through writeTin, which
' numbers every half-edge first so that SaveTriangles can store each twin as that number, the same
' code LoadTriangles decodes. Each load and save step logs its failure and returns False instead
' of throwing.
#Region " Imports "

Imports System.IO
Imports BriveLia.tCommon

#End Region

Partial Public Class TinSurface

#Region " Members "

#End Region

#Region " File IO Subs"

#Region " Reads "

    ''' <summary>
    ''' Reads the fixed-layout header into the count, range and version fields. The .lmsx file is
    ''' preferred when both it and .msx exist. The slots read into useless and useless1 are read
    ''' only to stay in step with the layout SaveNodes writes, where those slots hold zeros.
    ''' </summary>
    Private Function LoadHeader(ByVal bName As String) As Boolean
        Dim fsCore As FileStream = Nothing

        Try

            Dim binCore As BinaryReader

            ' Candidate names are bName plus an extension, so bName is a path without its
            ' extension.
            Dim lmsxFName As String = bName & ".lmsx"
            Dim msxFName As String = bName & ".msx"
            Dim cFileName As String

            If File.Exists(lmsxFName) = True Then
                cFileName = lmsxFName
            ElseIf File.Exists(msxFName) = True Then
                cFileName = msxFName
            Else
                ET_WriteLogEntry("Error: " & ET_cntAppTitle, _
                                 "Unable to locate .msx or .lmsx file for importing TIN", _
                                 False)

                Return False
            End If

            fsCore = New FileStream(cFileName, FileMode.Open, FileAccess.Read)
            binCore = New BinaryReader(fsCore)

            Dim useless As Integer
            Dim useless1 As Single

            ' These counts set the loop lengths in LoadVertices (_nodes), LoadTriangles
            ' (_triangles) and LoadHull (_chull), so the header must be loaded before any of them.
            _nodes = ReadInt32(binCore)
            _triangles = ReadInt32(binCore)
            _chull = ReadInt32(binCore)
            useless = ReadInt32(binCore)
            _dtriangles = ReadInt32(binCore)
            _dnodes = ReadInt32(binCore)
            _snodes = ReadInt32(binCore)

            _zmin = ReadSingle(binCore)
            MaxZ = ReadSingle(binCore)
            useless1 = ReadSingle(binCore)
            _xmin = ReadDouble(binCore)
            _ymin = ReadDouble(binCore)
            _xmax = ReadDouble(binCore)
            MaxY = ReadDouble(binCore)

            useless = ReadInt32(binCore)
            useless = ReadInt32(binCore)
            useless = ReadInt32(binCore)
            useless = ReadInt32(binCore)


            ' _version follows four skipped Int32 slots, which match the four zeros SaveNodes
            ' writes just before it.
            _version = ReadInt32(binCore)

            useless = ReadInt32(binCore)
            useless = ReadInt32(binCore)
            useless = ReadInt32(binCore)

            binCore.Close()
            fsCore.Close()

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                              "Unable to locate .msx or .lmsx file for importing TIN", _
                              False)

            Return False
        Finally
            ' Closes the stream on the exception path as well; a second close after the normal
            ' Close has no further effect.
            If fsCore IsNot Nothing Then fsCore.Close()
        End Try

    End Function

    ''' <summary>
    ''' Builds _vList from two parallel files: .mse holds an x and a y Double per vertex and .msz
    ''' holds one Single z. They are read in lockstep for _nodes vertices. The list is replaced
    ''' rather than appended to, so list position i is vertex i + 1 in the one-based indices that
    ''' the triangle and hull files use.
    ''' </summary>
    Private Function LoadVertices(ByVal bName As String) As Boolean
        Dim fName As String = bName & ".mse"
        Dim fName1 As String = bName & ".msz"
        Dim fsNodes As FileStream = Nothing
        Dim fsZ As FileStream = Nothing
        Dim binNodes As BinaryReader
        Dim binZ As BinaryReader
        Dim x As Double
        Dim y As Double
        Dim z As Single

        Try


            If File.Exists(fName) And File.Exists(fName1) Then
                _vList = New List(Of clsVertex)

                fsNodes = New FileStream(fName, FileMode.Open, FileAccess.Read)
                fsZ = New FileStream(fName1, FileMode.Open, FileAccess.Read)
                binNodes = New BinaryReader(fsNodes)
                binZ = New BinaryReader(fsZ)


                ' Each vertex takes its x, y and z from the same position in both files, so each
                ' file must hold at least _nodes entries. A short file throws, and the Catch
                ' reports that as failure.
                For i As Integer = 0 To _nodes - 1
                    x = ReadDouble(binNodes)
                    y = ReadDouble(binNodes)
                    z = ReadSingle(binZ)

                    _vList.Add(New clsVertex(x, y, z))
                Next

                binNodes.Close()
                binZ.Close()
                fsNodes.Close()
                fsZ.Close()

            Else
                ET_WriteLogEntry("Error: " & ET_cntAppTitle, _
                                     "Unable to locate .mse file for importing TIN", _
                                     False)
                Return False

            End If

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                              "Unable to locate .mse file for importing TIN", _
                              False)

            Return False
        Finally
            If fsNodes IsNot Nothing Then fsNodes.Close()
            If fsZ IsNot Nothing Then fsZ.Close()
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the half-edge mesh in two passes. The first pass reads three one-based vertex
    ''' indices per triangle from .msa and creates a closed cycle of three half-edges. The second
    ''' pass reads three twin codes per triangle from .msq and links each half-edge to its neighbour
    ''' across the edge. Twins need their own pass because a code can point to a triangle later in
    ''' the list. This needs _vList from LoadVertices and an empty _tList, since triangle i is
    ''' addressed as _tList(i).
    ''' </summary>
    Private Function LoadTriangles(ByVal bName As String) As Boolean
        Dim indName As String = bName & ".msa"
        Dim diaName As String = bName & ".msq"
        Dim fs As FileStream = Nothing
        Dim fsInd As FileStream = Nothing

        Try


            If File.Exists(indName) And File.Exists(diaName) Then

                Dim bin As BinaryReader
                Dim binInd As BinaryReader

                Dim triA As clsHEdge
                Dim triB As clsHEdge
                Dim triC As clsHEdge
                fsInd = New FileStream(indName, FileMode.Open, FileAccess.Read)
                binInd = New BinaryReader(fsInd)
                For i As Integer = 0 To _triangles - 1
                    Dim e1v1 As Integer
                    Dim e1v2 As Integer
                    Dim e2v2 As Integer

                    e1v1 = ReadInt32(binInd)

                    e1v2 = ReadInt32(binInd)

                    e2v2 = ReadInt32(binInd)

                    ' The three half-edges form the cycle triA → triB → triC → triA, and triA
                    ' becomes the triangle's he. So he, he.nextHE and he.nextHE.nextHE are the
                    ' edges that the twin codes call 0, 1 and 2.
                    triA = New clsHEdge(e2v2, e1v1)

                    triB = New clsHEdge(e1v1, e1v2)
                    triC = New clsHEdge(e1v2, e2v2)

                    triA.nextHE = triB
                    triB.nextHE = triC
                    triC.nextHE = triA

                    _tList.Add(New clsTriangle)
                    _tList(i).he = triA
                    triA.triangle = _tList(i)
                    triB.triangle = _tList(i)
                    triC.triangle = _tList(i)

                    ' Each vertex keeps one reference to a half-edge of a triangle it belongs to.
                    ' A later triangle sharing the vertex overwrites it, so the last triangle read
                    ' wins. The indices are one-based, hence the - 1.
                    _vList(e2v2 - 1).he = triC
                    _vList(e1v1 - 1).he = triA
                    _vList(e1v2 - 1).he = triB

                Next

                binInd.Close()
                fsInd.Close()

                fs = New FileStream(diaName, FileMode.Open, FileAccess.Read)
                bin = New BinaryReader(fs)

                ' tlist starts at zero
                For i As Integer = 0 To _tList.Count - 1
                    Dim twinT As Integer
                    Dim twinN As Integer
                    Dim tempi As Integer

                    ' The returned value is the twin code, and tempi supplies the edge type. Code
                    ' 0 means no twin. Otherwise code - 1 splits into triangle (code - 1) \ 3 and
                    ' edge (code - 1) Mod 3. For code 8, 7 \ 3 = 2 and 7 Mod 3 = 1, so the twin is
                    ' _tList(2).he.nextHE. This undoes the i * 3 + 1 to i * 3 + 3 numbering that
                    ' writeTin assigns before saving.
                    twinT = ReadCompressedInt(bin, tempi)

                    If twinT > 0 Then
                        twinN = (twinT - 1) \ 3
                        Select Case (twinT - 1) Mod 3
                            Case 0
                                _tList(i).he.twinHE = _tList(twinN).he
                            Case 1
                                _tList(i).he.twinHE = _tList(twinN).he.nextHE
                            Case 2
                                _tList(i).he.twinHE = _tList(twinN).he.nextHE.nextHE
                        End Select
                        ' The edge type is stored on the twin half-edge, not on this one;
                        ' SaveTriangles also reads it from the twin.
                        _tList(i).he.twinHE.edgeType = tempi
                    Else
                        _tList(i).he.twinHE = Nothing
                    End If

                    ' Same decoding for the second edge, he.nextHE.
                    twinT = ReadCompressedInt(bin, tempi)


                    If twinT > 0 Then
                        twinN = (twinT - 1) \ 3
                        Select Case (twinT - 1) Mod 3
                            Case 0
                                _tList(i).he.nextHE.twinHE = _tList(twinN).he
                            Case 1
                                _tList(i).he.nextHE.twinHE = _tList(twinN).he.nextHE
                            Case 2
                                _tList(i).he.nextHE.twinHE = _tList(twinN).he.nextHE.nextHE
                        End Select
                        _tList(i).he.nextHE.twinHE.edgeType = tempi
                    Else
                        _tList(i).he.nextHE.twinHE = Nothing
                    End If

                    ' Same decoding for the third edge, he.nextHE.nextHE.
                    twinT = ReadCompressedInt(bin, tempi)

                    If twinT > 0 Then
                        twinN = (twinT - 1) \ 3
                        Select Case (twinT - 1) Mod 3
                            Case 0
                                _tList(i).he.nextHE.nextHE.twinHE = _tList(twinN).he
                            Case 1
                                _tList(i).he.nextHE.nextHE.twinHE = _tList(twinN).he.nextHE
                            Case 2
                                _tList(i).he.nextHE.nextHE.twinHE = _tList(twinN).he.nextHE.nextHE
                        End Select
                        _tList(i).he.nextHE.nextHE.twinHE.edgeType = tempi
                    Else
                        _tList(i).he.nextHE.nextHE.twinHE = Nothing
                    End If
                Next
                fs.Close()
                fs.Close()

            Else
                ET_WriteLogEntry("Error: " & ET_cntAppTitle, _
                                   "Unable to locate .msq file for importing TIN", _
                                   False)

                Return False
            End If

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                             "Unable to locate .msq file for importing TIN", _
                             False)

            Return False
        Finally
            If fsInd IsNot Nothing Then fsInd.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try

    End Function

    ''' <summary>
    ''' Sets each triangle's inDA from a bit mask. The .mkx file is read only for its header,
    ''' chiefly _msxRec2Pos, which locates the second record in .msk. That record gives the mask
    ''' length in Int32 words and _mskEndIndex. Each file is opened with shared read/write access;
    ''' if that fails, the file is copied to a temporary file and the copy is read instead, and the
    ''' Finally deletes any copies. This needs _tList loaded.
    ''' </summary>
    Private Function LoadMask(ByVal bName As String) As Boolean
        Dim maskxStr As String = bName & ".mkx"
        Dim maskStr As String = bName & ".msk"
        Dim fs As FileStream = Nothing
        Dim fsMask As FileStream = Nothing
        Dim tempFileName As String = ""
        Dim tempMaskFile As String = ""
        Dim bin As BinaryReader
        Dim binMask As BinaryReader
        Dim temp As Integer
        Dim maskArray() As Integer
        Dim maskBA As System.Collections.BitArray

        Try


            If File.Exists(maskxStr) = True And _
                File.Exists(maskStr) = True Then

                ' When shared opening fails, OpenSharedFile logs and returns Nothing, and a
                ' temporary copy is tried next.
                fs = OpenSharedFile(maskxStr)

                If fs Is Nothing Then
                    tempFileName = CreateTempFileName()
                    Dim ttfAvail = CopyFileSafely(maskxStr, tempFileName)

                    If ttfAvail = True Then
                        fs = OpenSharedFile(tempFileName)
                    End If
                End If

                bin = New BinaryReader(fs)

                ' Header layout counted in Int32 slots: marker in slot 1, five skipped slots,
                ' length in slot 7, eighteen skipped slots, then the record fields from slot 26
                ' on.
                _tinmarker = ReadInt32(bin)

                For i As Integer = 0 To 4
                    temp = ReadInt32(bin)
                Next
                _msxLength = ReadInt32(bin)

                For i As Integer = 0 To 17
                    temp = ReadInt32(bin)
                Next

                _msxRec1Pos = ReadInt32(bin)
                _msxRec1Len = ReadInt32(bin)
                _msxRec2Pos = ReadInt32(bin)
                _msxRec2Len = ReadInt32(bin)

                bin.Close()

                fsMask = OpenSharedFile(maskStr)

                If fsMask Is Nothing Then
                    tempMaskFile = CreateTempFileName()
                    Dim mtfAvail = CopyFileSafely(maskStr, tempMaskFile)

                    If mtfAvail = True Then
                        fsMask = OpenSharedFile(tempMaskFile)
                    End If
                End If

                binMask = New BinaryReader(fsMask)

                ' The .msk header uses the same slot layout, but its first slot is discarded here.
                temp = ReadInt32(binMask)

                For i As Integer = 0 To 4
                    temp = ReadInt32(binMask)
                Next

                _mskLength = ReadInt32(binMask)

                For i As Integer = 0 To 17
                    temp = ReadInt32(binMask)
                Next

                _mskRec1Num = ReadInt32(binMask)
                _mskRec1Len = ReadInt32(binMask)
                _mskRec1Val = ReadInt32(binMask)
                ' Jumps straight to the second record at byte _msxRec2Pos × 2 of .msk instead of
                ' reading on after the first record's three fields. For example, a stored 60
                ' places the next read at byte 120.
                fsMask.Position = _msxRec2Pos * 2
                _mskRec2Num = ReadInt32(binMask)
                _mskRec2Len = ReadInt32(binMask)
                _mskLen = ReadInt32(binMask)
                _mskStartIndex = ReadInt32(binMask)
                _mskEndIndex = ReadInt32(binMask)

                ' _mskLen counts Int32 words, so the mask holds 32 × _mskLen bits. _mskEndIndex
                ' must not exceed that, or maskBA.Get throws and the Catch returns False.
                ReDim maskArray(_mskLen - 1)

                For i As Integer = 0 To _mskLen - 1
                    maskArray(i) = ReadInt32(binMask)
                Next

                binMask.Close()

                ' BitArray takes the words in order and reads each word from its lowest bit, so
                ' triangle 33 is bit 1 of maskArray(1).
                maskBA = New System.Collections.BitArray(maskArray)

                For i As Integer = 0 To _tList.Count - 1
                    If i < _mskEndIndex Then
                        ' A set bit gives inDA = 0 and a clear bit gives 1. Not True is False, and
                        ' CInt(False) is 0; Not False is True, and CInt(True) is -1, which negates
                        ' to 1. Triangles at or past _mskEndIndex always get 1.
                        _tList(i).inDA = -CInt(Not maskBA.Get(i))
                    Else
                        _tList(i).inDA = 1
                    End If
                Next

                fs.Close()
                fsMask.Close()

            Else
                ET_WriteLogEntry("Error: " & ET_cntAppTitle, _
                                 "Unable to locate .msk or .mkx file for importing TIN", _
                                 False)
                Return False

            End If

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                 "Unable to locate .msk or .mkx file for importing TIN", _
                 False)

            Return False
        Finally
            If fs IsNot Nothing Then fs.Close()
            If fsMask IsNot Nothing Then fsMask.Close()
            ' DeleteTempFile skips an empty name, so these calls do nothing when no copy was made.
            DeleteTempFile(tempFileName)
            DeleteTempFile(tempMaskFile)
        End Try

    End Function

    ''' <summary>
    ''' Reads _chull Int32 entries from .mst and appends each one unchanged to _hList. It also flags
    ''' the one-based vertex each entry names with bHull. The values -1 and 0 are kept in _hList but
    ''' name no vertex, so they flag nothing. This needs _vList loaded, and _hList is appended to,
    ''' not cleared.
    ''' </summary>
    Private Function LoadHull(ByVal bName As String) As Boolean
        Dim fName As String = bName & ".mst"
        Dim fs As FileStream = Nothing
        Dim bin As BinaryReader

        Dim inTmp As Integer

        Try


            If File.Exists(fName) Then

                fs = New FileStream(fName, FileMode.Open, FileAccess.Read)
                bin = New BinaryReader(fs)

                For i As Integer = 0 To _chull - 1
                    inTmp = ReadInt32(bin)

                    If Not inTmp = -1 And Not inTmp = 0 Then
                        _vList(inTmp - 1).bHull = True

                    End If

                    _hList.Add(inTmp)
                Next

                bin.Close()
                fs.Close()

            Else
                ET_WriteLogEntry("Error: " & ET_cntAppTitle, _
                                 "Unable to locate .mst file for importing TIN", _
                                 False)
                Return False

            End If

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                              "Unable to locate .mst file for importing TIN", _
                              False)

            Return False
        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try

    End Function

#End Region

#Region " Writes "

    ''' <summary>
    ''' Writes the header in the slot order LoadHeader reads: seven Int32 counts (the fourth is
    ''' zero), two Singles, a zero Int32 in the slot LoadHeader reads as a discarded Single, four
    ''' Doubles, four zeros, _version and three more zeros. baseName is a directory here and the
    ''' file is always base.msx; FileMode.Create overwrites any existing file.
    ''' </summary>
    Private Function SaveNodes(ByVal baseName As String) As Boolean
        Dim cFileName As String = baseName & "\base.msx"
        Dim bin As BinaryWriter = Nothing

        Try

            bin = New BinaryWriter(File.Open(cFileName, FileMode.Create))

            Dim sdum As Integer = 0
            WriteInt32(_nodes, bin)
            WriteInt32(_triangles, bin)
            WriteInt32(_chull, bin)
            WriteInt32(sdum, bin)
            WriteInt32(_dtriangles, bin)
            WriteInt32(_dnodes, bin)
            WriteInt32(_snodes, bin)
            WriteSingle(_zmin, bin)
            WriteSingle(MaxZ, bin)
            WriteInt32(sdum, bin)
            WriteDouble(_xmin, bin)
            WriteDouble(_ymin, bin)
            WriteDouble(_xmax, bin)
            WriteDouble(MaxY, bin)

            For i As Integer = 0 To 3
                WriteInt32(sdum, bin)
            Next

            WriteInt32(_version, bin)
            For i As Integer = 0 To 2
                WriteInt32(sdum, bin)
            Next

            bin.Close()

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                                   "Unable to write .msx", _
                                   False)

            Return False
        Finally
            If bin IsNot Nothing Then bin.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes the vertices as two parallel files in _vList order: vpall.mse holds x and y Doubles
    ''' and zpall.msz holds the Single z. The count comes from _vList.Count rather than _nodes, so
    ''' the header from SaveNodes must agree with the list for LoadVertices to read it back.
    ''' </summary>
    Private Function SaveVertices(ByVal baseName As String) As Boolean
        Dim fName As String = baseName & "\vpall.mse"
        Dim fName1 As String = baseName & "\zpall.msz"
        Dim binNodes As BinaryWriter = Nothing
        Dim binZ As BinaryWriter = Nothing

        Try

            binNodes = New BinaryWriter(File.Open(fName, FileMode.Create))
            binZ = New BinaryWriter(File.Open(fName1, FileMode.Create))

            For i As Integer = 0 To _vList.Count - 1
                WriteDouble(_vList(i).x, binNodes)
                WriteDouble(_vList(i).y, binNodes)
                WriteSingle(_vList(i).z, binZ)
            Next

            binNodes.Close()
            binZ.Close()

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                             "Unable to write .mse", _
                             False)

            Return False
        Finally
            If binNodes IsNot Nothing Then binNodes.Close()
            If binZ IsNot Nothing Then binZ.Close()
        End Try

    End Function

    ''' <summary>
    ''' For each triangle, writes the DestinationVertex of its three half-edges to indNo.msa and
    ''' three twin entries to DT.msb. Each twin entry is the twin's index plus an edge type, and a
    ''' missing twin is written as 0 with type 0. This relies on writeTin having set every
    ''' half-edge's index beforehand; otherwise whatever index values are already on the half-edges
    ''' are written.
    ''' </summary>
    Private Function SaveTriangles(ByVal baseName As String) As Boolean
        Dim indName As String = baseName & "\indNo.msa"
        Dim diaName As String = baseName & "\DT.msb"
        Dim bin As BinaryWriter = Nothing
        Dim binInd As BinaryWriter = Nothing

        Try

            Dim twnTri As Integer
            Dim twinType As Integer

            Dim twn As clsHEdge

            binInd = New BinaryWriter(File.Open(indName, FileMode.Create))
            bin = New BinaryWriter(File.Open(diaName, FileMode.Create))

            For i As Integer = 0 To _tList.Count - 1
                WriteInt32(_tList(i).he.DestinationVertex, binInd)
                WriteInt32(_tList(i).he.nextHE.DestinationVertex, binInd)
                WriteInt32(_tList(i).he.nextHE.nextHE.DestinationVertex, binInd)

                ' Edge types above 2 are stored as 2, so only 0, 1 and 2 reach the file. A twin of
                ' type 5, for example, is read back as type 2.
                twn = _tList(i).he.twinHE
                If twn Is Nothing Then
                    twnTri = 0
                    WriteCompressedInt(twnTri, 0, bin)
                Else
                    twnTri = twn.index
                    If twn.edgeType > 2 Then
                        twinType = 2
                    Else
                        twinType = twn.edgeType
                    End If

                    WriteCompressedInt(twnTri, twinType, bin)
                End If

                twn = _tList(i).he.nextHE.twinHE
                If twn Is Nothing Then
                    twnTri = 0
                    WriteCompressedInt(twnTri, 0, bin)
                Else
                    twnTri = twn.index
                    If twn.edgeType > 2 Then
                        twinType = 2
                    Else
                        twinType = twn.edgeType
                    End If

                    WriteCompressedInt(twnTri, twinType, bin)
                End If

                twn = _tList(i).he.nextHE.nextHE.twinHE
                If twn Is Nothing Then
                    twnTri = 0
                    WriteCompressedInt(twnTri, 0, bin)
                Else
                    twnTri = twn.index
                    If twn.edgeType > 2 Then
                        twinType = 2
                    Else
                        twinType = twn.edgeType
                    End If

                    WriteCompressedInt(twnTri, twinType, bin)
                End If

            Next
            binInd.Close()
            bin.Close()

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                             "Unable to write .msa, .msb", _
                             False)

            Return False
        Finally
            If binInd IsNot Nothing Then binInd.Close()
            If bin IsNot Nothing Then bin.Close()
        End Try

    End Function


#End Region

#End Region

#Region " File Handlers "

    ''' <summary>
    ''' Copies with overwrite set because the target normally comes from CreateTempFileName, which
    ''' has already created an empty file of that name; without overwrite the copy would fail. On
    ''' failure it logs and returns False.
    ''' </summary>
    Private Function CopyFileSafely(ByVal fName As String, ByVal tmpName As String) _
            As Boolean


        Try

            My.Computer.FileSystem.CopyFile(fName, tmpName, True)
            Return True

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description, _
                              "clsTIN.CopyTmpFile", _
                              False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' An empty name means no copy was made and is skipped; a failed delete is only logged.
    ''' </summary>
    Private Sub DeleteTempFile(ByVal tmpName As String)
        Try
            If tmpName <> "" Then File.Delete(tmpName)
        Catch ex As Exception
            ET_WriteLogEntry(Err.Description, _
                             "clsTIN.DeleteTmpFile", _
                             False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new temporary file name, or an empty string after logging if none could be
    ''' created.
    ''' </summary>
    Private Function CreateTempFileName() As String

        Try
            Return My.Computer.FileSystem.GetTempFileName

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description, _
                             "clsTIN.GetTmpFileName", _
                             False)
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Opens for reading while still letting others read and write the file, so a file held open
    ''' elsewhere can be read. On failure it logs and returns Nothing instead of throwing, and
    ''' callers then fall back to a temporary copy.
    ''' </summary>
    Private Function OpenSharedFile(ByVal fName As String) As FileStream

        Try

            Return New FileStream(fName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description, _
                             "clsTIN.readFileStream", _
                             False)

            Return Nothing
        End Try

    End Function

#End Region

#Region " File writers "

    ''' <summary>
    ''' Writes the surface into the directory tName, creating it if needed. Returns -1 on success,
    ''' 1000001 on cancel and 1000099 on any failure, and the first failing step stops the rest.
    ''' </summary>
    Public Function writeTin(ByVal tName As String, ByRef frmProg As frmRun) As Integer
        ' boolProgAvail records whether a progress form was passed in; without one, every progress
        ' update and cancel check is skipped.
        Dim boolProgAvail As Boolean = False
        Dim boolWritten As Boolean
        Dim directory As IO.DirectoryInfo

        Try

            If Not frmProg Is Nothing Then boolProgAvail = True

            If boolProgAvail = True Then
                ' Progress runs in steps 1 to 4, and DoEvents lets the form paint before the
                ' writes begin.
                frmProg.initStep(ET_TitleGeneric, STRoutine3, 1, 4, 1)
                frmProg.Show()
                Application.DoEvents()
            End If

            directory = My.Computer.FileSystem.GetDirectoryInfo(tName)

            If directory.Exists = False Then
                My.Computer.FileSystem.CreateDirectory(tName)
            End If

            ' Numbers the half-edges so that triangle i owns i * 3 + 1 to i * 3 + 3 in he, nextHE,
            ' nextHE.nextHE order; triangle 4, for example, gets 13, 14 and 15. SaveTriangles
            ' writes these numbers as twin references and LoadTriangles decodes them, and 0 stays
            ' free to mean no twin. This must therefore run before SaveTriangles.
            For i As Integer = 0 To _tList.Count - 1
                _tList(i).he.index = i * 3 + 1
                _tList(i).he.nextHE.index = i * 3 + 2
                _tList(i).he.nextHE.nextHE.index = i * 3 + 3
            Next

            ' Each step stops the whole write at its first failure; files already written stay in
            ' place.
            boolWritten = SaveNodes(tName)

            If boolWritten = False Then
                Return 1000099
            End If

            If boolProgAvail = True Then
                ' A cancel request is logged and stops the writing.
                If frmProg.cancelPressed = True Then
                    ET_WriteLogEntry(STRoutine3, _
                                         "User cancelled operation", _
                                         False)
                    Return 1000001
                End If
                frmProg.updateProgress(STRtmxWritingStruct, _
                                           "", _
                                           2)
            End If

            boolWritten = SaveVertices(tName)

            If boolWritten = False Then
                Return 1000099
            End If

            If boolProgAvail = True Then
                If frmProg.cancelPressed = True Then
                    ET_WriteLogEntry(STRoutine3, _
                                         "User cancelled operation", _
                                         False)
                    Return 1000001
                End If
                frmProg.updateProgress(STRtmxWritingVerts, _
                                           "", _
                                           3)
            End If

            boolWritten = SaveTriangles(tName)

            If boolWritten = False Then
                Return 1000099
            End If

            If boolProgAvail = True Then
                If frmProg.cancelPressed = True Then
                    ET_WriteLogEntry(STRoutine3, _
                                     "User cancelled operation", _
                                     False)
                    Return 1000001
                End If
                frmProg.updateProgress("Writing delaunay triangle structure...", _
                                       "", _
                                       4)
            End If

            ' No cancel check follows the triangle write, so once WriteTinFiles starts, the
            ' remaining steps run to completion or to a failure.
            boolWritten = WriteTinFiles(tName)

            If boolWritten = False Then
                Return 1000099
            End If

            boolWritten = WriteHeightList(tName)

            If boolWritten = False Then
                Return 1000099
            End If

            Return -1

        Catch ex As Exception
            ' An exception from anywhere above, including directory creation or the progress form,
            ' is logged and reported as the general failure code.
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), _
                             "Error: clsTIN.writeTIN", _
                             False)

            Return 1000099
        End Try

    End Function

#End Region

End Class
