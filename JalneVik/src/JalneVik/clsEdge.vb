' Pairs a half-edge with a length value. The length is not derived from the half-edge and stays 0
' until edgeLength is assigned, for example from clsHEdge.edgeLength.
Namespace JalneVik
Public Class clsEdge
    Protected _hEdge As clsHEdge
    Protected _edgeLength As Double

    Public Sub New(ByVal hEdge As clsHEdge)
        _hEdge = hEdge
    End Sub

    Public Property hEdge() As clsHEdge
        Get
            Return _hEdge
        End Get
        Set(ByVal Value As clsHEdge)
            _hEdge = Value
        End Set
    End Property    'hEdge
    Public Property edgeLength() As Double
        Get
            Return _edgeLength
        End Get
        Set(ByVal Value As Double)
            _edgeLength = Value
        End Set
    End Property    'edgeLength
End Class
End Namespace
