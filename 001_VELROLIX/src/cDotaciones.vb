Option Compare Text

''' <summary>
''' Monthly water allocation (TAB_Dotaciones).
''' </summary>
Public Class cDotaciones
    Public Property ID_HID As Integer
    Public Property M1 As Double
    Public Property M2 As Double
    Public Property M3 As Double
    Public Property M4 As Double
    Public Property M5 As Double
    Public Property M6 As Double
    Public Property M7 As Double
    Public Property M8 As Double
    Public Property M9 As Double
    Public Property M10 As Double
    Public Property M11 As Double
    Public Property M12 As Double

End Class
