Option Compare Text

''' <summary>
''' Pipe catalogue row (TAB_Tuberias).
''' </summary>
Public Class cTuberias
    Public Property Referencia As String
    Public Property Coste As Double
    Public Property PMaxima As Double
    Public Property C_HW As Double

End Class
