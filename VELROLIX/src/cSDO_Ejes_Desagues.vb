''' <summary>
''' Adds pk, tub_Material and tag to every inherited cSDO_Ejes_ZM member, with no logic.
''' </summary>
Public Class cSDO_Ejes_Desagues
    Inherits VELROLIX.cSDO_Ejes_ZM

    Public Property pk As Double
    Public Property tub_Material As String
    Public Property tag As String

End Class
