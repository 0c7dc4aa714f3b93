Option Compare Text

''' <summary>
''' Result of sizing one hydrant.
''' </summary>
Public Class cDimensionadoHidrante
    Public Property lDimesionaTomas As List(Of Object) = New List(Of Object)
    Public Property oTab_Hidrante As cTab_Hidrantes
    Public Property DNCuello As String
    Public Property NTomas As Integer
    Public Property Qls As Double
    Public Property Tipo As String
    Public Property Tipo2 As String
    Public Property Tipo3 As String
    Public Property reduct_P As Double
    Public Property RelPestMinPTarat As Double

End Class
