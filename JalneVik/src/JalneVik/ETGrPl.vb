' Holds one polyline geometry together with two strings naming its start and end nodes, so a
' caller can keep a drawn line paired with the nodes it joins. Values go in through the full
' constructor or the property setters and are stored as given. Nothing here checks the node
' strings against the polyline's own end points.
Namespace JalneVik
''' ----------------------------------------------------------------
''' <summary>
'''     A class to represent a graphic polyline
''' </summary>
''' ----------------------------------------------------------------
Public Class ETGrPl
    Protected _pl As ESRI.ArcGIS.Geometry.IPolyline
    Protected _fromNode As String
    Protected _toNode As String

#Region "Public Interface"

    ''' ----------------------------------------------------------------
    ''' <param name="pl">The ESRI.ArcGIS.Geometry.IPolyline</param>
    ''' <param name="fromNode">The Start node</param>
    ''' <param name="toNode">The End node</param>
    ''' ----------------------------------------------------------------
    Public Sub New(ByVal pl As ESRI.ArcGIS.Geometry.IPolyline, ByVal fromNode As String, ByVal toNode As String)
        Me._pl = pl
        Me._fromNode = fromNode
        Me._toNode = toNode
    End Sub
    ''' <summary>
    ''' Leaves the polyline and both node strings as Nothing until the properties are set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    Public Property Polyline() As ESRI.ArcGIS.Geometry.IPolyline
        Get
            Return Me._pl
        End Get
        Set(ByVal value As ESRI.ArcGIS.Geometry.IPolyline)
            Me._pl = value
        End Set
    End Property
    Public Property fromNode() As String
        Get
            Return Me._fromNode
        End Get
        Set(ByVal value As String)
            Me._fromNode = value
        End Set
    End Property
    Public Property toNode() As String
        Get
            Return Me._toNode
        End Get
        Set(ByVal value As String)
            Me._toNode = value
        End Set
    End Property

#End Region

End Class
End Namespace
