Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ADF

Imports JalneVik

Namespace App
Module AppContext


    ''' <summary>
    ''' This is shared state, visible to every module in the App namespace.
    ''' </summary>
    Public MxApplication As IMxApplication
    ''' <summary>
    ''' One command form is created when the module is first used and is reused afterwards.
    ''' </summary>
    Public GeoWizardCommand As New frmETGWCommand

    ''' <summary>
    ''' Holds the naming, location and existence flags for one output class.
    ''' </summary>
    Friend Structure DatasetNameInfo
        Dim className As String
        Dim baseName As String
        Dim fullName As String
        Dim locationPath As String
        Dim locationCategory As String
        Dim locationWritable As Boolean
        Dim classExists As Boolean
        Dim classReplace As Boolean
        Dim classValid As Boolean
    End Structure
    Friend Structure WorkspaceInfo
        Dim wsName As String
        Dim wsCategory As String
        Dim wsValid As Boolean
    End Structure

End Module
End Namespace 'App
