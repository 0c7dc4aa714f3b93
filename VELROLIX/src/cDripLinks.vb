Option Compare Text

''' <summary>
''' Lateral link written to the simulation file.
''' </summary>
Public Class cDripLinks
    Public Property Label As String
    Public Property Node1 As String
    Public Property Node2 As String
    Public Property Length As String
    Public Property Diameter As String
    Public Property Roughness As String
    Public Property MinorLoss As String

End Class
