' Builds a hydraulic simulation input file as plain text with bracketed sections, from the
' project's node and arc lists. A remote service call ("GetEnetPart1") runs first, and its
' returned text starts the output buffer. The method then appends junctions, reservoirs, pipes,
' pumps, valves, curves, pump rules, emitters, fixed option blocks, coordinates and vertices in
' that order. Pumping-station nodes go into two parallel lists in the pump pass, and the curve,
' rule and vertex passes read those lists later. The text reaches disk only at the end, in one
' write, and the method returns True only when that write is reached.
Option Compare Text

Imports System.Data.OleDb
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft

Imports System.Xml.XPath

Imports System.IO
Imports Newtonsoft.Json.Linq

Partial Public Class cSimulador

    ''' <summary>
    ''' Returns False when the service reports an error, when a pipe lacks a material while
    ''' AlertaNoMaterial is set, or when any exception is raised. In each of these cases the target
    ''' file is left as the empty file created at the start.
    ''' </summary>
    Function WriteENetInputFile2(ByVal InputFileName As String, ByVal booLimitarQToma As Boolean, ByVal TipoEscenarioINPFile As Tipo_DemandaINPFile, ByVal AlertaNoMaterial As Boolean) As Boolean

        Dim strLinia As String
        Dim s As Integer
        Dim strNomFitxer As String
        Dim op As String

        Dim nodo As cNodos

        Dim DurationSim As Integer

        Dim FSIN As System.IO.FileStream

        ' DurationSim and the three ENgov_ values are written into the [TIMES] and [OPTIONS]
        ' sections near the end.
        DurationSim = 1
        Dim ENgov_headloss As Double = 0.001
        Dim ENgov_quality As Double = 0.001
        Dim ENgov_emitter As Double = 0.5

        strNomFitxer = ""
        ' Creates or truncates the target file and releases the handle straight away, so a failed
        ' run leaves an empty file rather than stale content. The real content is written later by
        ' WriteLineInFile.
        FSIN = System.IO.File.Create(InputFileName)
        FSIN.Close()

        strLinia = ""

        Try

            Dim IDNODE1 As String
            Dim IDNODE2 As String
            ' Appends closed-mesh links that are not already in the project's arc list. The
            ' Contains check keeps repeated calls from adding duplicates. This changes
            ' oProjecte.lArcos itself, not a copy.
            oProjecte.lArcos.AddRange(oProjecte.lArcosMalla.FindAll(Function(w As cArcos) Not oProjecte.lArcos.Contains(w))) 'add closed mesh links

            Dim lMeta As New List(Of cMeta)
            Dim lNodes As New List(Of cNodos)
            Dim lArcs As New List(Of cArcos)
            Dim Formula As String
            Dim flxLst_X As New List(Of Double)
            Dim flxLst_Y As New List(Of Double)
            Dim Xmax, Ymax, Xmin, Ymin, x, y As Double

            Dim df_demanda As Double

            Dim sb As New System.Text.StringBuilder

            ' Both variables now point to the project's own lists, so the empty lists allocated
            ' above are discarded. Changes made through lArcs, such as the mesh endpoints set
            ' below, reach the project.
            lNodes = oProjecte.lNodes
            lArcs = oProjecte.lArcos

            Formula = oProjecte.sHeadLossformula

            Dim oWSProjecte As cWSProjecte = New cWSProjecte(lNodes, lArcs)
            ' Only nodes and arcs tagged NORMAL are serialized and sent to the service. The local
            ' writing below still uses every node and arc.
            Dim lWSArcs As List(Of cWSArcos) = oWSProjecte.lWSArcos.FindAll(Function(w As cWSArcos) w.SYSTAG = TAG_ILICIT.NORMAL)
            Dim lWSNodos As List(Of cWSNodos) = oWSProjecte.lWSNodos.FindAll(Function(w As cWSNodos) w.sysTag = TAG_ILICIT.NORMAL)
            Dim sWSArc As String = JsonConvert.SerializeObject(lWSArcs)
            Dim sWSNod As String = JsonConvert.SerializeObject(lWSNodos)
            Dim WSInputData = New Dictionary(Of String, String)()
            WSInputData.Add("sInputlArcos", sWSArc)
            WSInputData.Add("sInputlNodos", sWSNod)
            WSInputData.Add("sCarpetaProyecto", oProjecte.sCarpetaproyecto)
            WSInputData.Add("user", oProjecte.oGlobals.sLicUser)
            WSInputData.Add("macAdress", oProjecte.oGlobals.sSerial)
            WSInputData.Add("version", oProjecte.oGlobals.sVersion + oProjecte.oGlobals.sSubVersion)
            WSInputData.Add("pcName", oProjecte.oGlobals.sPCName + oProjecte.oGlobals.sSubVersion)
            WSInputData.Add("dominio", oProjecte.oGlobals.sDomain + oProjecte.oGlobals.sSubVersion)
            WSInputData.Add("pw", oProjecte.oGlobals.sPW + oProjecte.oGlobals.sSubVersion)
            Dim respJSON_WS = New WebSerSigo(Of String)()
            respJSON_WS.RunWS("GetEnetPart1", WSInputData)

            ' A responseStatus of 0 is the only success path. The returned text goes first in the
            ' buffer. Junction lines are appended right after it, and no [JUNCTIONS] header is
            ' written here.
            If respJSON_WS.respWS.responseStatus = 0 Then
                Dim serviceResult As String = CType(respJSON_WS.respWS.serviceResult, String)

                sb.Append(serviceResult)
            Else
                MsgBox(respJSON_WS.respWS.returnMessage, MsgBoxStyle.Critical, "SIGOPRAM")
                WriteENetInputFile2 = False
                Exit Function
            End If

            '[JUNCTIONS]
            ';ID                  Elevation           Demand               
            strNomFitxer = "JUNCTIONS"
            op = ""
            ' Reservoirs are skipped here because they get their own section. Coordinates
            ' collected in this loop set the origin used later for [COORDINATES].
            For Each nodo In lNodes.FindAll(Function(w As cNodos) w.TIPUS <> "RES") 'these ones set on reservoirs section
                strLinia = nodo.IDNode
                Dim nodo_z As Double = nodo.Z
                x = nodo.X
                y = nodo.Y
                flxLst_X.Add(x)
                flxLst_Y.Add(y)
                op = ""

                ' An emitter node gets its user flow as demand only when that flow is positive.
                ' The [EMITTERS] pass below uses the same Q_user > 0 test.
                If nodo.TIPUS = "EMI" Then
                    df_demanda = If(nodo.Q_user > 0, nodo.Q_user, 0)

                Else
                    If nodo.TIPUS = "GOT" Then
                        df_demanda = 0
                        ' Demand is already zero, so the jump only skips the type checks and goes
                        ' straight to the line output.
                        GoTo destaca
                    ElseIf nodo.TIPUS = "RED" Then
                        Dim mesRed As Integer
                        ' Collects every regulation entry for this node. With opt fixed at 0, the
                        ' month comes from the first entry, and Find returns the first entry for
                        ' that month, which is that same first entry. A node with no entries makes
                        ' lnred(0) throw, and the handler reports it with this node ID.
                        Dim lnred = oProjecte.lNodosRED.FindAll(Function(w As cNodosRed) w.IDNode = strLinia)
                        Dim opt = 0
                        If opt = 0 Then
                            mesRed = lnred(0).oPatroReg.Mes
                        Else
                            mesRed = opt
                        End If

                        Dim i_nred = lnred.Find(Function(w As cNodosRed) w.oPatroReg.Mes = mesRed)
                        ' CalculaQClem must run before Q is read, since the demand written is the
                        ' Q it leaves on the entry.
                        i_nred.CalculaQClem()
                        df_demanda = i_nred.Q
                    ElseIf nodo.TIPUS = "TOM" Then
                        Dim Qtake As Double = nodo.Qn
                        ' Coverage cap equals QCoberturaTotal times dSuperficieMaj divided by
                        ' 10000. For example, 0.5 and 40000 give a cap of 2. With booLimitarQToma
                        ' set, a Qn of 3 is cut to 2, while a Qn of 1.5 stays 1.5.
                        Dim Qmaxcob As Double = nodo.oPatroReg.QCoberturaTotal * nodo.dSuperficieMaj / 10000

                        If booLimitarQToma = True Then
                            df_demanda = Math.Min(Qtake, Qmaxcob)
                        Else
                            df_demanda = Qtake
                        End If
                        'If scenario is 'user' then adjust demand to user status
                        If TipoEscenarioINPFile = Tipo_DemandaINPFile.User Then
                            ' In the user scenario, the capped or uncapped demand is scaled by the
                            ' node's EN_STATUS value.
                            df_demanda = df_demanda * nodo.EN_STATUS
                        End If
                    Else
                        df_demanda = 0
                    End If
                End If

destaca:
                ' Implicit Double-to-String conversion follows the current culture and may use a
                ' comma. Swapping it for a dot keeps decimals readable in the file, and every
                ' numeric field below goes through the same Replace.
                sb.AppendLine(strLinia & vbTab & Replace(nodo_z, ",", ".") & vbTab & Replace(df_demanda, ",", ".") & vbTab & op & vbTab & "; ")

            Next

            ' Extents come only from the non-reservoir nodes gathered so far. Reservoir
            ' coordinates are added to the lists afterwards, but the minimums are not recomputed.
            ' A reservoir west or south of every junction therefore gets a negative shifted
            ' coordinate.
            Xmax = flxLst_X.Max
            Ymax = flxLst_Y.Max
            Xmin = flxLst_X.Min
            Ymin = flxLst_Y.Min

            op = ""
            sb.AppendLine("")

            'write out the reservoir
            sb.AppendLine("[RESERVOIRS]")
            strNomFitxer = "RESERVOIRS"
            sb.AppendLine(";ID                  Head            Pattern         ")
            For Each nodo In lNodes.FindAll(Function(w As cNodos) w.TIPUS = "RES")
                flxLst_X.Add(nodo.X)
                flxLst_Y.Add(nodo.Y)
                Dim PtoLibre As String
                If nodo.TIPUS = "RES" Then
                    Dim aguas_abajo_limit As Double?
                    ' Fixed head is elevation plus PL_SourceHead when that value exists, otherwise
                    ' elevation plus PMin. For example, Z = 100 and PL_SourceHead = 25 give a head
                    ' of 125.
                    aguas_abajo_limit = nodo.PL_SourceHead
                    If aguas_abajo_limit.HasValue Then
                        Dim k As Double = nodo.Z
                        aguas_abajo_limit = nodo.PL_SourceHead
                        aguas_abajo_limit = k + aguas_abajo_limit
                        PtoLibre = aguas_abajo_limit.Value
                    Else
                        PtoLibre = nodo.Z + nodo.PMin
                    End If
                Else
                    If oProjecte.iTipoProj = cProjecte.Tipo_Reg.Reg_Interior Then
                        If nodo.TIPUS = "VRP" Then
                            PtoLibre = nodo.Z + nodo.PMin
                        Else
                            PtoLibre = nodo.Z + nodo.HMax
                        End If

                    Else
                        PtoLibre = nodo.Z + nodo.HMax

                    End If

                End If
                sb.AppendLine(nodo.IDNode & vbTab & Replace(PtoLibre, ",", ".") & vbTab & vbTab & "; ")


            Next

            sb.AppendLine("")
            'Write out the Tanks
            '[TANKS]
            strNomFitxer = "TANKS"

            ' Only the section header and column comment are written. No tank rows are produced.
            sb.AppendLine("[TANKS]")
            sb.AppendLine(";ID                  Elevation       InitLevel       MinLevel        MaxLevel        Diameter        MinVol          VolCurve""")

            sb.AppendLine("")
            'PIPES
            sb.AppendLine("[PIPES]")
            sb.AppendLine(";ID                  Node1               Node2               Length          Diameter        Roughness       MinorLoss       Status""")
            strNomFitxer = "PIPES"
            Dim lbl1 As String = ""
            Dim lbl As String = ""

            'obtenim meta
            Dim metaPert As cMeta = oProjecte.GetMeta(oProjecte.sRED)
            ' Percentage used to lengthen every pipe as an allowance for singular losses. It comes
            ' from the meta record of the project's sRED.
            Dim perdSing As Double = metaPert.dPercentPerdSing

            For Each tub As cArcos In lArcs.FindAll(Function(w As cArcos) w.TIPUS <> "M")
                lbl = tub.IDArc
                IDNODE1 = tub.lNodesArc(0).IDNode
                IDNODE2 = tub.lNodesArc(1).IDNode


                ' Arcs ending at a pumping station, a VRP or CRC node, or a hidrant with bVRPHid
                ' are skipped here. Arcs starting at a VSP node are skipped too. Each of these is
                ' emitted instead as a pump or valve in [PUMPS] or [VALVES] below.
                If tub.lNodesArc(1).TIPUS <> "EB" And tub.lNodesArc(1).TIPUS <> "VRP" And tub.lNodesArc(1).TIPUS <> "CRC" And tub.lNodesArc(0).TIPUS <> "VSP" And tub.lNodesArc(1).bVRPHid = False Then
                    ' Equivalent length is length times (1 + percent / 100), plus the downstream
                    ' node's dH. For example, 100 m with 10 % and dH = 2 gives 112.
                    Dim BLength As Double = tub.dLongitud * (1 + perdSing / 100) + tub.lNodesArc(1).dH
                    Dim BDiameter As Double = tub.TUB_DInt
                    Dim BHeadloss As Double = tub.TUB_Rugosidad

                    ' A diameter of -1 is replaced by 99999, with roughness 0.1 under D-W or 140
                    ' otherwise. With AlertaNoMaterial set, the method instead shows a message
                    ' naming the arc and stops, and nothing is written to the file.
                    If BDiameter = -1 Then

                        BDiameter = 99999
                        If Formula = "D-W" Then
                            BHeadloss = 0.1
                        Else
                            BHeadloss = 140
                        End If
                        If AlertaNoMaterial Then
                            MsgBox(oProjecte.oGlobals.oRegional.GetRegionalText("spmsg13", lbl, "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                            WriteENetInputFile2 = False
                            Exit Function
                        End If

                    End If
                    Dim BMinorLoss As Double = 0 'NO MINOR LOSSES

                    Dim BStatus As String

                    ' Clement and turn-based scenarios always open every pipe. Other scenarios map
                    ' the arc's EN_Status through dicArc_En_Status.
                    If TipoEscenarioINPFile = Tipo_DemandaINPFile.Clement Then
                        BStatus = "Open"
                    ElseIf TipoEscenarioINPFile = Tipo_DemandaINPFile.TurnBased Then
                        BStatus = "Open"
                    Else
                        BStatus = "Open"
                        If tub.EN_Status IsNot Nothing Then
                            If dicArc_En_Status.TryGetValue(tub.EN_Status, BStatus) Then

                            Else
                                ' TryGetValue sets its output argument to the type default when
                                ' the key is missing, so "Open" has to be restored here.
                                BStatus = "Open"
                            End If
                        Else
                            BStatus = "Open"
                        End If

                    End If

                    ' A CV status overrides the scenario rule in every scenario.
                    If tub.EN_Status = "CV" Then BStatus = "CV"

                    sb.AppendLine(lbl + vbTab + IDNODE1 + vbTab + IDNODE2 + vbTab + Replace(CStr(BLength), ",", ".") + vbTab + _
                        Replace(CStr(BDiameter), ",", ".") + vbTab + Replace(CStr(BHeadloss * 1), ",", ".") + vbTab + _
                        Replace(CStr(BMinorLoss), ",", ".") + vbTab + BStatus + vbTab + "; ")
                End If

            Next

            'closed mesh links set as pipes in .inp
            For Each tub As cArcos In lArcs.FindAll(Function(w As cArcos) w.TIPUS = "M")
                lbl = tub.IDArc
                ' Mesh links take their endpoints from the NINI and NFIN IDs and store the
                ' matching nodes back into the arc. An ID with no matching node leaves Nothing
                ' there, and the type checks that follow then throw into the handler.
                IDNODE1 = tub.NINI
                IDNODE2 = tub.NFIN
                tub.lNodesArc(0) = lNodes.Find(Function(w As cNodos) w.IDNode = IDNODE1)  'node 0
                tub.lNodesArc(1) = lNodes.Find(Function(w As cNodos) w.IDNode = IDNODE2)  'node 1
                ' Same exclusions as the main pipe loop, except that the bVRPHid check is absent.
                ' The status is written straight from EN_Status, with no scenario mapping.
                If tub.lNodesArc(1).TIPUS <> "EB" And tub.lNodesArc(1).TIPUS <> "VRP" And tub.lNodesArc(1).TIPUS <> "CRC" And tub.lNodesArc(0).TIPUS <> "VSP" Then
                    Dim BLength As Double = tub.dLongitud * (1 + perdSing / 100) + tub.lNodesArc(1).dH
                    Dim BDiameter As Double = tub.TUB_DInt
                    Dim BHeadloss As Double = tub.TUB_Rugosidad

                    If BDiameter = -1 Then
                        BDiameter = 99999
                        If Formula = "D-W" Then
                            BHeadloss = 0.1
                        Else
                            BHeadloss = 140
                        End If
                        If AlertaNoMaterial Then
                            MsgBox(oProjecte.oGlobals.oRegional.GetRegionalText("spmsg13", lbl, "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                            WriteENetInputFile2 = False
                            Exit Function
                        End If
                    End If

                    Dim BMinorLoss As Double = 0 'NO MINOR LOSSES
                    Dim BStatus As String = tub.EN_Status

                    sb.AppendLine(lbl + vbTab + IDNODE1 + vbTab + IDNODE2 + vbTab + Replace(CStr(BLength), ",", ".") + vbTab + _
                        Replace(CStr(BDiameter), ",", ".") + vbTab + Replace(CStr(BHeadloss * 1), ",", ".") + vbTab + _
                        Replace(CStr(BMinorLoss), ",", ".") + vbTab + BStatus + vbTab + "; ")

                End If


            Next

            'Boostering Stations

            op = ""
            sb.AppendLine("")
            sb.AppendLine("[PUMPS]")
            strNomFitxer = "PUMPS"
            sb.AppendLine(";ID                  Node1               Node2               Parameters")
            Dim lEbNodos As New List(Of cNodos)
            Dim lEbCurves As New List(Of cEstacionBombeo2)

            ' The station object is built from the node plus the geo path and EB file folder. It
            ' is stored alongside the node in lists with the same order, which the CURVES, RULES
            ' and VERTICES passes read later.
            For Each nodoEB As cNodos In lNodes.FindAll(Function(W As cNodos) W.TIPUS = "EB")
                Dim oEB As New cEstacionBombeo2(nodoEB, oProjecte.oGlobals.sGeoPath, oProjecte.oGlobals.sinpEBFileFolder)

                lEbCurves.Add(oEB)
                lEbNodos.Add(nodoEB)
                ' The feeding arc is the first arc whose end node is the station. Its start node
                ' becomes the pump's suction node. A station with no feeding arc throws here.
                Dim lE_arc = oProjecte.lArcos.Find(Function(w As cArcos) w.NFIN = nodoEB.IDNode)
                IDNODE1 = lE_arc.lNodesArc(0).IDNode
                IDNODE2 = nodoEB.IDNode

                If oEB.lPumps.Count > 0 Then
                    Dim lp_EBP As cEstacionBombeo2.cENPump

                    For Each lp_EBP In oEB.lPumps
                        ' Each pump ID is "P" + station node ID + "-" + pump number. The RULES
                        ' pass rebuilds this ID to address the same pump.
                        lbl = "P" & oEB.oEBNodo.IDNode & "-" & lp_EBP.N
                        Dim dpd_name As String = "QH" + CStr(lp_EBP.CurveQH.ID)
                        Dim par_speed As Double = lp_EBP.VelocitySetting
                        sb.AppendLine(lbl + vbTab + IDNODE1 + vbTab + IDNODE2 + vbTab + _
                            "HEAD " + dpd_name + vbTab + Chr(32) + "SPEED " + Replace(CStr(par_speed), ",", ".") + "; ")
                    Next
                Else
                    ' A station without catalogued pumps becomes a single pump running at speed 1
                    ' on the two-point curve HNODE_<node>, which is defined in [CURVES] below.
                    sb.AppendLine("P" + IDNODE2 + "-1" + vbTab + IDNODE1 + vbTab + IDNODE2 + vbTab + _
                       "HEAD " + "HNODE_" + IDNODE2 + vbTab + Chr(32) + "SPEED 1 " + "; ")  'Curve define pump pump characteristics
                End If

            Next

            'valvules
            '[VALVES]
            ';ID              Node1       Node2       Diameter    Type    Setting     MinorLoss    
            sb.AppendLine("")
            sb.AppendLine("[VALVES]")
            strNomFitxer = "VALVES"
            sb.AppendLine(";ID                  Node1               Node2               Diameter        Type    Setting         MinorLoss   ")
            For Each nodoV As cNodos In lNodes
                strLinia = nodoV.IDNode
                ' Reducing valves, CRC nodes and hidrants with bVRPHid each become one PRV. It
                ' runs from the upstream node of the node's parent arc to the node, uses that
                ' arc's inner diameter and has EN_Setting as its setting.
                If nodoV.TIPUS = "VRP" Or nodoV.TIPUS = "CRC" Or (nodoV.TIPUS = "HID" And nodoV.bVRPHid = True) Then
                    lbl = "V" + strLinia + "-1"
                    Dim BDiameter As Double = nodoV.oArcPare.TUB_DInt
                    IDNODE1 = nodoV.oArcPare.lNodesArc(0).IDNode
                    IDNODE2 = strLinia
                    Dim BSetting As Double = nodoV.EN_Setting
                    Dim BMinorLoss As Double = 0

                    sb.AppendLine(lbl + vbTab + IDNODE1 + vbTab + IDNODE2 + vbTab + Replace(CStr(BDiameter), ",", ".") + vbTab + _
                        "PRV" + vbTab + Replace(CStr(BSetting), ",", ".") + vbTab + Replace(CStr(BMinorLoss), ",", ".") + vbTab + "; ")
                ElseIf nodoV.TIPUS = "VSP" Then
                    IDNODE1 = strLinia
                    ' A VSP node produces one PSV for each arc leaving it, labelled with that
                    ' arc's ID. The diameter is taken from the first arc arriving at the node, and
                    ' is the same for every outgoing valve.
                    For Each vrp In oProjecte.lArcos.FindAll(Function(w As cArcos) w.NINI = nodoV.IDNode)
                        lbl = vrp.IDArc
                        Dim BDiameter As Double = oProjecte.lArcos.Find(Function(w As cArcos) w.NFIN = nodoV.IDNode).TUB_DInt
                        IDNODE2 = vrp.lNodesArc(1).IDNode
                        Dim BSetting As Double = nodoV.EN_Setting
                        Dim BMinorLoss As Double = 0
                        sb.AppendLine(lbl + vbTab + IDNODE1 + vbTab + IDNODE2 + vbTab + Replace(CStr(BDiameter), ",", ".") + vbTab + _
                            "PSV" + vbTab + Replace(CStr(BSetting), ",", ".") + vbTab + Replace(CStr(BMinorLoss), ",", ".") + vbTab + "; ")
                    Next
                End If
            Next

            sb.AppendLine("")
            sb.AppendLine("[TAGS]")
            sb.AppendLine("")
            '[DEMANDS]
            ';Junction            Demand        Pattern             Category

            sb.AppendLine("[DEMANDS]")
            sb.AppendLine(";Junction            Demand          Pattern             Category")
            sb.AppendLine("")
            sb.AppendLine("[STATUS]")
            strNomFitxer = "STATUS"
            sb.AppendLine(";ID                  Status/Setting")

            sb.AppendLine("")
            sb.AppendLine("[PATTERNS]")
            sb.AppendLine(";ID                  Multipliers")
            sb.AppendLine("")

            'curvas de energy
            sb.AppendLine("[CURVES]")
            sb.AppendLine(";ID                  Flow         Head")

            strNomFitxer = "CURVES"

            ' QH catalogue curves are written only once, from the first station that has pumps.
            ' Later stations with pumps add no curve lines.
            If lEbCurves.Count > 0 Then
                Dim flagFirstpqPair As Boolean = False
                For Each oEB In lEbCurves
                    If oEB.lPumps.Count > 0 Then
                        If Not flagFirstpqPair Then
                            flagFirstpqPair = True
                            For Each lpepc_i In oEB.lCatalogCurvas.FindAll(Function(w As cEstacionBombeo2.cENCurve) w.Tipo = "QH")
                                sb.AppendLine(";PUMP: CURVE_" + lbl)
                                ' Curve IDs are "QH" + catalogue ID, the same names the pump lines
                                ' reference through CurveQH.ID.
                                lbl = "QH" + CStr(lpepc_i.ID)
                                For Each lp In lpepc_i.XYList
                                    sb.AppendLine(lbl + vbTab + Replace(CStr(lp.X), ",", ".") + vbTab + Replace(CStr(lp.Y), ",", "."))
                                Next
                            Next
                        End If
                    Else
                        sb.AppendLine(";PUMP: CURVE: " + "HNODE_" + oEB.oEBNodo.IDNode)
                        lbl = "HNODE_" + oEB.oEBNodo.IDNode
                        ' A two-point, almost flat head curve: for example, dH = 30 gives (0,
                        ' 30.01) and (999999999, 30), so the head drops only 0.01 across the whole
                        ' flow range.
                        sb.AppendLine(lbl + vbTab + CStr(0) + vbTab + Replace(CStr(oEB.oEBNodo.dH + 0.01), ",", "."))
                        sb.AppendLine(lbl + vbTab + CStr(999999999) + vbTab + Replace(CStr(oEB.oEBNodo.dH), ",", "."))
                    End If
                Next
                ' HEAD_ZERO is written whenever at least one station exists, falling from 0.001 at
                ' zero flow to 0 at the upper flow.
                sb.AppendLine("HEAD_ZERO" + vbTab + CStr(0) + vbTab + Replace(CStr(0.001), ",", "."))
                sb.AppendLine("HEAD_ZERO" + vbTab + CStr(999999999) + vbTab + Replace(CStr(0), ",", "."))
            End If
            'curvas de energy eficiencia---------------------------------
            sb.AppendLine("")
            sb.AppendLine(";ID                  Flow         Effic.")
            strNomFitxer = "CURVES"
            If lEbCurves.Count > 0 Then
                ' Efficiency curves come only from the first station in the list, and only when
                ' that station has pumps.
                Dim oEB = lEbCurves(0)
                If oEB.lPumps.Count > 0 Then
                    For Each lpEFC_i In oEB.lCatalogCurvas.FindAll(Function(w As cEstacionBombeo2.cENCurve) w.Tipo = "EF")
                        sb.AppendLine(";EFFICIENCY: CURVE_" + lbl)
                        ' Efficiency curve IDs take 1000 off the catalogue ID. For example, ID
                        ' 1003 becomes EF3.
                        lbl = "EF" + CStr(lpEFC_i.ID - 1000)
                        For Each lp In lpEFC_i.XYList
                            sb.AppendLine(lbl + vbTab + Replace(CStr(lp.X), ",", ".") + vbTab + Replace(CStr(lp.Y), ",", "."))
                        Next
                    Next
                End If
            End If
            sb.AppendLine(";HEADLOSS: ")
            strNomFitxer = "HEADLOSS"
            sb.AppendLine("")
            sb.AppendLine("[CONTROLS]")
            sb.AppendLine("")
            strNomFitxer = "RULES"
            sb.AppendLine("[RULES]")
            For Each eb In lEbCurves
                Dim nodoEB As cNodos
                strLinia = eb.oEBNodo.IDNode
                nodoEB = lEbNodos.Find(Function(w As cNodos) w.IDNode = strLinia)

                Dim lArcEB = oProjecte.lArcos.Find(Function(w As cArcos) w.NFIN = nodoEB.IDNode)
                For Each ip In eb.lPumps
                    ' s starts at 0 as an Integer, so rules are numbered 1, 2, 3 and so on across
                    ' all stations in list order.
                    s = s + 1
                    Dim qstrt As Double = ip.QStart
                    Dim qstp As Double = ip.QStop
                    Dim _n As Integer = ip.N
                    Dim lbl_p As String = "P" + eb.oEBNodo.IDNode + "-" + ip.N

                    sb.AppendLine("RULE " + CStr(s))
                    ' The pump runs only while flow in the station's feeding arc lies in (QStart,
                    ' QStop]. For example, with QStart = 10 and QStop = 20, a flow of 15 opens it,
                    ' while a flow of exactly 10 or of 21 closes it.
                    sb.AppendLine("IF LINK " + lArcEB.IDArc + " FLOW > " + Replace(CStr(qstrt), ",", "."))
                    sb.AppendLine("AND LINK " + lArcEB.IDArc + " FLOW <= " + Replace(CStr(qstp), ",", "."))
                    sb.AppendLine("THEN PUMP " + lbl_p + " STATUS IS OPEN")
                    sb.AppendLine("ELSE PUMP " + lbl_p + " STATUS IS CLOSED")
                    sb.AppendLine("")
                Next
            Next

            'ENERGY
            sb.AppendLine("")
            sb.AppendLine("[ENERGY]")
            sb.AppendLine(" Global Efficiency   75")
            sb.AppendLine(" Global Price        0")
            sb.AppendLine(" Demand Charge       0")

            sb.AppendLine("")
            sb.AppendLine("[EMITTERS]")
            sb.AppendLine(";Junction            Coefficient            Exponent")

            strNomFitxer = "EMITTERS"
            ' Emitter rows go only to EMI nodes with positive Q_user, matching the demand rule in
            ' the junction loop. C and Exp1 are the coefficient and exponent.
            For Each nPT In lNodes.FindAll(Function(w As cNodos) w.TIPUS = "EMI")
                If nPT.Q_user > 0 Then
                    strLinia = nPT.IDNode
                    Dim nQCoef As Double = nPT.C
                    Dim nQExp As Double = nPT.Exp1
                    sb.AppendLine(strLinia + vbTab + Replace(CStr(nQCoef), ",", ".") + vbTab + Replace(CStr(nQExp), ",", "."))
                End If
            Next

            sb.AppendLine("")
            sb.AppendLine("[QUALITY]")
            sb.AppendLine(";Node                InitQual")

            sb.AppendLine("")
            sb.AppendLine("[SOURCES]")
            sb.AppendLine(";Node                Type            Quality         Pattern")

            sb.AppendLine("")
            sb.AppendLine("[REACTIONS]")
            sb.AppendLine(";Type        Pipe/Tank           Coefficient")

            sb.AppendLine("")
            sb.AppendLine("")

            sb.AppendLine("[REACTIONS]")
            sb.AppendLine(" Order Bulk              1")
            sb.AppendLine(" Order Tank              1")
            sb.AppendLine(" Order Wall              1")
            sb.AppendLine(" Global Bulk             0")
            sb.AppendLine(" Global Wall             0")
            sb.AppendLine(" Limiting Potential      0")
            sb.AppendLine(" Roughness Correlation   0")

            sb.AppendLine("")
            sb.AppendLine("[MIXING]")
            sb.AppendLine(";Tank                Model")

            sb.AppendLine("")
            sb.AppendLine("[TIMES]")
            ' Duration is 1, set at the start of the method.
            sb.AppendLine(" Duration            " + CStr(DurationSim))
            sb.AppendLine(" Hydraulic Timestep  1:00")
            sb.AppendLine(" Quality Timestep    0:05")
            sb.AppendLine(" Pattern Timestep    1:00")
            sb.AppendLine(" Pattern Start       0:00")

            sb.AppendLine(" Report Timestep     1:00")
            sb.AppendLine(" Report Start        0:00")

            sb.AppendLine(" Start ClockTime     12 am")
            sb.AppendLine(" Statistic           None")

            sb.AppendLine("")
            sb.AppendLine("[REPORT]")
            sb.AppendLine(" Status              FULL")
            sb.AppendLine(" Summary             YES")
            sb.AppendLine(" Messages               YES")
            sb.AppendLine(" Nodes                  ALL")
            sb.AppendLine(" Links                  ALL")

            sb.AppendLine(" Page                0")

            sb.AppendLine("")
            sb.AppendLine("[OPTIONS]")
            ' Flow units are fixed to LPS, and the headloss formula is the project's
            ' sHeadLossformula. This is the same value that chose the default roughness (0.1 or
            ' 140) for pipes with no diameter.
            sb.AppendLine(" Units               LPS")
            sb.AppendLine(" Headloss            " + Formula)
            sb.AppendLine(" Specific Gravity    1")
            sb.AppendLine(" Viscosity           1")
            sb.AppendLine(" Trials              100")
            sb.AppendLine(" Accuracy            " + Replace(CStr(ENgov_headloss), ",", "."))
            sb.AppendLine(" Unbalanced          Continue 100")
            sb.AppendLine(" Pattern             1")
            sb.AppendLine(" Demand Multiplier   1.0")
            sb.AppendLine(" Emitter Exponent    " + Replace(CStr(ENgov_emitter), ",", "."))
            sb.AppendLine(" Quality             None mg/L")
            sb.AppendLine(" Diffusivity         1")
            sb.AppendLine(" Tolerance           " + Replace(CStr(ENgov_quality), ",", "."))


            'coordinates--------------------------
            sb.AppendLine("")
            sb.AppendLine("[COORDINATES]")
            sb.AppendLine(";Node                X-Coord             Y-Coord")
            strNomFitxer = "COORDINATES"

            Dim x_max_emt As Double = 0
            Dim y_max_emt As Double = 0

            For Each nodo In lNodes 'actualizem les coordenades
                ' Shifting by the junction minimums puts the lowest junction at 0. For example, X
                ' = 1500 with Xmin = 1000 gives 500. The largest shifted values are kept to size
                ' the backdrop.
                Dim x_ As Double = nodo.X - Xmin
                Dim y_ As Double = nodo.Y - Ymin
                sb.AppendLine(nodo.IDNode + vbTab + Replace(CStr(x_), ",", ".") + vbTab + Replace(CStr(y_), ",", "."))

                If x_ > x_max_emt Then
                    x_max_emt = x_
                End If
                If y_ > y_max_emt Then
                    y_max_emt = y_
                End If
            Next

            sb.AppendLine("")
            sb.AppendLine("[VERTICES]")
            strNomFitxer = "VERTICES"
            sb.AppendLine(";Link                X-Coord             Y-Coord")

            For Each lb_i In lEbCurves
                strLinia = lb_i.oEBNodo.IDNode
                Dim EB_nod As cNodos = lEbNodos.Find(Function(w As cNodos) w.IDNode = strLinia)
                ' The feeding arc is found again by end node, the same way as in the pump pass, so
                ' vertices are placed along the arc where the station's pumps sit.
                Dim EB_arc As cArcos = oProjecte.lArcos.Find(Function(w As cArcos) w.NFIN = strLinia)
                IDNODE1 = EB_arc.lNodesArc(0).IDNode
                IDNODE2 = lb_i.oEBNodo.IDNode

                Dim x0_b As Double = EB_arc.lNodesArc(0).X - Xmin
                Dim y0_b As Double = EB_arc.lNodesArc(0).Y - Ymin

                Dim x1_b As Double = EB_arc.lNodesArc(1).X - Xmin
                Dim y1_b As Double = EB_arc.lNodesArc(1).Y - Ymin

                ' Slope of the feeding arc in shifted coordinates. A vertical arc divides by zero,
                ' giving an infinite slope, which takes the steep branch below.
                Dim arc_pend As Double = (y1_b - y0_b) / (x1_b - x0_b)

                Dim dv As Integer = 5
                Dim ipkb As Integer = 0
                Dim Bic As Integer
                Dim Bnombre_bomba As Integer

                For Each lb In lb_i.lPumps
                    ipkb += 1
                    ' Even positions go to the positive side at offset ipkb, odd positions to the
                    ' negative side at offset ipkb - 1. With dv = 5, pumps 1 to 5 land at 0, +10,
                    ' -10, +20 and -20 from the midpoint.
                    If ipkb / 2 = Int(ipkb / 2) Then
                        Bic = 1
                        Bnombre_bomba = ipkb
                    Else
                        Bic = -1
                        Bnombre_bomba = ipkb - 1
                    End If
                    ' On steep arcs (|slope| > 1) the pumps are spread along X, otherwise along Y,
                    ' so they fan out across the arc's direction.
                    If Math.Abs(arc_pend) > 1 Then
                        x = (x1_b + x0_b) / 2 + Bnombre_bomba * dv * Bic
                        y = (y1_b + y0_b) / 2
                    Else
                        x = (x1_b + x0_b) / 2
                        y = (y1_b + y0_b) / 2 + Bnombre_bomba * dv * Bic
                    End If

                    sb.AppendLine(lb.ID + vbTab + Replace(CStr(x), ",", ".") + vbTab + Replace(CStr(y), ",", "."))

                    If x > x_max_emt Then
                        x_max_emt = x
                    End If
                    If y > y_max_emt Then
                        y_max_emt = y
                    End If
                Next

            Next

            sb.AppendLine("")
            sb.AppendLine("[LABELS]")
            sb.AppendLine(";X-Coord           Y-Coord          ")
            sb.AppendLine("")

            sb.AppendLine("[BACKDROP]")
            strNomFitxer = "COORDINATES"
            ' Bounds run from -5 % to 105 % of the largest shifted coordinates. For example, a
            ' maximum X of 200 gives -10 and 210.
            sb.AppendLine("DIMENSIONS" + vbTab + Replace(CStr(x_max_emt - x_max_emt * (1.05)), ",", ".") + vbTab + Replace(CStr(y_max_emt - y_max_emt * (1.05)), ",", ".") + vbTab + Replace(CStr(x_max_emt * (1.05)), ",", ".") + vbTab + Replace(CStr(y_max_emt * (1.05)), ",", ".") + "        ")
            sb.AppendLine(" UNITS           None")
            sb.AppendLine(" FILE            ")
            sb.AppendLine(" OFFSET          0.00                0.00            ")

            sb.AppendLine("")
            sb.AppendLine("[END]")
            sb.AppendLine("")

            ' This is the only write of the content. Every early exit above leaves the file as
            ' created at the start.
            WriteLineInFile(InputFileName, sb.ToString, "ASCII")

            WriteENetInputFile2 = True

        Catch ex As Exception
            FSIN.Close()
            ' strNomFitxer names the section being built when the error occurred. strLinia holds
            ' the last node ID stored, which may come from an earlier section.
            MsgBox(strNomFitxer + ":  " & Err.Description + " IDNode=" + strLinia)
            WriteENetInputFile2 = False
        End Try
    End Function

End Class
