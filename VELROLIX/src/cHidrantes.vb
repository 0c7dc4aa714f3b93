Option Compare Text

''' <summary>
''' Hydrant (Hidrantes feature class): its grouping, branch and PK, and the sizing results
''' (neck diameter, outlets, pressures, valves) that HidrantesDimensionar writes back.
''' </summary>
Partial Public Class cHidrantes
    Public Property OBJECTID As Long
    Public Property TAG As String
    Public Property Agrupacio As String
    Public Property ID_ARQUETA As String
    Public Property Red As String
    Public Property Ramal As String
    ''' <summary>
    ''' -1 marks a hydrant with no branch, matching the default GetHidrantes uses for a missing
    ''' IDRamal.
    ''' </summary>
    Public Property idRamal As Integer = -1
    Public Property pK As Double
    Public Property X As Double
    Public Property Y As Double
    Public Property NTomas As Integer
    Public Property NTomas_Col As Integer
    Public Property Obra As String
    Public Property Projecte As String
    Public Property Executat As String
    Public Property contratista As String
    Public Property obs As String
    Public Property sguid As String
    Public Property DNCuello As String
    Public Property DNForzado As String
    Public Property Qls As Double
    Public Property Tipo As String
    Public Property Tipo2 As String
    Public Property Tipo3 As String
    Public Property reduct_P As Double
    Public Property Precio As Double
    ''' <summary>
    ''' GetHidrantes does not read this field, so loaded hydrants hold 0 here.
    ''' </summary>
    Public Property RelPEstMinPTarat As Double
    Public Property PDinamica As Double
    Public Property PEstatica As Double
    Public Property Transd_P As String
    Public Property Alivio_P As String
    Public Property Alivio_P_DN As String
    ''' <summary>
    ''' GetHidrantes does not set it, so loaded hydrants have Nothing until a caller links a network
    ''' node.
    ''' </summary>
    Public Property oNode As cNodos
    ''' <summary>
    ''' Every instance starts with its own empty list, so callers can Add to it without a null
    ''' check.
    ''' </summary>
    Public Property lDimensionaTomas As List(Of cDimensionadoHidrante.cDimensionaToma) = New List(Of cDimensionadoHidrante.cDimensionaToma)

    ''' <summary>
    ''' Used by GetHidrantes for each feature. It leaves m_sGeoPath Nothing, so such an instance
    ''' holds data only.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
