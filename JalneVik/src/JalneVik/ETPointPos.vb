Namespace JalneVik
#Region "Class ETPointPos  -  "

Public Class ETPointPos

	'local variable(s) to hold property value(s)
    Protected _X As Double 'local copy
    Protected _Y As Double 'local copy
    Protected _Pos1 As Double 'local copy
    Protected _Pos2 As Double 'local copy

    ''' <summary>
    ''' The parameterless constructor leaves X, Y, Pos1 and Pos2 at 0, the same as a point built
    ''' with zeros.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal Pos1 As Double, ByVal Pos2 As Double)
        _X = x
        _Y = y
        _Pos1 = Pos1
        _Pos2 = Pos2
    End Sub

    Public Property X() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print AzPoints.X
            X = _X

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: AzPoints.X = 5
            _X = Value
        End Set
    End Property


    Public Property Y() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print AzPoints.Y
            Y = _Y

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: AzPoints.Y = 5
            _Y = Value
        End Set
    End Property


	''' <summary>
	''' Pos1 and Pos2 are stored independently of X and Y. Changing the coordinates never updates
	''' them, and no order between Pos1 and Pos2 is enforced.
	''' </summary>
	Public Property Pos1() As Double
		Get
    			Pos1 = _Pos1
		End Get
		Set
    			_Pos1 = value
		End Set
	End Property


	Public Property Pos2() As Double
		Get
    			Pos2 = _Pos2
		End Get
		Set
    			_Pos2 = value
		End Set
	End Property


End Class


#End Region

End Namespace
