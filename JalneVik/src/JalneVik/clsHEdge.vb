' Represents one directed half of a triangle edge, linked to the next half-edge, its oppositely
' directed twin and the triangle that owns it. Only the destination vertex is kept. The start
' point is read as the twin's TargetVertex, so twinHE must be set before either length function is
' called. Vertex numbers are 1-based, since both functions subtract 1 to index the list.
Option Explicit On

Namespace JalneVik
Public Class clsHEdge
    Protected _destVertex As Integer
    Protected _nextHE As clsHEdge
    Protected _twinHE As clsHEdge
    Protected _triangle As clsTriangle
    Protected _index As Integer
    Protected _edgeType As Integer
    ''' <summary>edgeType 0: an edge that no line constrains.</summary>
    Public Enum enumHEdgeType3
        None = 0
    End Enum
    ''' <summary>
    ''' The links and triangle start empty, edgeType starts at 0 (None), and index stays 0 until it
    ''' is assigned.
    ''' </summary>
    Public Sub New(ByVal ver1 As Integer, ByVal ver2 As Integer)
        _destVertex = ver2
        _nextHE = Nothing
        _twinHE = Nothing
        _triangle = Nothing
        _edgeType = 0
    End Sub


    Public Property TargetVertex() As Integer
        Get
            Return _destVertex
        End Get
        Set(ByVal Value As Integer)
            _destVertex = Value
        End Set
    End Property
    Public Property nextHE() As clsHEdge
        Get
            Return _nextHE
        End Get
        Set(ByVal Value As clsHEdge)
            _nextHE = Value
        End Set
    End Property 'nextHE
    Public Property twinHE() As clsHEdge
        Get
            Return _twinHE
        End Get
        Set(ByVal Value As clsHEdge)
            _twinHE = Value
        End Set
    End Property    'twinHE
    Public Property triangle() As clsTriangle
        Get
            Return _triangle
        End Get
        Set(ByVal Value As clsTriangle)
            _triangle = Value
        End Set
    End Property 'triangle
    Public Property index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal Value As Integer)
            _index = Value
        End Set
    End Property   'index
    Public Property edgeType() As Integer
        Get
            Return _edgeType
        End Get
        Set(ByVal Value As Integer)
            _edgeType = Value
        End Set
    End Property    'edgeType

    ''' <summary>
    ''' Returns the Euclidean distance between this target and the twin's target. For vertex 1 at
    ''' (0,0) and vertex 2 at (3,4) it returns 5. A missing twin throws NullReferenceException, and
    ''' a vertex number of 0 or one past the list count throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function edgeLength(ByRef vertList As List(Of clsVertex)) As Double
        Dim Val1 As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        x1 = vertList(TargetVertex - 1).X
        y1 = vertList(TargetVertex - 1).Y
        x2 = vertList(twinHE.TargetVertex - 1).X
        y2 = vertList(twinHE.TargetVertex - 1).Y

        Val1 = System.Math.Sqrt(((x1 - x2) * (x1 - x2)) +
                                ((y1 - y2) * (y1 - y2)))

        edgeLength = Val1
    End Function

    ''' <summary>
    ''' Works like edgeLength without the square root, so the example gives 25. Squared lengths sort
    ''' in the same order as lengths, which makes this cheaper for comparisons.
    ''' </summary>
    Public Function edgeLength2(ByRef vertList As List(Of clsVertex)) As Double
        Dim Val1 As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        x1 = vertList(TargetVertex - 1).X
        y1 = vertList(TargetVertex - 1).Y
        x2 = vertList(twinHE.TargetVertex - 1).X
        y2 = vertList(twinHE.TargetVertex - 1).Y

        Val1 = ((x1 - x2) * (x1 - x2)) + ((y1 - y2) * (y1 - y2))

        edgeLength2 = Val1
    End Function

End Class
End Namespace
