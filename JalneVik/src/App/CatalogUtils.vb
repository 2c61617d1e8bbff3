' Refreshes the catalog's view of the workspace at sPath through the geoprocessing data-element
' utilities, and ignores any error this raises.
Namespace App
Module CatalogUtils

    Public Sub ET_RefreshCatalog(ByVal sPath As String)
        Try
            Dim pGPUtilities As ESRI.ArcGIS.Geoprocessing.IDEUtilities
            Dim pBrowseOptions As ESRI.ArcGIS.Geodatabase.IDEBrowseOptions
            Dim pDataElement As ESRI.ArcGIS.Geodatabase.IDataElement
            Dim pGPDataType As ESRI.ArcGIS.Geodatabase.IGPDataType

            pGPUtilities = New ESRI.ArcGIS.Geoprocessing.DEUtilitiesClass
            pBrowseOptions = New ESRI.ArcGIS.Geodatabase.DEBrowseOptionsClass
            pGPDataType = New ESRI.ArcGIS.Geodatabase.DEWorkspaceTypeClass

            ' RefreshCatalog takes a data element rather than a path, so sPath is first made into
            ' one, typed as a workspace, with default browse options.
            pDataElement = pGPUtilities.MakeDataElement(sPath, pBrowseOptions, pGPDataType)
            pGPUtilities.RefreshCatalog(pDataElement)
        Catch
        End Try
    End Sub

End Module
End Namespace
