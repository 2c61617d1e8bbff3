' Holds a vertex for the half-edge triangulation: double X and Y, a single-precision Z, one linked
' half-edge, a hull flag and two integer IDs. clsTriangle reads X and Y from a vertex list with a
' one-based index (TargetVertex - 1).
Namespace JalneVik
Public Class clsVertex
	Protected _x As Double
	Protected _y As Double
	Protected _z As Single
	''' <summary>
	''' Unset by the constructor, so it stays Nothing until a half-edge is linked.
	''' </summary>
	Protected _he As clsHEdge
	Protected _bHull As Boolean
	''' <summary>
	''' -1 means no ID has been assigned yet; the same holds for _ClosestID.
	''' </summary>
	Protected _ID As Integer
	Protected _ClosestID As Integer

	''''''''''''''''''
	'ClosestID returns pointID for the closest vertex in pntList
	''''''''''''''''''

	Public Sub New(ByVal xCoor As Double, ByVal yCoor As Double, ByVal zCoor As Single)
		_x = xCoor
		_y = yCoor
		_z = zCoor
		_bHull = False
		_ID = -1
		_ClosestID = -1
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

  Public Property Z() As Single
    Get
			Return _z
    End Get
    Set(ByVal Value As Single)
			_z = Value
    End Set
  End Property

	Public Property Edge() As clsHEdge
		Get
			Return _he
		End Get
		Set(ByVal Value As clsHEdge)
			_he = Value
		End Set
	End Property

	Public Property bHull() As Boolean
		Get
			Return _bHull
		End Get
		Set(ByVal Value As Boolean)
			_bHull = Value
		End Set
	End Property

	Public Property Id() As Integer
		Get
			Return _ID
		End Get
		Set(ByVal Value As Integer)
			_ID = Value
		End Set
	End Property

	Public Property closestId() As Integer
		Get
			Return _ClosestID
		End Get
		Set(ByVal Value As Integer)
			_ClosestID = Value
		End Set
	End Property

End Class
End Namespace
