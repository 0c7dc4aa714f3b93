' Holds one record's attribute values together with an ArcGIS geometry, as plain settable
' properties with no logic or validation of its own.
Imports ESRI.ArcGIS.Geometry

Public Class cSDO_Acometidas
    ''' <summary>
    ''' Typed as the general IGeometry interface, so any ArcGIS geometry type can be assigned.
    ''' </summary>
    Public Property Shape As IGeometry
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property Ramal_explotacio As String
    Public Property clave_obra As String
    Public Property red As String
    Public Property pk As Double
    Public Property tub_Material As String
    Public Property agrupacio As String
    Public Property publicar As String
    Public Property contratista As String
    Public Property projecte As String
    Public Property obra As String

End Class
