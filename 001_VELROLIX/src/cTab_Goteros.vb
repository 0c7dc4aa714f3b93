Option Compare Text

''' <summary>
''' Emitter (dripper) catalogue (TAB_Goteros).
''' </summary>
Public Class cTab_Goteros
    Public Property vsql As SQLManager
    Public Property OBJECTID As Integer
    Public Property ID As Integer

End Class
