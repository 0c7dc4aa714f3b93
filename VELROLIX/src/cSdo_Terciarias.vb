' Extends cSDO_Ejes_ZM with an ArcGIS point, a Double pk and three text attributes.
Imports ESRI.ArcGIS.Geometry
Public Class cSdo_Terciarias
    Inherits cSDO_Ejes_ZM

    Public Property ptPPi As IPoint
    Public Property pk As Double
    Public Property tub_Material As String
    Public Property explotacio As String
    Public Property rega As String

End Class
