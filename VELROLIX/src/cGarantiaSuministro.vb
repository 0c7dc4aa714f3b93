Option Compare Text

''' <summary>Supply guarantee: the probability GS (%) that the design flow is not exceeded, and its normal variable U.</summary>
Public Class cGarantiaSuministro
    Public Property GS As Double = 95
    Public Property U As Double = 1.645

    Public Sub New()

    End Sub

    Public Sub New(ByVal dGS As Double, ByVal dU As Double)
        GS = dGS
        U = dU
    End Sub
End Class
