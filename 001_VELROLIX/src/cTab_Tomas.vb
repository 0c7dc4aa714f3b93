Option Compare Text

''' <summary>
''' Outlet catalogue (TAB_Tomas).
''' </summary>
Public Class cTab_Tomas
    Public Property DToma As String

End Class
