Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

' Checks of the turns and the search for pressure-reducing valve (VRP) locations of
' Mod_Dimensionamiento (the sizing routines are in Mod_Dimensionamiento.vb).
Partial Module Mod_Dimensionamiento

    ''' <summary>
    ''' True when every outlet (TOM, EMI) of network sRed in oProjecte has a turn (TURNO 1 or more);
    ''' with iTurno other than -1, also when that turn has outlets. The outlets without a turn are
    ''' reported when bShowMsg.
    ''' </summary>
    Public Function CheckTurnosNetwork(ByVal oProjecte As cProjecte, ByVal sRed As String, ByVal bShowMsg As Boolean, ByVal iTurno As Integer) As Boolean
        Dim lTomas As List(Of cNodos) = oProjecte.lNodes.FindAll(Function(w) w.RED = sRed And (w.TIPUS = "TOM" Or w.TIPUS = "EMI"))
        Dim lSinTurno As List(Of cNodos) = lTomas.FindAll(Function(w) w.TURNO < 1)
        If lSinTurno.Count > 0 Then
            If bShowMsg Then
                MsgBox("Red " & sRed & ": " & lSinTurno.Count & " tomas sin turno:" & vbCrLf &
                       String.Join(", ", lSinTurno.Take(20).Select(Function(w) w.IDNode)), MsgBoxStyle.Exclamation, "SIGOPRAM")
            End If
            Return False
        End If
        If iTurno <> -1 AndAlso Not lTomas.Exists(Function(w) w.TURNO = iTurno) Then
            If bShowMsg Then MsgBox("Red " & sRed & ": el turno " & iTurno & " no tiene tomas", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Largest static pressure allowed at a node: its PL_PMax, else the PMaxima of the pipe of its
    ''' parent arc in the project's range; 0 when neither is known (no limit).
    ''' </summary>
    Private Function PMaxNodo(ByVal oNodo As cNodos, ByVal oProjecte As cProjecte) As Double
        If oNodo.PL_PMax > 0 Then Return oNodo.PL_PMax
        If oNodo.oArcPare Is Nothing OrElse oNodo.oArcPare.TUB_Material Is Nothing Then Return 0
        Dim sMat As String = oNodo.oArcPare.TUB_Material
        Dim oTub As cTuberias = oProjecte.lTab_Tuberias.Find(Function(t) t.Referencia = sMat)
        If oTub Is Nothing Then Return 0
        Return oTub.PMaxima
    End Function

    ''' <summary>
    ''' Looks for pressure-reducing valve (VRP) locations below oResNode so that no node's static
    ''' pressure exceeds its maximum (PMaxNodo). Going down the network, at the first node whose
    ''' static pressure is too high, a VRP goes on the node above it (the last one still within its
    ''' limit); its setting is the highest head every node below it can bear (least Z plus maximum),
    ''' as a pressure over its Z. Static pressures are recomputed with each new VRP and the search
    ''' goes on until no node is over its limit. The VRPs are written to Nodos (TIPUS VRP, HMAX the
    ''' setting) with a VRP row in TAB_NOD_EQUIPS, as the sizing does; with bShowMsg the result is
    ''' shown. Returns the IDNodes of the new VRPs.
    ''' </summary>
    Public Function DimensionaXS5RI(ByVal oResNode As cNodos, ByVal oProjecte As cProjecte, ByVal bShowMsg As Boolean) As List(Of String)
        Dim lVRP As New List(Of String)
        If oResNode Is Nothing Then
            If bShowMsg Then MsgBox("La red no tiene nodo RES", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return lVRP
        End If
        If oProjecte.lTab_Tuberias Is Nothing OrElse oProjecte.lTab_Tuberias.Count = 0 Then oProjecte.SetTuberiasDic(True)
        Dim lSinSolucion As New List(Of String)
        Dim lRed As List(Of cNodos) = oResNode.lNodosAvall.OrderBy(Function(w) w.L).ToList
        Do
            oProjecte.CalcularPresionEstaticaNodos()
            Dim oExcede As cNodos = lRed.Find(Function(w) Not lSinSolucion.Contains(w.IDNode) AndAlso
                                                   PMaxNodo(w, oProjecte) > 0 AndAlso w.NOD_PEstatica > PMaxNodo(w, oProjecte) + 0.001)
            If oExcede Is Nothing Then Exit Do
            Dim oVRP As cNodos = If(oExcede.oArcPare Is Nothing, Nothing, oExcede.oArcPare.lNodesArc(0))
            If oVRP Is Nothing OrElse oVRP Is oResNode OrElse oVRP.TIPUS = "VRP" Then
                ' Nothing above it can take a valve: the node itself gets it when it can.
                oVRP = oExcede
            End If
            If oVRP.TIPUS = "VRP" Or oVRP.TIPUS = "RES" Then
                lSinSolucion.Add(oExcede.IDNode)
                Continue Do
            End If
            ' Highest head the nodes below the valve bear.
            Dim dHMax As Double = Double.MaxValue
            For Each oNd As cNodos In lRed.FindAll(Function(w) w.L >= oVRP.L And w.R <= oVRP.R)
                Dim dPMax As Double = PMaxNodo(oNd, oProjecte)
                If dPMax > 0 Then dHMax = Math.Min(dHMax, oNd.Z + dPMax)
            Next
            oVRP.TIPUS = "VRP"
            oVRP.EN_Setting = dHMax - oVRP.Z
            oVRP.HMax = oVRP.EN_Setting
            lVRP.Add(oVRP.IDNode)
        Loop

        GrabaVRPs(oProjecte, lVRP)
        If bShowMsg Then
            Dim sMsg As String = "VRPs propuestas en la red '" & oProjecte.sRED & "': " & lVRP.Count
            For Each sID As String In lVRP
                Dim oNd As cNodos = oProjecte.GetNodo(sID)
                sMsg &= vbCrLf & sID & ": consigna " & Math.Round(oNd.EN_Setting, 2) & " m"
            Next
            If lSinSolucion.Count > 0 Then sMsg &= vbCrLf & "Sin solución: " & String.Join(", ", lSinSolucion)
            MsgBox(sMsg, MsgBoxStyle.Information, "SIGOPRAM")
        End If
        Return lVRP
    End Function

    ''' <summary>Writes the new VRPs to Nodos (TIPUS, HMAX) and adds their VRP row to TAB_NOD_EQUIPS.</summary>
    Private Sub GrabaVRPs(ByVal oProjecte As cProjecte, ByVal lVRP As List(Of String))
        If lVRP.Count = 0 Then Exit Sub
        g_oGlobalsArcGis.GetProjectFClasses(False)
        Dim oTabEquips As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobals.sGeoPath, "TAB_NOD_EQUIPS")
        For Each sID As String In lVRP
            Dim oNd As cNodos = oProjecte.GetNodo(sID)
            Dim oQF As IQueryFilter = New QueryFilter
            oQF.WhereClause = "idnode='" & Replace(sID, "'", "''") & "'"
            Dim oCursor As IFeatureCursor = g_oGlobalsArcGis.oNodFClass.Update(oQF, False)
            Dim oFeat As IFeature = oCursor.NextFeature
            If oFeat IsNot Nothing Then
                oFeat.Value(oFeat.Fields.FindField("TIPUS")) = "VRP"
                oFeat.Value(oFeat.Fields.FindField("HMAX")) = oNd.EN_Setting
                oCursor.UpdateFeature(oFeat)
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(oCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCursor)
            If oTabEquips Is Nothing Then Continue For
            oQF.WhereClause = "Node_ID='" & Replace(sID, "'", "''") & "'"
            If oTabEquips.Search(oQF, False).NextRow Is Nothing Then
                Dim oIns As ICursor = oTabEquips.Insert(True)
                Dim oBuf As IRowBuffer = oTabEquips.CreateRowBuffer
                oBuf.Value(oBuf.Fields.FindField("Node_ID")) = sID
                oBuf.Value(oBuf.Fields.FindField("N")) = 1
                oBuf.Value(oBuf.Fields.FindField("NOM")) = "VRP"
                oBuf.Value(oBuf.Fields.FindField("CURVA_ID")) = -1
                oIns.InsertRow(oBuf)
                oIns.Flush()
                If System.Runtime.InteropServices.Marshal.IsComObject(oIns) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oIns)
            End If
        Next
    End Sub

End Module
