''' <summary>
''' Wraps one half-edge as an edge record with a length field; the length is only stored here, never
''' computed, so it stays 0 until a caller sets it.
''' </summary>
Public Class clsEdge
    Protected _hEdge As clsHEdge 'A half-edge
    Protected _edgeLength As Double

    Public Sub New(ByVal hEdge As clsHEdge)
        _hEdge = hEdge
    End Sub

    Public Property hEdge() As clsHEdge
        Get
            Return _hEdge
        End Get
        Set(ByVal value As clsHEdge)
            _hEdge = value
        End Set
    End Property

    Public Property edgeLength() As Double
        Get
            Return _edgeLength
        End Get
        Set(ByVal value As Double)
            _edgeLength = value
        End Set
    End Property
End Class
