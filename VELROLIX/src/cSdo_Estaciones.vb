''' <summary>
''' Holds one record's values as auto-implemented properties with no logic, validation or defaults
''' beyond the type defaults, so callers fill and read each field directly.
''' </summary>
Public Class cSdo_Estaciones
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property Ramal_explotacio As String
    Public Property clave_obra As String
    Public Property red As String
    Public Property IDFuncion As String
    Public Property pk As Double
    ''' <summary>
    ''' An ArcGIS geometry reference that stays Nothing until assigned.
    ''' </summary>
    Public Property shape As ESRI.ArcGIS.Geometry.Point
    Public Property publicar As String
    Public Property tag As String
    Public Property tag_obra As String
    ''' <summary>
    ''' Int16 limits this to 32767.
    ''' </summary>
    Public Property NEquips As Int16
    Public Property obs As String
    Public Property ID As Int32
    Public Property sguidestacio As String
    Public Property contratista As String
    Public Property projecte As String
    Public Property executat As String
    Public Property obra As String
End Class
