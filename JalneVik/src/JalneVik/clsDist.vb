' Records two integer indices and a distance as one value; nothing here computes or checks the
' distance, so callers supply it through the three-argument constructor or the properties.
Namespace JalneVik
Public Class clsDist
    Protected _firstIndex As Integer
    Protected _secondIndex As Integer
    Protected _distance As Double

    ''' <summary>
    ''' All three fields start at zero, so a default instance reads as index 0 paired with index 0
    ''' at distance 0.
    ''' </summary>
    Public Sub New()
        _firstIndex = 0
        _secondIndex = 0
        _distance = 0
    End Sub

    Public Sub New(ByVal i1 As Integer, ByVal i2 As Integer, ByVal Dist As Double)
        _firstIndex = i1
        _secondIndex = i2
        _distance = Dist
    End Sub

    Public Property FirstIndex() As Integer
        Get
            Return _firstIndex
        End Get
        Set(ByVal Value As Integer)
            _firstIndex = Value
        End Set
    End Property    'FirstIndex
    Public Property SecondIndex() As Integer
        Get
            Return _secondIndex
        End Get
        Set(ByVal Value As Integer)
            _secondIndex = Value
        End Set
    End Property    'SecondIndex
    Public Property distance() As Double
        Get
            Return _distance
        End Get
        Set(ByVal Value As Double)
            _distance = Value
        End Set
    End Property    'distance
End Class
End Namespace
