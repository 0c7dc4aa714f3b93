' Holds a record's attributes and ArcGIS geometry as plain auto-properties, with no behaviour of
' its own; cSDO_Ejes_Desagues inherits all of them.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports System.Windows.Forms

Public Class cSDO_Ejes_ZM
    Public Property sGeoPath As String
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property Ramal_explotacio As String
    Public Property Clave_obra As String
    Public Property red As String
    Public Property Shape_Length As Double
    Public Property Shape As IGeometry
    Public Property OID As Integer
    ''' <summary>
    ''' A public field rather than a property, so code that enumerates only properties will not see
    ''' it.
    ''' </summary>
    Public pkIniRamal As Double
    Public Property publicar As String
    ''' <summary>
    ''' Typed Object, unlike the String contratista in cSDO_Acometidas, so any value can be stored.
    ''' </summary>
    Public Property contratista As Object
    Public Property projecte As String
    Public Property obra As String

End Class
