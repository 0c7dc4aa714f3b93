' Stand-in for the host library's file data sources (ESRI.ArcGIS.DataSourcesFile): the add-in imports the namespace
' but uses none of its types.
Namespace ESRI.ArcGIS.DataSourcesFile
End Namespace
