Option Compare Text

Imports System.Linq

' Design flows of the arcs (the parts of CalcularCaudalesDiseno not held by the other files).
Partial Public Class cProjecte

    ''' <summary>Stores the calculator's results of month iMes on the arc (fields and monthly record).</summary>
    Private Sub GuardaCaudalArco(ByVal oArco As cArcos, ByVal oHC As cHydraulicCalculations, ByVal iMes As Integer, ByVal dQDiseny As Double, ByVal bClement As Boolean)
        If oArco.Q_User Is Nothing Then
            oArco.dCaudalDisseny = dQDiseny
        Else
            oArco.dCaudalDisseny = oArco.Q_User.Value
        End If
        oArco.Q_Ac = oHC.dCaudalAcumulado
        oArco.Q_AcEnetAdjust = oHC.dCaudalAcumuladoEnetAdjust
        oArco.Q_Med = oHC.dCaudalMedio
        oArco.Q_Var = oHC.dVariancia
        oArco.U = oHC.U
        oArco.GS = oHC.GS
        oArco.Sup_Ac = oHC.dSupAcumulada
        oArco.inNodesTom = oHC.Ntomas
        If oHC.dSupAcumulada > 0 Then oArco.Q_Sup = oArco.dCaudalDisseny / oHC.dSupAcumulada Else oArco.Q_Sup = 0
        Dim oDat As New DatosClementMensualesArcos
        oDat.iMes = CShort(iMes)
        oDat.dQ_Clement = If(bClement, oHC.dCaudalAcumulado, 0)
        oDat.dQ_Medio = If(bClement, oHC.dCaudalMedio, 0)
        oDat.dQ_Var = If(bClement, oHC.dVariancia, 0)
        oDat.dQ_Ac = oHC.dCaudalAcumulado
        oDat.dQ_AcEnetAdjust = oHC.dCaudalAcumuladoEnetAdjust
        oDat.dQ_Disseny = dQDiseny
        oDat.Sup_Ac = oHC.dSupAcumulada
        oDat.NTomas = oHC.Ntomas
        oArco.lParamClementMensuals.RemoveAll(Function(w) w.iMes = iMes)
        oArco.lParamClementMensuals.Add(oDat)
    End Sub

    ''' <summary>
    ''' Design flow of one arc from the outlets (TOM) below it, in month iMes: in turns
    ''' (Reg_Turnos) the largest flow of any one turn with all its outlets open; on demand the
    ''' Clement flow of the outlets' opening probabilities (which CalcularProbabilitatAbertura
    ''' computes first). oHC holds the outlets when given; otherwise they are taken below the arc.
    ''' </summary>
    Public Sub CalcularCaudalDisenyToma2(ByVal oArco As cArcos, ByVal oHC As cHydraulicCalculations, ByVal TipoReg As Tipo_Reg, ByVal iMes As Integer)
        If oHC Is Nothing Then
            oHC = New cHydraulicCalculations(lGarantiaSuministres, Nothing, lTab_VariacionP)
        End If
        oHC.lNodos = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM")
        oHC.lNodosRED = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "RED")
        oHC.sRed = oArco.RED
        If TipoReg = Tipo_Reg.Reg_Turnos Then
            Dim dQMax As Double = 0
            Dim lTurnos As List(Of Integer) = oHC.lNodos.Select(Function(w) w.TURNO).Distinct.ToList
            For Each iTurno As Integer In lTurnos
                oHC.Calcula2(oArco, iMes, iTurno)
                dQMax = Math.Max(dQMax, oHC.dCaudalAcumulado)
            Next
            oArco.Q_Turn = dQMax
            oHC.CalcularCaudalAcumulado(CShort(iMes), -1)
            GuardaCaudalArco(oArco, oHC, iMes, dQMax, False)
        Else
            oHC.CalcularCaudalAcumulado(CShort(iMes), -1)
            GuardaCaudalArco(oArco, oHC, iMes, oHC.dCaudalAcumulado, True)
        End If
        If iMes = 0 Then oArco.iMes = 0
    End Sub

    ''' <summary>Design flow from the outlets of each arc of lArcs (branch and tertiary arcs) in month iMes.</summary>
    Public Sub CalcularCaudalDisenyToma(ByVal TipoReg As Tipo_Reg, ByVal lArcs As List(Of cArcos), ByVal iMes As Short, ByVal bMuestraProgreso As Boolean, ByVal bCalculaQEnetAdjust As Boolean)
        Dim oHC As New cHydraulicCalculations(lGarantiaSuministres, Nothing, lTab_VariacionP)
        For Each oArco As cArcos In lArcs.FindAll(Function(w) w.TIPUS <> "M")
            CalcularCaudalDisenyToma2(oArco, oHC, TipoReg, iMes)
        Next
    End Sub

    ''' <summary>
    ''' Design flow of one arc from the hydrants (HID) below it, in month iMes (turn iTurno, -1 for
    ''' every turn): Clement on the hydrants' flows and opening probabilities.
    ''' </summary>
    Public Sub CalcularCaudalDisenyHidAux2(ByVal oArco As cArcos, ByVal iMes As Short, ByVal iTurno As Integer, ByVal bCalculaQEnetAdjust As Boolean)
        Dim oHC As New cHydraulicCalculations(lGarantiaSuministres, Nothing, lTab_VariacionP)
        oHC.lNodos = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "HID")
        If oArco.lNodesArc(1) IsNot Nothing AndAlso oArco.lNodesArc(1).TIPUS = "HID" AndAlso Not oHC.lNodos.Contains(oArco.lNodesArc(1)) Then oHC.lNodos.Insert(0, oArco.lNodesArc(1))
        oHC.lNodosRED = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "RED")
        oHC.sRed = oArco.RED
        oHC.CalcularCaudalAcumulado(iMes, CShort(iTurno))
        GuardaCaudalArco(oArco, oHC, iMes, oHC.dCaudalAcumulado, True)
    End Sub

    ''' <summary>Design flow from the hydrants of each non-tertiary arc of lArcs.</summary>
    Public Sub CalcularCaudalDisenyHidAux(ByVal lArcs As List(Of cArcos), ByVal iMes As Short, ByVal iTurno As Short, ByVal bCalculaQEnetAdjust As Boolean)
        For Each oArco As cArcos In lArcs.FindAll(Function(w) w.TIPUS <> "T" And w.TIPUS <> "M")
            CalcularCaudalDisenyHidAux2(oArco, iMes, iTurno, bCalculaQEnetAdjust)
        Next
    End Sub

    ''' <summary>
    ''' Design flow of an on-farm (interior) network arc: every emitter and outlet below it open,
    ''' the sum of their nominal flows, the same in every month.
    ''' </summary>
    Public Sub Calcular2_ArcoQDisenoRI(ByVal oArco As cArcos)
        Dim dQ As Double = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM" Or w.TIPUS = "EMI" Or w.TIPUS = "GOT").Sum(Function(w) w.Qn)
        If oArco.Q_User Is Nothing Then oArco.dCaudalDisseny = dQ Else oArco.dCaudalDisseny = oArco.Q_User.Value
        oArco.Q_Ac = dQ
        oArco.inNodesTom = oArco.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM").Count
        ' The same flow in every month (0 and 1 to 12), each record at its month's index as its readers take it.
        oArco.lParamClementMensuals.Clear()
        For iMes As Short = 0 To 12
            oArco.lParamClementMensuals.Add(New DatosClementMensualesArcos With {.iMes = iMes, .dQ_Ac = dQ, .dQ_Disseny = dQ, .NTomas = oArco.inNodesTom})
        Next
    End Sub

    Public Sub CalcularCaudalDisenyRI(ByVal lArcs As List(Of cArcos))
        For Each oArco As cArcos In lArcs
            Calcular2_ArcoQDisenoRI(oArco)
        Next
    End Sub

End Class
