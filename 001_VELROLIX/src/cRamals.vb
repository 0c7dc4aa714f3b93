Option Compare Text

''' <summary>
''' A branch: the arcs sharing one branch id.
''' </summary>
Public Class cRamals
    Public Property lArcos As List(Of cArcos) = New List(Of cArcos)

End Class
