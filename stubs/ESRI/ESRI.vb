' Stand-in for the host's API: the namespaces ESRI.ArcGIS.* that the extension imports (README.md, stubs/).
Namespace ESRI.ArcGIS
End Namespace
