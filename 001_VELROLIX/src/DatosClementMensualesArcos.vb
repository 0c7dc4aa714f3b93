Option Compare Text

''' <summary>
''' Monthly design-flow results of an arc.
''' </summary>
Public Class DatosClementMensualesArcos
    Public Property iMes As Short
    Public Property dQ_Clement As Double
    Public Property dQ_Medio As Double
    Public Property dQ_Var As Double
    Public Property dQ_Ac As Double
    Public Property dQ_AcEnetAdjust As Double
    Public Property dQ_Disseny As Double
    Public Property Sup_Ac As Double
    Public Property NTomas As Integer

End Class
