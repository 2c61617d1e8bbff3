' Holds a planar position in double precision together with a height. The height is a Single, so
' it keeps only about seven significant digits, while x and y keep about fifteen.
Namespace JalneVik
Public Class clsPoint
    Protected _x As Double
    Protected _y As Double
    Protected _z2 As Single

    Public Sub New(ByVal xCoor As Double, ByVal yCoor As Double, ByVal zCoor As Single)
        _x = xCoor
        _y = yCoor
        _z2 = zCoor
    End Sub

    Public Property x() As Double
        Get
            Return _x
        End Get
        Set(ByVal Value As Double)
            _x = Value
        End Set
    End Property    'x
    Public Property y() As Double
        Get
            Return _y
        End Get
        Set(ByVal Value As Double)
            _y = Value
        End Set
    End Property    'y
    Public Property z() As Single
        Get
            Return _z2
        End Get
        Set(ByVal Value As Single)
            _z2 = Value
        End Set
    End Property    'z
End Class
End Namespace
