Option Compare Text

''' <summary>
''' Emitter catalogue (TAB_Emisores).
''' </summary>
Public Class cTab_Emisores


End Class
