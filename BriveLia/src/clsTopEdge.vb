' Stores one edge between two named vertices, together with its segment number, angle, polygon
' number, direction flag and references to two other edges. The class only keeps these values and
' does no checks or linking of its own, so callers must keep the next and twin references
' consistent.
Option Explicit On
Option Strict On

Public Class clsTopEdge

    ''' <summary>
    ''' Creates the edge unlinked, with angle 0, both edge references Nothing, direction True and
    ''' polyID 0, so callers must set these before relying on them.
    ''' </summary>
    Public Sub New(ver1 As String, ver2 As String, segID As Integer)
        _n1 = ver1
        _n2 = ver2
        _segmentID = segID
        _angle = 0
        _nextE = Nothing
        _twinE = Nothing
        _edgeDirection = True
        _polyID = 0

    End Sub

    Protected _n1 As String
    Protected _n2 As String
    Protected _segmentID As Integer
    Protected _angle As Double
    ''' <summary>
    ''' Neither reference is validated, and setting one does not update the referenced edge, so a
    ''' twin pair must be assigned on both sides.
    ''' </summary>
    Protected _nextE As clsTopEdge
    Protected _twinE As clsTopEdge
    Protected _edgeDirection As Boolean
    Protected _polyID As Integer

    Public Property VertexName1() As String
        Get
            Return _n1
        End Get
        Set(value As String)
            _n1 = value
        End Set
    End Property

    Public Property VertexName2() As String
        Get
            Return _n2
        End Get
        Set(value As String)
            _n2 = value
        End Set
    End Property

    Public Property segmentID() As Integer
        Get
            Return _segmentID
        End Get
        Set(value As Integer)
            _segmentID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the raw stored value; no unit or range is enforced here.
    ''' </summary>
    Public Property segAngle() As Double
        Get
            Return _angle
        End Get
        Set(value As Double)
            _angle = value
        End Set
    End Property

    Public Property nextE() As clsTopEdge
        Get
            Return _nextE
        End Get
        Set(value As clsTopEdge)
            _nextE = value
        End Set
    End Property

    Public Property twinE() As clsTopEdge
        Get
            Return _twinE
        End Get
        Set(value As clsTopEdge)
            _twinE = value
        End Set
    End Property

    Public Property edgeDirection() As Boolean
        Get
            Return _edgeDirection
        End Get
        Set(value As Boolean)
            _edgeDirection = value
        End Set
    End Property

    Public Property polyID() As Integer
        Get
            Return _polyID
        End Get
        Set(value As Integer)
            _polyID = value
        End Set
    End Property

End Class
