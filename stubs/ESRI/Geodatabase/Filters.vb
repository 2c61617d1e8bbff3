' Stand-in for the host's query and spatial filters (ESRI.ArcGIS.Geodatabase QueryFilter, SpatialFilter) and its query definition (made by ProgId).
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A where clause.</summary>
    Public Class QueryFilter
        Implements IQueryFilter2
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
    End Class
    Public Class QueryFilterClass : Inherits QueryFilter
    End Class

    ''' <summary>A query filter that also keeps rows whose shape relates to a geometry.</summary>
    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property SpatialRel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
    End Class
    Public Class SpatialFilterClass : Inherits SpatialFilter
    End Class

    ''' <summary>A query definition, made by its ProgId; the one tool that makes it calls none of its members.</summary>
    <Runtime.InteropServices.ProgId("esriGeoDatabase.QueryDefinition")>
    Public Class QueryDefinition
    End Class

End Namespace
