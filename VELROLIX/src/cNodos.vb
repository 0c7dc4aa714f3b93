Option Compare Text

Imports System.Linq

''' <summary>
''' Node of the network (Nodos feature class): attributes, topology lists and its branch PK.
''' Topology (L/R nested-set numbers, oArcPare, lArcsFills and the upstream/downstream lists) is
''' filled by cProjecte when it builds the network.
''' </summary>
Partial Public Class cNodos
    Public Property TIPUS As String
    Public Property IDNode As String
    Public Property oArcPare As cArcos
    Public Property lNodosAvall As List(Of cNodos) = New List(Of cNodos)
    Public Property L As Double
    Public Property Z As Double
    Public Property EN_STATUS As Integer
    Public Property X As Double
    Public Property Y As Double
    Public Property RED As String
    Public Property R As Double
    Public Property pK As Double
    Public Property idRamalGen As Integer
    Public Property idRamal As Integer
    Public Property PMin As Double
    Public Property lArcsFills As List(Of cArcos) = New List(Of cArcos)
    Public Property TURNO As Integer
    Public Property Q_user As Double
    Public Property lNodosAmunt As List(Of cNodos) = New List(Of cNodos)
    Public Property oPatroReg As cPatronesReg
    Public Property dH As Double
    Public Property lArcsAmunt As List(Of cArcos) = New List(Of cArcos)
    Public Property lArcsAvall As List(Of cArcos) = New List(Of cArcos)
    Public Property SYSTAG As Object = 0 ' a mark of the network walks (0, 1, -99) or the tag of inserted nodes ("MALLA")
    Public Property C As Integer
    Public Property EN_Setting As Double
    Public Property PL_PMin As Double
    Public Property Qn As Double
    Public Property NOD_PEstatica As Double
    Public Property NOD_SubPEstatica As Double
    Public Property lNodosAvallSingulares As List(Of cNodos) = New List(Of cNodos)
    Public Property HMax As Double
    Public Property PL_SourceHead As Double?
    Public Property bVRPHid As Boolean
    Public Property Exp1 As Double
    Public Property NOD_SP As Double
    Public Property dSuperficieMaj As Double
    Public Property FlagNode As Integer
    Public Property lParamClementMensuals As List(Of DatosClementMensualesArcos) = New List(Of DatosClementMensualesArcos)
    Public Property dSuperficieDominada As Double
    Public Property SUB_RED As String
    Public Property CONECT As String
    Private m_sTipusRed As String = ""
    ''' <summary>
    ''' Network a source heads: the stored value when the node has one, otherwise the RED of a
    ''' RES node ("" for any other node). The topology of a network starts at these nodes.
    ''' </summary>
    Public Property TIPUS_RED As String
        Get
            If m_sTipusRed <> "" Then Return m_sTipusRed
            If TIPUS = "RES" Then Return RED
            Return ""
        End Get
        Set(value As String)
            m_sTipusRed = If(value, "")
        End Set
    End Property
    Public Property Explotacio As String
    Public Property Sector As Integer
    Public Property sGUID As String
    Public Property OBJECTID As Long
    Public Property ID As Integer
    Public Property iNodeId As Integer
    Public Property TipusNodeId As Integer
    ''' <summary>Kind of end node (enumEndNodeType), -1 when it is none.</summary>
    Public Property NODETYPE As Integer = -1
    Public Property eTipNode As enumTipo_Node = enumTipo_Node.Normal
    ''' <summary>Network of the node (RED under the name the PK nodes use).</summary>
    Public Property iRed As String
        Get
            Return RED
        End Get
        Set(value As String)
            RED = value
        End Set
    End Property
    ''' <summary>Branch id of the node (idRamal under another name).</summary>
    Public Property iRamalId As Integer
        Get
            Return idRamal
        End Get
        Set(value As Integer)
            idRamal = value
        End Set
    End Property
    Public Property isVent_First As Integer
    Public Property sLabel As String
    Public Property Q As Double
    Public Property dDistAGUA As Double
    Public Property EMI_Altura As Double
    Public Property NOD_PDinamica As Double
    Public Property PL_PMax As Double
    Public Property PL_NodoConsolidado As Boolean
    Public Property PL_MargePresioPmin As Double
    Public Property PL_MaxAllowedPmin As Double
    Public Property iMes As Short
    Public Property lConnectedArcs As List(Of cArcos) = New List(Of cArcos)
    ''' <summary>Plots served by the node (for a TOM, the plots whose ID_ARQUETA is the node).</summary>
    Public Property lParcelesDominades As List(Of cParcelas) = New List(Of cParcelas)
    ''' <summary>Opening probability of the outlet in the month iMes (Clement).</summary>
    Public Property dProbAbertura As Double
    ''' <summary>Nominal flow of a hydrant: the sum of the nominal flows of its outlets (l/s).</summary>
    Public Property QnHid As Double

    Public Enum enumTipo_Node
        Normal
        Pk
    End Enum

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Downstream nodes of aoNode: the nodes inside its L/R range, in L order. Nodes with no
    ''' numbering (L = -1) are never downstream.
    ''' </summary>
    Public Sub GetNodesDownStream(ByVal aoNode As cNodos, ByVal lNodos As List(Of cNodos))
        aoNode.lNodosAvall = lNodos.FindAll(Function(w) w.L <> -1 And w.L > aoNode.L And w.R < aoNode.R).OrderBy(Function(w) w.L).ToList
    End Sub

    ''' <summary>Arcs leaving the node and every arc below them.</summary>
    Public Function GetArcsDownStream() As List(Of cArcos)
        Dim lRet As New List(Of cArcos)
        For Each oArc As cArcos In lArcsFills
            If Not lRet.Contains(oArc) Then lRet.Add(oArc)
            For Each oA As cArcos In oArc.lArcsAvall
                If Not lRet.Contains(oA) Then lRet.Add(oA)
            Next
        Next
        Return lRet
    End Function

    Public Sub SetListArcsFillsOfNode(ByVal oNode As cNodos, ByVal lArcos As List(Of cArcos))
        oNode.lArcsFills = lArcos.FindAll(Function(w) w.NINI = oNode.IDNode)
    End Sub

    Public Sub SetArcPareOfNode(ByVal oNode As cNodos, ByVal lArcos As List(Of cArcos))
        oNode.oArcPare = lArcos.Find(Function(w) w.NFIN = oNode.IDNode)
    End Sub

    ''' <summary>
    ''' Nominal flow Qn (l/s) of an outlet: the pattern's system flow (l/s/ha) times the largest
    ''' plot area it serves (m2 / 10000). Nodes without a pattern keep their Qn.
    ''' </summary>
    Public Sub CalcularCaudalNominal(ByVal oNode As cNodos)
        If oNode.TIPUS = "TOM" AndAlso oNode.oPatroReg IsNot Nothing Then
            oNode.Qn = oNode.oPatroReg.QCoberturaTotal * oNode.dSuperficieMaj / 10000
        End If
    End Sub

    ''' <summary>Nominal flow of a hydrant: the sum of the nominal flows of the outlets below it.</summary>
    Public Sub CalcularCaudalNominalHid(ByVal oNode As cNodos)
        If oNode.TIPUS = "HID" Then
            oNode.QnHid = oNode.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM" And w.Qn > 0).Sum(Function(w) w.Qn)
        End If
    End Sub

    Private m_oCFCNode As cNodos

    ''' <summary>Node whose opening probability is computed next.</summary>
    Public Sub SetCFCNode(ByVal oNode As cNodos)
        m_oCFCNode = oNode
    End Sub

    ''' <summary>
    ''' Opening probability of an outlet in month iMes (Clement): the month's volume (allocation
    ''' m3/ha times the area in ha) over what the outlet gives running all the irrigation time of
    ''' the month (Qn l/s * 3.6 * HRiego h/day * DRiego days). Month 0 takes the largest monthly
    ''' allocation. At most 1; 0 without pattern, allocation or flow.
    ''' </summary>
    Public Sub CalcularProbabilidadAbertura(ByVal oNode As cNodos)
        oNode.dProbAbertura = 0
        Dim oPat As cPatronesReg = oNode.oPatroReg
        If oPat Is Nothing OrElse oPat.oDotacio Is Nothing OrElse oNode.Qn <= 0 Then Exit Sub
        Dim dVol As Double = oPat.oDotacio.GetDotMes(oNode.iMes) * oNode.dSuperficieDominada / 10000 * (1 + oPat.IncArea)
        Dim dHoras As Double = oPat.HRiego * oPat.DRiego
        If dHoras <= 0 Then Exit Sub
        oNode.dProbAbertura = Math.Min(1, dVol / (oNode.Qn * 3.6 * dHoras))
    End Sub

    ''' <summary>Opening probability of a hydrant: that of its outlets, weighted by their flows.</summary>
    Public Sub CalcularProbabilidadAberturaHID(ByVal oNode As cNodos)
        Dim lTom As List(Of cNodos) = oNode.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM")
        For Each oT As cNodos In lTom
            oT.iMes = oNode.iMes
            CalcularProbabilidadAbertura(oT)
        Next
        Dim dQ As Double = lTom.Sum(Function(w) w.Qn)
        If dQ > 0 Then
            oNode.dProbAbertura = lTom.Sum(Function(w) w.Qn * w.dProbAbertura) / dQ
        Else
            CalcularProbabilidadAbertura(oNode)
        End If
    End Sub

    ''' <summary>
    ''' Factor on an emitter's coefficient so that it covers the plot's demand: one plus the
    ''' pattern's area increase (1 without pattern).
    ''' </summary>
    Public Function EMI_CalculaAjusteQ() As Double
        If oPatroReg Is Nothing Then Return 1
        Return 1 + oPatroReg.IncArea
    End Function

    ''' <summary>Demand of the node in turn iTurno: its nominal flow when it irrigates in that turn, else 0.</summary>
    Public Function Demand(ByVal iTurno As Integer) As Double
        If TURNO = iTurno Or TURNO = -1 Then Return Qn
        Return 0
    End Function

    ''' <summary>Turns (distinct, ascending) of the outlets below the node, -1 left out.</summary>
    Public Function GetDSTurnos() As List(Of Integer)
        Return lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM" And w.TURNO <> -1).Select(Function(w) w.TURNO).Distinct.OrderBy(Function(w) w).ToList
    End Function

    Public Overrides Function ToString() As String
        Return IDNode
    End Function

End Class
