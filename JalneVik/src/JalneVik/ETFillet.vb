Namespace JalneVik
''' ----------------------------------------------------------------
''' <summary>
'''     A class to represent a fillet
''' </summary>
''' ----------------------------------------------------------------
Public Class ETFillet

    ''' <summary>
    ''' The nine values are stored as given and never derived from one another; nothing checks that
    ''' the start and end points lie at arcRadius from the center or agree with the two angles.
    ''' Changing one property leaves the rest as they were, so a caller moving the center must also
    ''' update both end points.
    ''' </summary>
    Protected _arcStartAngle As Double
    Protected _arcEndAngle As Double
    Protected _arcStartX As Double
    Protected _arcStartY As Double
    Protected _arcEndX As Double
    Protected _arcEndY As Double
    Protected _arcCenterX As Double
    Protected _arcCenterY As Double
    Protected _arcRadius As Double

#Region "Public Interface"

    ''' ----------------------------------------------------------------
    ''' <param name="arcStartAngle">The angle of the start circular arc point </param>
    ''' <param name="arcEndAngle">The angle of the end circular arc point</param>
    ''' <param name="arcStartX">The X of the start circular arc point </param>
    ''' <param name="arcStartY">The Y of the start circular arc point </param>
    ''' <param name="arcEndX">The X of the end circular arc point </param>
    ''' <param name="arcEndY">The Y of the end circular arc point </param>
    ''' <param name="arcCenterX">The X of the center circular arc point </param>
    ''' <param name="arcCenterY">The Y of the center circular arc point </param>
    ''' <param name="arcRadius">The circular arc radius </param>
    ''' ----------------------------------------------------------------
    Public Sub New(ByVal arcStartAngle As Double, ByVal arcEndAngle As Double, ByVal arcStartX As Double, ByVal arcStartY As Double, ByVal arcEndX As Double, ByVal arcEndY As Double, ByVal arcCenterX As Double, ByVal arcCenterY As Double, ByVal arcRadius As Double)
        ' Each argument is copied in order; swapping X and Y or start and end at a call site
        ' compiles without complaint since all nine are Double.
        Me._arcStartAngle = arcStartAngle
        Me._arcEndAngle = arcEndAngle
        Me._arcStartX = arcStartX
        Me._arcStartY = arcStartY
        Me._arcEndX = arcEndX
        Me._arcEndY = arcEndY
        Me._arcCenterX = arcCenterX
        Me._arcCenterY = arcCenterY
        Me._arcRadius = arcRadius
    End Sub
    ''' <summary>
    ''' Every value starts at zero, so a fillet built this way has zero radius with all points at
    ''' the origin until each property is set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    Public Property arcStartAngle() As Double
        Get
            Return Me._arcStartAngle
        End Get
        Set(ByVal value As Double)
            Me._arcStartAngle = value
        End Set
    End Property
    Public Property arcEndAngle() As Double
        Get
            Return Me._arcEndAngle
        End Get
        Set(ByVal value As Double)
            Me._arcEndAngle = value
        End Set
    End Property
    Public Property arcStartX() As Double
        Get
            Return Me._arcStartX
        End Get
        Set(ByVal value As Double)
            Me._arcStartX = value
        End Set
    End Property
    Public Property arcStartY() As Double
        Get
            Return Me._arcStartY
        End Get
        Set(ByVal value As Double)
            Me._arcStartY = value
        End Set
    End Property
    Public Property arcEndX() As Double
        Get
            Return Me._arcEndX
        End Get
        Set(ByVal value As Double)
            Me._arcEndX = value
        End Set
    End Property
    Public Property arcEndY() As Double
        Get
            Return Me._arcEndY
        End Get
        Set(ByVal value As Double)
            Me._arcEndY = value
        End Set
    End Property
    Public Property arcCenterX() As Double
        Get
            Return Me._arcCenterX
        End Get
        Set(ByVal value As Double)
            Me._arcCenterX = value
        End Set
    End Property
    Public Property arcCenterY() As Double
        Get
            Return Me._arcCenterY
        End Get
        Set(ByVal value As Double)
            Me._arcCenterY = value
        End Set
    End Property
    Public Property arcRadius() As Double
        Get
            Return Me._arcRadius
        End Get
        Set(ByVal value As Double)
            Me._arcRadius = value
        End Set
    End Property
#End Region

End Class
End Namespace
