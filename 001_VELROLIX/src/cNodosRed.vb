Option Compare Text

''' <summary>
''' Link between a network-feeding node and its pattern (TAB_NodosRed).
''' </summary>
Public Class cNodosRed
    Public Property oPatroReg As cPatronesReg
    Public Property Q As Double
    Public Property IDNode As String
    Public Property lResNodesRelacionat As List(Of cNodos) = New List(Of cNodos)

End Class
