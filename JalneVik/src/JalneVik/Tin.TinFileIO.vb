' Reads and writes a triangulated surface as a set of binary files that share one path prefix. The
' files hold a header with counts, extents and version, parallel X/Y and Z coordinate files, a
' triangle file of vertex numbers with a companion file of twin half-edge references, a hull list
' and a mask pair. The loaders fill shared lists in a required order. LoadHeader sets the counts,
' LoadVertices builds _vList from _nodes, and LoadTriangles appends to _tList and links half edges
' into _vList; LoadMask and LoadHull then flag entries of those lists. writeTin numbers every half
' edge, then calls the writers in sequence and checks an optional progress form for cancel between
' steps. Each method reports failures through DialogHelper.ShowMessage and signals them through
' its return value.
Imports App

Namespace JalneVik
Partial Public Class Tin

#Region "Class Variables"
    'Tin Data Structure
    '************ TIN Data Attributes ********************

    'TIN Data Arrays

#Region "MultiSEsk Class Variables"
#End Region


#End Region

#Region "Write TIN to Disk"

#Region "SuppFucntions"
    ''' <summary>
    ''' Fills the header fields (counts, Z and X/Y extents, version) from the header file. It must
    ''' run before LoadVertices, LoadTriangles and LoadHull, which size their loops by _nodes,
    ''' _triangles and _chull.
    ''' </summary>
    Private Function LoadHeader(ByVal SName As String) As Boolean
        Dim tinFS As IO.FileStream
        Try

            ' The ".adf" header is preferred and the ".ade" one is tried only when the first is
            ' absent; with neither present the load stops before opening anything.
            Dim tinNPath As String = SName & "tinn.adf"
            Dim tinNPathE As String = SName & "tinn.ade"
            Dim tinPath As String

            If IO.File.Exists(tinNPath) Then
                tinPath = tinNPath
            ElseIf IO.File.Exists(tinNPathE) Then
                tinPath = tinNPathE
            Else
                Dim strm As String = "Private Function LoadHeader(ByVal SName As String) As Boolean"
                Dim strs As String = "Cannot find TIN file...."
                DialogHelper.ShowMessage(strs, strm, False)
                Return False
            End If

            ' Field order here mirrors WriteHeader slot for slot, and nothing is sought, so every
            ' slot must be consumed in sequence; adding a field means changing both methods
            ' together.
            tinFS = New IO.FileStream(tinPath, IO.FileMode.Open, IO.FileAccess.Read)
            Dim tinBR As New IO.BinaryReader(tinFS)

            Dim val As Integer
            _nodes = ReadBigEndianInt32(tinBR) 'First 4 bytes represents value of nodes as 32bit integer
            _triangles = ReadBigEndianInt32(tinBR)
            _chull = ReadBigEndianInt32(tinBR)
            ' This slot is written as zero by WriteHeader; it is read and discarded.
            val = ReadBigEndianInt32(tinBR)
            _dtriangles = ReadBigEndianInt32(tinBR)
            _dnodes = ReadBigEndianInt32(tinBR)
            _snodes = ReadBigEndianInt32(tinBR)
            _zmin = ReadBigEndianSingle(tinBR)
            MaxZ = ReadBigEndianSingle(tinBR)
            ' WriteHeader fills this slot with an Int32 zero, which is read back here as a Single
            ' and ignored; both take one 4-byte slot per the widths noted in WriteHeader.
            Dim uselessdata As Single = ReadBigEndianSingle(tinBR)

            ' X/Y extents follow as doubles in the order xmin, ymin, xmax, ymax, matching
            ' WriteHeader.
            _xmin = ReadBigEndianDouble(tinBR)
            _ymin = ReadBigEndianDouble(tinBR)
            _xmax = ReadBigEndianDouble(tinBR)
            MaxY = ReadBigEndianDouble(tinBR)

            'Read 4 bytes support
            val = ReadBigEndianInt32(tinBR)
            ' Four zero slots, then the version, then three more zeros close the header, the same
            ' sequence WriteHeader writes.
            val = ReadBigEndianInt32(tinBR)
            val = ReadBigEndianInt32(tinBR)
            val = ReadBigEndianInt32(tinBR)

            'Read version
            _version = ReadBigEndianInt32(tinBR)

            'Read 4 bytes support
            val = ReadBigEndianInt32(tinBR)
            val = ReadBigEndianInt32(tinBR)
            val = ReadBigEndianInt32(tinBR)

            tinBR.Close()
            tinFS.Close()

            Return True
        Catch ex As Exception
            Dim strm As String = "Private Function LoadHeader(ByVal SName As String) As Boolean"
            Dim strs As String = ex.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return False
        Finally
            If tinFS IsNot Nothing Then tinFS.Close()
        End Try
    End Function
    ''' <summary>
    ''' Builds the vertex list from two parallel files. Each record of the X/Y file holds a double X
    ''' then a double Y, and the matching record of the Z file holds a single Z, so record i of both
    ''' files gives vertex i.
    ''' </summary>
    Private Function LoadVertices(ByVal SName As String) As Boolean
        Try
            Dim tinSPath As String = SName & "tinx.adf"
            Dim tinZPath As String = SName & "tinz.adf"

            'Checks for existence of tin files
            If IO.File.Exists(tinSPath) And IO.File.Exists(tinZPath) Then

                ' Replacing the list discards any earlier vertices. The triangle and hull loaders
                ' address this list by 1-based vertex number, so it must be filled before they
                ' run.
                _vList = New List(Of clsVertex)

                'Open input stream for S & Z file
                Using xys As New IO.FileStream(tinSPath, IO.FileMode.Open, IO.FileAccess.Read)
                Using zs As New IO.FileStream(tinZPath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim br1 As New IO.BinaryReader(xys)
                Dim br2 As New IO.BinaryReader(zs)

                Dim i As Integer
                ' The record count comes from _nodes set by LoadHeader, not from the file length;
                ' if a file has fewer than _nodes records, the read throws and the Catch reports
                ' it.
                For i = 0 To _nodes - 1
                    Dim nx As Double = ReadBigEndianDouble(br1)
                    Dim ny As Double = ReadBigEndianDouble(br1)
                    Dim nz As Single = ReadBigEndianSingle(br2)
                    _vList.Add(New clsVertex(nx, ny, nz))
                Next

                br1.Close()
                br2.Close()
                xys.Close()
                zs.Close()
                End Using
                End Using
            Else
                Dim strm As String = "Private Function LoadVertices(ByVal SName As String) As Boolean"
                Dim strs As String = "Cannot find TIN file...."
                DialogHelper.ShowMessage(strs, strm, False)
                Return False
            End If

            Return True
        Catch ex As Exception
            Dim strm As String = "Private Function LoadVertices(ByVal SName As String) As Boolean"
            Dim strs As String = ex.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds triangles and their half-edge connectivity in two passes over two files. The first
    ''' pass creates three linked half edges per triangle from its vertex numbers; the second
    ''' connects each half edge to its twin in a neighbouring triangle.
    ''' </summary>
    Private Function LoadTriangles(ByVal SName As String) As Boolean
        Dim t As Integer
        Try
            Dim triPPath As String = SName & "tript.adf"
            Dim triEPath As String = SName & "trie.adf"

            'Checks for existance of PAT files
            If IO.File.Exists(triPPath) And IO.File.Exists(triEPath) Then
                ' p, e and e1 are 1-based vertex numbers. WriteTriangles stores the TargetVertex
                ' of Edge, Edge.nextHE and Edge.nextHE.nextHE in that order, and they come back
                ' here as p, e and e1. e is reused in the second pass for edge types.
                Dim p, e, e1 As Integer
                'Open input stream for PAT file
                Using triPS As New IO.FileStream(triPPath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim triPBR As New IO.BinaryReader(triPS)

                ' Triangles are appended, so _tList must be empty on entry for _tList(t) to
                ' address the triangle just added.
                For t = 0 To _triangles - 1
                    p = ReadBigEndianInt32(triPBR)
                    e = ReadBigEndianInt32(triPBR)
                    e1 = ReadBigEndianInt32(triPBR)

                    'Create all half edges, connect them to create triangles, link p & e values to vList
                    Dim he0, he1, he2 As clsHEdge
                    ' he0, he1 and he2 form a closed cycle through nextHE, and he0 becomes the
                    ' triangle's Edge. This gives the fixed position order 0, 1, 2 that twin
                    ' references in the edge file rely on.
                    he0 = New clsHEdge(e1, p)
                    he1 = New clsHEdge(p, e)
                    he2 = New clsHEdge(e, e1)
                    he0.nextHE = he1
                    he1.nextHE = he2
                    he2.nextHE = he0

                    _tList.Add(New clsTriangle)
                    _tList(t).Edge = he0
                    he0.triangle = _tList(t)
                    he1.triangle = _tList(t)
                    he2.triangle = _tList(t)
                    ' Each vertex keeps one half-edge reference. A later triangle using the same
                    ' vertex overwrites it, so the final value comes from the last triangle that
                    ' lists the vertex. Vertex numbers start at 1, hence the -1.
                    _vList(e1 - 1).Edge = he2
                    _vList(p - 1).Edge = he0
                    _vList(e - 1).Edge = he1

                Next

                triPBR.Close()
                triPS.Close()
                End Using

                'Open input stream for EDGES file
                Using triES As New IO.FileStream(triEPath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim triEBR As New IO.BinaryReader(triES)

                ' This pass needs every triangle to exist already, since a twin reference may
                ' point to a triangle later in the list.
                For t = 0 To _tList.Count - 1
                    'Read pl, val
                    Dim trilNum As Integer = ReadTaggedInt(triEBR, e)   ' trilNum is the half edge value of current he
                    If trilNum > 0 Then
                        ' Worked example: trilNum 8 gives triangle (8-1)\3 = 2 and position (8-1)
                        ' Mod 3 = 1, so the twin is _tList(2).Edge.nextHE.
                        Dim triTIndex As Integer = (trilNum - 1) \ 3 ' triTIndex is the index of triangle containing twin
                        Dim trilHEInd As Integer = (trilNum - 1) Mod 3 'triLHEInd is the index of corresponding twin half edge
                        If trilHEInd = 0 Then
                            _tList(t).Edge.twinHE = _tList(triTIndex).Edge
                        ElseIf trilHEInd = 1 Then
                            _tList(t).Edge.twinHE = _tList(triTIndex).Edge.nextHE
                        ElseIf trilHEInd = 2 Then
                            _tList(t).Edge.twinHE = _tList(triTIndex).Edge.nextHE.nextHE
                        End If
                        ' The value in e after ReadTaggedInt is stored on the twin half edge, not
                        ' on the current one; WriteTriangles writes the twin's edgeType back in
                        ' the same place.
                        _tList(t).Edge.twinHE.edgeType = e
                    Else
                        _tList(t).Edge.twinHE = Nothing
                    End If

                    ' The same decoding is applied to the second half edge of triangle t,
                    ' Edge.nextHE.
                    trilNum = ReadTaggedInt(triEBR, e)   ' trilNum is the half edge value of current he
                    If trilNum > 0 Then
                        Dim triTIndex As Integer = (trilNum - 1) \ 3 ' triTIndex is the index of triangle containing twin
                        Dim trilHEInd As Integer = (trilNum - 1) Mod 3 'triLHEInd is the index of corresponding twin half edge
                        If trilHEInd = 0 Then
                            _tList(t).Edge.nextHE.twinHE = _tList(triTIndex).Edge
                        ElseIf trilHEInd = 1 Then
                            _tList(t).Edge.nextHE.twinHE = _tList(triTIndex).Edge.nextHE
                        ElseIf trilHEInd = 2 Then
                            _tList(t).Edge.nextHE.twinHE = _tList(triTIndex).Edge.nextHE.nextHE
                        End If
                        _tList(t).Edge.nextHE.twinHE.edgeType = e
                    Else
                        _tList(t).Edge.nextHE.twinHE = Nothing
                    End If

                    ' The same decoding is applied to the third half edge, Edge.nextHE.nextHE.
                    trilNum = ReadTaggedInt(triEBR, e)   ' trilNum is the half edge value of current he
                    If trilNum > 0 Then
                        Dim triTIndex As Integer = (trilNum - 1) \ 3 ' triTIndex is the index of triangle containing twin
                        Dim trilHEInd As Integer = (trilNum - 1) Mod 3 'triLHEInd is the index of corresponding twin half edge
                        If trilHEInd = 0 Then
                            _tList(t).Edge.nextHE.nextHE.twinHE = _tList(triTIndex).Edge
                        ElseIf trilHEInd = 1 Then
                            _tList(t).Edge.nextHE.nextHE.twinHE = _tList(triTIndex).Edge.nextHE
                        ElseIf trilHEInd = 2 Then
                            _tList(t).Edge.nextHE.nextHE.twinHE = _tList(triTIndex).Edge.nextHE.nextHE
                        End If
                        _tList(t).Edge.nextHE.nextHE.twinHE.edgeType = e
                    Else
                        _tList(t).Edge.nextHE.nextHE.twinHE = Nothing
                    End If
                Next

                triES.Close()
                triES.Close()
                End Using
            Else
                Dim strm As String = "Private Function LoadTriangles(ByVal SName As String) As Boolean"
                Dim strs As String = "Cannot find TIN file...."
                DialogHelper.ShowMessage(strs, strm, False)
                Return False
            End If

            Return True
        Catch ex As Exception
            Dim strm As String = "Private Function LoadTriangles(ByVal SName As String) As Boolean"
            Dim strs As String = ex.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies with overwrite enabled, so an existing file at destPath, such as the empty one from
    ''' GetTempFileName, is replaced. A failure is reported and returns False.
    ''' </summary>
    Private Function CopyFileSafe(ByVal sourcePath As String, ByVal destPath As String) As Boolean
        Try
            My.Computer.FileSystem.CopyFile(sourcePath, destPath, True)
            Return True
        Catch ex As Exception
            DialogHelper.ShowMessage(Err.Description, "Private Function CopyFileSafe(ByVal sourcePath As String, ByVal destPath As String) As Boolean", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the path of a newly created temporary file, or an empty string after reporting a
    ''' failure; LoadMask deletes any non-empty path it records.
    ''' </summary>
    Private Function GetTempFileName() As String
        Try
            Return My.Computer.FileSystem.GetTempFileName()
        Catch ex As Exception
            DialogHelper.ShowMessage(Err.Description, "Private Function GetTempFileName() As String", False)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' FileShare.ReadWrite allows the file to be opened while another process holds it open for
    ''' writing. On failure the error is shown and Nothing is returned, so the caller can fall back
    ''' to a copy.
    ''' </summary>
    Private Function OpenSharedFile(ByVal filePath As String) As IO.FileStream
        Try
            Return New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Catch ex As Exception
            DialogHelper.ShowMessage(Err.Description, "Private Function OpenSharedFile(ByVal filePath As String) As IO.FileStream", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads mask metadata from the msx file and a bit set from the msk file, then sets each
    ''' triangle's inDA flag. It needs _tList filled by LoadTriangles.
    ''' </summary>
    Private Function LoadMask(ByVal SName As String) As Boolean

        Dim tinMsxPath As String = SName & "tinmsx.adf"
        Dim tinMskPath As String = SName & "tinmsk.adf"
        Dim tinMsxFS As IO.FileStream = Nothing
        Dim tinMskFS As IO.FileStream = Nothing
        Dim tempMsxPath As String = ""
        Dim tempMskPath As String = ""

        Try
            'Checks for existence of tin files
            If IO.File.Exists(tinMsxPath) And IO.File.Exists(tinMskPath) Then

                'Read in tinmsx file
                tinMsxFS = OpenSharedFile(tinMsxPath)
                ' When the file cannot be opened in place, it is copied to a temporary file and
                ' the copy is read instead. The temporary path is recorded before the copy result
                ' is checked, so the Finally block deletes it either way.
                If tinMsxFS Is Nothing Then
                    Dim tempDirPath As String = GetTempFileName() 'Get temporary file path
                    Dim didCopy As Boolean = CopyFileSafe(tinMsxPath, tempDirPath) 'Copy file
                    tempMsxPath = tempDirPath
                    If didCopy Then
                        tinMsxFS = OpenSharedFile(tempDirPath)
                    End If
                End If
                Dim b As Integer
                Dim tinMsxBR As New IO.BinaryReader(tinMsxFS)
                ' Layout: one marker, five skipped integers, the length, eighteen skipped
                ' integers, then two position/length pairs; _msxRec1Pos is therefore the 26th
                ' integer.
                _tinmarker = ReadBigEndianInt32(tinMsxBR)
                For b = 0 To 4
                    Dim tinmsx01 As Integer = ReadBigEndianInt32(tinMsxBR)
                Next
                _msxLength = ReadBigEndianInt32(tinMsxBR)
                For b = 1 To 18
                    Dim tinmsx02 As Integer = ReadBigEndianInt32(tinMsxBR)
                Next
                _msxRec1Pos = ReadBigEndianInt32(tinMsxBR)
                _msxRec1Len = ReadBigEndianInt32(tinMsxBR)
                _msxRec2Pos = ReadBigEndianInt32(tinMsxBR)
                _msxRec2Len = ReadBigEndianInt32(tinMsxBR)
                tinMsxBR.Close()

                'Read in tinmsk file
                tinMskFS = OpenSharedFile(tinMskPath)
                If tinMskFS Is Nothing Then
                    Dim tempDirPath As String = GetTempFileName() 'Get temporary file path
                    Dim didCopy As Boolean = CopyFileSafe(tinMskPath, tempDirPath) 'Copy file
                    tempMskPath = tempDirPath
                    If didCopy Then
                        tinMskFS = OpenSharedFile(tempDirPath)
                    End If
                End If
                Dim tinMskBR As New IO.BinaryReader(tinMskFS)
                ' The msk file starts with the same prefix layout as the msx file: a leading
                ' integer, five skipped, the length, then eighteen skipped.
                Dim tinmsk01 As Integer = ReadBigEndianInt32(tinMskBR)
                For b = 0 To 4
                    Dim tinmsk02 As Integer = ReadBigEndianInt32(tinMskBR)
                Next
                _mskLength = ReadBigEndianInt32(tinMskBR)
                For b = 1 To 18
                    Dim tinmsk03 As Integer = ReadBigEndianInt32(tinMskBR)
                Next
                _mskRec1Num = ReadBigEndianInt32(tinMskBR)
                _mskRec1Len = ReadBigEndianInt32(tinMskBR)
                _mskRec1Val = ReadBigEndianInt32(tinMskBR)
                ' The Rec2 position from the msx file is doubled to give the byte offset in this
                ' file, so a stored 60 moves to byte 120. The record header and the flag words are
                ' read from there.
                tinMskFS.Position = _msxRec2Pos * 2
                _mskRec2Num = ReadBigEndianInt32(tinMskBR)
                _mskRec2Len = ReadBigEndianInt32(tinMskBR)
                _mskLen = ReadBigEndianInt32(tinMskBR)
                _mskStartIndex = ReadBigEndianInt32(tinMskBR)
                _mskEndIndex = ReadBigEndianInt32(tinMskBR)

                'Create DA flags
                Dim intDAArr() As Integer
                ' ReDim with _mskLen - 1 gives exactly _mskLen elements, one per flag word read
                ' below; a zero _mskLen gives an empty array.
                ReDim intDAArr(_mskLen - 1)
                For b = 0 To _mskLen - 1
                    intDAArr(b) = ReadBigEndianInt32(tinMskBR)
                Next

                tinMskBR.Close()
                ' A BitArray built from an Integer array yields 32 bits per element, with bit 0
                ' the lowest bit of the first element, so triangle b maps to bit b.
                Dim bitDAArr As New BitArray(intDAArr)
                'Set TSA and In DA flags
                For b = 0 To _tList.Count - 1
                    ' Only triangles below _mskEndIndex use the bit set; the rest are marked 1.
                    ' The bit index must stay below 32 * _mskLen, otherwise Get throws and the
                    ' Catch reports it.
                    If b < _mskEndIndex Then
                        ' Inverts the bit into 0 or 1. A set bit gives Not True = False, and CInt
                        ' of that is 0, so the result is 0; a clear bit gives Not False = True,
                        ' and CInt of that is -1, negated to 1.
                        _tList(b).inDA = -CInt(Not bitDAArr.Get(b))
                    Else
                        _tList(b).inDA = 1
                    End If
                Next

                tinMsxFS.Close()
                tinMskFS.Close()
            Else
                Dim strm As String = "Private Function LoadMask(ByVal SName As String) As Boolean"
                Dim strs As String = "Cannot find TIN file...."
                DialogHelper.ShowMessage(strs, strm, False)
                Return False
            End If


            Return True
        Catch ex As Exception
            Dim strm As String = "Private Function LoadMask(ByVal SName As String) As Boolean"
            Dim strs As String = ex.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return False
        Finally
            ' Cleanup runs on every path: it closes whichever streams were opened and deletes any
            ' temporary copies.
            If tinMsxFS IsNot Nothing Then tinMsxFS.Close()
            If tinMskFS IsNot Nothing Then tinMskFS.Close()
            If tempMsxPath <> "" Then IO.File.Delete(tempMsxPath)
            If tempMskPath <> "" Then IO.File.Delete(tempMskPath)
        End Try
    End Function
    ''' <summary>
    ''' Reads _chull integers from the hull file into _hList and marks the referenced vertices. It
    ''' needs _vList loaded and _chull from the header, and it appends to whatever _hList already
    ''' holds.
    ''' </summary>
    Private Function LoadHull(ByVal SName As String) As Boolean
        Dim hListPath As String = SName & "hull.adf"

        Try
            'Checks for existence of hull file
            If IO.File.Exists(hListPath) Then

                'Open input stream for HULL file
                Using hFS As New IO.FileStream(hListPath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim hBR As New IO.BinaryReader(hFS)

                Dim i As Integer
                For i = 0 To _chull - 1
                    Dim hlVal As Integer = ReadBigEndianInt32(hBR)
                    ' Values -1 and 0 are kept in _hList but mark no vertex. Any other value is a
                    ' 1-based vertex number, so 5 flags _vList(4).
                    If hlVal <> -1 And hlVal <> 0 Then
                        _vList(hlVal - 1).bHull = True
                    End If
                    _hList.Add(hlVal)
                Next

                hBR.Close()
                hFS.Close()
                End Using
            Else
                Dim strm As String = "Private Function LoadHull(ByVal SName As String) As Boolean"
                Dim strs As String = "Cannot find TIN file...."
                DialogHelper.ShowMessage(strs, strm, False)
                Return False
            End If
            Return True
        Catch ex As Exception
            Dim strm As String = "Private Function LoadHull(ByVal SName As String) As Boolean"
            Dim strs As String = ex.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the structure to files whose paths start with tName. The optional progress form gets
    ''' four steps, and its cancel flag is checked after each of the first three writers; files
    ''' already written stay on disk after a cancel or failure.
    ''' </summary>
    Public Function writeTin(ByVal tName As String, ByRef frmProg As frmRun) As Integer
        Dim isProg As Boolean = False
        Try
            If frmProg IsNot Nothing Then
                isProg = True
            End If

            If isProg Then
                frmProg.initStep("Writing Tin Structure to Disk", "Initializing...", 1, 4, 1)
                frmProg.Show()
                Application.DoEvents()
            End If

            'Create Folder if not exist
            Dim tinNewDir As IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(tName)
            ' Paths are formed by plain concatenation of tName and the file name, so the files
            ' land inside this folder only when tName ends with a directory separator.
            If Not tinNewDir.Exists Then
                My.Computer.FileSystem.CreateDirectory(tName)
            End If

            'Assign half edge values to all triangles in tList
            Dim i As Integer
            ' Gives every half edge a 1-based number unique across the TIN; for example, triangle
            ' 2 gets 7, 8 and 9. WriteTriangles writes these numbers as twin references and
            ' LoadTriangles decodes them, so this must run before WriteTriangles.
            For i = 0 To _tList.Count - 1
                _tList(i).Edge.index = i * 3 + 1
                _tList(i).Edge.nextHE.index = i * 3 + 2
                _tList(i).Edge.nextHE.nextHE.index = i * 3 + 3
            Next

            'Call write NODE function
            Dim bVal As Boolean = WriteHeader(tName)
            ' Each writer reports its own failure, so only the error code is returned here.
            If Not bVal Then
                Return 1000099
            End If
            If isProg Then
                If frmProg.cancelPressed Then
                    Dim strm As String = "Public Function writeTin(ByVal tName As String, ByRef frmProg As frmRun) As Integer"
                    Dim strs As String = "Operation Cancelled!"
                    DialogHelper.ShowMessage(strs, strm, False)
                    Return 1000001
                End If
                frmProg.updateProgress("Writing XYZ", "", 2)
            End If

            'Call write xyz function
            bVal = WriteVertices(tName)
            If Not bVal Then
                Return 1000099
            End If
            If isProg Then
                If frmProg.cancelPressed Then
                    Dim strm As String = "Public Function writeTin(ByVal tName As String, ByRef frmProg As frmRun) As Integer"
                    Dim strs As String = "Operation Cancelled!"
                    DialogHelper.ShowMessage(strs, strm, False)
                    Return 1000001
                End If
                frmProg.updateProgress("Writing PAT", "", 3)
            End If

            'Call write pat function
            bVal = WriteTriangles(tName)
            If Not bVal Then
                Return 1000099
            End If
            If isProg Then
                If frmProg.cancelPressed Then
                    Dim strm As String = "Public Function writeTin(ByVal tName As String, ByRef frmProg As frmRun) As Integer"
                    Dim strs As String = "Operation Cancelled!"
                    DialogHelper.ShowMessage(strs, strm, False)
                    Return 1000001
                End If
                frmProg.updateProgress("Writing DA", "", 4)
            End If

            ' No cancel check follows this step or the hull step.
            bVal = SaveTin(tName)
            If Not bVal Then
                Return 1000099
            End If

            'Call write HULL function
            bVal = SaveHullList(tName)
            If Not bVal Then
                Return 1000099
            End If

            ' Returns -1 on success, 1000001 on cancel and 1000099 on any failure. Each failure has
            ' already been reported before the return.
            Return -1

        Catch exp As Exception
            Dim strm As String = "Public Function writeTin(ByVal tName As String, ByRef frmProg As frmRun) As Integer"
            Dim strs As String = exp.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return 1000099
        End Try
    End Function

#Region "NODE Write Functions"
    ''' <summary>
    ''' Writes the header in the exact slot order LoadHeader reads, with zero in every unused slot.
    ''' FileMode.Create replaces any existing file.
    ''' </summary>
    Private Function WriteHeader(ByVal SName As String) As Boolean
        Dim nodePath As String = SName & "tinn.adf"
        Try
            Using nodeBW As New IO.BinaryWriter(IO.File.Open(nodePath, IO.FileMode.Create))
            Dim t As Integer = 0
            WriteBigEndianInt32(_nodes, nodeBW) '4 bytes of _nodes
            WriteBigEndianInt32(_triangles, nodeBW) '4 bytes of _ntriangles
            WriteBigEndianInt32(_chull, nodeBW) '4 bytes of _chull
            WriteBigEndianInt32(t, nodeBW) '4 bytes of support
            WriteBigEndianInt32(_dtriangles, nodeBW) '4 bytes of _dtriangles
            WriteBigEndianInt32(_dnodes, nodeBW) '4 bytes of _dnodes
            WriteBigEndianInt32(_snodes, nodeBW) '4 bytes of _snodes
            WriteBigEndianSingle(_zmin, nodeBW) '4 bytes of _zmin
            WriteBigEndianSingle(MaxZ, nodeBW) '4 bytes of _zmax
            WriteBigEndianInt32(t, nodeBW) 'Useless data, sets 4 bytes to 0
            WriteBigEndianDouble(_xmin, nodeBW) '8 bytes of _xmin
            WriteBigEndianDouble(_ymin, nodeBW) '8 bytes of _ymin
            WriteBigEndianDouble(_xmax, nodeBW) '8 bytes of _xmax
            WriteBigEndianDouble(MaxY, nodeBW) '8 bytes of _ymax
            For i As Integer = 0 To 3
                WriteBigEndianInt32(t, nodeBW) '4 bytes of empty support
            Next
            WriteBigEndianInt32(_version, nodeBW) '4 bytes of version
            For i As Integer = 0 To 2
                WriteBigEndianInt32(t, nodeBW) '3 Sets of 4 bytes of support
            Next
            nodeBW.Close()
            End Using
            Return True
        Catch ex As Exception
            Dim strm As String = "Private Function WriteHeader(ByVal SName As String) As Boolean"
            Dim strs As String = ex.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes one X/Y record and one Z record per vertex. LoadVertices reads _nodes records back,
    ''' so the two agree only when _nodes equals _vList.Count.
    ''' </summary>
    Private Function WriteVertices(ByVal SName As String) As Boolean
        Dim tinSPath As String = SName & "tinx.adf"
        Dim tinZPath As String = SName & "tinz.adf"

        Try
            'Open writer object
            Using tinSBW As New IO.BinaryWriter(IO.File.Open(tinSPath, IO.FileMode.Create))
            Using tinZBW As New IO.BinaryWriter(IO.File.Open(tinZPath, IO.FileMode.Create))

            For i As Integer = 0 To _vList.Count - 1
                WriteBigEndianDouble(_vList(i).X, tinSBW) 'Write X
                WriteBigEndianDouble(_vList(i).Y, tinSBW) 'Write Y
                WriteBigEndianSingle(_vList(i).Z, tinZBW) 'Write Z
            Next

            'Close writer object
            tinSBW.Close()
            tinZBW.Close()
            End Using
            End Using

            Return True

        Catch exp As Exception
            Dim strMethod As String = "Private Function WriteVertices(ByVal SName As String) As Boolean"
            Dim strError As String = exp.Message & NativeMethods.GetNewLine()
            Dim blnDisplay As Boolean = False
            DialogHelper.ShowMessage(strError, strMethod, blnDisplay)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes three target-vertex numbers per triangle to the triangle file and three tagged twin
    ''' references to the edge file, in the Edge, nextHE, nextHE.nextHE order LoadTriangles expects.
    ''' </summary>
    Private Function WriteTriangles(ByVal SName As String) As Boolean
        Dim triPPath As String = SName & "tript.adf"
        Dim triEPath As String = SName & "trie.adf"
        Try
            Using triPBW As New IO.BinaryWriter(IO.File.Open(triPPath, IO.FileMode.Create))
            Using triEBW As New IO.BinaryWriter(IO.File.Open(triEPath, IO.FileMode.Create))
            Dim trilHex As Integer
            Dim trilType As Integer

            For t As Integer = 0 To _tList.Count - 1
                WriteBigEndianInt32(_tList(t).Edge.TargetVertex, triPBW)
                WriteBigEndianInt32(_tList(t).Edge.nextHE.TargetVertex, triPBW)
                WriteBigEndianInt32(_tList(t).Edge.nextHE.nextHE.TargetVertex, triPBW)

                Dim trileHE As clsHEdge

                ' A missing twin is written as number 0 with tag 0. Otherwise the twin's index
                ' from writeTin is written with its edgeType, where any value above 2 becomes 2 (5
                ' is stored as 2) and 0 to 2 pass unchanged.
                trileHE = _tList(t).Edge.twinHE
                If trileHE Is Nothing Then
                    trilHex = 0
                    WriteTaggedInt(trilHex, 0, triEBW)
                Else
                    trilHex = trileHE.index
                    If trileHE.edgeType > 2 Then
                        trilType = 2
                    Else
                        trilType = trileHE.edgeType
                    End If
                    WriteTaggedInt(trilHex, trilType, triEBW)
                End If

                ' The same encoding is applied to the twin of the second half edge, Edge.nextHE.
                trileHE = _tList(t).Edge.nextHE.twinHE
                If trileHE Is Nothing Then
                    trilHex = 0
                    WriteTaggedInt(trilHex, 0, triEBW)
                Else
                    trilHex = trileHE.index
                    If trileHE.edgeType > 2 Then
                        trilType = 2
                    Else
                        trilType = trileHE.edgeType
                    End If
                    WriteTaggedInt(trilHex, trilType, triEBW)
                End If

                ' The same encoding is applied to the twin of the third half edge,
                ' Edge.nextHE.nextHE.
                trileHE = _tList(t).Edge.nextHE.nextHE.twinHE
                If trileHE Is Nothing Then
                    trilHex = 0
                    WriteTaggedInt(trilHex, 0, triEBW)
                Else
                    trilHex = trileHE.index
                    If trileHE.edgeType > 2 Then
                        trilType = 2
                    Else
                        trilType = trileHE.edgeType
                    End If
                    WriteTaggedInt(trilHex, trilType, triEBW)
                End If
            Next
            triPBW.Close()
            triEBW.Close()
            End Using
            End Using

            Return True

        Catch ex As Exception
            Dim strm As String = "Private Function WriteTriangles(ByVal SName As String) As Boolean"
            Dim strs As String = ex.Message & NativeMethods.GetNewLine()
            DialogHelper.ShowMessage(strs, strm, False)
            Return False
        End Try
    End Function
#End Region

#End Region

#End Region

End Class
End Namespace
