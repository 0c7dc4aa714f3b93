Option Compare Text

''' <summary>
''' Hydrant (Hidrantes feature class).
''' </summary>
Public Class cHidrantes
    Public Property TAG As String
    Public Property Agrupacio As String
    Public Property idRamal As Integer
    Public Property pK As Double
    Public Property Ramal As String
    Public Property NTomas As Integer
    Public Property Obra As String
    Public Property DNCuello As String
    Public Property NTomas_Col As Integer
    Public Property contratista As String

End Class
