Option Compare Text

''' <summary>
''' Height point of a plot.
''' </summary>
Public Class cPuntosZ
    Public Property ID_PAR As String
    Public Property RED As String
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double

End Class
