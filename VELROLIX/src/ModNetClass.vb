Option Compare Text

Imports System.Text
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Pressures of the scenario the user sets on a network (which outlets are open: EN_STATUS of its
''' nodes), solved by the EPANET toolkit on a network file written here.
''' </summary>
Module ModNetClass

    ''' <summary>
    ''' True when network sRed feeds other networks (it has RED nodes, the links to them); such a
    ''' network is loaded without the complete tables of the others.
    ''' </summary>
    Public Function IsRedCompleja(ByVal sRed As String) As Boolean
        If Not g_oGlobalsArcGis.GetProjectFClasses(False) Then Return False
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "' AND TIPUS='RED'"
        Return g_oGlobalsArcGis.oNodFClass.FeatureCount(oQF) > 0
    End Function

    ''' <summary>
    ''' Simulates the user scenario of network sRed: the project in gm_dicProjectes (else
    ''' g_oProjecte) with each outlet open when its EN_STATUS is 1 (with bLeeEscenarioGeo the states
    ''' are read back from Nodos.EN_Status first). The network file EPANET\ENet_User.inp of the
    ''' project gets the open outlets' demands (Q_user, else Qn, l/s), the sources at Z plus
    ''' PL_SourceHead or PMin, each arc as a pipe (length plus the network's share of minor losses,
    ''' the project's head-loss formula) and each VRP as a PRV set at its EN_Setting (its PMin when
    ''' none). Results go to the nodes (NOD_PDinamica) and arcs (TUB_Q, m3/s as Arcos keeps it) and, with
    ''' bGrabaResultados, to Nodos.Nod_PDinamica and Arcos TUB_Q (m3/s), TUB_Velocidad,
    ''' TUB_PDinamica. Returns the toolkit's code (0: solved).
    ''' </summary>
    Public Function NetClass_CalcurarPresionesEscenarioUser_(ByVal sRed As String, ByVal bGrabaResultados As Boolean, ByVal bLeeEscenarioGeo As Boolean) As Integer
        Dim oProjecte As cProjecte = Nothing
        If gm_dicProjectes Is Nothing OrElse Not gm_dicProjectes.TryGetValue(sRed, oProjecte) Then oProjecte = g_oProjecte
        If oProjecte Is Nothing Then oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 1, True, False, False, True, False, Nothing, False, False)
        g_oGlobalsArcGis.GetProjectFClasses(False)

        If bLeeEscenarioGeo Then
            Dim oCur As IFeatureCursor = g_oGlobalsArcGis.oNodFClass.Search(ModOptimizacion.RedFilter(sRed), False)
            Dim oFt As IFeature = oCur.NextFeature
            Do Until oFt Is Nothing
                Dim oNd As cNodos = oProjecte.GetNodo(CStr(FieldVal(oFt, "IDNode", "")))
                If oNd IsNot Nothing Then oNd.EN_STATUS = CInt(FieldVal(oFt, "EN_Status", 1))
                oFt = oCur.NextFeature
            Loop
        End If

        Dim sDir As String = IO.Path.Combine(g_oGlobals.sSimulPath, g_oGlobals.sSimulName, "EPANET")
        IO.Directory.CreateDirectory(sDir)
        Dim sInp As String = IO.Path.Combine(sDir, "ENet_User.inp")
        Dim lNodos As List(Of cNodos) = oProjecte.lNodes.FindAll(Function(w) w.RED = sRed)
        Dim lArcos As List(Of cArcos) = oProjecte.lArcos.FindAll(Function(w) w.RED = sRed AndAlso w.lNodesArc.Count > 1 AndAlso
                                                                  w.lNodesArc(0) IsNot Nothing AndAlso w.lNodesArc(1) IsNot Nothing)
        IO.File.WriteAllText(sInp, FicheroEscenarioUsuario(oProjecte, sRed, lNodos, lArcos), Encoding.ASCII)

        Dim iErr As Integer = clsEPANET.ENopen(sInp, IO.Path.Combine(sDir, "ENet_User_report.txt"), "")
        If iErr = 0 Then
            clsEPANET.ENopenH()
            clsEPANET.ENinitH(0)
            Dim t As Integer
            iErr = clsEPANET.ENrunH(t)
            If iErr < 100 Then
                Dim iIdx As Integer
                For Each oNd As cNodos In lNodos
                    Dim dP As Double
                    If clsEPANET.ENgetnodeindex(oNd.IDNode, iIdx) = 0 AndAlso clsEPANET.ENgetnodevalue(iIdx, clsEPANET.EN_PRESSURE, dP) = 0 Then oNd.NOD_PDinamica = dP
                Next
                Dim nLinks As Integer
                clsEPANET.ENgetcount(clsEPANET.EN_LINKCOUNT, nLinks)
                Dim sb As New StringBuilder
                For i As Integer = 1 To nLinks
                    sb.Clear()
                    clsEPANET.ENgetlinkid(i, sb)
                    Dim sID As String = sb.ToString
                    Dim oA As cArcos = lArcos.Find(Function(w) w.IDArc = sID)
                    If oA Is Nothing Then Continue For
                    Dim dQ As Double
                    clsEPANET.ENgetlinkvalue(i, clsEPANET.EN_FLOW, dQ)
                    oA.TUB_Q = dQ / 1000
                Next
            End If
            clsEPANET.ENcloseH()
        End If
        clsEPANET.ENclose()
        If iErr >= 100 Then
            MsgBox("EPANET: error " & iErr & " (" & IO.Path.Combine(sDir, "ENet_User_report.txt") & ")", MsgBoxStyle.Critical, "SIGOPRAM")
            Return iErr
        End If
        If bGrabaResultados Then GrabaResultadosEscenario(sRed, lNodos, lArcos)
        Return iErr
    End Function

    ''' <summary>Inner diameter (mm) of an arc: its own, else its material's in the project's range.</summary>
    Private Function DiametroArco(ByVal oProjecte As cProjecte, ByVal oA As cArcos) As Double
        If oA.TUB_DInt > 0 Then Return oA.TUB_DInt
        Dim oT As cTuberias = Nothing
        If oProjecte.dicTuberias Is Nothing OrElse oProjecte.dicTuberias.Count = 0 Then oProjecte.SetTuberiasDic(False)
        If oA.TUB_Material IsNot Nothing AndAlso oProjecte.dicTuberias.TryGetValue(oA.TUB_Material, oT) AndAlso oT.DInt > 0 Then Return oT.DInt
        Return -1
    End Function

    ''' <summary>The network file of the user scenario (LPS, one period).</summary>
    Private Function FicheroEscenarioUsuario(ByVal oProjecte As cProjecte, ByVal sRed As String, ByVal lNodos As List(Of cNodos), ByVal lArcos As List(Of cArcos)) As String
        Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim sFormula As String = If(oProjecte.sHeadLossformula, "H-W")
        Dim dPerdSing As Double = 0
        Dim oMeta As cMeta = oProjecte.GetMeta(sRed)
        If oMeta IsNot Nothing Then dPerdSing = oMeta.dPercentPerdSing
        Dim sb As New StringBuilder
        sb.AppendLine("[TITLE]").AppendLine("Escenario usuario " & sRed).AppendLine()
        sb.AppendLine("[JUNCTIONS]")
        For Each oNd As cNodos In lNodos.FindAll(Function(w) w.TIPUS <> "RES")
            Dim dDem As Double = 0
            If (oNd.TIPUS = "TOM" Or oNd.TIPUS = "EMI" Or oNd.TIPUS = "RED") And oNd.EN_STATUS = 1 Then
                dDem = If(oNd.Q_user > 0, oNd.Q_user, If(oNd.TIPUS = "RED", oNd.Q, oNd.Qn))
            End If
            sb.AppendLine(String.Format(ci, "{0}{1}{2}{1}{3}", oNd.IDNode, vbTab, oNd.Z, dDem))
        Next
        sb.AppendLine().AppendLine("[RESERVOIRS]")
        For Each oNd As cNodos In lNodos.FindAll(Function(w) w.TIPUS = "RES")
            Dim dH As Double = If(oNd.PL_SourceHead.HasValue, oNd.Z + oNd.PL_SourceHead.Value, oNd.Z + oNd.PMin)
            sb.AppendLine(String.Format(ci, "{0}{1}{2}", oNd.IDNode, vbTab, dH))
        Next
        sb.AppendLine().AppendLine("[PIPES]")
        Dim sbValv As New StringBuilder
        For Each oA As cArcos In lArcos
            Dim dD As Double = DiametroArco(oProjecte, oA)
            Dim dRug As Double = oA.TUB_Rugosidad
            If dD <= 0 Then dD = 99999
            If dRug <= 0 Then dRug = If(sFormula = "D-W", 0.1, 140)
            Dim oFin As cNodos = oA.lNodesArc(1)
            If oFin.TIPUS = "VRP" Then
                Dim dSet As Double = If(oFin.EN_Setting > 0, oFin.EN_Setting, oFin.PMin)
                sbValv.AppendLine(String.Format(ci, "{0}{1}{2}{1}{3}{1}{4}{1}PRV{1}{5}{1}0", oA.IDArc, vbTab, oA.lNodesArc(0).IDNode, oFin.IDNode, dD, dSet))
            Else
                Dim dL As Double = oA.dLongitud * (1 + dPerdSing / 100)
                sb.AppendLine(String.Format(ci, "{0}{1}{2}{1}{3}{1}{4}{1}{5}{1}{6}{1}0{1}{7}", oA.IDArc, vbTab, oA.lNodesArc(0).IDNode, oFin.IDNode,
                                            Math.Max(dL, 0.01), dD, dRug, If(oA.EN_Status = "CV", "CV", "Open")))
            End If
        Next
        sb.AppendLine().AppendLine("[VALVES]").Append(sbValv.ToString)
        sb.AppendLine().AppendLine("[TIMES]").AppendLine(" Duration 0")
        sb.AppendLine().AppendLine("[OPTIONS]").AppendLine(" Units LPS").AppendLine(" Headloss " & sFormula)
        sb.AppendLine(" Trials 100").AppendLine(" Accuracy 0.001").AppendLine(" Unbalanced Continue 100")
        sb.AppendLine().AppendLine("[END]")
        Return sb.ToString
    End Function

    ''' <summary>Writes the scenario's results of network sRed to Nodos and Arcos.</summary>
    Private Sub GrabaResultadosEscenario(ByVal sRed As String, ByVal lNodos As List(Of cNodos), ByVal lArcos As List(Of cArcos))
        Dim dicN As New Dictionary(Of String, cNodos)
        lNodos.ForEach(Sub(n) dicN(n.IDNode) = n)
        Dim oCursor As IFeatureCursor = g_oGlobalsArcGis.oNodFClass.Update(ModOptimizacion.RedFilter(sRed), False)
        Dim oFt As IFeature = oCursor.NextFeature
        Do Until oFt Is Nothing
            Dim oNd As cNodos = Nothing
            If dicN.TryGetValue(CStr(FieldVal(oFt, "IDNode", "")), oNd) Then
                oFt.Value(oFt.Fields.FindField("Nod_PDinamica")) = oNd.NOD_PDinamica
                oCursor.UpdateFeature(oFt)
            End If
            oFt = oCursor.NextFeature
        Loop
        Dim dicA As New Dictionary(Of String, cArcos)
        lArcos.ForEach(Sub(a) dicA(a.IDArc) = a)
        oCursor = g_oGlobalsArcGis.oArcFClass.Update(ModOptimizacion.RedFilter(sRed), False)
        oFt = oCursor.NextFeature
        Do Until oFt Is Nothing
            Dim oA As cArcos = Nothing
            If dicA.TryGetValue(CStr(FieldVal(oFt, "IDArc", "")), oA) Then
                oFt.Value(oFt.Fields.FindField("TUB_Q")) = oA.TUB_Q
                If oA.TUB_DInt > 0 Then oFt.Value(oFt.Fields.FindField("TUB_Velocidad")) = Math.Abs(oA.TUB_Q) / (Math.PI * (oA.TUB_DInt / 1000) ^ 2 / 4)
                oFt.Value(oFt.Fields.FindField("TUB_PDinamica")) = oA.lNodesArc(1).NOD_PDinamica
                oCursor.UpdateFeature(oFt)
            End If
            oFt = oCursor.NextFeature
        Loop
    End Sub

End Module
