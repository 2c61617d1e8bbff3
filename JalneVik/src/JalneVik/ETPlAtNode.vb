Namespace JalneVik
#Region "Class ETPlAtNode  - "

Public Class ETPlAtNode

	'local variable(s) to hold property value(s)
    Protected _plID As String 'local copy
    Protected _nodeType As Short 'local copy
    Protected _ang As Double 'local copy
    ''' <summary>
    ''' The parameterless constructor leaves plID as Nothing and nodeType and NodeAngle at 0.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The angle is stored as given, with no normalising to any range.
    ''' </summary>
    Public Sub New(ByVal plID As String, ByVal nodeType As Short, ByVal ang As Double)
        _plID = plID
        _nodeType = nodeType
        _ang = ang
    End Sub

    Public Property plID() As String
        Get
            plID = _plID

        End Get
        Set(ByVal Value As String)
            _plID = Value
        End Set
    End Property


    Public Property nodeType() As Short
        Get
				nodeType = _nodeType
		End Get
		Set
    			_nodeType = value
		End Set
    End Property

    Public Property NodeAngle() As Double
        Get
            NodeAngle = _ang
        End Get
        Set(ByVal Value As Double)
            _ang = Value
        End Set
    End Property


End Class


#End Region

End Namespace
