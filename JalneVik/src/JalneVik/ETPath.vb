Namespace JalneVik
''' ----------------------------------------------------------------
''' <summary>
'''     A class to represent a path
''' </summary>
''' ----------------------------------------------------------------
Public Class ETPath

    ''' <summary>
    ''' vertexNum and pointType are plain integers stored without any range check.
    ''' </summary>
    Protected _vertexNum As Integer
    Protected _pointType As Integer
    ''' <summary>
    ''' The point and the separate x, y, z and m values are stored independently; setting one never
    ''' updates the other, so callers that edit a vertex must keep both in step.
    ''' </summary>
    Protected _pnt As ESRI.ArcGIS.Geometry.IPoint
    Protected _x As Double
    Protected _y As Double
    Protected _z As Double
    Protected _m As Double

#Region "Public Interface"

    ''' ----------------------------------------------------------------
    ''' <param name="vertexNum">The Vertex Number </param>
    ''' <param name="pointType">The Point Type</param>
    ''' <param name="pnt">The ESRI.ArcGIS.Geometry.IPoint</param>
    ''' <param name="x">The X of the path point </param>
    ''' <param name="y">The Y of the path point </param>
    ''' <param name="z">The Z of the path point </param>
    ''' <param name="m">The M of the path point </param>
    ''' ----------------------------------------------------------------
    Public Sub New(ByVal vertexNum As Integer, ByVal pointType As Integer, ByVal pnt As ESRI.ArcGIS.Geometry.IPoint, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal m As Double)
        Me._vertexNum = vertexNum
        Me._pointType = pointType
        Me._pnt = pnt
        Me._x = x
        Me._y = y
        Me._z = z
        Me._m = m
    End Sub
    ''' <summary>
    ''' Leaves pnt as Nothing and every number at zero, so a default path vertex reads as point type
    ''' 0 at the origin until its properties are set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    Public Property vertexNum() As Integer
        Get
            Return Me._vertexNum
        End Get
        Set(ByVal value As Integer)
            Me._vertexNum = value
        End Set
    End Property
    Public Property pointType() As Integer
        Get
            Return Me._pointType
        End Get
        Set(ByVal value As Integer)
            Me._pointType = value
        End Set
    End Property
    Public Property pnt() As ESRI.ArcGIS.Geometry.IPoint
        Get
            Return Me._pnt
        End Get
        Set(ByVal value As ESRI.ArcGIS.Geometry.IPoint)
            Me._pnt = value
        End Set
    End Property
    Public Property x() As Double
        Get
            Return Me._x
        End Get
        Set(ByVal value As Double)
            Me._x = value
        End Set
    End Property
    Public Property y() As Double
        Get
            Return Me._y
        End Get
        Set(ByVal value As Double)
            Me._y = value
        End Set
    End Property
    Public Property z() As Double
        Get
            Return Me._z
        End Get
        Set(ByVal value As Double)
            Me._z = value
        End Set
    End Property
    Public Property m() As Double
        Get
            Return Me._m
        End Get
        Set(ByVal value As Double)
            Me._m = value
        End Set
    End Property
#End Region

End Class
End Namespace
