' Sizes irrigation networks by running a linear-programming pipe optimiser and then checking the
' result with a hydraulic simulation of every irrigation turn. dimensionaRI simulates, optimises,
' writes the chosen materials, simulates again with adjusted arc lengths, places or updates VRP
' nodes with a maximum head, and simulates a last time before reporting cost. DimensionaXS runs
' the optimiser once, with solver settings read from the network metadata, and then recalculates
' pressures. RI_CalcularQP writes the simulation input, runs all turns, and stores worst-case
' dynamic and static results on arc and node features. All three rebuild the shared in-memory
' network before work, because each stage reads it through NetGetArcInfo and NetGetNodeInfo.
Imports System.Math

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ADODB

Module Mod_Dimensionamiento
#Region "DIMENSIONAMIENTO RES-ARCS //RAMAS RI"

    ''' <summary>
    ''' Sizes network aRed in three simulation passes with the optimiser and a VRP placement step
    ''' between them. It does nothing when the first RI_CalcularQP returns False, which happens only
    ''' when the TURNO field is bad.
    ''' </summary>
    Public Sub dimensionaRI(ByVal aRed As String)
        Dim Dimensions As Dictionary(Of String, Integer)
        Dim Porviar As Double
        Dim varTUB As Dictionary(Of String, Double)
        Dim ImporteTotalObj As Double
        Dim iRes As Integer
        Dim material As String
        Dim idnodeRed As String
        Dim rs As New Recordset
        Dim varNodes As New Dictionary(Of String, Object)
        ' The solver settings are fixed here: no semicontinuous variables and a 60-second limit.
        ' DimensionaXS reads both from the network metadata instead.
        Dim SemiContVars As Boolean = False
        'aumentar tiempo ejecución optimización
        Dim Timeout As Long = 60
        Dim pdh As Double
        Dim longitud As Double
        Dim COTA_NOD_min As Double
        Dim NodIni As Double
        Dim QMat As Double
        Dim longitud_variable As Double
        Dim DN As Double
        Dim IDnode As String
        Dim nfin As String
        Dim nn As String
        Dim COTA_DIN As Double
        Dim NodoFin As Double
        Dim featureCursor As IFeatureCursor
        Dim feature As IFeature
        Dim filter As IQueryFilter
        Dim pycLongitud As Double
        Dim DicUserArcData As Dictionary(Of String, Double)
        Dim FLength As Double
        Dim pmat As String
        Dim matList As List(Of Object)
        Dim TreshOTHER As Double
        Dim COTA_NOD_MAX As Double
        Dim CursorEquips As ICursor
        Dim RowEquis As IRow
        Dim RowBuffer As IRowBuffer
        Dim TabEquis As ITable

        ' The result only says whether TURNO was valid. A failed simulation still returns True, so
        ' this does not guard against it.
        Dim ENET As Boolean = RI_CalcularQP(aRed)

        'Si es con solución física hay que comprobarlo...
        If ENET Then
            'Efectuar balance Energético desde NodRes
            ModVar_NetWorkAnalysis.ClearNetMemory()
            ' The in-memory network is rebuilt from scratch. The singular-node domain is loaded
            ' both before and after the singular-node table is rewritten, so memory ends up
            ' matching the updated table.
            NetToMemory(aRed, True, Nothing)
            ' cargar tubs en memoria
            NetArcsToMemory(aRed)
            'Cargar nodos tipo trazado en memoria
            NetNodesToMemory(aRed, True)
            'Cargar dominio nodos singulares
            NetDominioNodosSingularestoMemory(aRed)
            'Actualizar la tabla de nodos singulares
            Actualiza_Tabla_Nodos_Singulares2(aRed)
            'Cargar dominio nodos singulares
            NetDominioNodosSingularestoMemory(aRed)

            idnodeRed = GetMetaRedInfo("IDNodeRes", aRed, False)
            ' The results are read afterwards through Dimensions, varNodes, Porviar (mathematical
            ' optimum cost) and varTUB (per-arc variable length). A return of 0 means solved and 1
            ' means no solution within the timeout. Any other value shows no message.
            iRes = LPSoveExecute2(SemiContVars, Timeout, idnodeRed, "RES", aRed, EnumModoQ.Tub_Q, True, True, True, 0, 0, 0, Dimensions, varNodes, Porviar, varTUB)
            If iRes = 0 Then
                filter = New QueryFilterClass
                ' Writes the chosen materials to the feature class and returns their total cost in
                ' ImporteTotalObj. The arcs are reloaded next so that NetGetArcInfo sees the new
                ' materials.
                ModOptimizacion.WriteMaterialesFC(aRed, Dimensions, False, varNodes, varTUB, ImporteTotalObj)
                NetArcsToMemory(aRed)

                matList = New List(Of Object)
                DicUserArcData = New Dictionary(Of String, Double)

                ' First pass. Each varTUB key is an arc identifier, used as the arc key in
                ' NetGetArcInfo even though the variable is named material. The value is scaled by
                ' 1000.
                For Each kvp As KeyValuePair(Of String, Double) In varTUB
                    material = kvp.Key
                    'Long (dimensionador)
                    longitud_variable = kvp.Value * 1000
                    'Long (Hazen)
                    longitud = NetGetArcInfo(material, ArcInfo.Length)
                    'Q
                    QMat = NetGetArcInfo(material, ArcInfo.Tub_Q)
                    'Material 
                    pmat = NetGetArcInfo(material, ArcInfo.Material)
                    ' The arc's material must exist in g_DicGamaTuberias. Otherwise matList stays
                    ' Nothing and the indexing below throws. Index 2 holds the inner diameter and
                    ' index 5 the fixed length passed to GetdH.
                    ModOptimizacion.g_DicGamaTuberias.TryGetValue(pmat, matList)
                    'diámetro Interior
                    DN = matList(2)
                    'Long fija
                    pycLongitud = matList(5)
                    'dH
                    pdh = ModOptimizacion.GetdH(QMat, DN, pycLongitud, 1)
                    ' The length sent to the simulator is the variable length divided by the head
                    ' loss per arc. For example, a value of 0.3 gives 300, and with pdh 0.02 the
                    ' result is 15000.
                    FLength = longitud_variable / pdh
                    DicUserArcData.Add(material, FLength)
                Next kvp

                ' Re-simulates with these per-arc lengths through UserArcLengthDic. The return
                ' value is ignored because TURNO was already validated.
                RI_CalcularQP(aRed, False, DicUserArcData)

                ' Rebuilds memory again so that node pressures from the second simulation are read
                ' below.
                ModVar_NetWorkAnalysis.ClearNetMemory()
                NetToMemory(aRed, True, Nothing)
                NetArcsToMemory(aRed)
                'Cargar nodos tipo trazado en memoria
                NetNodesToMemory(aRed, True)
                'Cargar dominio nodos singulares
                NetDominioNodosSingularestoMemory(aRed)
                'Actualizar la tabla de nodos singulares
                Actualiza_Tabla_Nodos_Singulares2(aRed)
                'Cargar dominio nodos singulares
                NetDominioNodosSingularestoMemory(aRed)

                ' Second pass. Only arcs whose scaled variable length exceeds 2 get a VRP
                ' adjustment, for example a value of 0.003 gives 3.
                For Each kvp As KeyValuePair(Of String, Double) In varTUB
                    material = kvp.Key
                    'Long (dimensionador)
                    longitud_variable = kvp.Value * 1000
                    'Si ha crecido el tramo con longitud_variable
                    If longitud_variable > 2 Then
                        '-------------------------------------------------
                        'Reajustar cota del nodo fin para conseguir presión admisible
                        '-------------------------------------------------
                        'Long (Hazen)
                        longitud = NetGetArcInfo(material, ArcInfo.Length)
                        nfin = NetGetArcInfo(material, ArcInfo.NFin)
                        ' nfin is the arc's end node and nn its start node. NodoFin actually holds
                        ' the start node's dynamic pressure.
                        nn = NetGetArcInfo(material, ArcInfo.Nini)

                        NodoFin = NetGetNodeInfo(nn, NodeInfo.PDin)
                        COTA_DIN = NetGetNodeInfo(nfin, NodeInfo.PDin)
                        ' COTA_NOD_min is the dynamic head at the end node, that is pressure plus
                        ' elevation.
                        COTA_NOD_min = COTA_DIN + NetGetNodeInfo(nfin, NodeInfo.Z)
                        NodIni = NodoFin + NetGetNodeInfo(nn, NodeInfo.Z)

                        'Q
                        QMat = NetGetArcInfo(material, ArcInfo.Tub_Q)
                        'Material 
                        pmat = NetGetArcInfo(material, ArcInfo.Material)
                        ModOptimizacion.g_DicGamaTuberias.TryGetValue(pmat, matList)
                        'diámetro Interior
                        DN = matList(2)
                        'Long fija
                        pycLongitud = matList(5)
                        'dH
                        pdh = ModOptimizacion.GetdH(QMat, DN, pycLongitud, 1)

                        Dim TipoNod As String = NetGetNodeInfo(nfin, ModVar_NetWorkAnalysis.NodeInfo.Tipus)
                        Dim TipoNodIni As String = NetGetNodeInfo(nn, ModVar_NetWorkAnalysis.NodeInfo.Tipus)
                        Dim tipoDist As String = NetGetNodeInfo(nfin, ModVar_NetWorkAnalysis.NodeInfo.Tipus)
                        ' For an EMI or NOD end, the VRP goes at length minus 1 upstream and its
                        ' HMAX adds the head loss of that stretch. Example: head 120, pdh 0.01,
                        ' length 500, start Z 110 gives TreshOTHER 499 and HMAX 120 + 4.99 − 110 =
                        ' 14.99. For other ends, the distance is 1 and HMAX is the head minus pdh
                        ' minus the end node's elevation.
                        If tipoDist = "EMI" Or tipoDist = "NOD" Then
                            TreshOTHER = longitud - 1
                            COTA_NOD_MAX = (COTA_NOD_min + pdh * TreshOTHER) - NetGetNodeInfo(nn, ModVar_NetWorkAnalysis.NodeInfo.Z)
                        Else
                            TreshOTHER = 1
                            COTA_NOD_MAX = (COTA_NOD_min - pdh) - NetGetNodeInfo(nfin, ModVar_NetWorkAnalysis.NodeInfo.Z)
                        End If

                        ' When either end is already a VRP, only its HMAX changes. The end node is
                        ' preferred when both ends are VRPs.
                        If TipoNod = "VRP" Or TipoNodIni = "VRP" Then    'actualizar el nodo VRP antes de dimensionar
                            If TipoNod = "VRP" Then
                                IDnode = nfin
                            Else
                                IDnode = nn
                            End If

                            ' Single quotes in the identifier are doubled so that the WHERE clause
                            ' stays valid.
                            filter.WhereClause = "idnode='" & Replace(IDnode, "'", "''") & "'"
                            featureCursor = g_NodFClass.Update(filter, False)
                            feature = featureCursor.NextFeature()
                            ' NextFeature must return a row here. A missing node would leave
                            ' feature as Nothing.
                            feature.Value(feature.Fields.FindField("HMAX")) = COTA_NOD_MAX
                            featureCursor.UpdateFeature(feature)
                            If System.Runtime.InteropServices.Marshal.IsComObject(featureCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(featureCursor)
                            featureCursor = Nothing
                        Else
                            'Actualizar Hmax del arranque
                            IDnode = SelectUpStreamDistance(nfin, TreshOTHER, "VRP", False)
                            ' Looks upstream of the end node by TreshOTHER, then turns the
                            ' returned node into a VRP with the computed HMAX.
                            filter.WhereClause = "idnode='" & Replace(IDnode, "'", "''") & "'"
                            featureCursor = g_NodFClass.Update(filter, False)
                            feature = featureCursor.NextFeature()
                            feature.Value(feature.Fields.FindField("TIPUS")) = "VRP"
                            feature.Value(feature.Fields.FindField("HMAX")) = COTA_NOD_MAX
                            featureCursor.UpdateFeature(feature)
                            If System.Runtime.InteropServices.Marshal.IsComObject(featureCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(featureCursor)
                            featureCursor = Nothing

                            'Añadir Nodo Equipo para el respectivo nodo VRP
                            TabEquis = GetTableFromGeoDataBase(g_GeoPath, "TAB_NOD_EQUIPS")
                            ' From here on, filter is this new object. Later iterations still
                            ' reset its WhereClause before each node update, so reusing it is
                            ' harmless.
                            filter = New QueryFilterClass
                            filter.WhereClause = "Node_ID='" & Replace(IDnode, "'", "''") & "'"
                            CursorEquips = TabEquis.Update(filter, False)
                            RowEquis = CursorEquips.NextRow
                            ' An equipment row is inserted only when the node has none, so
                            ' repeated runs do not duplicate VRP equipment.
                            If RowEquis Is Nothing Then
                                If System.Runtime.InteropServices.Marshal.IsComObject(CursorEquips) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(CursorEquips)
                                CursorEquips = Nothing
                                CursorEquips = TabEquis.Update(Nothing, False)
                                If System.Runtime.InteropServices.Marshal.IsComObject(CursorEquips) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(CursorEquips)
                                ' The insert cursor is buffered, so the row is written only when
                                ' Flush is called below.
                                CursorEquips = TabEquis.Insert(True)
                                RowBuffer = TabEquis.CreateRowBuffer
                                RowBuffer.Value(RowBuffer.Fields.FindField("Node_ID")) = IDnode
                                ' A new VRP equipment gets count 1, name VRP and curve −1.
                                RowBuffer.Value(RowBuffer.Fields.FindField("N")) = 1
                                RowBuffer.Value(RowBuffer.Fields.FindField("NOM")) = "VRP"
                                RowBuffer.Value(RowBuffer.Fields.FindField("CURVA_ID")) = -1
                                CursorEquips.InsertRow(RowBuffer)
                                CursorEquips.Flush()
                            End If
                            If System.Runtime.InteropServices.Marshal.IsComObject(CursorEquips) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(CursorEquips)
                            CursorEquips = Nothing

                            ' When the arc starts at a reservoir, arcs and topology are reloaded
                            ' so the new VRP is visible, and an upstream NOD search is run. Its
                            ' return value is discarded.
                            If TipoNodIni = "RES" Then
                                NetArcsToMemory(aRed)
                                NetTopoToMemory(aRed, False)
                                SelectUpStreamDistance(IDnode, 1, "NOD", False)
                            End If
                        End If
                    End If 'crece tramo

                Next kvp

                'Resultados económicos
                ModVar_NetWorkAnalysis.ClearNetMemory()
                ' A third rebuild, followed by a final simulation that uses the new VRP nodes and
                ' HMAX values, so the features show the final pressures.
                NetToMemory(aRed, True, Nothing)
                NetArcsToMemory(aRed)
                'Cargar nodos tipo trazado en memoria
                NetNodesToMemory(aRed, True)
                'Cargar dominio nodos singulares
                NetDominioNodosSingularestoMemory(aRed)
                'Actualizar la tabla de nodos singulares
                Actualiza_Tabla_Nodos_Singulares2(aRed)
                'Cargar dominio nodos singulares
                NetDominioNodosSingularestoMemory(aRed)

                RI_CalcularQP(aRed)

                ' Reports the cost against the optimum. Example: cost 110 and optimum 100 give a
                ' difference of 10 and 10.0%.
                MsgBox("Resultado económico obtenido: " & Math.Round(ImporteTotalObj, 2).ToString("C", System.Globalization.CultureInfo.CurrentCulture) & vbCrLf & _
                Math.Round(ImporteTotalObj - Porviar, 2).ToString("C", System.Globalization.CultureInfo.CurrentCulture) & _
                "(" & Math.Round((ImporteTotalObj / Porviar * 100.0 - 100), 1) & "%) del óptimo matemático (" & _
                Math.Round(Porviar, 2).ToString("C", System.Globalization.CultureInfo.CurrentCulture) & ")")

            ElseIf iRes = 1 Then
                MsgBox("No se ha encontrado solución optima en " & Timeout & " segundos" & vbCrLf & "Incremente el tiempo disponible en PREFERENCIAS o utilice variables contínuas")
            End If
            ' The map is redrawn in every case once the first simulation passed.
            g_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Asks for confirmation, then loads the network, including the Clement flow data on the arcs,
    ''' and runs the optimiser with the semicontinuous and timeout settings stored for the network.
    ''' On success it writes the materials, reports the cost against the optimum, and recalculates
    ''' pressures. Unlike dimensionaRI, it does no preliminary simulation and no VRP placement.
    ''' </summary>
    Public Sub DimensionaXS(ByVal aRed As String)
        Dim varNodes As Dictionary(Of String, Object)
        Dim Resultado As MsgBoxResult = MsgBox("Dimensionar red '" & aRed & "'?", MsgBoxStyle.YesNo, "SIGOPRAM")
        Dim Dimensions As Dictionary(Of String, Integer)
        Dim iRes As Integer
        Dim costo As Double
        Dim iSVC As Boolean
        Dim lTimeout As Long
        Dim ImporteTotalObj As Double
        Dim IdnodoRED As String

        If Resultado = MsgBoxResult.Yes Then

            ' The setting names are upper-cased before the lookup.
            iSVC = GetMetaRedInfo(UCase("LP_SemiContVar"), aRed, True)
            lTimeout = GetMetaRedInfo(UCase("LP_Timeout"), aRed, True)

            ModVar_NetWorkAnalysis.ClearNetMemory()
            NetToMemory(aRed, True, Nothing)
            ' cargar tubs en memoria
            NetArcsToMemory(aRed)
            'Cargar nodos tipo trazado en memoria
            NetNodesToMemory(aRed, True)
            'Cargar dominio nodos singulares
            NetDominioNodosSingularestoMemory(aRed)
            ' Loads the Clement design flows into arc memory before optimising. This step does not
            ' occur in dimensionaRI.
            NetSetClementDataIntoArcsMemory(aRed, 0, True, False)
            'Actualizar tabla nodos singulares
            Actualiza_Tabla_Nodos_Singulares2(aRed)
            'Cargar dominio nodos singulares
            NetDominioNodosSingularestoMemory(aRed)

            IdnodoRED = GetMetaRedInfo("IDNodeRes", aRed, False)

            ' The ninth argument is False and no tube-length dictionary is requested, so no
            ' per-arc variable length is produced here.
            iRes = LPSoveExecute2(iSVC, lTimeout, IdnodoRED, "RES", aRed, EnumModoQ.Tub_Q, True, True, False, 0, 0, 0, Dimensions, varNodes, costo, Nothing)

            If iRes = 0 Then
                ModOptimizacion.WriteMaterialesFC(aRed, Dimensions, False, varNodes, Nothing, ImporteTotalObj)

                MsgBox("Resultado económico obtenido: " & Math.Round(ImporteTotalObj, 2).ToString("C", System.Globalization.CultureInfo.CurrentCulture) & vbCrLf & _
                Math.Round(ImporteTotalObj - costo, 2).ToString("C", System.Globalization.CultureInfo.CurrentCulture) & _
                "(" & Math.Round((ImporteTotalObj / costo * 100.0 - 100), 1) & "%) del óptimo matemático (" & _
                Math.Round(costo, 2).ToString("C", System.Globalization.CultureInfo.CurrentCulture) & ")")

                ' Pressures are recomputed only after the new materials are written.
                ModClement.CalcularPresiones(aRed)

            ElseIf iRes = 1 Then
                MsgBox("No se ha encontrado solución optima en " & lTimeout & " segundos" & vbCrLf & "Incremente el tiempo disponible en PREFERENCIAS o utilice variables contínuas")
            End If
            g_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        End If
    End Sub
#End Region

#Region "RI-EN"

    ''' <summary>
    ''' Simulates every irrigation turn of aRed and writes the worst-case results onto arc and node
    ''' features. Among all turns, it keeps for each node the result with the largest flow value.
    ''' Static pressure comes from the lowest head allowed by the node's upstream singular nodes.
    ''' UserArcLengthDic overrides arc lengths in the input file. Returns False only when no TURNO
    ''' greater than zero exists.
    ''' </summary>
    Public Function RI_CalcularQP(ByVal aRed As String, Optional ByVal AlertaNoMaterial As Boolean = False, _
                                  Optional ByVal UserArcLengthDic As Dictionary(Of String, Double) = Nothing) As Boolean
        Dim cotaMIN As Double

        ModVar.NetToMemory(aRed, False, Nothing)
        'Comprobar tabla nodos singulares
        Actualiza_Tabla_Nodos_Singulares2(aRed)

        ModVar_NetWorkAnalysis.NetTopoToMemory(aRed, False)
        ModVar_NetWorkAnalysis.NetArcsToMemory(aRed)
        'Cargar nodos tipo trazado en memoria
        ModVar_NetWorkAnalysis.NetNodesToMemory(aRed, False)
        'Cargar dominio nodos singulares
        ModVar_NetWorkAnalysis.NetDominioNodosSingularestoMemory(aRed)

        ModVar.OpenGeoCon(ModVar.g_GeoPath)

        ' Every node of the network is set to EN_Status 1 before the input file is written.
        ModVar.g_workspace.ExecuteSQL("Update Nodos Set EN_Status=1 where Red='" & Replace(aRed, "'", "''") & "'")

        Dim ENET_Valida As Integer
        Dim NumeroCicloTotal As Integer
        Dim Continuar As Boolean = True
        Dim ENETrpt As String = g_SimulPath & "\" & g_Simul & "\ENet_report.txt"
        Dim FCursor As IFeatureCursor
        Dim feat As IFeature
        Dim NodosPress As Dictionary(Of String, Object)
        Dim hmaxima As Double
        Dim i As Integer
        Dim featureCursor As IFeatureCursor
        Dim feature As IFeature
        Dim pHMIN As Double
        Dim SpatialFilter As IQueryFilter
        Dim key As String
        Dim Res_DinValues As List(Of Double)
        Dim LPElementsDic As Dictionary(Of String, Object)
        Dim DicStaticPres As Dictionary(Of String, Double)
        Dim AllTurnValuesDicPerTurno As Dictionary(Of String, Object)
        Dim DicStatPressArcsTemp As Dictionary(Of String, Double)
        Dim ArcValues As List(Of Double)
        Dim LevelsList As List(Of Object)
        Dim sNIN As String
        Dim cota As Double
        Dim ListaSpring As List(Of String)
        Dim tmax As Integer
        Dim cotaNodo As Double
        Dim keyVals As KeyValuePair(Of String, Object)

        If aRed <> "TODAS" Then
            ' TODAS means all networks, so no filter is applied to the turn count.
            NumeroCicloTotal = GetMaxValue(g_NodFClass, "TURNO", "Red ='" & Replace(aRed, "'", "''") & "'")
        Else
            NumeroCicloTotal = GetMaxValue(g_NodFClass, "TURNO", "")
        End If

        ' GetMaxValue gives 0 when no node of the network has a TURNO; that is reported as a null is.
        If IsDBNull(NumeroCicloTotal) = False AndAlso NumeroCicloTotal > 0 Then
            ' The input file and report share the current simulation folder.
            g_ENNetFile = g_SimulPath & "\" & ModVar.g_Simul & "\ENet.inp"

            ' AlertaNoMaterial and the optional length overrides go straight into the input file
            ' writer.
            WriteInputFileNIter(g_ENNetFile, g_GeoCon, g_Simul, 1, aRed, False, Nothing, Nothing, False, _
                                AlertaNoMaterial, UserArcLengthDic)

            ' Runs turns 1 to NumeroCicloTotal. Zero means success, and the results are stored in
            ' g_ENResultsDic keyed by turn.
            ENET_Valida = SimulateNetScenarios(1, 1, NumeroCicloTotal, g_GeoCon, g_ENNetFile, ENETrpt, 1, "PMin", aRed, 3)

            ' The connection is closed before reading results, which come from memory and the
            ' feature cursors.
            ModVar.CloseGeoCon()

            If ENET_Valida = 0 Then

                LPElementsDic = New Dictionary(Of String, Object)
                AllTurnValuesDicPerTurno = New Dictionary(Of String, Object)
                ArcValues = New List(Of Double)
                Res_DinValues = New List(Of Double)
                NodosPress = New Dictionary(Of String, Object)
                DicStaticPres = New Dictionary(Of String, Double)
                ListaSpring = New List(Of String)
                LevelsList = New List(Of Object)

                ' The same RED filter serves both the arc cursor and the node cursor.
                SpatialFilter = New QueryFilterClass
                SpatialFilter.WhereClause = "RED='" & Replace(aRed, "'", "''") & "'"

                'Loop through resultats Outputs
                FCursor = g_ArcFClass.Update(SpatialFilter, False)
                feat = FCursor.NextFeature

                'Recorrer todos los turnos
                For tmax = 1 To NumeroCicloTotal

                    ' Each turn from 1 to NumeroCicloTotal must have results with a "1" entry, or
                    ' the following loop gets Nothing.
                    g_ENResultsDic.TryGetValue(tmax, LPElementsDic)
                    LPElementsDic.TryGetValue("1", AllTurnValuesDicPerTurno)

                    For Each keyVals In AllTurnValuesDicPerTurno
                        key = keyVals.Key
                        ArcValues = keyVals.Value

                        NodosPress.TryGetValue(key, Res_DinValues)
                        If Res_DinValues Is Nothing Then
                            NodosPress.Add(key, ArcValues)
                        Else
                            ' Keeps the turn whose element 5, the flow, is highest, and all of
                            ' that turn's other values go with it. Example: turn 1 flow 12 and
                            ' turn 2 flow 15 means turn 2 is kept.
                            If ArcValues(5) > Res_DinValues(5) Then
                                NodosPress.Item(key) = ArcValues
                            End If
                        End If
                    Next

                Next

                DicStatPressArcsTemp = New Dictionary(Of String, Double)

                'Para cada tubería
                Do While Not feat Is Nothing
                    ' Each arc takes the results of its end node.
                    key = feat.Value(feat.Fields.FindField("NFin"))
                    NodosPress.TryGetValue(key, ArcValues)
                    If Not ArcValues Is Nothing Then
                        feat.Value(feat.Fields.FindField("TUB_PDinamica")) = ArcValues(3)
                        feat.Value(feat.Fields.FindField("TUB_Velocidad")) = ArcValues(6)
                        feat.Value(feat.Fields.FindField("TUB_Q")) = ArcValues(5) / 1000

                        'nodos singulares con sus requisitos de presión
                        ModVar_NetWorkAnalysis.g_dicNodeUSSingularNodes.TryGetValue(key, ListaSpring)
                        ' 99999 is the starting value for the minimum. An end node with no
                        ' upstream singular nodes keeps it, so its static pressure becomes 99999
                        ' minus its elevation.
                        cota = 99999
                        cotaMIN = 99999
                        If Not ListaSpring Is Nothing Then
                            For i = 0 To ListaSpring.Count - 1
                                sNIN = ListaSpring(i)
                                ' A reservoir's maximum head is raised to at least its minimum
                                ' pressure. Example: RES Z 200, Hmax 30, PMin 35 gives 235, VRP Z
                                ' 150, Hmax 60 gives 210, so the minimum is 210.
                                If NetGetNodeInfo(sNIN, ModVar_NetWorkAnalysis.NodeInfo.Tipus) = "RES" Then
                                    hmaxima = NetGetNodeInfo(sNIN, ModVar_NetWorkAnalysis.NodeInfo.Hmax)
                                    pHMIN = NetGetNodeInfo(sNIN, ModVar_NetWorkAnalysis.NodeInfo.PMin)
                                    cotaNodo = NetGetNodeInfo(sNIN, ModVar_NetWorkAnalysis.NodeInfo.Z)
                                    If hmaxima < pHMIN Then hmaxima = pHMIN
                                    cota = cotaNodo + hmaxima
                                Else
                                    hmaxima = NetGetNodeInfo(sNIN, ModVar_NetWorkAnalysis.NodeInfo.Hmax)
                                    cotaNodo = NetGetNodeInfo(sNIN, ModVar_NetWorkAnalysis.NodeInfo.Z)
                                    cota = cotaNodo + hmaxima
                                End If
                                If cota < cotaMIN Then cotaMIN = cota
                            Next
                        End If

                        ModVar_NetWorkAnalysis.g_DicNodeINFO.TryGetValue(key, LevelsList)
                        cotaNodo = NetGetNodeInfo(key, ModVar_NetWorkAnalysis.NodeInfo.Z)
                        ' Static pressure is the lowest upstream head minus the end node's
                        ' elevation. With the example above and Z 120, it is 90.
                        feat.Value(feat.Fields.FindField("TUB_PEstatica")) = cotaMIN - cotaNodo
                        ' Dictionary.Add throws if two arcs with results share the same end node.
                        DicStatPressArcsTemp.Add(key, cotaMIN - cotaNodo)
                        ' Element 11 is the total loss. It is divided by the shape length to give
                        ' the loss per unit length.
                        feat.Value(feat.Fields.FindField("TUB_PerContinuas")) = ArcValues(11) / feat.Value(feat.Fields.FindField("shape_length"))
                        feat.Value(feat.Fields.FindField("TUB_Pertotales")) = ArcValues(11)
                        ' −1 marks singular losses as not computed.
                        feat.Value(feat.Fields.FindField("TUB_PerSingulares")) = -1
                        FCursor.UpdateFeature(feat)
                    End If
                    feat = FCursor.NextFeature
                Loop
                ' Flushes the pending arc updates before the node cursor is opened.
                FCursor.Flush()
                FCursor = Nothing

                'Para cada nodo
                featureCursor = g_NodFClass.Update(SpatialFilter, False)
                feature = featureCursor.NextFeature
                Do While Not feature Is Nothing
                    key = feature.Value(feature.Fields.FindField("IdNode"))
                    NodosPress.TryGetValue(key, ArcValues)
                    If Not ArcValues Is Nothing Then
                        feature.Value(feature.Fields.FindField("Nod_PDinamica")) = ArcValues(3)
                        ' Reuses the static pressure stored by the arc pass. The indexer throws
                        ' for a node that has results but ends no arc with results.
                        feature.Value(feature.Fields.FindField("Nod_PEstatica")) = DicStatPressArcsTemp(key)
                        featureCursor.UpdateFeature(feature)
                    End If
                    feature = featureCursor.NextFeature
                Loop
                featureCursor.Flush()
                featureCursor = Nothing

            Else
                ' On simulation failure, the report is opened with its default program and no
                ' features are changed.
                System.Diagnostics.Process.Start(ModVar.g_SimulPath & "\" & ModVar.g_Simul & "\ENet_report.txt")
            End If

        Else
            ' Continuar becomes False only here, so callers skip their work.
            MsgBox("Red " & aRed & " com campo [TURNO] mal informado!", MsgBoxStyle.Critical, "SIGOPRAM")
            Continuar = False
        End If

        ' Returns True also when the simulation itself failed.
        Return Continuar
    End Function

#End Region
End Module
