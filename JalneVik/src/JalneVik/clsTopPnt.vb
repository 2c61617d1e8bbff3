' Stores a 2D point with double coordinates and a Short type code, which clsTopRing.contains reads
' when it builds a ring polygon.
Namespace JalneVik
Public Class clsTopPnt
	Protected _x As Double
	Protected _y As Double
	''' <summary>
	''' In clsTopRing.contains, 0 means the point is copied as a node, and any other value sends it
	''' to Algorithms.addArcPoints as a curve point.
	''' </summary>
	Protected _type As Short

	''''''''''''''''''''''''''''''''''''''''''''
	'type:	0 = Node,
	'				1 = smoothing points
	''''''''''''''''''''''''''''''''''''''''''''

	Public Sub New(ByVal xCoor As Double, ByVal yCoor As Double, ByVal pType As Short)
		_x = xCoor
		_y = yCoor
		_type = pType
	End Sub

  Public Property X() As Double
    Get
			Return _x
    End Get
    Set(ByVal Value As Double)
			_x = Value
    End Set
  End Property

  Public Property Y() As Double
    Get
			Return _y
    End Get
    Set(ByVal Value As Double)
			_y = Value
    End Set
  End Property

	Public Property pType() As Short
		Get
			Return _type
		End Get
		Set(ByVal Value As Short)
			_type = Value
		End Set
	End Property

End Class
End Namespace
