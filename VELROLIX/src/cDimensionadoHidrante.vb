Option Compare Text

''' <summary>
''' Result of sizing one hydrant (cNodos.DimensionaHidrante): its catalogue row and neck, flow,
''' and one entry per outlet.
''' </summary>
Public Class cDimensionadoHidrante
    Public Property lDimesionaTomas As List(Of cDimensionaToma) = New List(Of cDimensionaToma)
    Public Property oTab_Hidrante As cTab_Hidrantes
    Public Property DNCuello As String
    Public Property NTomas As Integer
    Public Property Qls As Double
    Public Property Tipo As String
    Public Property Tipo2 As String
    Public Property Tipo3 As String
    Public Property reduct_P As Double
    Public Property RelPestMinPTarat As Double

    ''' <summary>One outlet of the hydrant: its flow and diameter, the pressures at the hydrant and whether it is placed.</summary>
    Public Class cDimensionaToma
        Public Property IDNode As String
        Public Property Qls As Double
        Public Property DToma As String
        Public Property PDinHID As Double
        Public Property PEstHID As Double
        Public Property bcolocaToma As Boolean
    End Class

End Class
