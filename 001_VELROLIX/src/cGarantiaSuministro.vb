Option Compare Text

''' <summary>
''' Supply guarantee row (probability of meeting demand).
''' </summary>
Public Class cGarantiaSuministro


End Class
