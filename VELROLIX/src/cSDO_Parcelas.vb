' Holds one parcel record as auto-implemented properties: an ArcGIS geometry in Shape plus string
' and numeric attributes. It has no logic of its own, so callers set and read every property
' directly.
Imports ESRI.ArcGIS.Geometry
Public Class cSDO_Parcelas

    Public Property Shape() As IGeometry
    Public Property IDRamal() As Integer

    Public Property Ramal() As String
    Public Property Clave_obra() As String
    Public Property red() As String
    Public Property Agrupacion() As String
    Public Property Explotacion() As String

    Public Property area_neta() As Double

    ''' <summary>
    ''' SIT_ID is a Long, unlike the Integer IDRamal, so it can hold values beyond the Integer
    ''' range.
    ''' </summary>
    Public Property SIT_ID() As Long
    Public Property SIT_Link() As String
    Public Property SIT_Nom() As String
    Public Property SIT_Tel() As String

    Public Property SIT_Rega() As String

    Public Property publicar() As String

    Public Property pk() As Double


    Public Property Clave_aux() As String
    Public Property contratista() As String
    Public Property Projecte() As String
    Public Property Obra() As String

End Class
