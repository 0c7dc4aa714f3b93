Option Compare Text

''' <summary>
''' Thrust-block catalogue (TAB_Macizos).
''' </summary>
Public Class cTab_Macizos
    Public Property VolMax As Double
    Public Property VolMin As Double
    Public Property Tipo As String

End Class
