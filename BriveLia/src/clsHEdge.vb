''' <summary>
''' A directed mesh edge that stores only its destination vertex, a 1-based index into the caller's
''' vertex list. Its origin is the destination of twinHE, so both length functions need the twin
''' linked first. nextHE, triangle, index and edgeType are links and tags that callers set.
''' </summary>
Public Class clsHEdge
    Protected _v2 As Integer
    Protected _nextHE As clsHEdge
    Protected _twinHE As clsHEdge
    Protected _triangle As clsTriangle 'One of its adjacent triangle's subindex
    Protected _index As Integer
    Protected _edgeType As Integer 'Boundary or interior, breakline...

    ''' <summary>
    ''' ver1 is not kept; the origin is later read through the twin.
    ''' </summary>
    Public Sub New(ByVal ver1 As Integer, ByVal ver2 As Integer)
        'A half-edge is a directed edge from v1 to v2
        _v2 = ver2
        _nextHE = Nothing
        _twinHE = Nothing
        _triangle = Nothing
        _edgeType = 0 'Regular edge, 0: Break edge; 1:File-NoFile edge; 2:interior boundary
    End Sub

    Public Property DestinationVertex() As Integer
        Get
            Return _v2
        End Get
        Set(ByVal value As Integer)
            _v2 = value
        End Set
    End Property

    Public Property nextHE() As clsHEdge
        Get
            Return _nextHE
        End Get
        Set(ByVal value As clsHEdge)
            _nextHE = value
        End Set
    End Property

    Public Property twinHE() As clsHEdge
        Get
            Return _twinHE
        End Get
        Set(ByVal value As clsHEdge)
            _twinHE = value
        End Set
    End Property

    Public Property triangle() As clsTriangle
        Get
            Return _triangle
        End Get
        Set(ByVal value As clsTriangle)
            _triangle = value
        End Set
    End Property

    Public Property index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property edgeType() As Integer
        Get
            Return _edgeType
        End Get
        Set(ByVal value As Integer)
            _edgeType = value
        End Set
    End Property

    ''' <summary>
    ''' Distance in x and y between this edge's destination and its twin's destination, which are
    ''' the edge's two ends; vertices (0,0) and (3,4) give 5. A Nothing twin or an index outside 1
    ''' to vertList.Count raises an exception.
    ''' </summary>
    Public Function edgeLength(ByRef vertList As List(Of clsVertex)) As Double
        Dim tempLength As Double
        Dim v02x, v02y, v12x, v12y As Double
        v02x = vertList(DestinationVertex - 1).x
        v02y = vertList(DestinationVertex - 1).y
        v12x = vertList(twinHE.DestinationVertex - 1).x
        v12y = vertList(twinHE.DestinationVertex - 1).y
        tempLength = Math.Sqrt((v02x - v12x) * (v02x - v12x) + (v02y - v12y) * (v02y - v12y))
        edgeLength = tempLength
    End Function

    '=== 20090516
    'Calculate the squire of the edgeLength, just compare the square to avoid comparsions between the float numbers
    Public Function edgeLength2(ByRef vertList As List(Of clsVertex)) As Double
        Dim tempLength As Double
        Dim v02x, v02y, v12x, v12y As Double
        v02x = vertList(DestinationVertex - 1).x
        v02y = vertList(DestinationVertex - 1).y
        v12x = vertList(twinHE.DestinationVertex - 1).x
        v12y = vertList(twinHE.DestinationVertex - 1).y
        tempLength = ((v02x - v12x) * (v02x - v12x) + (v02y - v12y) * (v02y - v12y))
        edgeLength2 = tempLength
    End Function
End Class
