' Works out, for a pipe network, which arcs feed and leave each node, and then computes design
' flows for the tertiary arcs, either accumulated over all outlets or as the worst single turn.
' CreaNodeArcParesiFills rebuilds the parent, children and connected-arc links on the nodes from
' lArcos and lArcosMalla. The flow methods read the lNodesArc and lNodosAvall lists of each arc's
' end nodes. They write the results back onto the arc and append one DatosClementMensualesArcos
' per call to lParamClementMensuals. Option Compare Text makes every string test here, such as
' TIPUS = "M" or "TOM", case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Partial Public Class cProjecte

    Private Sub CreaNodeArcParesiFills()
        Try
            ' All three dictionaries are emptied first, so each call rebuilds the topology from
            ' scratch, and the Add at the end of the mesh loop cannot hit a key left over from an
            ' earlier run.
            dicNodArcPare.Clear()
            dicNodArcsFills.Clear()
            dicNodeConectedArcs.Clear()


            ' Only non-mesh arcs define the tree. An arc is the parent of its end node and a child
            ' of its start node. If two arcs end at the same node, the first one found keeps the
            ' parent slot: with A(1→2) then B(3→2), node 2's parent is A.
            For Each oArco As cArcos In lArcos.FindAll(Function(w As cArcos) w.TIPUS <> "M") 'incorporar per referencia el punter als objectes cNode que hi ha dins cProjecte
                If Not dicNodArcPare.ContainsKey(oArco.NFIN) Then dicNodArcPare.Add(oArco.NFIN, oArco)

                Dim lArcFills As List(Of cArcos) = New List(Of cArcos)
                ' When the key is absent, TryGetValue sets lArcFills to Nothing, so the list
                ' created just above is discarded and the Nothing branch creates the real one.
                dicNodArcsFills.TryGetValue(oArco.NINI, lArcFills)
                If lArcFills Is Nothing Then
                    lArcFills = New List(Of cArcos) From {oArco}
                    dicNodArcsFills.Add(oArco.NINI, lArcFills)
                Else
                    lArcFills.Add(oArco)
                    dicNodArcsFills(oArco.NINI) = lArcFills
                End If
            Next

            ' Every node is overwritten, so a node that lost its children or its parent since the
            ' last run ends up with an empty child list and a Nothing parent.
            For Each oNode In lNodes
                If dicNodArcsFills.ContainsKey(oNode.IDNode) Then
                    oNode.lArcsFills = dicNodArcsFills(oNode.IDNode)
                Else
                    oNode.lArcsFills.Clear()
                End If

                If dicNodArcPare.ContainsKey(oNode.IDNode) Then
                    oNode.oArcPare = dicNodArcPare(oNode.IDNode)
                Else
                    oNode.oArcPare = Nothing
                End If
            Next

            ' This is the pool used to find the connected arcs of mesh nodes: all of lArcos plus
            ' any mesh arc from lArcosMalla not already in it. The Contains test only sees lArcos,
            ' because FindAll finishes before AddRange runs.
            Dim lArcBra As List(Of cArcos) = New List(Of cArcos)
            lArcBra.AddRange(lArcos)
            lArcBra.AddRange(lArcosMalla.FindAll(Function(w As cArcos) w.TIPUS = "M" AndAlso Not lArcBra.Contains(w)))

            Dim lIdNodes As List(Of String) = New List(Of String)
            ' Distinct start and end node ids of mesh arcs are collected, so each mesh node gets
            ' exactly one connected-arc entry.
            For Each oArco In lArcosMalla.FindAll(Function(w As cArcos) w.TIPUS = "M")
                lIdNodes.Add(oArco.NINI)
                lIdNodes.Add(oArco.NFIN)
            Next
            lIdNodes = lIdNodes.Distinct().ToList()
            For Each idnode In lIdNodes
                ' Find returns Nothing for an id with no node in lNodes, and the next use of onode
                ' then throws into the Catch below.
                Dim onode As cNodos = lNodes.Find(Function(w) w.IDNode = idnode)
                Dim lArcospare As List(Of cArcos) = lArcBra.FindAll(Function(w As cArcos) w.NFIN = idnode)
                Dim lArcosFilles As List(Of cArcos) = lArcBra.FindAll(Function(w As cArcos) w.NINI = idnode)
                Dim lArcosMalla As List(Of cArcos) = New List(Of cArcos)
                lArcosMalla.AddRange(lArcospare)
                lArcosMalla.AddRange(lArcosFilles)
                dicNodeConectedArcs.Add(idnode, lArcosMalla)
                onode.lConnectedArcs = lArcosMalla
                ' A node is treated as a pure mesh node, and added to lNodosMalla, only when every
                ' arc touching it is of type M.
                If onode.lConnectedArcs.FindAll(Function(w As cArcos) w.TIPUS <> "M").Count = 0 Then
                    lNodosMalla.Add(onode)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace, vbCritical)
        End Try
    End Sub

    Private Sub SetUPArcDataForQDesignCalculation(oArc As cArcos, Optional bValidaSoloRedseleccionada As Boolean = False)
        ' Index 1 of lNodesArc is taken as the arc's downstream end, and the nodal flows are
        ' recomputed from there.
        Dim oNodeTerminal As cNodos = oArc.lNodesArc(1)
        Dim oMeta_Red As cMeta = GetMeta(sRED)
        oNodeTerminal.GetNodesDownStream(oNodeTerminal, lNodes)
        ' Nodes whose Qn is -1 are skipped. Flows are computed only when the network meta exists
        ' and is not Reg_Interior. TOM nodes get only the nominal flow, and all other nodes also
        ' get the hydrant flow.
        For Each oNode As cNodos In oNodeTerminal.lNodosAvall.FindAll(Function(w As cNodos) w.Qn <> -1)
            If Not oMeta_Red Is Nothing Then
                If oMeta_Red.eTipo_Red <> cMeta.enumTipo_Reg.Reg_Interior Then
                    If oNode.TIPUS = "TOM" Then
                        oNode.CalcularCaudalNominal(oNode)
                    Else
                        oNode.CalcularCaudalNominal(oNode)
                        oNode.CalcularCaudalNominalHid(oNode)
                    End If
                End If
            End If
        Next

        ' The validations are chained: nodes are checked only if arcs passed, and network nodes
        ' only if nodes passed. So bValidat reflects the first stage that failed.
        oValidador.ValidateArcs(bValidaSoloRedseleccionada)

        If oValidador.bValidat Then
            oValidador.ValidateNodes(bValidaSoloRedseleccionada)
            If oValidador.bValidat Then
                oValidador.ValidateNodosRed(bValidaSoloRedseleccionada)
            End If
        End If

        ' On failure, the warnings are shown in a report form owned by the host application
        ' window, wrapped through its hWnd.
        If Not oValidador.bValidat Then
            Dim myfrmSplashReport As New frmSplashReport
            myfrmSplashReport.RichTextBox1.Text = "Errores Detectados"
            oValidador.ShowWarnings(myfrmSplashReport)
            myfrmSplashReport.Visible = False
            myfrmSplashReport.Show(New ModGenerals.Win32HWNDWrapper(CType(ModVar.g_App.hWnd, IntPtr)))
        End If
        oValidador = oValidador
    End Sub

    Private Sub CalcularCaudalDisenyHid(ByVal lArcos As List(Of cArcos), ByVal imes As Short, ByVal iturno As Short, ByVal bTurnos As Boolean, bCalculaQEnetAdjust As Boolean)
        ' Only arcs whose TIPUS is T get tertiary design flows, by turn or accumulated as bTurnos
        ' selects. The full list, tertiary arcs included, then goes to CalcularCaudalDisenyHidAux
        ' after them.
        If bTurnos Then CalcularCaudalDisenoTerciariasTurnos(lArcos.FindAll(Function(x) x.TIPUS = "T"), imes, iturno) Else CalcularCaudalDisenoTerciariasAc(lArcos.FindAll(Function(x) x.TIPUS = "T"), imes, iturno)
        CalcularCaudalDisenyHidAux(lArcos, imes, iturno, bCalculaQEnetAdjust)
    End Sub

    Private Sub CalcularCaudalDisenoTerciariasAc(ByVal lArcTerciaris As List(Of cArcos), ByVal iMes As Short, ByVal iTurno As Short)
        Dim oCalc As cHydraulicCalculations
        oCalc = New cHydraulicCalculations(lGarantiaSuministres, lNodes, lTab_VariacionP)

        For Each oArco As cArcos In lArcTerciaris
            If oArco.IDArc = "826" Then
                MsgBox("Para: CalcularCaudalDisenoTerciariasAc")
            End If

            ' The outlet count is the number of TOM nodes below the arc's end node, plus one when
            ' that end node is itself a TOM or HID. Example: an HID end node with two TOM nodes
            ' below gives 3. Arcs with 0 are skipped entirely.
            Select Case oArco.lNodesArc(1).TIPUS
                Case "TOM", "HID"
                    oArco.inNodesTom = oArco.lNodesArc(1).lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM").Count + 1
                Case Else
                    oArco.inNodesTom = oArco.lNodesArc(1).lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM").Count
            End Select

            If oArco.inNodesTom > 0 Then
                ' CalcularSuperficieAcumulada must follow Calcula, because dSupAcumulada is read
                ' from the same calculator right after.
                oCalc.Calcula(oArco, iMes, iTurno, False)
                oCalc.CalcularSuperficieAcumulada()
                ' Q_User, when set, overrides the computed flow for design. Q_Ac keeps the
                ' computed value either way.
                If oArco.Q_User Is Nothing Then
                    oArco.dCaudalDisseny = oCalc.dCaudalAcumulado
                Else
                    oArco.dCaudalDisseny = oArco.Q_User.Value
                End If

                oArco.Q_Ac = oCalc.dCaudalAcumulado
                oArco.Q_Med = oCalc.dCaudalMedio
                oArco.Q_Var = oCalc.dVariancia
                oArco.U = oCalc.U
                oArco.GS = oCalc.GS
                oArco.Sup_Ac = oCalc.dSupAcumulada
                ' Both operands are Double, so a zero accumulated surface yields Infinity or NaN
                ' here rather than an exception.
                oArco.Q_Sup = oArco.dCaudalDisseny / oCalc.dSupAcumulada
                ' The count worked out above only gates the calculation. It is replaced by the
                ' calculator's own outlet count.
                oArco.inNodesTom = oCalc.Ntomas
                Dim oDatosClementMensualesArcos As DatosClementMensualesArcos = New DatosClementMensualesArcos
                oDatosClementMensualesArcos.dQ_Clement = oCalc.dCaudalAcumulado
                oDatosClementMensualesArcos.dQ_Medio = oCalc.dCaudalMedio
                oDatosClementMensualesArcos.dQ_Var = oCalc.dVariancia
                oDatosClementMensualesArcos.dQ_Ac = oCalc.dCaudalAcumulado
                oDatosClementMensualesArcos.dQ_AcEnetAdjust = oCalc.dCaudalAcumuladoEnetAdjust
                ' The monthly record always stores the computed accumulated flow as its design
                ' flow, even when Q_User overrode dCaudalDisseny.
                oDatosClementMensualesArcos.dQ_Disseny = oCalc.dCaudalAcumulado
                oDatosClementMensualesArcos.iMes = iMes
                oDatosClementMensualesArcos.Sup_Ac = oCalc.dSupAcumulada
                oDatosClementMensualesArcos.NTomas = oCalc.Ntomas
                ' A record is appended on every call, so running several months builds one entry
                ' per month on the arc.
                oArco.lParamClementMensuals.Add(oDatosClementMensualesArcos)
                If oArco.iMes <> 0 Then
                    oArco.SetCaudalMensualToArc(0)
                End If
            End If
        Next
    End Sub

    Private Sub CalcularCaudalDisenoTerciariasTurnos(ByVal lArcTerciaris As List(Of cArcos), ByVal iMes As Short, ByVal iTurno As Short)
        Dim oCalc As cHydraulicCalculations
        oCalc = New cHydraulicCalculations(lGarantiaSuministres, lNodes, lTab_VariacionP)

        For Each oArco As cArcos In lArcTerciaris

            Select Case oArco.lNodesArc(1).TIPUS
                Case "TOM", "HID"
                    oArco.inNodesTom = oArco.lNodesArc(1).lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM").Count + 1
                Case Else
                    oArco.inNodesTom = oArco.lNodesArc(1).lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM").Count
            End Select

            If oArco.inNodesTom > 0 Then
                Dim lCaudalesTomasTurno As List(Of Double) = New List(Of Double)
                ' Turns come from all nodes below the arc's start node (index 0) and are made
                ' distinct before each turn is evaluated.
                Dim lTurnosTomasAguas_Arriba As List(Of Integer) = (From oNode As cNodos In oArco.lNodesArc(0).lNodosAvall Select oNode.TURNO).ToList() 'en el nodo inferior buscamos ya que en este nodo hemos extraido el turno
                lTurnosTomasAguas_Arriba = (From itu As Integer In lTurnosTomasAguas_Arriba Distinct).ToList

                For Each itu In lTurnosTomasAguas_Arriba
                    ' -1 counts as a turn only when it is the sole value. With turns {-1, 2, 3},
                    ' only 2 and 3 are calculated; with {-1} alone, -1 is calculated.
                    If itu = -1 And lTurnosTomasAguas_Arriba.Count = 1 Then
                        ' Each turn is calculated with month 0, and the design flow by turns is
                        ' the largest accumulated flow among them. If no turn qualifies, Q_Turn
                        ' stays 0.
                        oCalc.Calcula(oArco, 0, itu, False)
                        lCaudalesTomasTurno.Add(oCalc.dCaudalAcumulado)
                    Else
                        If itu <> -1 Then
                            oCalc.Calcula(oArco, 0, itu, False)
                            lCaudalesTomasTurno.Add(oCalc.dCaudalAcumulado)
                        End If
                    End If
                Next

                oArco.Q_Turn = 0
                If lCaudalesTomasTurno.Count > 0 Then oArco.Q_Turn = lCaudalesTomasTurno.Max()

                If oArco.Q_User Is Nothing Then
                    oArco.dCaudalDisseny = oArco.Q_Turn
                Else
                    oArco.dCaudalDisseny = oArco.Q_User.Value
                End If
                oArco.Sup_Ac = oCalc.dSupAcumulada
                oArco.Q_Sup = oCalc.dCaudalSuperficie

                ' The accumulated flow is recalculated for the requested month and turn,
                ' separately from the per-turn maxima used for design.
                oCalc.CalcularCaudalAcumulado(iMes, iTurno)
                oArco.Q_Ac = oCalc.dCaudalAcumulado
                ' In this variant the Enet-adjusted flow is simply a copy of Q_Ac.
                oArco.Q_AcEnetAdjust = oArco.Q_Ac

                oArco.Q_Med = oCalc.dCaudalMedio
                oArco.Q_Var = oCalc.dVariancia
                oArco.U = oCalc.U
                oArco.GS = oCalc.GS
                oArco.Q_Sup = oArco.dCaudalDisseny / oCalc.dSupAcumulada
                oArco.inNodesTom = oCalc.Ntomas

                Dim oDatosClementMensualesArcos As DatosClementMensualesArcos = New DatosClementMensualesArcos
                ' Clement mean, variance and flow are zeroed in turn mode. The record's design
                ' flow is Q_Turn, whatever Q_User holds.
                oDatosClementMensualesArcos.dQ_Clement = 0
                oDatosClementMensualesArcos.dQ_Medio = 0
                oDatosClementMensualesArcos.dQ_Var = 0
                oDatosClementMensualesArcos.dQ_Ac = oCalc.dCaudalAcumulado
                oDatosClementMensualesArcos.dQ_AcEnetAdjust = oArco.Q_Ac
                oDatosClementMensualesArcos.dQ_Disseny = oArco.Q_Turn
                oDatosClementMensualesArcos.iMes = iMes
                oDatosClementMensualesArcos.Sup_Ac = oCalc.dSupAcumulada
                oDatosClementMensualesArcos.NTomas = oCalc.Ntomas
                oArco.lParamClementMensuals.Add(oDatosClementMensualesArcos)

                If oArco.iMes <> 0 Then
                    oArco.SetCaudalMensualToArc(0)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Single-arc form of the turn calculation. It uses a calculator supplied by the caller and
    ''' Calcula2, and takes the Enet-adjusted accumulated flow from the calculator instead of
    ''' copying Q_Ac.
    ''' </summary>
    Private Sub CalcularCaudalDisenoTerciariasTurnos2(ByVal oArc As cArcos, ByVal oCalc As cHydraulicCalculations, ByVal iMes As Short, ByVal iTurno As Short)
        Select Case oArc.lNodesArc(1).TIPUS
            Case "TOM", "HID"
                oArc.inNodesTom = oArc.lNodesArc(1).lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM").Count + 1
            Case Else
                oArc.inNodesTom = oArc.lNodesArc(1).lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM").Count
        End Select

        If oArc.inNodesTom > 0 Then
            Dim lCaudalesTomasTurno As List(Of Double) = New List(Of Double)
            Dim lTurnosTomasAguas_Arriba As List(Of Integer) = (From oNode As cNodos In oArc.lNodesArc(0).lNodosAvall Select oNode.TURNO).ToList() 'en el nodo inferior buscamos ya que en este nodo hemos extraido el turno
            lTurnosTomasAguas_Arriba = (From itu As Integer In lTurnosTomasAguas_Arriba Distinct).ToList


            For Each itu In lTurnosTomasAguas_Arriba
                ' Same turn filter as in the list version: -1 is calculated only when it is the
                ' only turn below the start node.
                If itu = -1 And lTurnosTomasAguas_Arriba.Count = 1 Then
                    oCalc.Calcula2(oArc, 0, itu)
                    lCaudalesTomasTurno.Add(oCalc.dCaudalAcumulado)
                Else
                    If itu <> -1 Then
                        oCalc.Calcula2(oArc, 0, itu)
                        lCaudalesTomasTurno.Add(oCalc.dCaudalAcumulado)
                    End If
                End If
            Next

            oArc.Q_Turn = 0
            If lCaudalesTomasTurno.Count > 0 Then oArc.Q_Turn = lCaudalesTomasTurno.Max()

            If oArc.Q_User Is Nothing Then
                oArc.dCaudalDisseny = oArc.Q_Turn
            Else
                oArc.dCaudalDisseny = oArc.Q_User.Value
            End If
            oArc.Sup_Ac = oCalc.dSupAcumulada
            oArc.Q_Sup = oCalc.dCaudalSuperficie

            ' The calculator state left by the last Calcula2 is replaced here by the requested
            ' month and turn. Every flow read after this line comes from that call.
            oCalc.CalcularCaudalAcumulado(iMes, iTurno)
            oArc.Q_Ac = oCalc.dCaudalAcumulado
            oArc.Q_AcEnetAdjust = oCalc.dCaudalAcumuladoEnetAdjust
            oArc.Q_Med = oCalc.dCaudalMedio
            oArc.Q_Var = oCalc.dVariancia
            oArc.U = oCalc.U
            oArc.GS = oCalc.GS
            oArc.Q_Sup = oArc.dCaudalDisseny / oCalc.dSupAcumulada
            oArc.inNodesTom = oCalc.Ntomas

            Dim oDatosClementMensualesArcos As DatosClementMensualesArcos = New DatosClementMensualesArcos
            oDatosClementMensualesArcos.dQ_Clement = 0
            oDatosClementMensualesArcos.dQ_Medio = 0
            oDatosClementMensualesArcos.dQ_Var = 0
            oDatosClementMensualesArcos.dQ_Ac = oCalc.dCaudalAcumulado
            oDatosClementMensualesArcos.dQ_AcEnetAdjust = oCalc.dCaudalAcumuladoEnetAdjust
            oDatosClementMensualesArcos.dQ_Disseny = oArc.Q_Turn
            oDatosClementMensualesArcos.iMes = iMes
            oDatosClementMensualesArcos.Sup_Ac = oCalc.dSupAcumulada
            oDatosClementMensualesArcos.NTomas = oCalc.Ntomas
            ' The record stores Q_Turn as the design flow and the calculator's Enet-adjusted
            ' value, with the Clement statistics zeroed.
            oArc.lParamClementMensuals.Add(oDatosClementMensualesArcos)

            If oArc.iMes <> 0 Then
                oArc.SetCaudalMensualToArc(0)
            End If
        End If
    End Sub

End Class
