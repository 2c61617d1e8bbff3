Imports System.IO
Imports System.Math
Imports System.Windows.Forms


Namespace JalneVik
Partial Public Class Tin
    Protected _nodes As Integer                 'number of nodes
    Protected _triangles As Integer             'number of triangles
    Protected _chull As Integer                 'convex hull: number of points
    Protected _dnodes As Integer                'number of data nodes
    Protected _dtriangles As Integer            'number of data triangles
    Protected _snodes As Integer                'number of structural nodes
    Protected _zmin As Single                   'minimum z value
    Protected MaxZ As Single                    'maximum z value
    Protected _xmin As Double                   'minimum x value
    Protected _xmax As Double                   'maximum x value
    Protected _ymin As Double                   'minimum y value
    Protected MaxY As Double                    'maximum y value
    Protected _version As Integer               'TIN file version number
    Protected _vList As List(Of clsVertex)      'list of vertices
    Protected _tList As List(Of clsTriangle)    'list of triangles
    Protected _hList As List(Of Integer)        'list of vertices defining the convex hull
    Protected _lastTriangle As clsTriangle      'last triangle handled
    Protected _tinmarker As Integer
    Protected _msxLength As Integer             'file length in words
    Protected _msxRec1Pos As Integer            'record one position in words
    Protected _msxRec1Len As Integer            'length of record one
    Protected _msxRec2Pos As Integer            'record two position in words
    Protected _msxRec2Len As Integer            'length of record two
    Protected _mskLength As Integer             'file length
    Protected _mskRec1Num As Integer            'record one number
    Protected _mskRec1Len As Integer            'length of record one
    Protected _mskRec1Val As Integer            'value of record one
    Protected _mskRec2Num As Integer            'record two number
    Protected _mskRec2Len As Integer            'length of record two
    Protected _mskLen As Integer                'array length
    Protected _mskStartIndex As Integer         'start-index in array
    Protected _mskEndIndex As Integer           'end-index in array
    Protected NoDataZ As Single                 'no-data-value
    Protected _dZero As Double = 0.0
    Protected _sZero As Single = 0.0
    Protected _samples As Integer = 0
    Protected _sampleFactor As Integer = 11
    Protected _epsilon As Double = 0.00001
    ''' <summary>
    ''' 4 · atan(1) equals π to double precision.
    ''' </summary>
    Protected Pi As Double = 4.0 * Atan(1.0)
    Protected _initNum As Integer = 8

    '   class instantiation - initialization of class variables
    Public Sub New()
        _vList = New List(Of clsVertex)
        _tList = New List(Of clsTriangle)
        _hList = New List(Of Integer)
        _tinmarker = 9994
        _version = 70001
        Dim byteArr(0 To 3) As Byte
        byteArr(0) = 255
        byteArr(1) = 127
        byteArr(2) = 255
        byteArr(3) = 255
        ' The bytes are reversed before conversion, so the order listed above runs from the most
        ' significant byte on a little-endian system.
        Array.Reverse(byteArr)
        ' Every virtual vertex gets this z value. Data triangles are still recognised by vertex
        ' index, not by z.
        NoDataZ = BitConverter.ToSingle(byteArr, 0)
    End Sub

    ''' <summary>Gets or sets the number of TIN nodes (vertices).
    ''' <para>Represents the number of elements in the TIN's vertex array</para></summary>
    ''' <value>Integer representing the TIN's vertex array length</value>
    Public Property nodes As Integer
        Get
            Return _nodes
        End Get
        Set(ByVal value As Integer)
            _nodes = value
        End Set
    End Property

    ''' <summary>Gets or sets the number of TIN triangles.
    ''' <para>Represents the number of elements in the TIN's triangle array</para></summary>
    ''' <value>Integer representing the TIN's triangle array length</value>
    Public Property triangles As Integer
        Get
            Return _triangles
        End Get
        Set(ByVal value As Integer)
            _triangles = value
        End Set
    End Property

    ''' <summary>Gets or sets the number of TIN data nodes (vertices).
    ''' <para>Represents the length of the TIN's vertex array minus the number of virtual bounding box corner vertices (usually four)</para></summary>
    ''' <value>Integer representing the length of the TIN's data vertex array</value>
    Public Property dnodes As Integer
        ' number of vertices minus number of bounding box vertices
        Get
            Return _dnodes
        End Get
        Set(ByVal value As Integer)
            _dnodes = value
        End Set
    End Property

    ''' <summary>Gets or sets the number of TIN data triangles.
    ''' <para>Represents the length of the TIN's triangle array minus the number of triangles without data values</para></summary>
    ''' <value>Integer representing the length of the TIN's data triangle array</value>
    Public Property dtriangles As Integer
        Get
            Return _dtriangles
        End Get
        Set(ByVal value As Integer)
            _dtriangles = value
        End Set
    End Property

    ''' <summary>Gets or sets the TIN format version.</summary>
    ''' <value>Natural number representing the TIN format version</value>
    Public Property version As Integer
        Get
            Return _version
        End Get
        Set(ByVal value As Integer)
            _version = value
        End Set
    End Property

    ''' <summary>Gets or sets the TIN vertex array.</summary>
    ''' <value>List of clsVertex containing the TIN's vertex array</value>
    Public Property vList As List(Of clsVertex)
        Get
            Return _vList
        End Get
        Set(ByVal value As List(Of clsVertex))
            _vList = value
        End Set
    End Property

    ''' <summary>Gets or sets the TIN triangle array.</summary>
    ''' <value>List of clsTriangle containing the TIN's triangle array</value>
    Public Property tList As List(Of clsTriangle)
        Get
            Return _tList
        End Get
        Set(ByVal value As List(Of clsTriangle))
            _tList = value
        End Set
    End Property

    ''' <summary>Initializes the TIN with two bounding triangles spanned by four virtual corner vertices around the bounding box.</summary>
    ''' <param name="bReader">The BinaryReader to a data points file.</param>
    ''' <returns>Integer representing the error code. -1 for no error, 1000099 if an error occurred.</returns>
    Private Function BuildBoundingTriangles(ByRef bReader As BinaryReader) As Integer
        Try
            Dim x1, x2, y1, y2, xMid, yMid, dx, dy, length As Double
            Dim z As Single

            ' read bounding box min/max values
            x1 = bReader.ReadDouble()
            y1 = bReader.ReadDouble()
            z = bReader.ReadSingle()
            _xmin = x1
            _ymin = y1
            x2 = bReader.ReadDouble()
            y2 = bReader.ReadDouble()
            z = bReader.ReadSingle()
            _xmax = x2
            MaxY = y2
            dx = _xmax - _xmin
            dy = MaxY - _ymin
            ' get the maximum square length
            length = Max(dx, dy)

            ' add a big factor to make sure that every point is included in the bounding triangles
            length = 2000 * length
            ' calculate the middle of the bounding box
            xMid = (_xmin + _xmax) / 2
            yMid = (_ymin + MaxY) / 2
            Dim he1, he2, he3, he3_, he4, he5 As clsHEdge
            Dim t1, t2 As clsTriangle
            ' create four virtual points around the bounding box
            _vList.Add(New clsVertex(_xmin - length, yMid, NoDataZ))                                 'corner point 1
            _vList.Add(New clsVertex(xMid, MaxY + length, NoDataZ))                                  'corner point 2
            _vList.Add(New clsVertex(_xmax + length, yMid, NoDataZ))                                 'corner point 3
            _vList.Add(New clsVertex(xMid, _ymin - length, NoDataZ))                                 'corner point 4

            ' create the two necessary triangles to span the bounds
            t1 = New clsTriangle()
            t2 = New clsTriangle()
            ' create all of the six corresponding halfedges
            he1 = New clsHEdge(3, 1)
            he2 = New clsHEdge(1, 2)
            he3 = New clsHEdge(2, 3)
            ' link the triangle's halfedges
            he1.triangle = t1
            he2.triangle = t1
            he3.triangle = t1
            he1.nextHE = he2
            he2.nextHE = he3
            he3.nextHE = he1

            he4 = New clsHEdge(4, 1)
            he5 = New clsHEdge(1, 3)
            he3_ = New clsHEdge(3, 4)
            he4.triangle = t2
            he5.triangle = t2
            he3_.triangle = t2
            he4.nextHE = he5
            he5.nextHE = he3_
            he3_.nextHE = he4

            ' mark the two halfedges with common baseline as twins
            he1.twinHE = he5
            he5.twinHE = he1

            ' initiate the four corner vertices to be handled by a halfedge
            _vList(0).Edge = he4
            _vList(1).Edge = he2
            _vList(2).Edge = he3
            _vList(3).Edge = he3_

            ' initiate the two triangles to be handled by a halfedge
            t1.Edge = he2
            t2.Edge = he4

            ' add the two triangles to the triangle array
            _tList.Add(t1)
            _tList.Add(t2)

            ' add the vertex indices of the bounding polygon
            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            Return -1
        Catch exc As Exception
            ' Every failing step shows a dialog with the exception message and returns 1000099.
            ' Success is always -1.
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(194928)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        End Try
    End Function

    ''' <summary>Initializes the TIN with two bounding triangles and adds four virtual points along the bounding box diagonals.</summary>
    ''' <param name="bReader">The BinaryReader to a data points file.</param>
    ''' <returns>Integer representing the error code. -1 for no error, 1000099 if an error occurred.</returns>
    Private Function BuildBoundingGrid(ByRef bReader As BinaryReader) As Integer
        Try
            Dim x1, x2, y1, y2, xMid, yMid, dx, dy, length As Double
            Dim z As Single
            Dim no As clsVertex

            ' read bounding box min/max values
            x1 = bReader.ReadDouble()
            y1 = bReader.ReadDouble()
            z = bReader.ReadSingle()
            _xmin = x1
            _ymin = y1
            x2 = bReader.ReadDouble()
            y2 = bReader.ReadDouble()
            z = bReader.ReadSingle()
            _xmax = x2
            MaxY = y2
            dx = _xmax - _xmin
            dy = MaxY - _ymin
            ' get the maximum square length
            length = Max(dx, dy)

            ' add a big factor to make sure that every point is included in the bounding triangles
            length = 2000 * length
            ' calculate the middle of the bounding box
            xMid = (_xmin + _xmax) / 2
            yMid = (_ymin + MaxY) / 2
            Dim he1, he2, he3, he3_, he4, he5 As clsHEdge
            Dim t1, t2 As clsTriangle

            ' create four virtual points around the bounding box
            _vList.Add(New clsVertex(_xmin - length, yMid, NoDataZ))                                 'corner point 1
            _vList.Add(New clsVertex(xMid, MaxY + length, NoDataZ))                                  'corner point 2
            _vList.Add(New clsVertex(_xmax + length, yMid, NoDataZ))                                 'corner point 3
            _vList.Add(New clsVertex(xMid, _ymin - length, NoDataZ))                                 'corner point 4

            ' create the two necessary triangles to span the bounds
            t1 = New clsTriangle()
            t2 = New clsTriangle()
            ' create all of the six corresponding halfedges
            he1 = New clsHEdge(3, 1)
            he2 = New clsHEdge(1, 2)
            he3 = New clsHEdge(2, 3)

            ' link the triangle's halfedges
            he1.triangle = t1
            he2.triangle = t1
            he3.triangle = t1
            he1.nextHE = he2
            he2.nextHE = he3
            he3.nextHE = he1

            he4 = New clsHEdge(4, 1)
            he5 = New clsHEdge(1, 3)
            he3_ = New clsHEdge(3, 4)
            he4.triangle = t2
            he5.triangle = t2
            he3_.triangle = t2
            he4.nextHE = he5
            he5.nextHE = he3_
            he3_.nextHE = he4

            ' mark the two halfedges with common baseline as twins
            he1.twinHE = he5
            he5.twinHE = he1

            ' initiate the four corner vertices to be handled by a halfedge
            _vList(0).Edge = he4
            _vList(1).Edge = he2
            _vList(2).Edge = he3
            _vList(3).Edge = he3_

            ' initiate the two triangles to be handled by a halfedge
            t1.Edge = he2
            t2.Edge = he4

            ' add the two triangles to the triangle array
            _tList.Add(t1)
            _tList.Add(t2)

            ' add the vertex indices of the bounding polygon
            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            ' add four virtual points along the bounding diagonals
            no = Nothing
            ' The diagonal points lie 10 % of the extent outside each box corner. For a 100 by 40
            ' box they are 10 beyond in x and 4 beyond in y. dx and dy are reused here because
            ' length has already been derived from them.
            dx = 0.1 * dx
            dy = 0.1 * dy
            no = InsertVertex(_xmin - dx, _ymin - dy, NoDataZ)             'corner point 1
            no = InsertVertex(_xmin - dx, MaxY + dy, NoDataZ)              'corner point 2
            no = InsertVertex(_xmax + dx, MaxY + dy, NoDataZ)              'corner point 3
            no = InsertVertex(_xmax + dx, _ymin - dy, NoDataZ)             'corner point 4

            Return -1

        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(194951)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        End Try
    End Function

    ''' <summary>Marks the data triangles, computes the mask record lengths and traces the convex hull of the data vertices.</summary>
    ''' <returns>Integer representing the error code. -1 for no error, 1000099 if an error occurred.</returns>
    Friend Function ComputeConvexHull() As Integer
        Try
            Dim k, h, v, j As Integer
            Dim currE, tempE As clsHEdge
            Dim sv, cv As clsVertex
            Dim lVM As Boolean
            Dim dt As Boolean

            _nodes = _vList.Count
            _triangles = _tList.Count
            ' The four diamond corners are the only structural vertices counted. All further
            ' vertices count as data nodes.
            _snodes = 4                                                                     'number of virtual vertices of the bounding box
            ' _dnodes is derived from the list count, so it is only correct right after this call.
            _dnodes = _nodes - _snodes
            ' _dtriangles restarts at 0 and is recounted from the inDA marks in the loop below.
            _dtriangles = 0

            v = 0
            'mark data triangles
            For i = 0 To _tList.Count - 1
                ' triangles with a virtual vertex are no data triangles
                dt = (_tList(i).Edge.TargetVertex < 5) Or _tList(i).Edge.nextHE.TargetVertex < 5 _
                    Or _tList(i).Edge.nextHE.nextHE.TargetVertex < 5
                If dt Then
                    _tList(i).inDA = 0
                    ' v ends as the index of the last triangle that touches a virtual vertex, and
                    ' _mskEndIndex is set to v + 1. If every triangle carries data, v stays 0 and
                    ' the end index is 1.
                    v = i
                    Continue For
                End If
                _tList(i).inDA = 1
                _dtriangles = _dtriangles + 1
            Next

            ' one 32 bit integer of the mask holds the flags of 32 triangles
            k = (_tList.Count + 31) \ 32

            _msxRec1Pos = 50
            _msxRec1Len = 2
            _msxRec2Pos = 56
            _msxRec2Len = (k + 3) * 2
            _msxLength = 58

            _mskRec1Num = 1
            _mskRec1Len = 2
            _mskRec1Val = k + 3
            _mskRec2Num = 2
            _mskRec2Len = _mskRec1Val * 2
            _mskLen = k
            _mskStartIndex = 0
            _mskEndIndex = v + 1
            _mskLength = 66 + k * 2

            ' The hull is rebuilt from scratch on every call, so points added by earlier loads are
            ' covered once this walk runs again.
            _hList.Clear()

            ' The bounding polygon 3, 4, 1, 2 comes first, closed by -1. The traced data hull
            ' follows after the separator.
            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            If _dtriangles = 0 Then Return 1000099                            ' no data triangle (all points on one line): no hull to trace
            sv = _vList(1)
            currE = sv.Edge
            ' rotate around the corner vertex until a halfedge without twin is reached
            Do While Not (currE.twinHE Is Nothing)
                currE = currE.twinHE.nextHE.nextHE
            Loop
            j = currE.nextHE.TargetVertex

            h = j
            _hList.Add(h)
            ' lVM turns True only when the walk returns to j.
            lVM = False

            ' Hull indices are 1-based vertex numbers, hence the - 1 to reach the list element.
            cv = _vList(h - 1)                                                  ' current convex hull vertex
            tempE = cv.Edge.twinHE
            While Not lVM                                                       ' steps along the convex hull
                ' This rotates around the current hull vertex until the half-edge lies in a data
                ' triangle and its twin lies in a rim triangle. Such an edge exists, as the TIN
                ' holds at least one data triangle (checked above).
                While Not (tempE.triangle.inDA > 0 And tempE.twinHE.triangle.inDA = 0)
                    tempE = tempE.twinHE.nextHE
                End While                                                       ' halfedge in data triangle and twin is rim triangle

                h = tempE.TargetVertex
                ' j is the first hull entry, so reaching it again closes the ring without adding j
                ' twice.
                If h = j Then                                                   ' we are back at the first convex hull vertex
                    lVM = True
                Else
                    _hList.Add(h)
                    ' The walk continues from the twin so the next rotation starts on the rim side
                    ' of the edge just taken.
                    tempE = tempE.twinHE
                End If
            End While
            ' _chull counts the five bounding polygon entries, the -1 separator and the traced
            ' hull vertices together.
            _chull = _hList.Count                                               'count of convex hull indexes

            Return -1

        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(194976)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        End Try
    End Function

    ''' <summary>Gives every halfedge a unique index, marks the data triangles, computes the mask record lengths and traces the convex hull of the data vertices.</summary>
    ''' <returns>Integer representing the error code. -1 for no error, 1000099 if an error occurred.</returns>
    Friend Function IndexHalfEdgesAndHull() As Integer
        Try
            Dim k, h, v, j As Integer
            Dim currE, tempE As clsHEdge
            Dim sv, cv As clsVertex
            Dim lVM, dt As Boolean

            'first create an index for every halfedge
            For i = 0 To _tList.Count - 1
                ' Each triangle owns three consecutive 1-based indices: triangle 0 gets 1 to 3 and
                ' triangle 5 gets 16 to 18. A half-edge and its twin belong to different triangles
                ' and so get different indices.
                _tList(i).Edge.index = i * 3 + 1
                _tList(i).Edge.nextHE.index = i * 3 + 2
                _tList(i).Edge.nextHE.nextHE.index = i * 3 + 3
            Next

            _nodes = _vList.Count
            _triangles = _tList.Count
            _snodes = 8                                                             'number of virtual vertices of the bounding grid
            _dnodes = _nodes - _snodes
            _dtriangles = 0

            v = 0
            'mark data triangles
            For i = 0 To _tList.Count - 1
                ' triangles with a virtual vertex are no data triangles
                dt = (_tList(i).Edge.TargetVertex < 9) Or _tList(i).Edge.nextHE.TargetVertex < 9 _
                    Or _tList(i).Edge.nextHE.nextHE.TargetVertex < 9
                If dt Then
                    _tList(i).inDA = 0
                    v = i
                    Continue For
                End If
                _tList(i).inDA = 1
                _dtriangles = _dtriangles + 1
            Next

            ' one 32 bit integer of the mask holds the flags of 32 triangles
            k = _tList.Count \ 32

            If _tList.Count Mod 32 > 0 Then k = k + 1
            _msxRec1Pos = 50
            _msxRec1Len = 2
            _msxRec2Pos = 56
            _msxRec2Len = (k + 3) * 2
            _msxLength = 58

            _mskRec1Num = 1
            _mskRec1Len = 2
            _mskRec1Val = k + 3
            _mskRec2Num = 2
            _mskRec2Len = _mskRec1Val * 2
            _mskLen = k
            _mskStartIndex = 0
            _mskEndIndex = v + 1
            _mskLength = 66 + k * 2

            _hList.Clear()
            _hList.Add(3)
            _hList.Add(4)
            _hList.Add(1)
            _hList.Add(2)
            _hList.Add(-1)

            sv = _vList(1)
            currE = sv.Edge
            ' rotate around the corner vertex until a halfedge without twin is reached
            Do While Not (currE.twinHE Is Nothing)
                currE = currE.twinHE.nextHE.nextHE
            Loop
            j = currE.nextHE.TargetVertex

            h = j
            _hList.Add(h)
            lVM = False

            cv = _vList(h - 1)                                                      ' current convex hull vertex
            tempE = cv.Edge.twinHE
            While Not lVM                                                           ' steps along the convex hull
                While Not (tempE.triangle.inDA > 0 And tempE.twinHE.triangle.inDA = 0)
                    tempE = tempE.twinHE.nextHE
                End While                                                           ' halfedge in data triangle and twin is rim triangle

                h = tempE.TargetVertex
                If h = j Then                                                       ' we are back at the first convex hull vertex
                    lVM = True
                Else
                    _hList.Add(h)
                    tempE = tempE.twinHE
                End If
            End While
            _chull = _hList.Count                                                   'count of convex hull indexes

            Return -1

        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(194976)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        End Try
    End Function

    ''' <summary>Clears all arrays of the TIN object</summary>
    ''' <returns>Boolean; True if cleared without error.</returns>
    Friend Function ReleaseTopology() As Boolean
        Try
            ' Only the one half-edge referenced by each triangle is unlinked here, together with
            ' every vertex's Edge reference.
            For i = 0 To _tList.Count - 1                                           'release the halfedge references of all triangles
                _tList(i).Edge.nextHE = Nothing
                _tList(i).Edge.twinHE = Nothing
                _tList(i).Edge.triangle = Nothing
                _tList(i).Edge = Nothing
            Next

            For j = 0 To _vList.Count - 1
                _vList(j).Edge = Nothing
            Next

            ' Afterwards the lists are Nothing, so the property getters return Nothing. A later
            ' BuildBoundingTriangles call would fail on _vList.Add and return 1000099.
            _tList = Nothing
            _vList = Nothing
            _hList = Nothing

            Return True
        Catch exc As Exception
            ' Any failure is reported only through the False result; no dialog is shown.
            Return False
        End Try
    End Function

    ''' <summary>Loads header, vertices, triangles, mask and hull of a TIN, optionally showing the progress.</summary>
    ''' <param name="fname">String representing the path and name of the TIN file</param>
    ''' <param name="frmNo">Progress form; may be Nothing.</param>
    ''' <returns>Boolean; True if loaded without error.</returns>
    Friend Function LoadWithProgress(ByVal fname As String, ByRef frmNo As frmRun) As Boolean
        Dim showProgress As Boolean = False
        Dim rslt As Boolean
        Try
            ' A missing progress form disables every progress and cancel call, so the loads also
            ' run without a user interface.
            If Not (frmNo Is Nothing) Then showProgress = True
            If showProgress Then
                ' The progress form runs steps 1 to 4. Mask and hull loading share the last step.
                frmNo.initStep(App.ResourceLoader.ane(194995), App.ResourceLoader.ane(69018), 1, 4, 1)
                frmNo.Show()
                Application.DoEvents()
            End If

            rslt = LoadHeader(fname)
            ' Each stage needs the previous one, so the first False result stops the chain and is
            ' returned unchanged.
            If Not rslt Then Return rslt
            If showProgress Then
                If frmNo.cancelPressed Then
                    Dim msg As String = App.ResourceLoader.ane(65830)
                    Dim title As String = App.ResourceLoader.ane(195046)
                    Dim flag As Boolean = False
                    App.DialogHelper.ShowMessage(msg, title, flag)
                End If
                frmNo.updateProgress(App.ResourceLoader.ane(195061), "", 2)
            End If

            rslt = LoadVertices(fname)
            If Not rslt Then Return rslt
            If showProgress Then
                If frmNo.cancelPressed Then
                    Dim msg As String = App.ResourceLoader.ane(65830)
                    Dim title As String = App.ResourceLoader.ane(195046)
                    Dim flag As Boolean = False
                    App.DialogHelper.ShowMessage(msg, title, flag)
                End If
                frmNo.updateProgress(App.ResourceLoader.ane(195112), "", 3)
            End If

            rslt = LoadTriangles(fname)
            If Not rslt Then Return rslt
            If showProgress Then
                If frmNo.cancelPressed Then
                    Dim msg As String = App.ResourceLoader.ane(65830)
                    Dim title As String = App.ResourceLoader.ane(195046)
                    Dim flag As Boolean = False
                    App.DialogHelper.ShowMessage(msg, title, flag)
                End If
                frmNo.updateProgress(App.ResourceLoader.ane(195163), "", 4)
            End If

            rslt = LoadMask(fname)
            If Not rslt Then Return rslt

            rslt = LoadHull(fname)
            Return rslt
        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(195046)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return False
        Finally
            If showProgress Then frmNo.Hide()
        End Try
    End Function

    ''' <summary>Initializes the TIN with bounding triangles and adds all data points of the file.</summary>
    ''' <param name="fname">String representing the path and name of the data points file</param>
    ''' <param name="epsilon">Double representing the tolerance within which points snap together</param>
    ''' <param name="frmNo">Progress form</param>
    ''' <returns>Integer representing the error code. -1 for no error, 1000098 if no file was found, 1000099 if an error occurred.</returns>
    Friend Function LoadFile(ByVal fname As String, ByVal epsilon As Double, ByRef frmNo As frmRun) As Integer
        Try
            ' A missing file is reported with 1000098 and no dialog, distinct from a read failure.
            If File.Exists(fname) Then
                Dim rslt As Integer
                Dim fstream As FileStream
                Dim bReader As BinaryReader
                Dim fileInfo As System.IO.FileInfo
                Dim points As Integer
                Dim flength As Long
                fileInfo = My.Computer.FileSystem.GetFileInfo(fname)
                flength = fileInfo.Length
                ' Every record is 20 bytes (8 + 8 + 4). A 2040-byte file holds 102 records, and
                ' the two header records leave 100 points, hence points - 2.
                points = CInt(flength \ 20)

                fstream = New FileStream(fname, FileMode.Open, FileAccess.Read)
                bReader = New BinaryReader(fstream)

                rslt = BuildBoundingTriangles(bReader)
                ' Points are read only after the bounding triangles exist, because every inserted
                ' point must fall inside them.
                If rslt = -1 Then rslt = ReadPointRecords(bReader, epsilon, points - 2, frmNo)
                bReader.Close()
                fstream.Close()
                ' The hull is traced only after the stream is closed and only when both earlier
                ' steps returned -1.
                If rslt = -1 Then rslt = ComputeConvexHull()
                Return rslt
            Else
                Return 1000098
            End If
        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(195214)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        End Try
    End Function

    ''' <summary>Adds the data points of a file whose extent overlaps the current bounds of the TIN.</summary>
    ''' <param name="fname">String representing the path and name of the data points file.</param>
    ''' <param name="epsilon">Double representing the tolerance within which points snap together</param>
    ''' <param name="frmNo">Progress form</param>
    ''' <returns>Integer representing the error code. -1 for no error, 0 if the file's extent lies outside the bounds, 1000098 if no file was found, 1000099 if an error occurred.</returns>
    Friend Function LoadFileInBounds(ByVal fname As String, ByVal epsilon As Double, ByRef frmNo As frmRun) As Integer
        Dim fstream As FileStream = Nothing
        Try
            If File.Exists(fname) Then

                Dim rslt As Integer
                Dim bReader As BinaryReader
                Dim x1, x2, x1_now, x2_now, y1, y2, y1_now, y2_now As Double
                Dim fileInfo As System.IO.FileInfo
                Dim fileLength As Long
                Dim nE As Integer
                Dim z As Single

                fileInfo = My.Computer.FileSystem.GetFileInfo(fname)
                fileLength = fileInfo.Length
                ' This uses the same 20-byte record count as LoadFile, and the header was already
                ' consumed above, hence nE - 2.
                nE = CInt(fileLength \ 20)
                fstream = New FileStream(fname, FileMode.Open, FileAccess.Read)
                bReader = New BinaryReader(fstream)

                x1 = bReader.ReadDouble
                y1 = bReader.ReadDouble
                z = bReader.ReadSingle
                x1_now = x1
                y1_now = y1
                x2 = bReader.ReadDouble
                y2 = bReader.ReadDouble
                z = bReader.ReadSingle
                x2_now = x2
                y2_now = y2

                ' The file is skipped unless its extent overlaps the current TIN bounds. A
                ' touching edge still counts as overlap. The return value 0 differs from the
                ' success code -1, so callers can tell a skipped file from a loaded one.
                If x1_now > _xmax Or x2_now < _xmin Or y1_now > MaxY Or y2_now < _ymin Then
                    bReader.Close()
                    fstream.Close()
                    Return 0
                End If

                rslt = ReadPointRecordsCounted(bReader, epsilon, nE - 2, frmNo)

                bReader.Close()
                fstream.Close()
                ' New points change the data region, so the hull is traced again after each file
                ' that was added.
                If rslt = -1 Then rslt = ComputeConvexHull()
                Return rslt

            Else
                Return 1000098
            End If
        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(195241)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        Finally
            If fstream IsNot Nothing Then fstream.Close()
        End Try
    End Function

    ''' <summary>Initializes the TIN with bounding triangles and virtual diagonal points and adds the data points of the file in blocks.</summary>
    ''' <param name="fname">String representing the path and name of the data points file</param>
    ''' <param name="epsilon">Double representing the tolerance within which points snap together</param>
    ''' <param name="edgeSide">String representing the edge side, passed on to the point reader</param>
    ''' <param name="breakType">String representing the break type</param>
    ''' <param name="frmRun">Progress form</param>
    ''' <returns>Integer representing the error code. -1 for no error, 1000098 if no file was found, 1000099 if an error occurred.</returns>
    Friend Function LoadFromFiles(ByVal fname As String, ByVal epsilon As Double, ByVal edgeSide As String, _
                                  ByVal breakType As String, ByRef frmRun As frmRun) As Integer
        Try

            If File.Exists(fname) Then

                Dim fstream As FileStream
                Dim bReader As BinaryReader
                Dim fileinfo As System.IO.FileInfo
                Dim flength As Long
                Dim rslt As Integer

                fileinfo = My.Computer.FileSystem.GetFileInfo(fname)
                flength = fileinfo.Length
                fstream = New FileStream(fname, FileMode.Open, FileAccess.Read)
                bReader = New BinaryReader(fstream)

                rslt = BuildBoundingGrid(bReader)
                ' No hull trace follows in this method. IndexHalfEdgesAndHull treats the eight
                ' vertices from BuildBoundingGrid as virtual.
                If rslt = -1 Then rslt = ReadPointBlocks(bReader, flength, epsilon, edgeSide, breakType, frmRun)
                bReader.Close()
                fstream.Close()
                Return rslt
            Else
                Return 1000098
            End If
        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(195266)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        End Try
    End Function

    ''' <summary>Initializes the TIN with bounding triangles, adds the data points of the file in blocks and traces the convex hull.</summary>
    ''' <param name="fname">String representing the path and name of the data points file</param>
    ''' <param name="epsilon">Double representing the tolerance within which points snap together</param>
    ''' <param name="edgeSide">String representing the edge side, passed on to the point reader</param>
    ''' <param name="breakType">String representing the break type</param>
    ''' <param name="frmRun">Progress form</param>
    ''' <returns>Integer representing the error code. -1 for no error, 1000098 if no file was found, 1000099 if an error occurred.</returns>
    Friend Function LoadFromFileChecked(ByVal fname As String, ByVal epsilon As Double, ByVal edgeSide As String, _
                                        ByVal breakType As String, ByRef frmRun As frmRun) As Integer
        Try

            If File.Exists(fname) Then
                Dim fstream As FileStream
                Dim bReader As BinaryReader
                Dim flength As Long
                Dim fileinfo As System.IO.FileInfo
                Dim rslt As Integer

                fileinfo = My.Computer.FileSystem.GetFileInfo(fname)
                flength = fileinfo.Length
                fstream = New FileStream(fname, FileMode.Open, FileAccess.Read)
                bReader = New BinaryReader(fstream)
                rslt = BuildBoundingTriangles(bReader)

                ' The block reader gets the full file length, and the reader already stands after
                ' the 40-byte header.
                If rslt = -1 Then rslt = ReadPointBlocks(bReader, flength, epsilon, edgeSide, breakType, frmRun)

                bReader.Close()
                fstream.Close()
                ' Every success code here is -1, so < 0 means success.
                If rslt < 0 Then
                    rslt = ComputeConvexHull()
                End If
                Return rslt

            Else
                Return 1000098
            End If
        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            ' This uses the same dialog title as LoadWithTempFile.
            Dim title As String = App.ResourceLoader.ane(195293)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        End Try
    End Function

    ''' <summary>Adds the data points of a file whose extent overlaps the current bounds of the TIN, depending on the filter mode.</summary>
    ''' <param name="fname">String representing the path and name of the data points file</param>
    ''' <param name="epsilon">Double representing the tolerance within which points snap together</param>
    ''' <param name="edgeSide">String representing the edge side, passed on to the point reader</param>
    ''' <param name="breakType">String representing the break type</param>
    ''' <param name="frmRun">Progress form</param>
    ''' <returns>Integer representing the error code. -1 for no error, 0 if the file's extent lies outside the bounds, 1000098 if no file was found, 1000099 if an error occurred.</returns>
    Friend Function LoadFromFileFiltered(ByVal fname As String, ByVal epsilon As Double, ByVal edgeSide As String, _
                                         ByVal breakType As String, ByRef frmRun As frmRun) As Integer
        Dim rslt As Integer
        Dim fstream As FileStream = Nothing
        Try

            If File.Exists(fname) Then

                Dim bReader As BinaryReader
                Dim fileinfo As System.IO.FileInfo
                Dim flength As Long
                Dim offset As Long
                Dim x1_now, x2_now, y1_now, y2_now, x1, x2, y1, y2 As Double
                Dim z1, z2 As Single

                fileinfo = My.Computer.FileSystem.GetFileInfo(fname)
                flength = fileinfo.Length
                fstream = New FileStream(fname, FileMode.Open, FileAccess.Read)
                bReader = New BinaryReader(fstream)

                x1_now = bReader.ReadDouble()
                y1_now = bReader.ReadDouble()
                z1 = bReader.ReadSingle()

                x1 = x1_now
                y1 = y1_now

                x2_now = bReader.ReadDouble()
                y2_now = bReader.ReadDouble()
                z2 = bReader.ReadSingle()

                x2 = x2_now
                y2 = y2_now
                ' This is the byte length of the two header records already read, so block reading
                ' starts at the first point.
                offset = 40

                If x1 > _xmax Or x2 < _xmin Or y1 > MaxY Or y2 < _ymin Then
                    bReader.Close()
                    fstream.Close()
                    Return 0
                End If

                ' Only the filter mode matching this resource string reads points. For any other
                ' mode rslt keeps the Integer default 0, so the call returns 0 like an
                ' out-of-bounds file and no hull is traced.
                If breakType = App.ResourceLoader.ane(195322) Then
                    rslt = ReadPointBlocksFromFile(bReader, flength, offset, epsilon, edgeSide, breakType, frmRun)
                End If
                bReader.Close()
                fstream.Close()
                If rslt < 0 Then rslt = ComputeConvexHull()
                Return rslt
            Else
                Return 1000098
            End If
        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(195331)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        Finally
            If fstream IsNot Nothing Then fstream.Close()
        End Try
    End Function

    ''' <summary>Writes a simplified copy of the data points to a temporary file and adds the points of that file in blocks.</summary>
    ''' <param name="fname">String representing the path and name of the data points file</param>
    ''' <param name="epsilon">Double representing the tolerance within which points snap together</param>
    ''' <param name="edgeSide">String representing the edge side, passed on to the point reader</param>
    ''' <param name="breakType">String representing the break type</param>
    ''' <param name="frmRun">Progress form</param>
    ''' <returns>Integer representing the error code. -1 for no error, 1000098 if no file was found, 1000099 if an error occurred.</returns>
    Friend Function LoadWithTempFile(ByVal fname As String, ByVal epsilon As Double, ByVal edgeSide As String, _
                                     ByVal breakType As String, ByRef frmRun As frmRun) As Integer
        Dim fstream As FileStream = Nothing
        Try

            If File.Exists(fname) Then
                Dim bReader As BinaryReader
                Dim fileinfo As System.IO.FileInfo
                Dim flength As Long
                Dim offset As Long
                Dim rslt As Integer
                Dim x1, x2, y1, y2 As Double
                Dim z As Single
                Dim tempName As String

                fileinfo = My.Computer.FileSystem.GetFileInfo(fname)
                flength = fileinfo.Length
                fstream = New FileStream(fname, FileMode.Open, FileAccess.Read)
                bReader = New BinaryReader(fstream)

                ' The extent is read only to move past the header. The TIN bounds are not changed
                ' by this method.
                x1 = bReader.ReadDouble()
                y1 = bReader.ReadDouble()
                z = bReader.ReadSingle()
                x2 = bReader.ReadDouble()
                y2 = bReader.ReadDouble()
                z = bReader.ReadSingle()
                offset = 40

                tempName = My.Computer.FileSystem.GetTempFileName()
                ' The simplified points go to a fresh temporary file. That file is then reread as
                ' a plain point file.
                rslt = SimplifyToFile(bReader, flength, offset, tempName, epsilon, frmRun)
                bReader.Close()
                fstream.Close()

                ' The value returned by SimplifyToFile and the temporary file's existence decide
                ' the outcome here.
                If rslt <= 0 AndAlso File.Exists(tempName) Then
                    fileinfo = My.Computer.FileSystem.GetFileInfo(tempName)
                    flength = fileinfo.Length
                    fstream = New FileStream(tempName, FileMode.Open, FileAccess.Read)
                    bReader = New BinaryReader(fstream)
                    ' Offset 0 makes the block reader start at the first byte of the temporary
                    ' file instead of skipping a 40-byte header.
                    offset = 0
                    rslt = ReadPointBlocksFromFile(bReader, flength, offset, epsilon, edgeSide, breakType, frmRun)
                    bReader.Close()
                    fstream.Close()
                    ' The hull is traced only after the temporary file's reader has been closed.
                    If rslt < 0 Then rslt = ComputeConvexHull()
                ElseIf rslt <= 0 Then
                    rslt = 1000098
                End If
                File.Delete(tempName)
                Return rslt

            Else
                Return 1000098
            End If
        Catch exc As Exception
            Dim msg As String = App.ResourceLoader.ane(62936) & exc.Message & App.NativeMethods.GetNewLine()
            Dim title As String = App.ResourceLoader.ane(195293)
            Dim flag As Boolean = False
            App.DialogHelper.ShowMessage(msg, title, flag)
            Return 1000099
        Finally
            If fstream IsNot Nothing Then fstream.Close()
        End Try
    End Function
End Class
End Namespace
