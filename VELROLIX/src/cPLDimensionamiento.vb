Option Compare Text

''' <summary>
''' Pipe sizing of a branched network as a linear programme solved by lp_solve: which length of
''' each candidate pipe goes on each arc below the source so that every demand node keeps its
''' set-point pressure at the least cost. The model itself is in cPLDimensionamiento.LP.vb.
''' </summary>
Partial Public Class cPLDimensionamiento

    Public Property oProjecte As cProjecte
    ''' <summary>Turn whose flows size the network (-1: the design flows of every turn).</summary>
    Public Property iTurno As Integer = -1

    ''' <summary>
    ''' A model for the network of oProjecte below oResNode. With bCalculaEstatica the static
    ''' pressures of the nodes are computed first (the candidate pipes are chosen by them); with
    ''' bShowMsg the checks are reported in message boxes.
    ''' </summary>
    Public Sub New(ByVal oProjecte As cProjecte, ByVal oResNode As cNodos, ByVal bCalculaEstatica As Boolean,
                   ByVal iTurno As Integer, ByVal bShowMsg As Boolean)
        Me.oProjecte = oProjecte
        Me.iTurno = iTurno
        Me.booShowMsgAlertas = bShowMsg
        ModOptimizacion.g_sHeadLossFormula = oProjecte.sHeadLossformula
        If bCalculaEstatica Then oProjecte.CalcularPresionEstaticaNodos()
    End Sub

    ''' <summary>
    ''' Prepares the nodes and arcs below oResNode for the model: each demand node's set-point
    ''' PL_PMin starts at its PMin, and each arc's candidates are the pipes of the project's range
    ''' (TAB_TUBERIAS) with a diameter and a price whose maximum pressure (when given) holds the
    ''' static pressure at the arc's end.
    ''' </summary>
    Public Sub SETUPPLFromResNode(ByVal oResNode As cNodos)
        If oProjecte.lTab_Tuberias Is Nothing OrElse oProjecte.lTab_Tuberias.Count = 0 Then oProjecte.SetTuberiasDic(True)
        Dim lGama As List(Of cTuberias) = oProjecte.lTab_Tuberias.FindAll(Function(t) t.DInt > 0 And t.Coste > 0)
        For Each oNodo As cNodos In oResNode.lNodosAvall
            oNodo.PL_PMin = oNodo.PMin
            If oNodo.oArcPare Is Nothing Then Continue For
            Dim dPEst As Double = oNodo.NOD_PEstatica
            oNodo.oArcPare.PL_lTuberiasCandidatas = lGama.FindAll(Function(t) t.PMaxima <= 0 Or t.PMaxima >= dPEst)
        Next
        If lGama.Count = 0 And booShowMsgAlertas Then MsgBox("No hay tuberías en TAB_TUBERIAS con diámetro y coste", MsgBoxStyle.Exclamation, "SIGOPRAM")
    End Sub

End Class
