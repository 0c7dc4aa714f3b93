Option Compare Text

''' <summary>
''' Network metadata row (Meta table).
''' </summary>
Public Class cMeta
    Public Property eTipo_Red As enumTipo_Reg
    Public Property nomRed As String
    Public Property bUsaVarp As Boolean
    Public Property ClementToma As Integer
    Public Property dPercentPerdSing As Double
    Public Property spAplica As String
    Public Property bValidat As Boolean = True
    Public Property DeltaN As Double
    Public Property DeltaH As Double
    Public Property PMinH As Double
    Public Property PMinN As Double
    Public Property Vmin As Double
    Public Property Vmax As Double
    Public Property LMinZanja As Double

    ''' <summary>Same values as cProjecte.Tipo_Reg and ModVar.TipoProj (Meta.Tipo_red).</summary>
    Public Enum enumTipo_Reg
        Reg_Demanda = 0
        Reg_Turnos = 1
        Reg_Interior = 2
    End Enum
End Class
