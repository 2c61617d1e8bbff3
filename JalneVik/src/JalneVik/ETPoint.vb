Namespace JalneVik
#Region "Class ETPoint  -  - "

''' <summary>
''' ETPoint is a class, so assigning or passing it shares one object. ETLine keeps the same
''' instances, so setting X or Y here moves that line's end.
''' </summary>
Public Class ETPoint

    'local variable(s) to hold property value(s)
    Protected _X As Double 'local copy
    Protected _Y As Double 'local copy
    ''' <summary>
    ''' Without arguments both coordinates start at 0.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal x As Double, ByVal y As Double)
        _X = x
        _Y = y
    End Sub

    Public Property X() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print AzPoints.X

            Return _X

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

            Return _Y

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: AzPoints.Y = 5
            _Y = Value
        End Set
    End Property


End Class


#End Region


End Namespace
