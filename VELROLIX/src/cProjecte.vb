' Maintains a branched network of nodes and arcs held in lNodes and lArcos, where each node
' carries nested interval numbers L and R and each arc takes the L and R of its end node,
' lNodesArc(1). Removing a section or a node first resets or renumbers these intervals.
' RellenaListasAmuntAvall then rebuilds the upstream and downstream lists from them, starting at
' the RES source node, so the lists are only as current as the last rebuild. Connectivity is found
' separately by a recursive walk that marks arcs and nodes through SysTag. The VRP ranking,
' mesh-arc promotion and opening-probability routines work on the nodes and arcs these steps
' maintain. Option Compare Text makes every string comparison here, such as the TIPUS and RED
' tests, case-insensitive.
Option Compare Text

Imports System.Linq
Imports Newtonsoft.Json
Imports ESRI.ArcGIS.Geodatabase
Imports System.Data.OleDb

Partial Public Class cProjecte

    ''' <summary>
    ''' Cuts the network below the given arc. Its end node and everything in its last computed
    ''' lArcsAvall are marked disconnected with L and R of -1, the arc is dropped from lArcos, and
    ''' the lists are rebuilt from the RES node. The downstream list is read, not recomputed, so it
    ''' must be current before this is called.
    ''' </summary>
    Public Sub EliminarTramoRedRamificada_(ByVal IDArc As String, ByVal ExcludeDesconectadas As Boolean)
        Dim oResNode As cNodos = GetResNode()
        Dim oArcoARomper As cArcos = GetArco(IDArc)

        ' Only the end node is reset; the start node keeps its numbering because it still belongs
        ' to the upstream part.
        With oArcoARomper.lNodesArc(1)
            .CONECT = "NO"
            .RED = "?"
            .SUB_RED = "?"
            .L = -1
            .R = -1
            .oArcPare = Nothing
        End With
        ' se queda con el nodo inicial
        Dim lArcs As List(Of cArcos) = oArcoARomper.lArcsAvall
        For Each oArco As cArcos In oArcoARomper.lArcsAvall
            oArco.CONECT = "NO"
            oArco.RED = "?"
            oArco.SUB_RED = "?"
            oArco.L = -1
            oArco.R = -1

            For Each oNodo As cNodos In oArco.lNodesArc
                ' The RES source node keeps its values even when it appears in a downstream arc,
                ' so the rebuild at the end can still start from it.
                If oNodo.TIPUS <> "RES" Then
                    oNodo.CONECT = "NO"
                    oNodo.RED = "?"
                    oNodo.SUB_RED = "?"
                    oNodo.L = -1
                    oNodo.R = -1
                End If
            Next
        Next

        ' Removal comes after the loop above, which reads this arc's own downstream list.
        lArcos.Remove(GetArco(IDArc))
        ' Each arc's interval is recopied from its end node, so arcs reset above get -1 and the
        ' rest stay in step with their nodes.
        lArcos.ForEach(Sub(w)
                           w.L = w.lNodesArc(1).L
                       End Sub)

        lArcos.ForEach(Sub(w)
                           w.R = w.lNodesArc(1).R
                       End Sub)
        ' When ExcludeDesconectadas is True, the arcs marked RED "?" above get their lists cleared
        ' instead of rebuilt.
        RellenaListasAmuntAvall(lNodes.Find(Function(w) w.TIPUS = "RES"), ExcludeDesconectadas)
    End Sub

    ''' <summary>
    ''' Removes a node and joins the arcs around it. If an arc starts at the node, the arc ending
    ''' there takes over that arc's end node and TIPUS, and the starting arc is deleted; otherwise
    ''' the arc ending at the node is deleted. The nested intervals are then closed up and the lists
    ''' rebuilt. Any exception is shown in a message box and the remaining steps are skipped.
    ''' </summary>
    Public Sub Topo_EliminarNodo(IDNode As String)
        ' si es el nodo inicial de un arco se le ha de cambiar la arco padre nodo final y redibujar solo el arco padre
        ' si no si es el final adios
        Try
            Dim oNode As cNodos = GetNodo(IDNode)
            ' Find returns the first match only, so when several arcs start at the node just one
            ' of them is merged.
            Dim oArcoAEliminar As cArcos = lArcos.Find(Function(w) w.NINI = IDNode)
            Dim oArcoPadre As cArcos = lArcos.Find(Function(w) w.NFIN = IDNode)

            If oArcoAEliminar Is Nothing And oArcoPadre Is Nothing Then
                Exit Sub
            End If

            If oArcoAEliminar IsNot Nothing Then
                ' Merging reads oArcoPadre, so an arc ending at the node is needed as well;
                ' without one the exception goes to the handler below.
                oArcoPadre.NFIN = oArcoAEliminar.lNodesArc(1).IDNode
                oArcoPadre.lNodesArc(1) = oArcoAEliminar.lNodesArc(1)
                oArcoPadre.lNodesArc(1).oArcPare = oArcoPadre
                oArcoPadre.TIPUS = oArcoAEliminar.TIPUS
                lArcos.Remove(oArcoAEliminar)
                DicArcos.Remove(oArcoAEliminar.IDArc)
            Else
                Dim oNextnode As cNodos = lNodes.Find(Function(w) w.L = oNode.L + 2)
                lArcos.Remove(oArcoPadre)
                DicArcos.Remove(oArcoPadre.IDArc)
            End If

            ' The node leaves the list before renumbering, so the loop below never matches it.
            lNodes.Remove(oNode)
            DicNodos.Remove(oNode.IDNode)

            Dim lx As Integer = CInt(oNode.L)
            Dim ly As Integer = CInt(oNode.R)

            ' Closes the gap left by the removed interval [lx, ly]: nodes after it move down by 2,
            ' nodes inside it move down by 1, and enclosing nodes shrink their R by 2. Example:
            ' root [1,8] and removed node [2,7] with children [3,4] and [5,6] give children [2,3]
            ' and [4,5] and root [1,6]. Disconnected nodes (L = -1) are skipped.
            For Each onoDo As cNodos In lNodes
                If onoDo.L <> -1 Then
                    If onoDo.L > lx And onoDo.R > ly Then
                        onoDo.L -= 2
                        onoDo.R -= 2
                    ElseIf onoDo.L > lx And onoDo.R < ly Then
                        onoDo.L -= 1
                        onoDo.R -= 1
                    ElseIf onoDo.L < lx And onoDo.R > ly Then
                        onoDo.R -= 2
                    End If
                End If
            Next

            ' Arcs take the renumbered intervals of their end nodes, the same resync as in
            ' EliminarTramoRedRamificada_.
            lArcos.ForEach(Sub(w)
                               w.L = w.lNodesArc(1).L
                           End Sub)

            lArcos.ForEach(Sub(w)
                               w.R = w.lNodesArc(1).R
                           End Sub)
            ' Both branches rebuild only the arcs that hold the parent arc's end node, with the
            ' RES node as source and disconnected arcs kept in the rebuild.
            If oArcoAEliminar Is Nothing Then
                RellenaListasAmuntAvall(lNodes.Find(Function(w) w.TIPUS = "RES"), False, lArcos.FindAll(Function(w) w.lNodesArc.Contains(oArcoPadre.lNodesArc(1))))
            Else
                Dim lModificados As List(Of cArcos) = lArcos.FindAll(Function(w) w.lNodesArc.Contains(oArcoPadre.lNodesArc(1)))
                RellenaListasAmuntAvall(lNodes.Find(Function(w) w.TIPUS = "RES"), False, lModificados)
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds upstream and downstream node and arc lists from the nested L and R numbers, for the
    ''' arcs in lA or for all of lArcos when lA is omitted. When bHasTopologia is False it only
    ''' resets the progress bar.
    ''' </summary>
    Public Sub RellenaListasAmuntAvall(ByVal oSourceNode As cNodos, ByVal ExcluyeRedDesconectadas As Boolean, Optional ByVal lA As List(Of cArcos) = Nothing)
        Dim tI As DateTime = Now
        Dim tF As DateTime
        Dim lNods As List(Of cNodos) = lNodes
        If lA Is Nothing Then
            lA = lArcos
        End If
        If bHasTopologia Then
            g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Creando Listas Topologicas", 0, lA.Count, 1, True)
            g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0

            For Each oArco As cArcos In lA
                g_oGlobalsArcGis.oStatusBar.StepProgressBar()
                ' Equivalent to RED <> "?" Or Not ExcluyeRedDesconectadas. A disconnected arc (RED
                ' "?") is rebuilt when the flag is False, and cleared in the Else branch when it
                ' is True.
                If oArco.RED <> "?" Or Not (oArco.RED = "?" And ExcluyeRedDesconectadas) Then
                    Dim oNodofnal As cNodos
                    'todos los nodos aguas abajo, aguas abajo singulares.
                    If oArco.lNodesArc(0).IDNode = oSourceNode.IDNode Then
                        oArco.lNodesArc(0).lNodosAvall = lNods.FindAll(Function(w) w.L > oArco.lNodesArc(0).L).OrderBy(Function(w) w.L).ToList
                        ' Singular nodes are the EB, VRP, CRC and RES types; end nodes below use
                        ' the same filter.
                        oArco.lNodesArc(0).lNodosAvallSingulares = oArco.lNodesArc(0).lNodosAvall.FindAll(Function(w) (w.TIPUS = "EB" Or w.TIPUS = "VRP" Or w.TIPUS = "CRC" Or w.TIPUS = "RES"))
                        oArco.lNodesArc(0).lArcsAvall = lArcos.FindAll(Function(w) w.L >= oArco.L)
                    End If
                    'habemos llegado hasta aqui? pues entonces estamos en el arco padre de oNodo
                    oNodofnal = oArco.lNodesArc(1)
                    ' Upstream nodes have L < end.L and R > end.R, ordered by R so the nearest
                    ' enclosing node comes first. For example, end node [4,5] inside [3,6] inside
                    ' [1,10] gives [3,6] then [1,10]. Downstream nodes are all nodes with a larger
                    ' L, not bounded by R, ordered by L.
                    If oNodofnal IsNot Nothing Then
                        ' el nodo final aguas arriba
                        oNodofnal.lNodosAmunt = lNods.FindAll(Function(w) w.L < oNodofnal.L And w.R > oNodofnal.R).OrderBy(Function(w) w.R).ToList
                        ' el nodo inicial aguas abajo
                        oNodofnal.lNodosAvall = lNods.FindAll(Function(w) w.L > oNodofnal.L).OrderBy(Function(w) w.L).ToList
                        ' si hay nodo final entonces el padre es el oArco
                        oNodofnal.oArcPare = oArco
                        ' los nodos aguas abajo del arco.
                        oArco.lNodosAvall.Clear()
                        ' The arc's downstream nodes start with its own end node, followed by that
                        ' node's downstream nodes.
                        oArco.lNodosAvall.Add(oNodofnal)
                        oArco.lNodosAvall.AddRange(oNodofnal.lNodosAvall)
                        'los arcos aguas arriba del arco, el padre del nodo inicial(si existe) y el anterior(si existe).
                        oArco.lArcsAmunt = oNodofnal.lNodosAmunt.FindAll(Function(w) w.oArcPare IsNot Nothing).Select(Function(w) w.oArcPare).ToList
                        '-los nodos aguas abajo singulares del arco,igual que los nodos aguas abajo singulares
                        ' del nodo final.
                        oNodofnal.lNodosAvallSingulares = oNodofnal.lNodosAvall.FindAll(Function(w) (w.TIPUS = "EB" Or w.TIPUS = "VRP" Or w.TIPUS = "CRC" Or w.TIPUS = "RES"))
                        ' los arcos aguas arriba del arco, el nodo inicial.
                        oNodofnal.lArcsAmunt.Clear()
                        ' The end node's upstream arcs start with this arc, then add the parent
                        ' arcs of every enclosing node in nearest-first order.
                        oNodofnal.lArcsAmunt.Add(oArco)
                        oNodofnal.lArcsAmunt.AddRange(oNodofnal.lNodosAmunt.FindAll(Function(w) w.oArcPare IsNot Nothing).Select(Function(w) w.oArcPare).ToList)
                        '- los arcos aguas abajo incluyen el arco padre del ndo fianl'.
                        oNodofnal.lArcsAvall = oNodofnal.lNodosAvall.FindAll(Function(w) w.oArcPare IsNot Nothing).Select(Function(w) w.oArcPare).ToList
                        'el arco posee todos los nodos aguas abajo, anterior y singulares aguas abajo.
                        oArco.lArcsAvall = oNodofnal.lArcsAvall
                        ' The arc takes the end node's downstream arcs and upstream nodes, so both
                        ' report the same neighbours.
                        oArco.lNodesAmunt = oNodofnal.lNodosAmunt
                    End If
                Else ' red desconectada 
                    ' Disconnected arc: every list on the arc and its end node is emptied, along
                    ' with the start node's downstream lists.
                    If oArco.lNodesArc(0) IsNot Nothing Then
                        oArco.lNodesArc(0).lNodosAvall.Clear()
                        oArco.lNodesArc(0).lNodosAvallSingulares.Clear()
                        oArco.lNodesArc(0).lArcsAvall.Clear()
                    End If
                    Dim oNodofnal As cNodos = oArco.lNodesArc(1)
                    oNodofnal.lNodosAmunt.Clear()
                    oNodofnal.lNodosAvall.Clear()
                    oArco.lNodosAvall.Clear()
                    oArco.lArcsAmunt.Clear()
                    oNodofnal.lNodosAvallSingulares.Clear()
                    oNodofnal.lArcsAmunt.Clear()
                    oNodofnal.lArcsAvall.Clear()
                    oArco.lArcsAvall.Clear()
                    oArco.lNodesAmunt.Clear()

                End If
            Next
            'todos los nodos sin arco padre a excepcion del res 
            For Each oNode As cNodos In lNodes.FindAll(Function(w) w.oArcPare Is Nothing And w.TIPUS <> "RES")
                ' Nodes left without a parent arc, other than RES, get empty lists; this covers
                ' nodes that no processed arc ends at.
                oNode.lNodosAmunt.Clear()
                oNode.lNodosAvall.Clear()
                oNode.lNodosAvallSingulares.Clear()
                oNode.lArcsAmunt.Clear()
                oNode.lArcsAvall.Clear()
            Next
            tF = Now
        Else
            tF = Now
        End If
        ' The progress bar is reset on both paths.
        g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
    End Sub

    ''' <summary>
    ''' Ranks the VRP nodes of network sRED lying downstream of aoUSNode by how many nodes lie
    ''' downstream of each. Example: VRP A with 5 downstream nodes and VRP B with 2 give [B, A] when
    ''' Ascending is True and [A, B] otherwise.
    ''' </summary>
    Public Function GetVRPRankedList(ByVal aoUSNode As cNodos, ByVal Ascending As Boolean) As List(Of cNodos)
        Dim dicOutRanking As New Dictionary(Of String, Integer)
        Dim lOrderedList As List(Of String)
        Dim oRetVal As List(Of cNodos)
        Dim oNode As cNodos
        Dim oElNode As cNodos


        aoUSNode.GetNodesDownStream(aoUSNode, lNodes)

        Dim lVRPNodes As List(Of cNodos) = aoUSNode.lNodosAvall.FindAll(Function(w) w.TIPUS = "VRP" And w.RED = sRED)
        For Each oNode In lVRPNodes
            oNode.GetNodesDownStream(oNode, lNodes)
            ' Dictionary.Add throws on a repeated IDNode, so each VRP node may appear only once in
            ' the downstream list.
            dicOutRanking.Add(oNode.IDNode, oNode.lNodosAvall.Count)
        Next

        If Ascending Then
            lOrderedList = (From elem As KeyValuePair(Of String, Integer) In dicOutRanking Order By elem.Value Select elem.Key).ToList
        Else
            lOrderedList = (From elem As KeyValuePair(Of String, Integer) In dicOutRanking Order By elem.Value Descending Select elem.Key).ToList
        End If

        oRetVal = New List(Of cNodos)
        ' Aquí la tengo!!!
        For Each element As String In lOrderedList
            ' Nodes are looked up again by ID in lNodes, taking the first node with that ID.
            oElNode = lNodes.Find(Function(a) a.IDNode = element)
            oRetVal.Add(oElNode)
        Next

        Return oRetVal

    End Function

    ''' <summary>
    ''' Returns the cTab_AvanceObra rows whose RED matches, compared case-insensitively. On any
    ''' exception it shows the message and returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Function GetTabavanceObra(ByVal Red As String) As List(Of cTab_AvanceObra)

        Try
            Dim oTabAvanceObra As New cTab_AvanceObra
            Return oTabAvanceObra.GetTab_AvanceObra().FindAll(Function(w) w.RED = Red)
        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Reports whether aTestNode is reached from aStartNode over lNetworkArcos without crossing
    ''' lForbidenArcs. All SysTag values are reset first, and forbidden arcs get -99 so the walk
    ''' skips them. The result is True only when the test node ends with SYSTAG 1, and False when no
    ''' test node is given. The start node is tagged only if the walk comes back to it through
    ''' another arc.
    ''' </summary>
    Public Function GetConectedNetWork(ByVal aStartNode As cNodos, ByVal lForbidenArcs As List(Of cArcos), ByVal lNetworkArcos As List(Of cArcos), Optional ByVal aTestNode As cNodos = Nothing) As Boolean
        Dim bRetVal As Boolean

        lNetworkArcos.ForEach(Sub(w)
                                  w.SysTag = 0
                              End Sub)
        lForbidenArcs.ForEach(Sub(w)
                                  w.SysTag = -99
                              End Sub)
        lNodes.ForEach(Sub(w)
                           w.SYSTAG = 0
                       End Sub)

        SearchConnectedNetwork(aStartNode, lNetworkArcos, lForbidenArcs)

        If Not aTestNode Is Nothing Then
            If aTestNode.SYSTAG = 1 Then
                bRetVal = True
            Else
            End If
        Else
            bRetVal = False
        End If
        GetConectedNetWork = bRetVal

    End Function

    ''' <summary>
    ''' Same test with no forbidden arcs: an empty list is passed, so the walk may use every arc of
    ''' lNetworkArcos.
    ''' </summary>
    Public Function GetConectedNetWork(ByVal aStartNode As cNodos, ByVal lNetworkArcos As List(Of cArcos), Optional ByVal aTestNode As cNodos = Nothing) As Boolean
        lNetworkArcos.ForEach(Sub(w)
                                  w.SysTag = 0
                              End Sub)
        lNodes.ForEach(Sub(w)
                           w.SYSTAG = 0
                       End Sub)
        Dim bRetVal As Boolean
        Dim lForbiddenArcos As New List(Of cArcos)
        SearchConnectedNetwork(aStartNode, lNetworkArcos, lForbiddenArcos)

        If Not aTestNode Is Nothing Then
            If aTestNode.SYSTAG = 1 Then
                bRetVal = True
            Else
            End If
        Else
            bRetVal = False
        End If
        GetConectedNetWork = bRetVal

    End Function

    ''' <summary>
    ''' Depth-first walk: each untagged arc touching the current node is tagged 1 if entered at its
    ''' NINI and 2 if entered at its NFIN. Its other node is tagged 1 and the walk recurses from
    ''' there. Tagged arcs are never walked again, which ends the recursion on loops, and the depth
    ''' grows with the path length. The result lives in the tags; the return value is always
    ''' Nothing.
    ''' </summary>
    Private Function SearchConnectedNetwork(ByVal aStartNode As cNodos, ByVal lNetWorkArcs As List(Of cArcos), ByVal lForbidenArcs As List(Of cArcos)) As Object
        ' The allowed arcs are refiltered on every recursive call.
        Dim lCon = lNetWorkArcs.FindAll(Function(w) Not lForbidenArcs.Contains(w))

        For Each oarc As cArcos In lCon
            If oarc.SysTag = 0 AndAlso (oarc.NINI = aStartNode.IDNode Or oarc.NFIN = aStartNode.IDNode) Then
                If oarc.NINI = aStartNode.IDNode Then
                    oarc.SysTag = 1 'ESTAN SON UPPER STREAM
                Else
                    oarc.SysTag = 2 'ESTAN SON DOWNSTREAM
                End If
                ' The other end is found by ID; an arc whose two ends share the start node's ID
                ' yields Nothing and is not followed.
                Dim oNode = oarc.lNodesArc.Find(Function(w) w.IDNode <> aStartNode.IDNode)
                If Not oNode Is Nothing Then
                    oNode.SYSTAG = 1
                    SearchConnectedNetwork(oNode, lNetWorkArcs, lForbidenArcs)
                End If
            End If
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Promotes mesh arcs accepted by CheckArcoMalla into lArcos as type R. A result of 1 keeps the
    ''' arc's direction, 2 swaps its start and end nodes first, and any other result leaves the arc
    ''' out. The promoted arc takes its upstream nodes from its start node's current lNodosAmunt and
    ''' becomes the parent arc of its end node.
    ''' </summary>
    Public Sub VerificarArcossMalla()
        For Each oArco As cArcos In lArcosMalla
            Select Case oArco.CheckArcoMalla()
                Case 1
                    oArco.TIPUS = "R"
                    oArco.lNodesAmunt = GetNodo(oArco.NINI).lNodosAmunt
                    oArco.lNodesArc(1).oArcPare = oArco
                    oArco.lNodesArc(1).lNodosAmunt = oArco.lNodesAmunt
                    lArcos.Add(oArco)
                Case 2
                    oArco.TIPUS = "R"
                    ' The swap goes through a temporary so that NINI and NFIN can then be
                    ' refreshed from the swapped nodes.
                    Dim oNodoTmp As cNodos = oArco.lNodesArc(0)
                    oArco.lNodesArc(0) = oArco.lNodesArc(1)
                    oArco.lNodesArc(1) = oNodoTmp
                    oArco.NINI = oArco.lNodesArc(0).IDNode
                    oArco.NFIN = oArco.lNodesArc(1).IDNode
                    oArco.lNodesAmunt = GetNodo(oArco.NINI).lNodosAmunt
                    oArco.lNodesArc(1).oArcPare = oArco
                    oArco.lNodesArc(1).lNodosAmunt = oArco.lNodesAmunt
                    lArcos.Add(oArco)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' For every node of network sRED, stores the month and passes the node to one shared cNodos
    ''' calculator. That calculator runs CalcularProbabilidadAbertura when bToma is set and
    ''' CalcularProbabilidadAberturaHID otherwise. lMeta must hold an entry for sRED, or reading
    ''' bUsaVarp throws.
    ''' </summary>
    Public Sub CalcularProbabilitatAbertura(ByVal iMes As Short)
        Dim oNodo As cNodos
        Dim oCalculo As New cNodos
        Dim bUsaVarp As Boolean = lMeta.Find(Function(w) w.NomRed = sRED).bUsaVarp
        Dim lVariacionP As New List(Of cTab_VariacionP)
        If bUsaVarp Then lVariacionP = lTab_VariacionP
        Dim lNodosRed As List(Of cNodos) = lNodes.FindAll(Function(w) w.RED = sRED)

        For Each oNodo In lNodosRed
            oNodo.iMes = iMes
            oCalculo.SetCFCNode(oNodo)
            If bToma Then
                oCalculo.CalcularProbabilidadAbertura(oNodo)
            Else
                oCalculo.CalcularProbabilidadAberturaHID(oNodo)
            End If
        Next
    End Sub

End Class
