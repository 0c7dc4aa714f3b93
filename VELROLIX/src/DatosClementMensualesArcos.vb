Option Compare Text

''' <summary>
''' Design-flow results of an arc (or a node) for one month iMes (0: the design month).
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
    ''' <summary>The accumulated flow adjusted for the simulation (dQ_AcEnetAdjust under the name the simulation reads).</summary>
    Public Property dQEnetAdjust As Double
        Get
            Return dQ_AcEnetAdjust
        End Get
        Set(value As Double)
            dQ_AcEnetAdjust = value
        End Set
    End Property

End Class
