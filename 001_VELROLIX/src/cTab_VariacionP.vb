Option Compare Text

''' <summary>
''' Pressure variation table (TAB_VariacionP).
''' </summary>
Public Class cTab_VariacionP


End Class
