Namespace JalneVik
#Region "Class etVertex  -  - "

Public Class etVertex

	'local variable(s) to hold property value(s)
    Protected _X As Double 'local copy
    Protected _Y As Double 'local copy
    Protected _Z As Double 'local copy
    Protected _Pos As Double 'local copy
    ''' <summary>
    ''' XY is stored as passed, not built from X and Y, so changing X or Y later leaves XY
    ''' unchanged. Code that relies on XY must update it as well.
    ''' </summary>
    Protected _XY As String 'local copy
    ''' <summary>
    ''' The parameterless constructor leaves XY as Nothing and the numbers at 0, so string use of XY
    ''' needs a Nothing check.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal Z As Double, ByVal Pos As Double, ByVal XY As String)
        _X = x
        _Y = y
        _Z = Z
        _Pos = Pos
        _XY = XY
    End Sub
    Public Property X() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.X
            X = _X

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.X = 5
            _X = Value
        End Set
    End Property


    Public Property Y() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Y
            Y = _Y

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Y = 5
            _Y = Value
        End Set
    End Property

    Public Property Z() As Double
        Get
            Z = _Z
        End Get
        Set(ByVal Value As Double)
            _Z = Value
        End Set
    End Property

    ''' <summary>
    ''' Pos is a Double with no range check, and it is not recomputed when X, Y or Z change.
    ''' </summary>
    Public Property Pos() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Pos
            Pos = _Pos

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Pos = 5
            _Pos = Value
        End Set
    End Property


    Public Property XY() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.XY
            XY = _XY

        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.XY = "5"
            _XY = Value
        End Set
    End Property


End Class


#End Region


End Namespace
