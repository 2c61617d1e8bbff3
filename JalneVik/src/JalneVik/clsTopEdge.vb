' Holds one edge between two nodes named by strings, together with a segment number, an angle,
' links to a following edge and a twin, a direction flag and a polygon number. The class only
' stores these values and computes or checks nothing, so callers must keep the links consistent.
Namespace JalneVik
Public Class clsTopEdge
    Protected _node1 As String
    Protected _node2 As String
    Protected _segmentID As Integer
    Protected _angle As Double

    Protected _nextE As clsTopEdge
    Protected _twinE As clsTopEdge
    Protected _edgeDirection As Boolean
    Protected _polyID As Integer

    ''' <summary>
    ''' A new edge starts with angle 0, no next or twin link, direction True and polygon 0; callers
    ''' fill these in afterward.
    ''' </summary>
    Public Sub New(ByVal ver1 As String, ByVal ver2 As String, ByVal segID As Integer)
        _node1 = ver1
        _node2 = ver2
        _segmentID = segID
        _angle = 0.0#

        _nextE = Nothing
        _twinE = Nothing
        _edgeDirection = True
        _polyID = 0
    End Sub

    Public Property Node1() As String
        Get
            Return Me._node1
        End Get
        Set(ByVal value As String)
            Me._node1 = value
        End Set
    End Property

    Public Property Node2() As String
        Get
            Return Me._node2
        End Get
        Set(ByVal value As String)
            Me._node2 = value
        End Set
    End Property

    Public Property segmentID() As Integer
        Get
            Return Me._segmentID
        End Get
        Set(ByVal value As Integer)
            Me._segmentID = value
        End Set
    End Property

    Public Property segAngle() As Double
        Get
            Return Me._angle
        End Get
        Set(ByVal value As Double)
            Me._angle = value
        End Set
    End Property

    Public Property nextE() As clsTopEdge
        Get
            Return Me._nextE
        End Get
        Set(ByVal value As clsTopEdge)
            Me._nextE = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the twin on one edge does not set it back on the other, so the caller must link both
    ''' edges.
    ''' </summary>
    Public Property twinE() As clsTopEdge
        Get
            Return Me._twinE
        End Get
        Set(ByVal value As clsTopEdge)
            Me._twinE = value
        End Set
    End Property

    Public Property edgeDirection() As Boolean
        Get
            Return Me._edgeDirection
        End Get
        Set(ByVal value As Boolean)
            Me._edgeDirection = value
        End Set
    End Property

    Public Property polyID() As Integer
        Get
            Return Me._polyID
        End Get
        Set(ByVal value As Integer)
            Me._polyID = value
        End Set
    End Property
End Class
End Namespace
