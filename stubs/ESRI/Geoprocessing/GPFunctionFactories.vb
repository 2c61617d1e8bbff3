' Stand-in for the host's component category of geoprocessing function factories (ESRI.ArcGIS.ADF.CATIDs).
Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>The category of the geoprocessing function factories.</summary>
    Public NotInheritable Class GPFunctionFactories
        Inherits ComponentCategory(Of GPFunctionFactories)

    End Class

End Namespace
