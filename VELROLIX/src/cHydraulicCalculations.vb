Option Compare Text

Imports System.Linq

''' <summary>
''' Accumulated design flow of a set of outlets (Clement's first formula): the mean flow
''' sum(p*q) plus U times the standard deviation sqrt(sum(p*(1-p)*q^2)), where p is each
''' outlet's opening probability in the month and q its nominal flow; never more than all outlets
''' open. RED nodes add their flow as it is. In turns (iTurno &lt;&gt; -1) only the outlets of that turn
''' count, all open.
''' </summary>
Public Class cHydraulicCalculations

    Public Property dCaudalAcumulado As Double
    Public Property dCaudalAcumuladoEnetAdjust As Double
    Public Property dSupAcumulada As Double
    Public Property dCaudalSuperficie As Double
    Public Property Ntomas As Integer
    Public Property dCaudalMedio As Double
    Public Property dVariancia As Double
    Public Property U As Double = 1.645
    Public Property GS As Double = 95
    Public Property sRed As String
    ''' <summary>Demand points: hydrants or outlets, as the caller chooses.</summary>
    Public Property lNodos As List(Of cNodos) = New List(Of cNodos)
    Public Property lNodosRED As List(Of cNodos) = New List(Of cNodos)
    Public Property lNodosToma As List(Of cNodos) = New List(Of cNodos)

    Private m_lVariacionP As List(Of cTab_VariacionP)

    Public Sub New(ByVal lGarantias As List(Of cGarantiaSuministro), ByVal lNodes As List(Of cNodos), ByVal lVariacionP As List(Of cTab_VariacionP))
        If lGarantias IsNot Nothing AndAlso lGarantias.Count > 0 Then
            U = lGarantias(0).U
            GS = lGarantias(0).GS
        End If
        If lNodes IsNot Nothing Then
            lNodos.AddRange(lNodes.FindAll(Function(w) w.TIPUS = "TOM"))
            lNodosToma.AddRange(lNodos)
            lNodosRED.AddRange(lNodes.FindAll(Function(w) w.TIPUS = "RED"))
        End If
        m_lVariacionP = lVariacionP
    End Sub

    Private Shared Function QNominal(ByVal oNode As cNodos) As Double
        If oNode.TIPUS = "HID" Then Return oNode.QnHid
        Return oNode.Qn
    End Function

    Private Function FactorP(ByVal n As Integer) As Double
        If m_lVariacionP Is Nothing Then Return 1
        Dim o As cTab_VariacionP = m_lVariacionP.Find(Function(w) n >= w.NTomasMin And n <= w.NTomasMax)
        If o Is Nothing Then Return 1
        Return o.Factor
    End Function

    ''' <summary>Clement flow of lNodos (and lNodosRED) in month iMes and turn iTurno (-1: every turn).</summary>
    Public Sub CalcularCaudalAcumulado(ByVal iMes As Short, ByVal iTurno As Short)
        Dim lDem As List(Of cNodos) = lNodos.FindAll(Function(w) QNominal(w) > 0 And w.EN_STATUS <> -1)
        If iTurno <> -1 Then lDem = lDem.FindAll(Function(w) w.TURNO = iTurno)
        Ntomas = lDem.Count
        Dim dF As Double = FactorP(Ntomas)
        Dim dMed As Double = 0, dVar As Double = 0, dMax As Double = 0
        For Each oNd As cNodos In lDem
            Dim q As Double = QNominal(oNd)
            Dim p As Double
            If iTurno <> -1 Then p = 1 Else p = Math.Min(1, oNd.dProbAbertura * dF)
            dMed += p * q
            dVar += p * (1 - p) * q * q
            dMax += q
        Next
        Dim dRed As Double = lNodosRED.Sum(Function(w) w.Q_user)
        dCaudalMedio = dMed
        dVariancia = dVar
        dCaudalAcumulado = Math.Min(dMax, dMed + U * Math.Sqrt(dVar)) + dRed
        dCaudalAcumuladoEnetAdjust = dCaudalAcumulado
        CalcularSuperficieAcumulada()
    End Sub

    ''' <summary>Area (m2) served by lNodos, and the flow per area.</summary>
    Public Sub CalcularSuperficieAcumulada()
        dSupAcumulada = lNodos.Sum(Function(w) w.dSuperficieDominada)
        If dSupAcumulada > 0 Then dCaudalSuperficie = dCaudalAcumulado / dSupAcumulada Else dCaudalSuperficie = 0
    End Sub

    ''' <summary>The flow of the outlets below oArco in month iMes and turn iTurno.</summary>
    Public Sub Calcula(ByVal oArco As cArcos, ByVal iMes As Integer, ByVal iTurno As Integer, ByVal bHid As Boolean)
        lNodos = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = If(bHid, "HID", "TOM"))
        lNodosRED = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "RED")
        lNodosToma = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM")
        sRed = oArco.RED
        CalcularCaudalAcumulado(CShort(iMes), CShort(iTurno))
    End Sub

    ''' <summary>As Calcula, on the demand points the caller has already put in lNodos.</summary>
    Public Sub Calcula2(ByVal oArco As cArcos, ByVal iMes As Integer, ByVal iTurno As Integer)
        CalcularCaudalAcumulado(CShort(iMes), CShort(iTurno))
    End Sub

End Class
