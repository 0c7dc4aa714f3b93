' Holds one point record as auto-implemented properties: an ArcGIS geometry plus attributes. It
' adds no logic, and it shares several property names with the parcel record without any code
' linking the two.
Imports ESRI.ArcGIS.Geometry
Public Class cSdo_PK

    Public Property sGeoPath() As String
    Public Property IDRamal() As Integer

    Public Property Ramal() As String
    Public Property clave_obra() As String
    Public Property red() As String
    Public Property pk() As Double

    Public Property Shape() As IGeometry
    Public Property Tipus() As String
    Public Property label() As String
    Public Property publicar() As String


    Public Property contratista() As String
    Public Property Projecte() As String
    Public Property Obra() As String

End Class
