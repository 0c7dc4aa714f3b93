Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Pressures of a branched network from its design flows (the flows the Clement formula gives,
''' stored in Arcos.TUB_Q), with the head losses of the project's formula.
''' </summary>
Module ModClement

    ''' <summary>
    ''' Dynamic pressures of network aRed from the network in memory: from each source (RES: its Z
    ''' plus HMax, PMin being a floor on HMax) the head goes down every arc losing GetdH of its flow
    ''' TUB_Q (m3/s) through its material's inner diameter and roughness (the arc's DN when it has
    ''' no material of the range); a VRP caps the head at its Z plus HMax, a CRC sets it to its Z and
    ''' an EB adds its HMax. Writes Nod_PDinamica of the nodes and, on each arc, TUB_PDinamica (at
    ''' its end node), TUB_Pertotales, TUB_PerContinuas (per metre) and TUB_Velocidad.
    ''' </summary>
    Public Sub CalcularPresiones(ByVal aRed As String)
        NetArcsToMemory(aRed)
        If g_DicNodeINFO.Count = 0 Or g_sRedEnMemoria <> aRed Then NetNodesToMemory(aRed, False)
        NetTopoToMemory(aRed, True)
        If ModOptimizacion.g_DicGamaTuberias.Count = 0 Then ModOptimizacion.CargaGamaTuberias(aRed)

        Dim dicHead As New Dictionary(Of String, Double)
        Dim dicArcRes As New Dictionary(Of String, Double()) ' IDArc: {PDin end, dH, velocity, length}
        Dim qPend As New Queue(Of String)
        For Each sNod As String In g_DicNodeINFO.Keys
            If CStr(NetGetNodeInfo(sNod, NodeInfo.Tipus)) = "RES" And Not g_dicNodArcPare.ContainsKey(sNod) Then
                Dim dH As Double = Math.Max(CDbl(NetGetNodeInfo(sNod, NodeInfo.Hmax)), CDbl(NetGetNodeInfo(sNod, NodeInfo.PMin)))
                dicHead(sNod) = CDbl(NetGetNodeInfo(sNod, NodeInfo.Z)) + dH
                qPend.Enqueue(sNod)
            End If
        Next

        Do While qPend.Count > 0
            Dim sIni As String = qPend.Dequeue
            Dim lFills As List(Of String) = Nothing
            If Not g_dicNodArcsFills.TryGetValue(sIni, lFills) Then Continue Do
            For Each sArc As String In lFills
                Dim sFin As String = CStr(NetGetArcInfo(sArc, ArcInfo.NFin))
                If sFin Is Nothing OrElse dicHead.ContainsKey(sFin) OrElse Not g_DicNodeINFO.ContainsKey(sFin) Then Continue For
                Dim dDInt As Double = 0
                Dim dRug As Double = -1
                Dim oGama As Object = Nothing
                If ModOptimizacion.g_DicGamaTuberias.TryGetValue(CStr(NetGetArcInfo(sArc, ArcInfo.Material)), oGama) Then
                    dDInt = oGama(2)
                    dRug = oGama(4)
                Else
                    dDInt = CType(g_DicArcINFO(sArc), List(Of Object))(5)
                End If
                Dim dQ As Double = CDbl(NetGetArcInfo(sArc, ArcInfo.Tub_Q))
                Dim dL As Double = CDbl(NetGetArcInfo(sArc, ArcInfo.Length))
                Dim dPerd As Double = If(dDInt > 0, ModOptimizacion.GetdH(dQ, dDInt, dL, 1, dRug), 0)
                Dim dHead As Double = dicHead(sIni) - dPerd
                Dim dZFin As Double = CDbl(NetGetNodeInfo(sFin, NodeInfo.Z))
                Select Case CStr(NetGetNodeInfo(sFin, NodeInfo.Tipus))
                    Case "VRP"
                        dHead = Math.Min(dHead, dZFin + CDbl(NetGetNodeInfo(sFin, NodeInfo.Hmax)))
                    Case "CRC"
                        dHead = dZFin
                    Case "EB"
                        dHead += CDbl(NetGetNodeInfo(sFin, NodeInfo.Hmax))
                End Select
                dicHead(sFin) = dHead
                NetSetNodeInfo(sFin, NodeInfo.PDin, dHead - dZFin)
                Dim dVel As Double = If(dDInt > 0, Math.Abs(dQ) / (Math.PI * (dDInt / 1000) ^ 2 / 4), 0)
                dicArcRes(sArc) = {dHead - dZFin, dPerd, dVel, dL}
                qPend.Enqueue(sFin)
            Next
        Loop
        For Each sNod As String In dicHead.Keys
            If Not g_dicNodArcPare.ContainsKey(sNod) Then NetSetNodeInfo(sNod, NodeInfo.PDin, dicHead(sNod) - CDbl(NetGetNodeInfo(sNod, NodeInfo.Z)))
        Next

        ' Results to the geodatabase.
        Dim oCursor As IFeatureCursor = NetNodFClass().Update(ModOptimizacion.RedFilter(aRed), False)
        Dim oFeat As IFeature = oCursor.NextFeature
        Do Until oFeat Is Nothing
            Dim sNod As String = CStr(FieldVal(oFeat, "IDNode", ""))
            If dicHead.ContainsKey(sNod) Then
                oFeat.Value(oFeat.Fields.FindField("Nod_PDinamica")) = CDbl(NetGetNodeInfo(sNod, NodeInfo.PDin))
                oCursor.UpdateFeature(oFeat)
            End If
            oFeat = oCursor.NextFeature
        Loop
        oCursor = NetArcFClass().Update(ModOptimizacion.RedFilter(aRed), False)
        oFeat = oCursor.NextFeature
        Do Until oFeat Is Nothing
            Dim vRes As Double() = Nothing
            If dicArcRes.TryGetValue(CStr(FieldVal(oFeat, "IDArc", "")), vRes) Then
                oFeat.Value(oFeat.Fields.FindField("TUB_PDinamica")) = vRes(0)
                oFeat.Value(oFeat.Fields.FindField("TUB_Pertotales")) = vRes(1)
                If vRes(3) > 0 Then oFeat.Value(oFeat.Fields.FindField("TUB_PerContinuas")) = vRes(1) / vRes(3)
                oFeat.Value(oFeat.Fields.FindField("TUB_Velocidad")) = vRes(2)
                oCursor.UpdateFeature(oFeat)
            End If
            oFeat = oCursor.NextFeature
        Loop
    End Sub

End Module
