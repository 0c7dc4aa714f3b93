Option Compare Text

''' <summary>
''' Emitter node written to the simulation file.
''' </summary>
Public Class cDrips
    Public Property DemNom As Integer
    Public Property Label As String
    Public Property Pattern As String
    Public Property Z As String
    Public Property X As Double
    Public Property Y As Double

End Class
