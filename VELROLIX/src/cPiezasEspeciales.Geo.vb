Option Compare Text

Imports ESRI.ArcGIS.Geometry

' The point of the fitting on the profile (host geometry).
Partial Public Class cPiezasEspeciales
    Public Property oPuntoAplicacion As IPoint
End Class
