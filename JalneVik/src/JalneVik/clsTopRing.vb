' Describes a closed ring of topology edges and tests whether a point lies inside it. contains
' starts at the start edge and follows nextE until it returns to that edge. For each edge it
' fetches the point list from the segment dictionary by segmentID and reads it forward or backward
' according to edgeDirection. It copies node points and expands curve points into arcs, building
' one polygon that is tested by ray crossing. Bounds, orientation, label and inner rings are only
' stored here.
Namespace JalneVik
Public Class clsTopRing
	Protected _ringID As Integer
	''' <summary>
	''' The ring's edges must form a closed cycle through nextE that leads back to this edge,
	''' because contains stops only on reaching this same object again.
	''' </summary>
	Protected _startEdge As clsTopEdge
	Protected _orient As Integer
	Protected _xMin As Double
	Protected _xMax As Double
	Protected _yMin As Double
	Protected _yMax As Double
	Protected _innerRingList As System.Collections.Generic.List(Of clsTopRing)
	''' <summary>
	''' -1 stays in place until a label is assigned through the property.
	''' </summary>
	Protected _labelID As Integer

	''''''''''''''''''''''''''''''''''''''''''''
	'ringOrientation: 0 = undefined
	'									1 = clock
	'								 -1 = counter clock
	''''''''''''''''''''''''''''''''''''''''''''

	Public Sub New(ByVal objID As Integer, ByRef startE As clsTopEdge)
		_ringID = objID
		_startEdge = startE
		_orient = 0
		_innerRingList = New System.Collections.Generic.List(Of clsTopRing)
		_labelID = -1
	End Sub

  Public Property ringID() As Integer
    Get
			Return _ringID
    End Get
    Set(ByVal Value As Integer)
			_ringID = Value
    End Set
  End Property

  Public Property startEdge() As clsTopEdge
    Get
			Return _startEdge
    End Get
    Set(ByVal Value As clsTopEdge)
			_startEdge = Value
    End Set
  End Property

  Public Property ringOrientation() As Integer
    Get
			Return _orient
    End Get
    Set(ByVal Value As Integer)
			_orient = Value
    End Set
  End Property

  Public Property xMin() As Double
    Get
			Return _xMin
    End Get
    Set(ByVal Value As Double)
			_xMin = Value
    End Set
  End Property

  Public Property xMax() As Double
    Get
			Return _xMax
    End Get
    Set(ByVal Value As Double)
			_xMax = Value
    End Set
  End Property

  Public Property yMin() As Double
    Get
			Return _yMin
    End Get
    Set(ByVal Value As Double)
			_yMin = Value
    End Set
  End Property

  Public Property yMax() As Double
    Get
			Return _yMax
    End Get
    Set(ByVal Value As Double)
			_yMax = Value
    End Set
  End Property

  Public Property innerRingList() As System.Collections.Generic.List(Of clsTopRing)
    Get
			Return _innerRingList
    End Get
    Set(ByVal Value As System.Collections.Generic.List(Of clsTopRing))
			_innerRingList = Value
    End Set
  End Property

  Public Property labelID() As Integer
    Get
			Return _labelID
    End Get
    Set(ByVal Value As Integer)
			_labelID = Value
    End Set
  End Property

	Public ReadOnly Property extentArea() As Double
		Get
			' The bounds are never computed here, so they must be set first; with xMin 1, xMax 4,
			' yMin 2 and yMax 7 the area is 3 * 5 = 15.
			Return (_xMax - _xMin) * (_yMax - _yMin)
		End Get
	End Property

	Public Function contains(ByVal testPnt As clsTopPnt, ByRef segDict As System.Collections.Generic.Dictionary(Of Integer, System.Collections.Generic.List(Of clsTopPnt))) As Boolean
		'determine if polygon contains point

		Try

			Dim polyX As System.Collections.Generic.List(Of clsTopPnt)
			polyX = New System.Collections.Generic.List(Of clsTopPnt)

			Dim firstE As clsTopEdge
			firstE = _startEdge

			Dim e As clsTopEdge
			e = firstE

			Dim bLoop As Boolean
			bLoop = True

			While bLoop

				Dim segPnts As System.Collections.Generic.List(Of clsTopPnt)
				' Each edge's segmentID must be a key in segDict, or the lookup throws and
				' contains returns False.
				segPnts = segDict(e.segmentID)

				If e.edgeDirection Then
					For i As Integer = 0 To segPnts.Count - 1
						If polyX.Count > 0 Then
							' Adjacent segments share an endpoint, so a point equal to the last
							' polygon point is skipped rather than added twice.
							If segPnts(i).X = polyX((polyX.Count - 1)).X And segPnts(i).Y = polyX((polyX.Count - 1)).Y Then
								'point is already in list
							Else
								If segPnts(i).pType = 0 Then
									'this is a node point, add it to the polyX
									polyX.Add(segPnts(i))
								Else
									'add curve points
									Algorithms.addArcPoints(polyX, segPnts(i), segPnts(i - 1), segPnts(i + 1), e.edgeDirection)
								End If

							End If
						Else
							If segPnts(i).pType = 0 Then
								'this is a node point, add it to the polyX
								polyX.Add(segPnts(i))
							Else
								'add curve points
								Algorithms.addArcPoints(polyX, segPnts(i), segPnts(i - 1), segPnts(i + 1), e.edgeDirection)
							End If
						End If
					Next
				Else
					' With edgeDirection False the segment is traversed backwards so that the ring
					' keeps a continuous path.
					For i As Integer = segPnts.Count - 1 To 0 Step -1
						If polyX.Count > 0 Then
							If segPnts(i).X = polyX((polyX.Count - 1)).X And segPnts(i).Y = polyX((polyX.Count - 1)).Y Then
								'point is already in list
							Else
								If segPnts(i).pType = 0 Then
									'this is a node point, add it to the polyX
									polyX.Add(segPnts(i))
								Else
									'add curve points
									Algorithms.addArcPoints(polyX, segPnts(i), segPnts(i - 1), segPnts(i + 1), e.edgeDirection)
								End If

							End If
						Else
							If segPnts(i).pType = 0 Then
								'this is a node point, add it to the polyX
								polyX.Add(segPnts(i))
							Else
								'add curve points
								Algorithms.addArcPoints(polyX, segPnts(i), segPnts(i - 1), segPnts(i + 1), e.edgeDirection)
							End If
						End If
					Next
				End If

				e = e.nextE

				If e Is firstE Then
					bLoop = False
				End If
			End While

			'determine if point is inside ring
			Dim j As Integer
			' j starts at the last point, so the first pass tests the closing side from the last
			' point back to the first.
			j = polyX.Count - 1

			Dim oddNodes As Boolean
			oddNodes = False

			For i As Integer = 0 To polyX.Count - 1

				' The half-open test (one end below, the other at or above) counts a ray passing
				' exactly through a vertex only once, and it skips horizontal sides, which avoids
				' division by zero below.
				If (polyX(i).Y < testPnt.Y And polyX(j).Y >= testPnt.Y) Or (polyX(j).Y < testPnt.Y And polyX(i).Y >= testPnt.Y) Then
					' Where this side crosses the horizontal line through testPnt, its X is
					' computed, and a crossing to the left flips the parity. For example, a side
					' from (0,0) to (0,4) with testPnt (2,2) gives X = 0, which is less than 2, so
					' the parity flips.
					If (polyX(i).X + (testPnt.Y - polyX(i).Y) / (polyX(j).Y - polyX(i).Y) * (polyX(j).X - polyX(i).X) < testPnt.X) Then
						oddNodes = Not (oddNodes)
					End If
				End If
				j = i
			Next

			Return oddNodes

		Catch ex As Exception
			' Any failure while the polygon is built or tested is reported as "not inside".
			Return False
		End Try

	End Function

End Class
End Namespace
