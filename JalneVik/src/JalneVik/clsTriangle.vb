Namespace JalneVik
''' <summary>
''' A triangle in a half-edge structure. Its corners are the targets of Edge, of its next half-edge
''' and of the one after that. Target vertex numbers start at 1, so corner n is vList(n - 1).
''' </summary>
Public Class clsTriangle
	Protected _he As clsHEdge
	Protected _inDA As Integer

	''''''''''''''''''''''''''''''''''''''''
	'inDA:	-9999 = non boundary triangle that has not been defined as inside or outside da, is not a hull triangle or has no hanging vertex
	'				-5 = non boundary triangle that is in DA
	'				 5 = non boundary triange that is outside DA
	'				 3 = boundary triangle that has hanging vertex, is in DA
	'				 4 = boundary triangle that has hanging vertex, is outside DA
	''''''''''''''''''''''''''''''''''''''''

	Public Sub New()
		_he = Nothing
		_inDA = 0
	End Sub

  Public Property Edge() As clsHEdge
    Get
			Return _he
    End Get
    Set(ByVal Value As clsHEdge)
			_he = Value
    End Set
  End Property

  Public Property inDA() As Integer
    Get
			Return _inDA
    End Get
    Set(ByVal Value As Integer)
			_inDA = Value
    End Set
  End Property

	''' <summary>
	''' When the corners are collinear, or an exception is raised, centerX and centerY keep the
	''' values they had when passed in.
	''' </summary>
	Public Sub getCenter(ByRef vList As System.Collections.Generic.List(Of clsVertex), ByRef centerX As Double, ByRef centerY As Double)
		'calculate center of circumcircle for triangle

		Try
			Dim ax, ay, bx, by, cx, cy As Double
			ax = vList(_he.TargetVertex - 1).X
			ay = vList(_he.TargetVertex - 1).Y
			bx = vList(_he.nextHE.TargetVertex - 1).X
			by = vList(_he.nextHE.TargetVertex - 1).Y
			cx = vList(_he.nextHE.nextHE.TargetVertex - 1).X
			cy = vList(_he.nextHE.nextHE.TargetVertex - 1).Y

			Dim dx1, dx2, dx3 As Double
			dx1 = ax - bx
			dx2 = ay - by
			dx3 = bx - cx

			Dim Dy1, Dy2, Dy3 As Double
			Dy1 = by - cy
			Dy2 = ax * ax - bx * bx
			Dy3 = ay * ay - by * by

			Dim Ex1, Ex2 As Double
			Ex1 = bx * bx - cx * cx
			Ex2 = by * by - cy * cy

			Dim a As Double
			' Zero only for collinear corners. For A(0,0), B(2,0), C(0,2): a = 8, and the centre
			' works out to (1,1).
			a = 2 * (dx1 * Dy1 - dx2 * dx3)

			If a <> 0 Then
				centerX = (Dy1 * (Dy2 + Dy3) - dx2 * (Ex1 + Ex2)) / a
				centerY = (dx1 * (Ex1 + Ex2) - dx3 * (Dy2 + Dy3)) / a
			End If

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Distance from the circumcentre to the first corner; for the example above this is about
	''' 1.414. An exception returns 0.
	''' </summary>
	Public Function getRadius(ByRef vList As System.Collections.Generic.List(Of clsVertex)) As Double
		'caculate radius of circumcircle for triangle

		Try
			Dim ax, ay, bx, by, dx, dy, rr, r As Double
			ax = vList(_he.TargetVertex - 1).X
			ay = vList(_he.TargetVertex - 1).Y

			' The centre starts at infinity. With collinear corners getCenter leaves it there, and
			' the result becomes infinite.
			bx = Double.PositiveInfinity
			by = Double.PositiveInfinity
			Call getCenter(vList, bx, by)

			dx = bx - ax
			dy = by - ay
			rr = dx * dx + dy * dy
			r = System.Math.Sqrt(rr)

			getRadius = r
		Catch ex As Exception
		End Try

	End Function

	''' <summary>
	''' There is no Try here, so a bad vertex index or a missing half-edge raises to the caller. For
	''' A(0,0), B(2,0), C(0,2) the sides are 2, about 2.83 and 2, which returns about 2.83.
	''' </summary>
	Public Function getMaxSideLength(ByRef vList As System.Collections.Generic.List(Of clsVertex)) As Double
		'Returns the longest side of the triangle

		Dim ax, ay, bx, by, cx, cy, s1, s2, s3, s12, sMax As Double
		ax = vList(_he.TargetVertex - 1).X
		ay = vList(_he.TargetVertex - 1).Y
		bx = vList(_he.nextHE.TargetVertex - 1).X
		by = vList(_he.nextHE.TargetVertex - 1).Y
		cx = vList(_he.nextHE.nextHE.TargetVertex - 1).X
		cy = vList(_he.nextHE.nextHE.TargetVertex - 1).Y

		s1 = System.Math.Sqrt((ax - bx) * (ax - bx) + (ay - by) * (ay - by))
		s2 = System.Math.Sqrt((bx - cx) * (bx - cx) + (by - cy) * (by - cy))
		s3 = System.Math.Sqrt((ax - cx) * (ax - cx) + (ay - cy) * (ay - cy))

		s12 = System.Math.Max(s1, s2)
		sMax = System.Math.Max(s12, s3)

		Return sMax

	End Function

End Class
End Namespace
