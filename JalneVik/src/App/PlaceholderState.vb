' Declares an empty class whose only content is an empty wizard-event region.
Imports System.Drawing
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.CatalogUI


Namespace App
Friend Class PlaceholderState

#Region "Wizzard Event"

#End Region


End Class
End Namespace
