Namespace JalneVik
#Region "Class ETNFacility  -  "

''' <summary>
''' Facility record for the location analysis. There is no parameterless constructor, so every
''' instance needs all seven values.
''' </summary>
Public Class ETNFacility

	'local variable(s) to hold property value(s)
    Protected _X As Double 'local copy
    Protected _Y As Double 'local copy
    Protected _Z As Double 'local copy
    Protected _OID As Integer 'local copy
    ''' <summary>
    ''' Candidate, Center and Fixed are Byte fields, so each holds only 0 to 255. Converting a
    ''' larger or negative number to Byte throws OverflowException before it reaches the setter.
    ''' </summary>
    Protected _Candidate As Byte 'local copy
    ''' <summary>
    ''' ETNCustomer.Center is an Integer, so a value copied from a customer must fit 0 to 255.
    ''' </summary>
    Protected _Center As Byte 'local copy
    Protected _Fixed As Byte 'local copy
    ''' <summary>
    ''' The three Byte values are stored as given. Nothing ties Candidate, Center and Fixed to each
    ''' other or limits them to 0 and 1.
    ''' </summary>
    Public Sub New(ByVal xVal As Double, ByVal yVal As Double, ByVal zVal As Double, ByVal OIDVal As Integer, ByVal CandVal As Byte, ByVal CenterVal As Byte, ByVal FixedVal As Byte)
        _X = xVal
        _Y = yVal
        _Z = zVal
        _OID = OIDVal
        _Candidate = CandVal
        _Center = CenterVal
        _Fixed = FixedVal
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

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Z
            Z = _Z

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Z = 5
            _Z = Value
        End Set
    End Property


    ''' <summary>
    ''' OID is not checked for uniqueness here.
    ''' </summary>
    Public Property OID() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.OID
            OID = _OID

        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.OID = 5
            _OID = Value
        End Set
    End Property


    Public Property Candidate() As Byte
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Candidate
            Candidate = _Candidate

        End Get
        Set(ByVal Value As Byte)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Candidate = 5
            _Candidate = Value
        End Set
    End Property


    Public Property Center() As Byte
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Center
            Center = _Center

        End Get
        Set(ByVal Value As Byte)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Center = 5
            _Center = Value
        End Set
    End Property


    Public Property Fixed() As Byte
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Fixed
            Fixed = _Fixed

        End Get
        Set(ByVal Value As Byte)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Fixed = 5
            _Fixed = Value
        End Set
    End Property


End Class


#End Region

End Namespace
