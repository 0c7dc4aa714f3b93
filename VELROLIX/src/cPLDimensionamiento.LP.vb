Option Compare Text

' The LP model of cPLDimensionamiento over lp_solve: it needs only the nodes below the source
' and the candidate pipes of their arcs (cArcos.PL_lTuberiasCandidatas).
Partial Public Class cPLDimensionamiento

    ''' <summary>Node types that get a pressure row in the model (demand nodes).</summary>
    Private Shared ReadOnly s_TiposConPresion As String() = {"TOM", "HID", "EMI", "RED"}

    ''' <summary>The lp_solve model (lprec); IntPtr.Zero before creaLPMat.</summary>
    Public Property ilpHandler As IntPtr
    ''' <summary>Cost of the last solve (the objective).</summary>
    Public Property dObjectiveValue As Double
    ''' <summary>IDNode: row of its pressure constraint (lp_solve rows count from 1).</summary>
    Public Property DicIDNodeRow As Dictionary(Of Object, Object)
    ''' <summary>Show the alerts of the checks in message boxes.</summary>
    Public Property booShowMsgAlertas As Boolean = True

    ''' <summary>Arcs of the model in column order, with the candidate pipe of each column.</summary>
    Private m_lColArcos As List(Of cArcos)
    Private m_lColTuberias As List(Of cTuberias)

    ''' <summary>Head (m) the source gives: its Z plus PL_SourceHead, or plus PMin when that is not set.</summary>
    Private Function CabeceraFuente(ByVal oResNode As cNodos) As Double
        If oResNode.PL_SourceHead.HasValue Then Return oResNode.Z + oResNode.PL_SourceHead.Value
        Return oResNode.Z + oResNode.PMin
    End Function

    ''' <summary>Design flow of an arc in m3/s (dCaudalDisseny is in l/s).</summary>
    Private Function CaudalArco(ByVal oArco As cArcos) As Double
        Return oArco.dCaudalDisseny / 1000
    End Function

    ''' <summary>
    ''' Head loss per km of arc oArco with pipe oTub. The roughness is the pipe's Rugosidad (H-W C,
    ''' D-W mm, as in the network file), else C_HW (150) for H-W, else the formula's default.
    ''' </summary>
    Private Function PerdidaKm(ByVal oArco As cArcos, ByVal oTub As cTuberias) As Double
        Dim dRug As Double = -1
        If oTub.Rugosidad > 0 Then
            dRug = oTub.Rugosidad
        ElseIf UCase(ModOptimizacion.g_sHeadLossFormula) = "H-W" And oTub.C_HW > 0 Then
            dRug = oTub.C_HW
        End If
        Return ModOptimizacion.GetdH(CaudalArco(oArco), oTub.DInt, ModOptimizacion.LONGITUD_UNIDAD_LP, 1, dRug)
    End Function

    ''' <summary>The arcs from the source down to oNodo (its parent arc first).</summary>
    Private Function CaminoArcos(ByVal oNodo As cNodos, ByVal oResNode As cNodos) As List(Of cArcos)
        Dim l As New List(Of cArcos)
        Dim oActual As cNodos = oNodo
        Do While oActual IsNot Nothing AndAlso oActual IsNot oResNode AndAlso oActual.oArcPare IsNot Nothing
            If l.Contains(oActual.oArcPare) Then Exit Do
            l.Add(oActual.oArcPare)
            oActual = oActual.oArcPare.lNodesArc(0)
        Loop
        Return l
    End Function

    Private Function TieneFilaPresion(ByVal oNodo As cNodos) As Boolean
        Return Array.IndexOf(s_TiposConPresion, UCase(oNodo.TIPUS)) >= 0 Or oNodo.PL_PMin > 0
    End Function

    ''' <summary>
    ''' For every demand node below oResNode, the largest set-point the source can give it with the
    ''' widest candidate pipes (PL_MaxAllowedPmin: source head less its Z and the least head loss
    ''' down its path) and the margin over its set-point PL_PMin (PL_MargePresioPmin). Nodes with a
    ''' negative margin are reported when bShowMsg or booShowMsgAlertas.
    ''' </summary>
    Public Sub VerificaCargaDisponible(ByVal oResNode As cNodos, ByVal bShowMsg As Boolean)
        Dim dH As Double = CabeceraFuente(oResNode)
        Dim lFaltan As New List(Of String)
        For Each oNodo As cNodos In oResNode.lNodosAvall
            If Not TieneFilaPresion(oNodo) Then Continue For
            Dim dPerdMin As Double = 0
            For Each oArco As cArcos In CaminoArcos(oNodo, oResNode)
                If oArco.PL_lTuberiasCandidatas.Count = 0 Then Continue For
                dPerdMin += oArco.PL_lTuberiasCandidatas.Min(Function(t) PerdidaKm(oArco, t)) * oArco.dLongitud / ModOptimizacion.LONGITUD_UNIDAD_LP
            Next
            oNodo.PL_MaxAllowedPmin = dH - oNodo.Z - dPerdMin
            oNodo.PL_MargePresioPmin = oNodo.PL_MaxAllowedPmin - oNodo.PL_PMin
            If oNodo.PL_MargePresioPmin < 0 Then lFaltan.Add(oNodo.IDNode & " (" & Math.Round(oNodo.PL_MaxAllowedPmin, 2) & " < " & Math.Round(oNodo.PL_PMin, 2) & ")")
        Next
        If lFaltan.Count > 0 And (bShowMsg Or booShowMsgAlertas) Then
            MsgBox("Carga insuficiente en " & lFaltan.Count & " nodos:" & vbCrLf & String.Join(vbCrLf, lFaltan.Take(20)), MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If
    End Sub

    ''' <summary>
    ''' Builds the LP model of the branched network below oResNode: a column per arc and candidate
    ''' pipe (km of that pipe on the arc); each arc's columns add up to its length; for each demand
    ''' node the head lost down its path is at most the source head less its Z, its set-point PL_PMin
    ''' and dHolgura (with bSoloNodosFinales only the nodes that end a branch); the cost (Coste per
    ''' metre) is minimised. dFactorQ multiplies the design flows (1: as computed). bEscribeLP writes the
    ''' model to the project's Temp folder (Dimensionamiento.lp); bVerbose lets lp_solve report.
    ''' The previous model of this object is freed.
    ''' </summary>
    Public Sub creaLPMat(ByVal oResNode As cNodos, ByVal dFactorQ As Double, ByVal bSoloNodosFinales As Boolean,
                         ByVal dHolgura As Double, ByVal bEscribeLP As Boolean, ByVal bVerbose As Boolean)
        If ilpHandler <> IntPtr.Zero Then lpsolve55.delete_lp(ilpHandler)
        m_lColArcos = New List(Of cArcos)
        m_lColTuberias = New List(Of cTuberias)
        DicIDNodeRow = New Dictionary(Of Object, Object)

        ' Columns: the parent arc of every node below the source, once, with its candidates.
        Dim lArcos As New List(Of cArcos)
        For Each oNodo As cNodos In oResNode.lNodosAvall
            If oNodo.oArcPare IsNot Nothing AndAlso Not lArcos.Contains(oNodo.oArcPare) Then lArcos.Add(oNodo.oArcPare)
        Next
        Dim dicPerdidas As New Dictionary(Of Integer, Double)
        For Each oArco As cArcos In lArcos
            For Each oTub As cTuberias In oArco.PL_lTuberiasCandidatas
                m_lColArcos.Add(oArco)
                m_lColTuberias.Add(oTub)
                dicPerdidas(m_lColArcos.Count) = PerdidaKm(oArco, oTub) * If(dFactorQ > 0, dFactorQ ^ If(UCase(ModOptimizacion.g_sHeadLossFormula) = "H-W", 1.852, 2), 1)
            Next
        Next
        Dim nCols As Integer = m_lColArcos.Count
        ilpHandler = lpsolve55.make_lp(0, nCols)
        lpsolve55.set_verbose(ilpHandler, If(bVerbose, lpsolve55.NORMAL, lpsolve55.CRITICAL))
        lpsolve55.set_add_rowmode(ilpHandler, True)

        ' Objective: cost per km of each column.
        Dim dObj(nCols - 1) As Double
        Dim iCol(nCols - 1) As Integer
        For i As Integer = 1 To nCols
            dObj(i - 1) = m_lColTuberias(i - 1).Coste * ModOptimizacion.LONGITUD_UNIDAD_LP
            iCol(i - 1) = i
        Next
        lpsolve55.set_obj_fnex(ilpHandler, nCols, dObj, iCol)
        lpsolve55.set_minim(ilpHandler)

        Dim iRow As Integer = 0
        ' Length rows: the pipes of an arc fill its length.
        For Each oArco As cArcos In lArcos
            Dim lIdx As New List(Of Integer)
            For i As Integer = 1 To nCols
                If m_lColArcos(i - 1) Is oArco Then lIdx.Add(i)
            Next
            If lIdx.Count = 0 Then Continue For
            Dim dUno(lIdx.Count - 1) As Double
            For k As Integer = 0 To lIdx.Count - 1
                dUno(k) = 1
            Next
            lpsolve55.add_constraintex(ilpHandler, lIdx.Count, dUno, lIdx.ToArray, lpsolve55.EQ, oArco.dLongitud / ModOptimizacion.LONGITUD_UNIDAD_LP)
            iRow += 1
        Next

        ' Pressure rows: head lost down the path <= source head - Z - set-point.
        Dim dH As Double = CabeceraFuente(oResNode)
        For Each oNodo As cNodos In oResNode.lNodosAvall
            If Not TieneFilaPresion(oNodo) Then Continue For
            If bSoloNodosFinales And oNodo.lArcsFills.Count > 0 Then Continue For
            Dim lCamino As List(Of cArcos) = CaminoArcos(oNodo, oResNode)
            Dim lIdx As New List(Of Integer)
            Dim lCoef As New List(Of Double)
            For i As Integer = 1 To nCols
                If lCamino.Contains(m_lColArcos(i - 1)) Then
                    lIdx.Add(i)
                    lCoef.Add(dicPerdidas(i))
                End If
            Next
            If lIdx.Count = 0 Then Continue For
            lpsolve55.add_constraintex(ilpHandler, lIdx.Count, lCoef.ToArray, lIdx.ToArray, lpsolve55.LE, dH - oNodo.Z - oNodo.PL_PMin - dHolgura)
            iRow += 1
            If Not DicIDNodeRow.ContainsKey(oNodo.IDNode) Then DicIDNodeRow.Add(oNodo.IDNode, iRow)
        Next
        lpsolve55.set_add_rowmode(ilpHandler, False)

        If bEscribeLP AndAlso g_oGlobals IsNot Nothing AndAlso g_oGlobals.sSimulPath IsNot Nothing Then
            lpsolve55.write_lp(ilpHandler, System.IO.Path.Combine(g_oGlobals.sSimulPath, g_oGlobals.sSimulName, "Temp", "Dimensionamiento.lp"))
        End If
    End Sub

    ''' <summary>
    ''' Solves the model built by creaLPMat. On an optimal (or sub-optimal) solution the cost goes
    ''' to dObjectiveValue and each demand node's margin over its set-point with the chosen pipes to
    ''' PL_MargePresioPmin. Returns lp_solve's code (0 optimal, 2 infeasible...).
    ''' </summary>
    Public Function SolveLP(ByVal oResNode As cNodos, ByVal bShowMsg As Boolean) As Integer
        Dim iRes As Integer = lpsolve55.solve(ilpHandler)
        If iRes = lpsolve55.OPTIMAL Or iRes = lpsolve55.SUBOPTIMAL Then
            dObjectiveValue = lpsolve55.get_objective(ilpHandler)
            Dim dVars(m_lColArcos.Count - 1) As Double
            lpsolve55.get_variables(ilpHandler, dVars)
            Dim dH As Double = CabeceraFuente(oResNode)
            For Each oNodo As cNodos In oResNode.lNodosAvall
                If Not TieneFilaPresion(oNodo) Then Continue For
                Dim lCamino As List(Of cArcos) = CaminoArcos(oNodo, oResNode)
                Dim dPerd As Double = 0
                For i As Integer = 0 To m_lColArcos.Count - 1
                    If lCamino.Contains(m_lColArcos(i)) Then dPerd += PerdidaKm(m_lColArcos(i), m_lColTuberias(i)) * dVars(i)
                Next
                oNodo.PL_MargePresioPmin = dH - oNodo.Z - dPerd - oNodo.PL_PMin
            Next
        ElseIf bShowMsg Or booShowMsgAlertas Then
            MsgBox("Dimensionamiento: lp_solve " & iRes, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If
        Return iRes
    End Function

    ''' <summary>
    ''' Builds and solves the model with the source head known (creaLPMat then SolveLP); iIter only
    ''' names the model file written with bEscribeLP. Returns lp_solve's code.
    ''' </summary>
    Public Function LPSoveExecuteCabeceraConocida(ByVal oResNode As cNodos, ByVal iIter As Integer, ByVal bSoloNodosFinales As Boolean,
                                                  ByVal dHolgura As Double, ByVal bEscribeLP As Boolean, ByVal bVerbose As Boolean) As Integer
        creaLPMat(oResNode, 1, bSoloNodosFinales, dHolgura, False, bVerbose)
        If bEscribeLP AndAlso g_oGlobals IsNot Nothing AndAlso g_oGlobals.sSimulPath IsNot Nothing Then
            lpsolve55.write_lp(ilpHandler, System.IO.Path.Combine(g_oGlobals.sSimulPath, g_oGlobals.sSimulName, "Temp", "Dimensionamiento_" & iIter & ".lp"))
        End If
        Return SolveLP(oResNode, bVerbose)
    End Function

End Class
