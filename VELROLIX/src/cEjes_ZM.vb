' Holds one untyped property, geome, which defaults to Object.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI


Public Class cEjes_ZM
    Public Property geome
End Class
