' Builds and maintains a triangulated surface made of vertices, triangles and linked half-edges,
' either from binary point and breakline files or by loading a stored model. Each input file
' starts with two 20-byte records (double x, double y, single z) giving the lower and upper
' corners of the data. The create methods turn these into four far-away seed vertices split into
' two triangles, and insertion routines then add the data. ComputeConvexHull or
' IndexHalfEdgesAndHull then marks triangles inside or outside, sizes the mask fields and rebuilds
' _hList. Vertices are referred to by 1-based numbers, so number n lives at _vList(n - 1). The
' integer methods return -1 for success and 1000099 after logging an exception, and the file
' methods return 1000098 for a missing file.
Imports System.IO

Partial Public Class TinSurface
    ''' <summary>
    ''' Vertex and triangle totals, recounted from the lists by the hull methods; _chull is the
    ''' final length of _hList, including its five lead entries.
    ''' </summary>
    Protected _nodes As Integer
    Protected _triangles As Integer
    Protected _chull As Integer

    ''' <summary>
    ''' Counts of data vertices and of triangles marked inside (inDA = 1); _dnodes is _nodes minus
    ''' _snodes.
    ''' </summary>
    Protected _dnodes As Integer
    Protected _dtriangles As Integer

    ''' <summary>
    ''' Number of leading vertices that are not data: 4 after ComputeConvexHull, 8 after
    ''' IndexHalfEdgesAndHull.
    ''' </summary>
    Protected _snodes As Integer

    Protected _zmin As Single
    Protected MaxZ As Single
    ''' <summary>
    ''' Extent read from an input file's header; the add methods test a new file's header against it
    ''' to reject files that lie wholly outside.
    ''' </summary>
    Protected _xmin As Double
    Protected _xmax As Double
    Protected _ymin As Double
    Protected MaxY As Double

    Protected _version As Integer

    ''' <summary>
    ''' Vertices are addressed by 1-based numbers, so number n is _vList(n - 1); on a fresh instance
    ''' the seed routines put the four seed vertices at indexes 0 to 3.
    ''' </summary>
    Protected _vList As List(Of clsVertex)
    Protected _tList As List(Of clsTriangle)

    ''' <summary>
    ''' Holds 3, 4, 1, 2, -1 followed by the hull vertex numbers in walk order.
    ''' </summary>
    Protected _hList As List(Of Integer)

    Protected _lastTriangle As clsTriangle

    Protected _tinmarker As Integer

    ''' <summary>
    ''' Mask layout values, set in this class only by the two hull methods from the triangle count
    ''' and the last outside triangle; see the worked example in ComputeConvexHull.
    ''' </summary>
    Protected _msxLength As Integer
    Protected _msxRec1Pos As Integer
    Protected _msxRec1Len As Integer
    Protected _msxRec2Pos As Integer
    Protected _msxRec2Len As Integer

    Protected _mskLength As Integer
    Protected _mskRec1Num As Integer
    Protected _mskRec1Len As Integer
    Protected _mskRec1Val As Integer
    Protected _mskRec2Num As Integer
    Protected _mskRec2Len As Integer
    Protected _mskLen As Integer
    Protected _mskStartIndex As Integer
    Protected _mskEndIndex As Integer

    ''' <summary>
    ''' z value given to every seed and frame vertex.
    ''' </summary>
    Protected DefaultZ As Single

    Protected _dZero As Double = 0
    Protected _sZero As Single = 0

    Protected _samples As Integer = 0
    Protected _sampleFactor As Integer = 11

    Protected _epsilon As Double = 0.00001
    ''' <summary>
    ''' Equals π, since atan(1) is π/4.
    ''' </summary>
    Protected Pi As Double = 4 * Math.Atan(1)
    Protected _initNum As Integer = 8

    ''' <summary>
    ''' Starts with empty lists, which the seed routines need because they wire links through the
    ''' fixed indexes 0 to 3.
    ''' </summary>
    Public Sub New()
        Dim nanBytes() As Byte = New Byte() {255, 127, 255, 255}
        ' Reversing the Array is necessary for the
        ' correct value to be returned by ToSingle.
        Array.Reverse(nanBytes)

        _vList = New List(Of clsVertex)
        _tList = New List(Of clsTriangle)
        _hList = New List(Of Integer)

        _tinmarker = 9994

        _version = 70001

        ' Reads the reversed bytes as a single; this becomes the z of the seed and frame vertices.
        DefaultZ = BitConverter.ToSingle(nanBytes, 0)

    End Sub

    Public Property nodes() As Integer
        Get
            nodes = _nodes
        End Get
        Set(ByVal Value As Integer)
            _nodes = Value
        End Set
    End Property

    Public Property triangles() As Integer
        Get
            triangles = _triangles
        End Get
        Set(ByVal Value As Integer)
            _triangles = Value
        End Set
    End Property


    Public Property dnodes() As Integer
        Get
            dnodes = _dnodes
        End Get
        Set(ByVal Value As Integer)
            _dnodes = Value
        End Set
    End Property

    Public Property dtriangles() As Integer
        Get
            dtriangles = _dtriangles
        End Get
        Set(ByVal Value As Integer)
            _dtriangles = Value
        End Set
    End Property

    Public Property version() As Integer
        Get
            version = _version
        End Get
        Set(ByVal Value As Integer)
            _version = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the list does not touch half-edge links; the counts are recomputed from the lists
    ''' only when a hull method runs.
    ''' </summary>
    Public Property vList() As List(Of clsVertex)
        Get
            vList = _vList
        End Get
        Set(ByVal Value As List(Of clsVertex))
            _vList = Value
        End Set
    End Property

    Public Property tList() As List(Of clsTriangle)
        Get
            tList = _tList
        End Get
        Set(ByVal Value As List(Of clsTriangle))
            _tList = Value
        End Set
    End Property


    ''' <summary>
    ''' Reads the two header corner records, then builds the seed: four vertices forming a diamond
    ''' around the data, placed 2000 times its larger side away, split into two triangles along the
    ''' diagonal from vertex 1 to vertex 3. Must run on empty lists, since the links use indexes 0
    ''' to 3. Returns -1, or 1000099 after logging an exception, for example when the stream holds
    ''' fewer than 40 bytes.
    ''' </summary>
    Private Function ReadBoundsAndSuperTriangle(ByRef binReader As BinaryReader) As Integer

        Dim x As Double
        Dim y As Double
        Dim z As Single
        Dim xyLength As Double
        Dim p1 As Double
        Dim p2 As Double

        Dim t0 As clsTriangle

        Dim he0 As clsHEdge
        Dim he1 As clsHEdge
        Dim he2 As clsHEdge

        Dim t1 As clsTriangle

        Dim he3 As clsHEdge
        Dim he4 As clsHEdge
        Dim he5 As clsHEdge

        ' Each corner record is 20 bytes; z is read only to move the stream past it, so the next
        ' read lands on the following record.
        Try
            'read extent from CGAL header 
            x = binReader.ReadDouble
            y = binReader.ReadDouble
            z = binReader.ReadSingle

            _xmin = x
            _ymin = y

            x = binReader.ReadDouble
            y = binReader.ReadDouble
            z = binReader.ReadSingle


            _xmax = x
            MaxY = y

            ' Example: x from 0 to 100 and y from 0 to 50 give a larger side of 100, so xyLength
            ' becomes 200000.
            xyLength = _xmax - _xmin
            p2 = MaxY - _ymin
            xyLength = System.Math.Max(xyLength, p2)
            xyLength = xyLength * 2000

            ' With that example the centre is (50, 25), and the seed vertices are 1 (-200000, 25),
            ' 2 (50, 200050), 3 (200100, 25) and 4 (50, -199950).
            p1 = (_xmin + _xmax) / 2
            p2 = (_ymin + MaxY) / 2

            'create CGAL style initial triangle
            _vList.Add(New clsVertex(_xmin - xyLength, p2, DefaultZ))
            _vList.Add(New clsVertex(p1, MaxY + xyLength, DefaultZ))
            _vList.Add(New clsVertex(_xmax + xyLength, p2, DefaultZ))
            _vList.Add(New clsVertex(p1, _ymin - xyLength, DefaultZ))

            t0 = New clsTriangle
            t1 = New clsTriangle

            ' t0 is built from the pairs 3-1, 1-2, 2-3, so it covers vertices 1, 2, 3, the upper
            ' half. t1 is built from 4-1, 1-3, 3-4, so it covers vertices 1, 3, 4, the lower half.
            ' The two triangles share edge 1-3.
            he0 = New clsHEdge(3, 1)
            he1 = New clsHEdge(1, 2)
            he2 = New clsHEdge(2, 3)

            he0.triangle = t0
            he1.triangle = t0
            he2.triangle = t0

            ' The nextHE links close each triangle into a three-edge cycle, which the hull methods
            ' follow through he.nextHE.nextHE.
            he0.nextHE = he1
            he1.nextHE = he2
            he2.nextHE = he0


            he3 = New clsHEdge(4, 1)
            he4 = New clsHEdge(1, 3)
            he5 = New clsHEdge(3, 4)

            he3.triangle = t1
            he4.triangle = t1
            he5.triangle = t1
            he3.nextHE = he4
            he4.nextHE = he5
            he5.nextHE = he3

            ' Only the shared diagonal gets twins. The four outer edges keep twinHE Nothing, which
            ' the hull walk in ComputeConvexHull uses to find the boundary.
            he0.twinHE = he4
            he4.twinHE = he0

            ' Each seed vertex gets one edge of a seed triangle as its entry point; the hull walk
            ' later starts from _vList(1).he.
            _vList(0).he = he3
            _vList(1).he = he1
            _vList(2).he = he2
            _vList(3).he = he5

            t0.he = he1
            t1.he = he3

            _tList.Add(t0)
            _tList.Add(t1)

            ' These are the same five entries that lead the list ComputeConvexHull rebuilds, with -1
            ' closing them before the hull vertices.
            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            ' Callers go on to insert data only when this is -1.
            ReadBoundsAndSuperTriangle = -1
        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "createInitial(Nato) CGAL tin", False)
            ReadBoundsAndSuperTriangle = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Builds the same seed as ReadBoundsAndSuperTriangle, then inserts four frame vertices at the
    ''' corners of the data extent, padded by a tenth of its width and height. These become vertices
    ''' 5 to 8. Must run on empty lists. Returns -1, or 1000099 after logging an exception.
    ''' </summary>
    Private Function ReadBoundsAndFrame(ByRef binReader As BinaryReader) As Integer

        Dim x As Double
        Dim y As Double
        Dim z As Single
        Dim xyLength As Double
        Dim xLength As Double
        Dim yLength As Double
        Dim p1 As Double
        Dim p2 As Double

        Dim v0 As clsVertex
        Dim t0 As clsTriangle

        Dim he0 As clsHEdge
        Dim he1 As clsHEdge
        Dim he2 As clsHEdge

        Dim t1 As clsTriangle

        Dim he3 As clsHEdge
        Dim he4 As clsHEdge
        Dim he5 As clsHEdge

        Try
            'read extent from CGAL header 
            x = binReader.ReadDouble
            y = binReader.ReadDouble
            z = binReader.ReadSingle

            _xmin = x
            _ymin = y

            x = binReader.ReadDouble
            y = binReader.ReadDouble
            z = binReader.ReadSingle

            _xmax = x
            MaxY = y
            xLength = _xmax - _xmin
            yLength = MaxY - _ymin
            xyLength = System.Math.Max(xLength, yLength)
            ' make the x,y length 2000 times the data
            xyLength = xyLength * 2000
            p1 = (_xmin + _xmax) / 2
            p2 = (_ymin + MaxY) / 2

            'create CGAL style initial triangle
            _vList.Add(New clsVertex(_xmin - xyLength, p2, DefaultZ))
            _vList.Add(New clsVertex(p1, MaxY + xyLength, DefaultZ))
            _vList.Add(New clsVertex(_xmax + xyLength, p2, DefaultZ))
            _vList.Add(New clsVertex(p1, _ymin - xyLength, DefaultZ))

            t0 = New clsTriangle
            t1 = New clsTriangle

            he0 = New clsHEdge(3, 1)
            he1 = New clsHEdge(1, 2)
            he2 = New clsHEdge(2, 3)

            he0.triangle = t0
            he1.triangle = t0
            he2.triangle = t0

            he0.nextHE = he1
            he1.nextHE = he2
            he2.nextHE = he0


            he3 = New clsHEdge(4, 1)
            he4 = New clsHEdge(1, 3)
            he5 = New clsHEdge(3, 4)

            he3.triangle = t1
            he4.triangle = t1
            he5.triangle = t1
            he3.nextHE = he4
            he4.nextHE = he5
            he5.nextHE = he3

            ' Only the diagonal 1-3 is twinned, as in ReadBoundsAndSuperTriangle.
            he0.twinHE = he4
            he4.twinHE = he0

            _vList(0).he = he3
            _vList(1).he = he1
            _vList(2).he = he2
            _vList(3).he = he5

            t0.he = he1
            t1.he = he3

            _tList.Add(t0)
            _tList.Add(t1)

            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            v0 = Nothing
            ' Example: x from 0 to 100 and y from 0 to 50 give a padding of 10 and 5, so the frame
            ' corners are (-10, -5), (-10, 55), (110, 55) and (110, -5).
            xLength = 0.1 * xLength
            yLength = 0.1 * yLength
            ' These four vertices follow the four seed vertices, which is what the < 9 test in
            ' IndexHalfEdgesAndHull relies on.
            v0 = InsertVertex(_xmin - xLength, _ymin - yLength, DefaultZ)
            v0 = InsertVertex(_xmin - xLength, MaxY + yLength, DefaultZ)
            v0 = InsertVertex(_xmax + xLength, MaxY + yLength, DefaultZ)
            v0 = InsertVertex(_xmax + xLength, _ymin - yLength, DefaultZ)

            ReadBoundsAndFrame = -1
        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "createInitial(Nato) tin", False)
            ReadBoundsAndFrame = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Recounts nodes and triangles and marks each triangle inside (inDA = 1) unless one of its
    ''' corners is seed vertex 1 to 4. It then sizes the mask fields from the triangle count and
    ''' walks the border between inside and outside triangles to rebuild _hList. The walks need twin
    ''' links on the edges they cross. Returns -1, or 1000099 after logging.
    ''' </summary>
    Public Function ComputeConvexHull() As Integer
        ' Assumes the outer triangle contains Nodes no. 1,2,3,4

        Dim inDA As Integer
        Dim firstV As Integer
        Dim nextV As Integer
        Dim i As Integer
        Dim v0 As clsVertex
        Dim v0He As clsHEdge
        Dim finished As Boolean
        Dim chullEnd As Integer

        Try
            _nodes = _vList.Count
            _triangles = _tList.Count
            _snodes = 4
            _dnodes = _nodes - _snodes

            _dtriangles = 0
            inDA = 0


            chullEnd = 0
            ' chullEnd ends as the index of the last outside triangle, or 0 when no triangle is
            ' outside.
            For i = 0 To _tList.Count - 1
                ' Following the stored edge and its two successors visits each of the three
                ' corners once; a number below 5 is a seed corner.
                If (_tList(i).he.DestinationVertex < 5 Or _tList(i).he.nextHE.DestinationVertex < 5 Or _tList(i).he.nextHE.nextHE.DestinationVertex < 5) Then
                    _tList(i).inDA = 0
                    chullEnd = i
                Else
                    _tList(i).inDA = 1
                    _dtriangles = _dtriangles + 1
                End If
            Next

            'Now configure the Mask(s)
            inDA = _tList.Count \ 32
            ' From here inDA is the count of 32-triangle words, rounded up. Example: 70 triangles
            ' give 2 remainder 6, so 3 words. That makes _msxRec2Len 12, _mskRec1Val 6,
            ' _mskRec2Len 12, _mskLen 3 and _mskLength 72.
            If ((_tList.Count Mod 32) > 0) Then
                inDA = inDA + 1
            End If

            _msxRec1Pos = 50
            _msxRec1Len = 2
            _msxRec2Pos = 56
            _msxRec2Len = (inDA + 3) * 2

            _msxLength = 58
            ' start of mask data

            _mskRec1Num = 1
            _mskRec1Len = 2
            _mskRec1Val = inDA + 3

            _mskRec2Num = 2
            _mskRec2Len = _mskRec1Val * 2

            _mskLen = inDA

            _mskStartIndex = 0
            ' One past the last outside triangle; example: if the outside triangles have indexes 0
            ' to 9 and 40, this is 41.
            _mskEndIndex = chullEnd + 1
            _mskLength = 66 + (inDA * 2)

            'Now add convex hull to hlist starting with node no 1
            _hList.Clear()
            ' The lead entries match those the seed routines write, so _hList has the same start
            ' whichever routine built the mesh.
            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            ' The walk starts at vertex number 2, the top seed vertex, and rotates through its
            ' edges with twin.next.next until it finds one with no twin, which is an outer edge of
            ' the seed diamond.
            v0 = _vList(1)

            v0He = v0.he
            Do Until v0He.twinHE Is Nothing
                v0He = v0He.twinHE.nextHE.nextHE
            Loop
            ' The destination of the following edge in that triangle is taken as the first hull
            ' vertex; the walk stops when it comes back to it.
            nextV = v0He.nextHE.DestinationVertex
            firstV = nextV
            _hList.Add(firstV)
            finished = False

            ' The rotation around the first hull vertex starts from the twin of that vertex's
            ' stored edge.
            v0 = _vList(firstV - 1)
            v0He = v0.he.twinHE

            Do Until finished
                ' Rotates around the current vertex with twin.next until the edge has an inside
                ' triangle on its own side and an outside triangle across it; that edge lies on
                ' the border, and its destination is the next hull vertex.
                Do Until v0He.triangle.inDA > 0 And v0He.twinHE.triangle.inDA = 0
                    v0He = v0He.twinHE.nextHE
                Loop

                nextV = v0He.DestinationVertex
                If nextV = firstV Then
                    finished = True
                Else
                    _hList.Add(nextV)
                    ' Goes on from the twin, so the next rotation carries on from the vertex just
                    ' added.
                    v0He = v0He.twinHE
                End If

            Loop

            ' Example: a data set whose hull has four vertices ends with nine entries, five lead
            ' ones and four hull vertices.
            _chull = _hList.Count

            ComputeConvexHull = -1
        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "finiliseN tin", False)
            ComputeConvexHull = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Works like ComputeConvexHull, but also numbers every half-edge and treats vertices 1 to 8 as
    ''' outside.
    ''' </summary>
    Public Function IndexHalfEdgesAndHull() As Integer
        ' Assumes the outer triangle contains Nodes no. 1,2,3,4

        Dim inDA As Integer
        Dim firstV As Integer
        Dim nextV As Integer
        Dim i As Integer
        Dim v0 As clsVertex
        Dim v0He As clsHEdge
        Dim finished As Boolean
        Dim chullEnd As Integer
        Dim he0 As Integer
        Dim he1 As Integer
        Dim he2 As Integer

        ' Works like ComputeConvexHull, but first numbers the half-edges and treats vertices 1 to
        ' 8 as outside, so it fits meshes seeded by ReadBoundsAndFrame.
        Try
            'Add Vertex index to heads
            For i = 0 To _tList.Count - 1
                ' Numbers half-edges 1-based by triangle: triangle i gets 3i + 1 for its stored
                ' edge, then 3i + 2 and 3i + 3 following nextHE. Example: triangle 4 gets 13, 14
                ' and 15.
                _tList(i).he.index = (i * 3) + 1
                _tList(i).he.nextHE.index = (i * 3) + 2
                _tList(i).he.nextHE.nextHE.index = (i * 3) + 3
            Next

            _nodes = _vList.Count
            _triangles = _tList.Count
            ' Eight vertices are not data here: the four seeds and the four frame vertices.
            _snodes = 8
            _dnodes = _nodes - _snodes

            _dtriangles = 0
            inDA = 0

            'define the triangles in and out of the DA
            chullEnd = 0
            ' triangles with a vertex less than 9 are outside of DA
            For i = 0 To _tList.Count - 1

                he0 = _tList(i).he.DestinationVertex
                he1 = _tList(i).he.nextHE.DestinationVertex
                he2 = _tList(i).he.nextHE.nextHE.DestinationVertex

                ' Numbers 1 to 8 count as outside here: the four seed vertices plus the four frame
                ' vertices that ReadBoundsAndFrame inserts right after them. This relies on
                ' InsertVertex giving those frame vertices the numbers 5 to 8. ComputeConvexHull would
                ' leave the frame triangles marked inside.
                If (he0 < 9 Or he1 < 9 Or he2 < 9) Then
                    _tList(i).inDA = 0
                    chullEnd = i
                Else
                    _tList(i).inDA = 1
                    _dtriangles = _dtriangles + 1
                End If
            Next

            'Now configure the Mask(s)
            inDA = _tList.Count \ 32

            ' The same rounding up as in ComputeConvexHull: 64 triangles give exactly 2 words, 65
            ' give 3.
            If (_tList.Count Mod 32 > 0) Then
                inDA = inDA + 1
            End If

            _msxRec1Pos = 50
            _msxRec1Len = 2
            _msxRec2Pos = 56
            _msxRec2Len = (inDA + 3) * 2
            _msxLength = 58
            ' start of mask data

            _mskRec1Num = 1
            _mskRec1Len = 2
            _mskRec1Val = inDA + 3
            _mskRec2Num = 2
            _mskRec2Len = _mskRec1Val * 2

            _mskLen = inDA
            _mskStartIndex = 0
            _mskEndIndex = chullEnd + 1
            _mskLength = 66 + (inDA * 2)

            'Now add convex hull to hlist starting with node no 1
            _hList.Clear()
            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            ' The walk is the same as in ComputeConvexHull. Because frame triangles are marked
            ' outside, it follows the border of the triangles that touch none of vertices 1 to 8.
            v0 = _vList(1)

            v0He = v0.he
            Do Until v0He.twinHE Is Nothing
                v0He = v0He.twinHE.nextHE.nextHE
            Loop

            nextV = v0He.nextHE.DestinationVertex
            firstV = nextV
            _hList.Add(firstV)
            finished = False

            v0 = _vList(firstV - 1)
            v0He = v0.he.twinHE

            Do Until finished

                Do Until v0He.triangle.inDA > 0 And v0He.twinHE.triangle.inDA = 0

                    v0He = v0He.twinHE.nextHE
                Loop

                nextV = v0He.DestinationVertex

                If nextV = firstV Then
                    finished = True
                Else
                    _hList.Add(nextV)
                    v0He = v0He.twinHE
                End If
            Loop

            _chull = _hList.Count


            IndexHalfEdgesAndHull = -1
        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "finiliseN tin", False)
            IndexHalfEdgesAndHull = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Breaks the links held by each triangle's stored edge and each vertex's edge, then sets all
    ''' three lists to Nothing. Only the stored edge of each triangle is unlinked; its other two
    ''' edges keep their links. After this call, any member that reads the lists fails until they
    ''' are assigned again. Returns False if a step throws, possibly with the lists only partly
    ''' cleared.
    ''' </summary>
    Public Function releaseTIN() As Boolean

        Dim i As Integer
        Try

            For i = 0 To _tList.Count - 1
                _tList(i).he.nextHE = Nothing
                _tList(i).he.twinHE = Nothing
                _tList(i).he.triangle = Nothing
                _tList(i).he = Nothing
            Next

            For i = 0 To _vList.Count - 1
                _vList(i).he = Nothing
            Next

            _tList = Nothing
            _vList = Nothing
            _hList = Nothing

            releaseTIN = True
        Catch ex As Exception
            releaseTIN = False
        End Try

    End Function

    ''' <summary>
    ''' Loads a stored model in five steps (header, vertices, triangles, mask, hull), each given
    ''' tName, and stops at the first step that returns False. Passing Nothing for frmProg runs
    ''' without a progress window. Returns LoadHull's result, or False after logging an exception.
    ''' </summary>
    Public Function readTin(ByVal tName As String, ByRef frmProg As frmRun) As Boolean

        Dim absRead As Boolean = False
        Dim retV As Boolean

        Try

            If frmProg Is Nothing Then
                absRead = True
            End If

            If absRead = False Then

                frmProg.initStep("Checking Tin header", "Starting....", 1, 4, 1)
                frmProg.Show()
                Application.DoEvents()

            End If

            retV = LoadHeader(tName)
            If retV = False Then
                readTin = retV
                Exit Function
            End If

            If absRead = False Then
                ' A pressed cancel is only logged; loading carries on to the next step.
                If frmProg.cancelPressed = True Then
                    ET_WriteLogEntry("Abort Convert", "Send to Disc Operation", False)
                End If

                frmProg.updateProgress("Checking vertex data", "", 2)
            End If

            retV = LoadVertices(tName)
            If retV = False Then
                readTin = retV
                Exit Function
            End If


            If absRead = False Then
                If frmProg.cancelPressed = True Then
                    ET_WriteLogEntry("Abort Convert", "Send to Disc Operation", False)
                End If

                frmProg.updateProgress("Checking Convex hull", "", 3)
            End If

            retV = LoadTriangles(tName)
            If retV = False Then
                readTin = retV
                Exit Function
            End If

            If absRead = False Then
                If frmProg.cancelPressed = True Then
                    ET_WriteLogEntry("Abort Convert", "Send to Disc Operation", False)
                End If
                frmProg.updateProgress("Checking Triangle data", "", 4)
            End If

            retV = LoadMask(tName)
            If retV = False Then
                readTin = retV
                Exit Function
            End If

            ' LoadHull's result becomes the return value even when it is False.
            retV = LoadHull(tName)

            If absRead = False Then
                frmProg.Hide()
            End If

            readTin = retV

        Catch ex As Exception

            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "Send to Disc Operation", False)
            readTin = False

        End Try

    End Function


    ''' <summary>
    ''' Seeds a new model from the point file's bounds, inserts the points and finalises it. Returns
    ''' -1 on success, 1000098 when the file does not exist and 1000099 on an exception. Any other
    ''' value comes from InsertPointStream or ComputeConvexHull.
    ''' </summary>
    Public Function createNPoints(ByVal pntFileName As String, ByVal dTol As Double, ByRef frmProg As frmRun) As Integer

        Dim xyzLength As Long
        Dim pointSize As Integer
        Dim retV As Integer

        Dim binReader As BinaryReader
        Dim dataStream As FileStream
        Dim fInfo As System.IO.FileInfo

        Try
            ' read the TIN


            If (File.Exists(pntFileName)) Then
                fInfo = My.Computer.FileSystem.GetFileInfo(pntFileName)
                xyzLength = fInfo.Length
                ' Each point record is 20 bytes (8 + 8 + 4), and the two header records are
                ' counted too, hence pointSize - 2 below. Integer division drops a trailing
                ' partial record. Example: a 2040-byte file holds 102 records, so 100 points are
                ' passed on.
                pointSize = xyzLength \ (8 + 8 + 4)
                dataStream = New FileStream(pntFileName, FileMode.Open, FileAccess.Read)
                binReader = New BinaryReader(dataStream)

                ' The seed reader consumes the 40 header bytes, leaving the stream at the first
                ' point for InsertPointStream.
                retV = ReadBoundsAndSuperTriangle(binReader)
                If retV = -1 Then
                    retV = InsertPointStream(binReader, dTol, pointSize - 2, frmProg)
                End If

                'release binary resources
                binReader.Close()
                ' The file is closed before the hull step, which works only on the mesh in memory.
                dataStream.Close()

                If retV = -1 Then
                    retV = ComputeConvexHull()
                End If

                createNPoints = retV

            Else
                createNPoints = 1000098
            End If

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "Create Tin from Points", False)
            ' Either may still be Nothing if the failure came before it was opened.
            If binReader IsNot Nothing Then binReader.Close()
            If dataStream IsNot Nothing Then dataStream.Close()
            createNPoints = 1000099
        End Try


    End Function

    ''' <summary>
    ''' Inserts a further point file into the existing mesh without building a new seed, after
    ''' checking the file's header bounds. Returns 0 with the mesh unchanged when the file's extent
    ''' misses the model's, 1000098 for a missing file, 1000099 on an exception, and otherwise the
    ''' insertion or hull result.
    ''' </summary>
    Public Function addTinPoints(ByVal pntFileName As String, ByVal dTol As Double, ByRef frmProg As frmRun) As Integer

        Dim xyzLength As Long
        Dim pointSize As Integer
        Dim retV As Integer

        Dim binReader As BinaryReader
        Dim dataStream As FileStream
        Dim fInfo As System.IO.FileInfo

        Dim minX As Double
        Dim minY As Double
        Dim maxX As Double
        Dim dataMaxY As Double
        Dim xd As Double
        Dim yd As Double
        Dim dMin As Double

        Try
            ' read the TIN


            If (File.Exists(pntFileName)) Then
                fInfo = My.Computer.FileSystem.GetFileInfo(pntFileName)
                xyzLength = fInfo.Length
                pointSize = xyzLength \ (8 + 8 + 4)
                dataStream = New FileStream(pntFileName, FileMode.Open, FileAccess.Read)
                binReader = New BinaryReader(dataStream)

                ' The header is read here directly, which also moves the stream past its 40 bytes
                ' to the first point.
                xd = binReader.ReadDouble
                yd = binReader.ReadDouble
                dMin = binReader.ReadSingle

                minX = xd
                minY = yd

                xd = binReader.ReadDouble
                yd = binReader.ReadDouble
                dMin = binReader.ReadSingle
                maxX = xd
                dataMaxY = yd


                ' Rejects only files that lie wholly to one side of the model. Example: with the
                ' model at x 0 to 100 and the file at x 150 to 200, minX 150 > _xmax 100, so the
                ' result is 0. A partial overlap still goes ahead.
                If minX > _xmax Or maxX < _xmin Or minY > MaxY Or dataMaxY < _ymin Then
                    binReader.Close()
                    dataStream.Close()
                    addTinPoints = 0
                    Exit Function
                End If

                ' pointSize - 2 again leaves out the two header records.
                retV = InsertPointStreamCounted(binReader, dTol, pointSize - 2, frmProg)

                'release binary resources
                binReader.Close()
                dataStream.Close()

                If retV = -1 Then
                    retV = ComputeConvexHull()
                End If

                addTinPoints = retV
            Else
                addTinPoints = 1000098
            End If

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "Add points", False)
            If binReader IsNot Nothing Then binReader.Close()
            If dataStream IsNot Nothing Then dataStream.Close()
            addTinPoints = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Seeds the model with ReadBoundsAndFrame, so the frame vertices are numbers 5 to 8, then
    ''' reads the breaklines and passes them the whole file length. The result of ReadBreakLines is
    ''' returned unchanged; unlike createTinLines, no hull step runs here.
    ''' </summary>
    Public Function createNBLines(ByVal dataFileName As String, _
                        ByVal dTol As Double, _
                        ByVal edgeSide As String, _
                        ByVal breakType As String, _
                        ByRef frmProg As frmRun) As Integer

        Dim fileLength As Long
        Dim retV As Integer

        Dim binReader As BinaryReader
        Dim dataStream As FileStream
        Dim fInfo As System.IO.FileInfo

        Try
            ' read the TIN


            If (File.Exists(dataFileName)) Then
                fInfo = My.Computer.FileSystem.GetFileInfo(dataFileName)
                fileLength = fInfo.Length
                dataStream = New FileStream(dataFileName, FileMode.Open, FileAccess.Read)
                binReader = New BinaryReader(dataStream)

                ' The seed reader leaves the stream just after the 40-byte header.
                retV = ReadBoundsAndFrame(binReader)
                If retV = -1 Then
                    retV = ReadBreakLines(binReader, fileLength, dTol, edgeSide, breakType, frmProg)
                End If

                'release binary resources
                binReader.Close()
                dataStream.Close()

                createNBLines = retV

            Else
                createNBLines = 1000098
            End If

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "Create new blines", False)
            If binReader IsNot Nothing Then binReader.Close()
            If dataStream IsNot Nothing Then dataStream.Close()
            createNBLines = 1000099
        End Try


    End Function

    ''' <summary>
    ''' Builds a model from breaklines on the plain four-vertex seed, then finishes it with
    ''' ComputeConvexHull.
    ''' </summary>
    Public Function createTinLines(ByVal dataFileName As String, _
                            ByVal dTol As Double, _
                            ByVal edgeSide As String, _
                            ByVal breakType As String, _
                            ByRef frmProg As frmRun) As Integer

        Dim fileLength As Long
        Dim retV As Integer
        Dim binReader As BinaryReader
        Dim dataStream As FileStream
        Dim fInfo As System.IO.FileInfo

        Try
            ' read the TIN

            If (File.Exists(dataFileName)) Then
                fInfo = My.Computer.FileSystem.GetFileInfo(dataFileName)
                fileLength = fInfo.Length

                dataStream = New FileStream(dataFileName, FileMode.Open, FileAccess.Read)
                binReader = New BinaryReader(dataStream)

                retV = ReadBoundsAndSuperTriangle(binReader)
                If retV = -1 Then
                    retV = ReadBreakLines(binReader, fileLength, dTol, edgeSide, breakType, frmProg)
                End If

                'release binary resources
                binReader.Close()
                dataStream.Close()

                ' Any negative result from ReadBreakLines leads to the hull step, not only -1; a
                ' failed seed returns 1000099, which is not negative, so the hull step is skipped.
                If retV < 0 Then
                    retV = ComputeConvexHull()
                End If

                createTinLines = retV

            Else
                createTinLines = 1000098
            End If

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "Create tin from breaklines", False)
            If binReader IsNot Nothing Then binReader.Close()
            If dataStream IsNot Nothing Then dataStream.Close()
            createTinLines = 1000099
        End Try

    End Function

    ''' <summary>
    ''' Adds hard breaklines from a file to the existing mesh, after the same header bounds check as
    ''' addTinPoints.
    ''' </summary>
    Public Function addHardLines(ByVal dataFileName As String, _
                                    ByVal dTol As Double, _
                                    ByVal edgeSide As String, _
                                    ByVal breakType As String, _
                                    ByRef frmProg As frmRun) As Integer

        Dim dataLength As Long
        Dim returnVal As Integer
        Dim offBlock As Long
        Dim binReader As BinaryReader
        Dim dataStream As FileStream
        Dim fInfo As System.IO.FileInfo
        Dim x As Double
        Dim y As Double
        Dim z As Single
        Dim minX As Double
        Dim minY As Double
        Dim maxX As Double
        Dim dataMaxY As Double

        Try
            ' read the TIN

            If (File.Exists(dataFileName)) Then
                fInfo = My.Computer.FileSystem.GetFileInfo(dataFileName)
                dataLength = fInfo.Length

                dataStream = New FileStream(dataFileName, FileMode.Open, FileAccess.Read)
                binReader = New BinaryReader(dataStream)

                x = binReader.ReadDouble
                y = binReader.ReadDouble
                z = binReader.ReadSingle
                minX = x
                minY = y
                x = binReader.ReadDouble
                y = binReader.ReadDouble
                z = binReader.ReadSingle
                maxX = x
                dataMaxY = y
                ' offBlock is the 40 bytes already read: two header records of 8 + 8 + 4.
                offBlock = 40L

                If minX > _xmax Or maxX < _xmin Or minY > MaxY Or dataMaxY < _ymin Then
                    binReader.Close()
                    dataStream.Close()
                    addHardLines = 0
                    Exit Function
                End If

                ' Only an exact "Hard" is read. Any other breakType leaves returnVal at 0, which
                ' skips ComputeConvexHull and returns 0, the same value as the no-overlap result.
                If breakType = "Hard" Then
                    returnVal = ReadSoftLines(binReader, dataLength, offBlock, dTol, edgeSide, breakType, frmProg)
                End If

                'release binary resources
                binReader.Close()
                dataStream.Close()

                ' As in createTinLines, any negative value leads to ComputeConvexHull.
                If returnVal < 0 Then
                    returnVal = ComputeConvexHull()
                End If

                addHardLines = returnVal
            Else
                'File not exist
                addHardLines = 1000098
            End If

        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), "Add hard Breaklines", False)
            If binReader IsNot Nothing Then binReader.Close()
            If dataStream IsNot Nothing Then dataStream.Close()
            addHardLines = 1000099
        End Try

    End Function


End Class
