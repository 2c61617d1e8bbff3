' Holds a point with integer X and Y and a single-precision Z. The constructor sets all three, and
' each property reads or writes its field directly with no checks.
Namespace JalneVik
Public Class Point3D
	Protected _x As Integer
	Protected _y As Integer
	Protected _z As Single

	Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal z As Single)
		_x = x
		_y = y
		_z = z
	End Sub

  Public Property X() As Integer
    Get
			Return _x
    End Get
    Set(ByVal Value As Integer)
			_x = Value
    End Set
  End Property

  Public Property Y() As Integer
    Get
			Return _y
    End Get
    Set(ByVal Value As Integer)
			_y = Value
    End Set
  End Property

  Public Property Z() As Single
    Get
			Return _z
    End Get
    Set(ByVal Value As Single)
			_z = Value
    End Set
  End Property

End Class
End Namespace
