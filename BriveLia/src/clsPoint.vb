''' <summary>
''' A mutable 3D point: X and Y are Double and Z is Single, all set by the constructor and
''' changeable through the properties.
''' </summary>
Public Class clsPoint
    Protected _x As Double
    Protected _y As Double
    ''' <summary>
    ''' Z keeps only Single precision, about seven significant digits.
    ''' </summary>
    Protected _z As Single

    Public Sub New(ByVal xCoor As Double, ByVal yCoor As Double, ByVal zCoor As Single)
        _x = xCoor
        _y = yCoor
        _z = zCoor
    End Sub

    Public Property X() As Double
        Get
            Return _x
        End Get
        Set(ByVal value As Double)
            _x = value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return _y
        End Get
        Set(ByVal value As Double)
            _y = value
        End Set
    End Property

    Public Property Z() As Single
        Get
            Return _z
        End Get
        Set(ByVal value As Single)
            _z = value
        End Set
    End Property
End Class
