Namespace JalneVik
#Region "Class ETNCustomer  - "

''' <summary>
''' Customer record for the location analysis. There is no parameterless constructor, so every
''' instance needs all ten values up front.
''' </summary>
Public Class ETNCustomer

	'local variable(s) to hold property value(s)
    Protected _X As Double 'local copy
    Protected _Y As Double 'local copy
    Protected _Z As Double 'local copy
    Protected _X1 As Double 'local copy
    Protected _Y1 As Double 'local copy
    Protected _OID As Integer 'local copy
    ''' <summary>
    ''' Center is an Integer here but a Byte on ETNFacility, so copying it across only works for
    ''' values from 0 to 255.
    ''' </summary>
    Protected _Center As Integer 'local copy
    ''' <summary>
    ''' Cost, WCost and CutOff are stored as given with no range check. Negative values, zero and
    ''' NaN pass through unchanged.
    ''' </summary>
    Protected _Cost As Double 'local copy
    Protected _WCost As Double 'local copy
    Protected _CutOff As Double 'local copy
    Public Sub New(ByVal xVal As Double, ByVal yVal As Double, ByVal zVal As Double, ByVal x1Val As Double, ByVal y1Val As Double, ByVal OIDVal As Integer, ByVal CenterVal As Integer, ByVal CostVal As Double, ByVal WCostVal As Double, ByVal CutOffVal As Double)
        _X = xVal
        _Y = yVal
        _Z = zVal
        _X1 = x1Val
        _Y1 = y1Val
        _OID = OIDVal
        _Center = CenterVal
        _Cost = CostVal
        _WCost = WCostVal
        _CutOff = CutOffVal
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
    ''' X1 and Y1 are kept apart from X and Y, so setting one pair never moves the other.
    ''' </summary>
    Public Property X1() As Double
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.X1
            X1 = _X1

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.X1 = 5
            _X1 = Value
        End Set
    End Property


    Public Property Y1() As Double
        Get

            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Y1
            Y1 = _Y1

        End Get
        Set(ByVal Value As Double)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Y1 = 5
            _Y1 = Value
        End Set
    End Property


    ''' <summary>
    ''' OID is a plain Integer, and nothing here checks it for duplicates across customers.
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


    Public Property Center() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print Nodes.Center
            Center = _Center

        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Nodes.Center = 5
            _Center = Value
        End Set
    End Property


    Public Property Cost() As Double
        Get
            Cost = _Cost
        End Get
        Set(ByVal Value As Double)
            _Cost = Value
        End Set
    End Property
    Public Property WCost() As Double
        Get
            WCost = _WCost
        End Get
        Set(ByVal Value As Double)
            _WCost = Value
        End Set
    End Property


    ''' <summary>
    ''' This class never compares CutOff with Cost or WCost. It only holds the value.
    ''' </summary>
    Public Property CutOff() As Double
        Get
            CutOff = _CutOff

        End Get
        Set(ByVal Value As Double)
            _CutOff = Value
        End Set
    End Property


End Class


#End Region

End Namespace
