Option Compare Text

''' <summary>
''' Network validator: collects the warnings of arcs, nodes and plots.
''' </summary>
Public Class cValidador
    Public Property bValidat As Boolean = True
    Public Property lArcosWarnings As List(Of cArcos) = New List(Of cArcos)

End Class
