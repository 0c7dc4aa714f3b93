Option Compare Text

''' <summary>
''' Accumulated-flow calculation (Clement) for one arc.
''' </summary>
Public Class cHydraulicCalculations
    Public Property dCaudalAcumulado As Double
    Public Property dSupAcumulada As Double
    Public Property Ntomas As Double
    Public Property dCaudalMedio As Double
    Public Property dVariancia As Double
    Public Property U As Double
    Public Property GS As Double
    Public Property dCaudalAcumuladoEnetAdjust As Double
    Public Property lNodos As List(Of cNodos) = New List(Of cNodos)
    Public Property dCaudalSuperficie As Double
    Public Property lNodosRED As List(Of cNodos) = New List(Of cNodos)
    Public Property lNodosToma As List(Of cNodos) = New List(Of cNodos)

End Class
