Option Compare Text

''' <summary>
''' Special fitting placed on a branch (for profiles).
''' </summary>
Public Class cPiezasEspeciales
    Public Property Pk As Double
    Public Property sLabelPerfil As String
    Public Property sIDNode As String
    Public Property sIDArc As String
    Public Property iRamal As Integer
    Public Property sTipoPE As String
    Public Property plotInPerfil As Boolean

End Class
