' Stores a line segment as the coordinates of its two endpoints, (x1, y1) and (x2, y2). No length,
' direction or bounds are kept, so callers derive them from the four values. Reversing the segment
' means swapping both coordinate pairs. The constructor takes the values in the order x1, y1, x2,
' y2.
Namespace JalneVik
Public Class clsSegment
    Protected _x1 As Double
    Protected _y1 As Double
    Protected _x2 As Double
    Protected _y2 As Double

    Public Sub New(ByVal xCoor1 As Double, ByVal yCoor1 As Double, ByVal xCoor2 As Double, ByVal yCoor2 As Double)
        _x1 = xCoor1
        _y1 = yCoor1
        _x2 = xCoor2
        _y2 = yCoor2
    End Sub

    Public Property x1() As Double
        Get
            Return _x1
        End Get
        Set(ByVal Value As Double)
            _x1 = Value
        End Set
    End Property    'x1
    Public Property y1() As Double
        Get
            Return _y1
        End Get
        Set(ByVal Value As Double)
            _y1 = Value
        End Set
    End Property    'y1
    Public Property x2() As Double
        Get
            Return _x2
        End Get
        Set(ByVal Value As Double)
            _x2 = Value
        End Set
    End Property    'x2
    Public Property y2() As Double
        Get
            Return _y2
        End Get
        Set(ByVal Value As Double)
            _y2 = Value
        End Set
    End Property    'y2
End Class
End Namespace
