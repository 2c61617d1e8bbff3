' Bundles a name, an ArcGIS point and a numeric position into one mutable record, where each
' property reads and writes its protected field directly, without validation.
Namespace JalneVik
Public Class ButPoint
    Protected _name As String
    Protected _point As ESRI.ArcGIS.Geometry.IPoint
    Protected _pos As Double

    ''' <summary>
    ''' With no arguments, the name and point stay Nothing and the position stays 0 until their
    ''' properties are set.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal point As ESRI.ArcGIS.Geometry.IPoint, ByVal pos As Double)
        _name = name
        _point = point
        _pos = pos
    End Sub

    Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
    Property point() As ESRI.ArcGIS.Geometry.IPoint
        Get
            Return _point
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Geometry.IPoint)
            _point = Value
        End Set
    End Property
    Property Position() As Double
        Get
            Return _pos
        End Get
        Set(ByVal Value As Double)
            _pos = Value
        End Set
    End Property
End Class
End Namespace
