' Stand-in for the host's component category of geoprocessing function factories (ESRI.ArcGIS.ADF.CATIDs).
Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>The category of the geoprocessing function factories.</summary>
    Public NotInheritable Class GPFunctionFactories
        Inherits ComponentCategory
        Public Shared Sub Register(regKey As String)
            Add(NameOf(GPFunctionFactories), regKey)
        End Sub
        Public Shared Sub Unregister(regKey As String)
            Remove(NameOf(GPFunctionFactories), regKey)
        End Sub
    End Class

End Namespace
