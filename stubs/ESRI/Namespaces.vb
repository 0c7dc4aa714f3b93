' Stand-in for the desktop GIS host's object library: namespaces that the add-in imports but from which it uses no type.
Namespace ESRI.ArcGIS.Editor
End Namespace
