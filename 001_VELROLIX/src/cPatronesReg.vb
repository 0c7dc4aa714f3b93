Option Compare Text

''' <summary>
''' Irrigation pattern (TAB_PatronesReg).
''' </summary>
Public Class cPatronesReg
    Public Property PercPerdPar As Double
    Public Property PEmisor As Double
    Public Property HEmisor As Double
    Public Property PerdFiltroCP As Double
    Public Property PerdVHV As Double
    Public Property HReserva As Double
    Public Property PerdFiltro As Double
    Public Property ErrTopo As Double
    Public Property ID_DOT As Integer
    Public Property QCoberturaTotal As Double
    Public Property GetPatronHFija As Double
    Public Property oDotacio As cDotaciones
    Public Property ID_REG As Integer
    Public Property tipo As String
    Public Property ID_HID As Integer
    Public Property IncArea As Double

End Class
