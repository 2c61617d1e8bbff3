' Pairs an ArcObjects geometry with an integer feature id in protected fields, which derived
' classes can read or replace directly without going through the two properties.
Imports ESRI.ArcGIS.Geometry

Namespace App
Friend Class FeatureGeometry
    Protected _geom As IGeometry
    Protected _featureId As Integer

    ''' <summary>
    ''' Leaves the geometry Nothing and the id zero until the properties are set.
    ''' </summary>
    Friend Sub New()

    End Sub
    Friend Sub New(ByVal gmesh As IGeometry, ByVal oid As Integer)
        _geom = gmesh
        _featureId = oid
    End Sub

    Friend Property Geometry() As IGeometry
        Get
            Return _geom
        End Get
        Set(ByVal Value As IGeometry)
            _geom = Value

        End Set
    End Property

    Friend Property Id() As Integer
        Get
            Return _featureId
        End Get
        Set(ByVal Value As Integer)
            _featureId = Value

        End Set
    End Property

End Class
End Namespace
