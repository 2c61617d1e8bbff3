' Stand-in for the host's ESRI.ArcGIS.Location (geocoding). No package serves it: the files import the namespace and use none
' of its types; reverse geocoding runs on the project's own data (a point layer of addresses, OutputBuilder.ReverseGeocodeWin).
Namespace ESRI.ArcGIS.Location
End Namespace
