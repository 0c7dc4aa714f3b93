Option Compare Text

''' <summary>
''' Hydrant catalogue (TAB_Hidrantes).
''' </summary>
Public Class cTab_Hidrantes
    Public Property sDNCuello As String

End Class
