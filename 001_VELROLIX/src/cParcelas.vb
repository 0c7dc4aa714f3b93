Option Compare Text

''' <summary>
''' Plot (Parcelas feature class).
''' </summary>
Public Class cParcelas
    Public Property AGRUPACIO As String
    Public Property ID_ARQUETA As String
    Public Property ID_HID As Integer
    Public Property RED As String
    Public Property EXPLOTACIO As String
    Public Property projecte As String
    Public Property obra As String
    Public Property NPARCELA As String
    Public Property ExplotacioColgant As String
    Public Property oPatroReg As cPatronesReg
    Public Property ID_PAR As String
    Public Property lNodosEmi As List(Of cNodos) = New List(Of cNodos)
    Public Property lWarnigsMessages As List(Of String) = New List(Of String)
    Public Property SIT_ID As String
    Public Property SIT_Link As String
    Public Property SIT_Nom As String
    Public Property SIT_rega As String
    Public Property SIT_Tel As String

End Class
