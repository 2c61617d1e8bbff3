' Holds a line segment as two ETPoint endpoints, set through either constructor or the P1 and P2
' properties.
Namespace JalneVik
#Region "Class ETLine  - "

Public Class ETLine

	'local variable(s) to hold property value(s)
    Protected _P1 As ETPoint 'local copy
    Protected _P2 As ETPoint 'local copy

    Public Sub New()

    End Sub
    Public Sub New(ByVal p1 As ETPoint, ByVal p2 As ETPoint)
        ' ETPoint is a class, so the line shares the caller's point objects.
        _P1 = p1
        _P2 = p2
    End Sub

	Public Property P1() As ETPoint
		Get
    			P1 = _P1
		End Get
		Set
    			_P1 = value
		End Set
	End Property


	Public Property P2() As ETPoint
		Get
    			P2 = _P2
		End Get
		Set
    			_P2 = value
		End Set
    End Property

End Class


#End Region

End Namespace
