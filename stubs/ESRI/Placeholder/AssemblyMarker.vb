' Stand-in for the host's API: the namespaces ESRI.ArcGIS.* that the extension imports.
Namespace ESRI.ArcGIS
End Namespace
