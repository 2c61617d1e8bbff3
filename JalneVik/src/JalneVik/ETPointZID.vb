Namespace JalneVik
#Region "Class ETPointZID  -  - "

Public Class ETPointZID

	'local variable(s) to hold property value(s)
    Protected _X As Double 'local copy
    Protected _Y As Double 'local copy
    Protected _Z As Double 'local copy
    Protected _ID As Integer 'local copy
    ''' <summary>
    ''' The parameterless constructor leaves ID and all coordinates at 0, so an unset point and one
    ''' built with zeros look the same.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' ID is stored as given and this class does not check it for duplicates. Two points with the
    ''' same ID stay separate objects.
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal id As Integer)
        _X = x
        _Y = y
        _Z = z
        _ID = id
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
    ''' Z is kept apart from X and Y and defaults to 0 when no value is supplied.
    ''' </summary>
    Public Property Z() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print AzPoints.Z
            Z = _Z

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: AzPoints.Z = 5
            _Z = Value
        End Set
    End Property


    Public Property ID() As Integer
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print AzPoints.ID
            ID = _ID

        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: AzPoints.ID = 5
            _ID = Value
        End Set
    End Property


End Class


#End Region

End Namespace
