' Builds a complete hydraulic network input text for one source node and everything downstream of
' it, then writes it to InputFileName in one go. The opening block of the text comes from a web
' service that receives the nodes and arcs as JSON. The method then appends fixed sections in
' order: junction demands, reservoirs, pipes, pumps, valves, turn patterns, curves, pump rules,
' emitters, options, coordinates and the backdrop. The scenario type, ExportDrips, Usepatterns,
' bUseArcosMalla and bModelaDesagues decide which elements become rows and how each demand is
' worked out. Option Compare Text makes every TIPUS comparison such as w.TIPUS = "EMI"
' case-insensitive.
Option Compare Text

Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.IO
Imports System.Drawing

Partial Public Class cSimulador

    ''' <summary>
    ''' Returns True only after the whole text has been written to disk. It returns False when the
    ''' service call fails, when a pipe has no material and AlertaNoMaterial is set, or when any
    ''' exception is caught. On the first two paths the file is left as created at the start, with
    ''' nothing written into it.
    ''' </summary>
    Public Function WriteENetInputFile(ByVal InputFileName As String, ByVal oResNodo As cNodos, ByVal booLimitarQToma As Boolean, ByVal TipoEscenarioINPFile As Tipo_DemandaINPFile, ByVal AlertaNoMaterial As Boolean, ByVal theMes As Integer,
                                       ByVal sHeadLossFormula As String, ByVal dPercentPerdSing As Double, Optional ByVal aclsSimulation As clsSimulation = Nothing, Optional ByVal ExportDrips As Boolean = False, Optional ByVal Usepatterns As Boolean = False, Optional ByVal bUseArcosMalla As Boolean = False, Optional ByVal bModelaDesagues As Boolean = False) As Boolean

        Dim theIDnode As String
        ' The arcs downstream of the source node are the pool for the pipe, drip and lateral rows,
        ' and they go to the web service.
        Dim vResArcos As List(Of cArcos) = oResNodo.GetArcsDownStream()
        Dim lConexInvalidas As List(Of cArcos) = GetConexionesInvalidas(vResArcos)
        ' k1 and c2 hold each emitter's coefficient and exponent just before its row is written in
        ' the emitter section.
        Dim k1, c2 As Double
        ' iNumStep becomes the Duration value in the times section, so the simulation length is
        ' fixed here at 1.
        Dim iNumStep As Integer = 1
        ' t4 is written as the Accuracy option and tt as the Tolerance option.
        Dim t4 As Double = 0.001
        Dim tt As Double = 0.001
        Dim dEmiExponent As Double

        ' For interior projects, the global emitter exponent is the mean Exp1 of all active EMI
        ' nodes in the whole project, not only those downstream; exponents 0.5 and 0.55 give
        ' 0.525. With no such nodes, or for other project types, it falls back to 0.5.
        If oProjecte.iTipoProj = cProjecte.Tipo_Reg.Reg_Interior Then
            Dim EMIList As List(Of cNodos) = oProjecte.lNodes.FindAll(Function(w As cNodos) w.TIPUS = "EMI" And w.EN_STATUS <> 0)
            If EMIList.Count > 0 Then
                dEmiExponent = EMIList.Average(Function(w As cNodos) w.Exp1)
            Else
                dEmiExponent = 0.5
            End If
        Else
            dEmiExponent = 0.5
        End If


        ' In the Clement scenario the cap on intake (TOM) demand is always switched off, and the
        ' user is told about it; the only effect is that TOM demand below is not clipped.
        If TipoEscenarioINPFile = Tipo_DemandaINPFile.Clement And booLimitarQToma = True Then
            booLimitarQToma = False
            MsgBox("Atención: Limitar Caudal en toma set to False ")
        End If

        Dim ErrLabel As String = ""
        ' File.Create creates the file, or empties an existing one, and the stream is closed
        ' straight away inside the Try. The real content is written at the end by WriteLineInFile.
        ' An exception here is outside the Try and goes to the caller.
        Dim theInpFileStream As System.IO.FileStream = File.Create(InputFileName)


        theIDnode = ""

        Try
            theInpFileStream.Close()

            ' The node set starts with the source node itself, followed by its downstream nodes.
            ' Everything below that iterates vResNodes works on this list.
            Dim lResNodes = New List(Of cNodos)
            lResNodes.Add(oResNodo)
            lResNodes.AddRange(oResNodo.lNodosAvall)

            Dim lArcosMalla As List(Of cNodos)
            ' Mesh mode adds RED nodes from the whole project that have non-zero Q and dDistAGUA
            ' up to 2500, and it later writes the project's mesh arcs as pipes.
            If bUseArcosMalla Then
                lArcosMalla = oProjecte.lNodes.FindAll(Function(w As cNodos) w.TIPUS = "RED" And w.Q <> 0 And w.dDistAGUA <= 2500)
                lResNodes.AddRange(lArcosMalla)
            End If

            ' The bounding box starts at the source node and grows only with the nodes written as
            ' junctions. The coordinate section subtracts minX and minY from every node, so a node
            ' outside the junction list can end up with a negative shifted coordinate.
            Dim dMaxODL_X As Double = oResNodo.X
            Dim minX As Double = dMaxODL_X
            Dim dMaxODL_Y As Double = oResNodo.Y
            Dim minY As Double = dMaxODL_Y
            Dim dCoordODL_X, dCoordODL_Y As Double
            Dim strBDY As System.Text.StringBuilder = New System.Text.StringBuilder

            Dim PipeLenght As Double
            Dim PipeSetting As Double

            Dim vResNodes As List(Of cNodos) = lResNodes

            ' Nodes and arcs are wrapped in a web-service project object and serialized with
            ' Newtonsoft.Json to go in the request dictionary, together with project folder and
            ' identifying fields from oGlobals.
            Dim theProjecte = New cWSProjecte(vResNodes, vResArcos)

            Dim jsonArcos = JsonConvert.SerializeObject(theProjecte.lWSArcos)
            Dim jsonNodos = JsonConvert.SerializeObject(theProjecte.lWSNodos)
            Dim jsonToSend As New Dictionary(Of String, String)

            jsonToSend.Add(("sInputlArcos"), jsonArcos)
            jsonToSend.Add(("sInputlNodos"), jsonNodos)
            jsonToSend.Add(("sCarpetaProyecto"), oProjecte.sCarpetaproyecto)
            jsonToSend.Add(("user"), oProjecte.oGlobals.sLicUser)
            jsonToSend.Add(("macAdress"), oProjecte.oGlobals.sSerial)
            jsonToSend.Add(("version"), oProjecte.oGlobals.sVersion & oProjecte.oGlobals.sSubVersion)
            jsonToSend.Add(("pcName"), oProjecte.oGlobals.sPCName & oProjecte.oGlobals.sSubVersion)
            jsonToSend.Add(("dominio"), oProjecte.oGlobals.sDomain & oProjecte.oGlobals.sSubVersion)
            jsonToSend.Add(("pw"), oProjecte.oGlobals.sPW & oProjecte.oGlobals.sSubVersion)

            Dim myWSCall As New WebSerSigo(Of String)
            ' The service's result opens the text. No junction section header is written here, so
            ' the junction rows below follow straight after the returned text.
            myWSCall.RunWS(("GetEnetPart1"), jsonToSend)

            If myWSCall.respWS.responseStatus = 0 Then

                Dim tempResult As String = myWSCall.respWS.serviceResult
                strBDY.Append(tempResult)
            Else
                ' A non-zero response status ends the method at once, leaving the file empty.
                WriteENetInputFile = False
                Exit Function

            End If
            ErrLabel = "JUNCTIONS"

            Dim ResNodeQ As Double
            Dim theTipus As String
            Dim pat As String = ""
            Dim listODL As List(Of cNodos)

            ' With drainage modelling, only ODL and SDL nodes become junctions and DES nodes
            ' become reservoirs. Otherwise every node except DES, SDL and ODL is a junction.
            If bModelaDesagues Then
                listODL = vResNodes.FindAll(Function(w As cNodos) w.TIPUS = "ODL" Or w.TIPUS = "SDL")
            Else
                listODL = vResNodes.FindAll(Function(w As cNodos) w.TIPUS <> "DES" AndAlso w.TIPUS <> "SDL" AndAlso w.TIPUS <> "ODL")
            End If

            For Each oResNod As cNodos In listODL
                theIDnode = oResNod.IDNode
                ' For emitter nodes, the junction elevation includes the emitter's height above
                ' ground (EMI_Altura).
                Dim ElevationIncTank As Double = CDbl(oResNod.Z) + If(oResNod.TIPUS = "EMI", oResNod.EMI_Altura, 0)
                dCoordODL_X = oResNod.X
                dCoordODL_Y = oResNod.Y

                If dCoordODL_X > dMaxODL_X Then dMaxODL_X = dCoordODL_X
                If dCoordODL_X < minX Then minX = dCoordODL_X
                If dCoordODL_Y > dMaxODL_Y Then dMaxODL_Y = dCoordODL_Y
                If dCoordODL_Y < minY Then minY = dCoordODL_Y

                theTipus = oResNod.TIPUS
                pat = ""
                Select Case theTipus
                    Case "EMI"
                        ' An emitter with a positive Q_user gets a fixed demand. Otherwise its
                        ' demand is 0, and if Q_user is -1 its flow comes from its emitter row
                        ' instead.
                        If oResNod.Q_user > 0 Then
                            ResNodeQ = oResNod.Q_user
                        Else
                            ResNodeQ = 0
                        End If

                        If Usepatterns Then pat = "T" & oResNod.TURNO

                    Case "GOT"
                        ' When drips are exported, a GOT node's demand is carried by the drip
                        ' junctions, so the node itself gets none. Otherwise a Q_user of -1 also
                        ' counts as no demand.
                        If ExportDrips Then
                            ResNodeQ = 0
                        Else
                            If oResNod.Q_user = -1 Then
                                ResNodeQ = 0
                            Else
                                ResNodeQ = oResNod.Q_user
                            End If
                        End If
                        If Usepatterns Then pat = "T" & oResNod.TURNO
                    Case "RED"
                        ' Outside in-memory simulation, a RED node's demand comes from the
                        ' cNodosRED entry linked to this ID for the chosen month. A theMes of 0
                        ' means the month of the first linked entry. If no entry is linked, or
                        ' none matches the month, the resulting exception is caught below and the
                        ' method returns False.
                        If TipoEscenarioINPFile = Tipo_DemandaINPFile.InMemorySimulation Then
                            ResNodeQ = aclsSimulation.GetNode(theIDnode).NodeDem
                        Else
                            Dim iMesEscollit As Integer
                            Dim AafegirNodesRED As List(Of cNodosRED) = oProjecte.lNodosRED.FindAll(Function(w As cNodosRED) w.lResNodesRelacionat.Contains(theIDnode))

                            If theMes = 0 Then
                                iMesEscollit = AafegirNodesRED(0).oPatroReg.Mes
                            Else
                                iMesEscollit = theMes
                            End If

                            Dim NodeRedEscollit As cNodosRED = AafegirNodesRED.Find(Function(w As cNodosRED) w.oPatroReg.Mes = iMesEscollit)

                            NodeRedEscollit.CalculaQClem()
                            ResNodeQ = NodeRedEscollit.Q
                            ' An EN_STATUS of -1 switches the RED node's demand off after it has
                            ' been calculated.
                            If oResNod.EN_STATUS = -1 Then ResNodeQ = 0
                        End If
                        If Usepatterns Then pat = "T" & oResNod.TURNO
                    Case "TOM"
                        Dim dTotalDemand As Double
                        If TipoEscenarioINPFile = Tipo_DemandaINPFile.InMemorySimulation Then
                            ResNodeQ = aclsSimulation.GetNode(theIDnode).NodeDem
                        Else
                            ' In the Clement scenario, the intake demand adds that month's
                            ' adjustment to Qn.
                            If TipoEscenarioINPFile = Tipo_DemandaINPFile.Clement Then
                                dTotalDemand = oResNod.Qn + oResNod.lParamClementMensuals(theMes).dQEnetAdjust
                            Else
                                dTotalDemand = oResNod.Qn
                            End If
                            ' The cap is coverage times the larger area divided by 10000. For
                            ' example, QCoberturaTotal 50 with dSuperficieMaj 20000 gives 100, and
                            ' with the limit on, a demand of 120 is written as 100.
                            Dim maxSuperficie As Double = oResNod.oPatroReg.QCoberturaTotal * oResNod.dSuperficieMaj / 10000 'm3/d
                            If booLimitarQToma Then
                                ResNodeQ = Math.Min(dTotalDemand, maxSuperficie)
                            Else
                                ResNodeQ = dTotalDemand
                            End If
                        End If


                        If Usepatterns Then pat = "T" & oResNod.TURNO
                    Case Else
                        ResNodeQ = 0


                End Select

                ' Scenario overrides are applied after the per-type value. Clement replaces every
                ' non-TOM, non-RED demand with that month's adjustment, or 0 if the node has no
                ' monthly parameters. TurnBased zeroes all demands.
                If TipoEscenarioINPFile = Tipo_DemandaINPFile.Clement Then
                    If oResNod.TIPUS <> "TOM" And oResNod.TIPUS <> "RED" Then
                        If oResNod.lParamClementMensuals.Count <> 0 Then
                            ResNodeQ = oResNod.lParamClementMensuals(theMes).dQEnetAdjust
                        Else
                            ResNodeQ = 0
                        End If
                    End If

                ElseIf TipoEscenarioINPFile = Tipo_DemandaINPFile.TurnBased Then
                    ResNodeQ = 0

                End If


                ' In the User scenario, EN_STATUS acts as a multiplier: 0 removes the demand, 1
                ' keeps it, and any other value scales it.
                If TipoEscenarioINPFile = Tipo_DemandaINPFile.User Then
                    ResNodeQ *= oResNod.EN_STATUS
                End If

                ' With drips exported, every node other than TOM and EMI is re-rated from its
                ' lateral child arcs. This overrides the scenario values above, TurnBased zeros
                ' included. Each drip junction already carries one line's nominal demand, so the
                ' node takes the other lines: drips summing 2 on 3 lines add 2*3-2 = 4. The
                ' pattern is taken from the last lateral's end node.
                If oResNod.TIPUS <> "TOM" And oResNod.TIPUS <> "EMI" And ExportDrips Then
                    Dim lLatInNod As List(Of cArcos) = oResNod.lArcsFills.FindAll(Function(W As cArcos) W.TIPUS = "L")
                    ResNodeQ = 0
                    For Each oArcLat As cArcos In lLatInNod
                        Dim dSumDripsQnom As Double = oArcLat.lLateralDrips.Sum(Function(w As cDrips) w.DemNom)
                        Dim dQArc As Double = dSumDripsQnom * oArcLat.EMI_NLineas
                        ResNodeQ = ResNodeQ + dQArc - dSumDripsQnom
                        If Usepatterns Then pat = "T" & oArcLat.lNodesArc(1).TURNO
                    Next

                End If

                ' Implicit number-to-text conversion follows the current culture, so each Replace
                ' turns a decimal comma into the point the file format expects. Every numeric
                ' column below uses the same pattern.
                strBDY.AppendLine(theIDnode & vbTab & Replace(ElevationIncTank, ",", ".") & vbTab & Replace(ResNodeQ, ",", ".") & vbTab & pat & vbTab & "; ")
            Next

            Dim oArc As cArcos
            Dim oDrip As cDrips
            If ExportDrips Then
                ' Each drip on a lateral becomes its own junction, with its own elevation, nominal
                ' demand and turn pattern.
                For Each oArc In vResArcos.FindAll(Function(w As cArcos) w.TIPUS = "L")
                    For Each oDrip In oArc.lLateralDrips
                        If Usepatterns Then pat = "T" & oDrip.Pattern
                        strBDY.AppendLine(oDrip.Label & vbTab & Replace(oDrip.Z, ",", ".") & vbTab & Replace(oDrip.DemNom, ",", ".") & vbTab & pat & vbTab & "; ")
                    Next
                Next
            End If

            pat = ""
            strBDY.AppendLine("")

            strBDY.AppendLine("[RESERVOIRS]")
            ErrLabel = "RESERVOIRS"
            strBDY.AppendLine(";ID                  Head            Pattern         ")
            Dim ResElevation As String


            Dim ResNodeList As List(Of cNodos)
            If bModelaDesagues Then
                ResNodeList = vResNodes.FindAll(Function(w As cNodos) w.TIPUS = "RES" Or w.TIPUS = "DES")
            Else
                ResNodeList = vResNodes.FindAll(Function(w As cNodos) w.TIPUS = "RES") 'engloba VRP Y CRC
            End If
            ' A RES node's fixed head is its elevation plus PL_SourceHead when that is set,
            ' otherwise plus PMin. A DES node reaches the Else branch only when drainage is
            ' modelled, and both sub-branches give it elevation plus HMax.
            For Each oRes As cNodos In ResNodeList
                'Hay q poner el elevation+pressure head que deja en el embalse
                If oRes.TIPUS = "RES" Then
                    If oRes.PL_SourceHead IsNot Nothing Then
                        ResElevation = oRes.Z + oRes.PL_SourceHead
                    Else
                        ResElevation = CDbl(oRes.Z) + oRes.PMin
                    End If
                Else
                    If oProjecte.iTipoProj = cProjecte.Tipo_Reg.Reg_Interior Then
                        If oRes.TIPUS = "VRP" Then
                            ResElevation = CDbl(oRes.Z) + oRes.PMin
                        Else
                            ResElevation = CDbl(oRes.Z) + oRes.HMax
                        End If

                    Else
                        ResElevation = CDbl(oRes.Z) + oRes.HMax
                    End If

                End If

                strBDY.AppendLine(oRes.IDNode & vbTab & Replace(ResElevation, ",", ".") & vbTab & vbTab & "; ")
            Next

            strBDY.AppendLine("")
            ErrLabel = "TANKS"
            strBDY.AppendLine("[TANKS]")
            strBDY.AppendLine(";ID                  Elevation       InitLevel       MinLevel        MaxLevel        Diameter        MinVol          VolCurve""")
            strBDY.AppendLine("")
            strBDY.AppendLine("[PIPES]")
            strBDY.AppendLine(";ID                  Node1               Node2               Length          Diameter        Roughness       MinorLoss       Status""")

            ErrLabel = "PIPES"
            Dim CVExpr As String = ""
            Dim oRArc As String = ""


            ' Arcs that end at a pump station (EB), a VRP, a CRC or a hydrant flagged bVRPHid, or
            ' that start at a VSP, are left out here. Their connections are written as pumps or
            ' valves further down, so writing them here as well would duplicate the links.
            If Not ExportDrips Then
                For Each oArc In vResArcos  'One row in the input file equals one row in the arcList, if you want to add something there use this
                    oRArc = oArc.IDArc
                    Dim UpNode As String = oArc.lNodesArc(0).IDNode
                    Dim AwayNode As String = oArc.lNodesArc(1).IDNode
                    Dim AwayNodeTipo = oArc.lNodesArc(1).TIPUS

                    If AwayNodeTipo <> "EB" And AwayNodeTipo <> "VRP" And AwayNodeTipo <> "CRC" And oArc.lNodesArc(0).TIPUS <> "VSP" And oArc.lNodesArc(1).bVRPHid = False Then

                        If oArc.TIPUS <> "L" Then
                            ' Pipe length is the arc length plus the end node's dH. Laterals use
                            ' LateralLongitudFicticia in place of dLongitud.
                            PipeLenght = oArc.dLongitud + oArc.lNodesArc(1).dH
                        Else
                            PipeLenght = oArc.LateralLongitudFicticia + oArc.lNodesArc(1).dH
                        End If

                        Dim dPipeDiameter As Double = oArc.TUB_DInt

                        Dim dPipeRugos As Double = oArc.TUB_Rugosidad
                        ' A diameter of -1 marks an arc without material. It gets a diameter of
                        ' 99999 and a default roughness that depends on the head-loss formula: 0.1
                        ' for "D-W", 140 otherwise.
                        If dPipeDiameter = -1 Then
                            dPipeDiameter = 99999
                            If sHeadLossFormula = "D-W" Then
                                dPipeRugos = 0.1
                            Else
                                dPipeRugos = 140
                            End If


                            ' With AlertaNoMaterial set, the first arc without material stops the
                            ' export after naming the arc in a regional message.
                            If AlertaNoMaterial Then
                                MsgBox(oProjecte.oGlobals.oRegional.GetRegionalText("spmsg13", oRArc, "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                                WriteENetInputFile = False
                                Exit Function
                            End If
                        End If
                        ' PipeSetting fills the minor-loss column, which is always 0 here.
                        PipeSetting = "0"
                        ' Clement, AllOpen and TurnBased force every pipe open. Other scenarios
                        ' map the arc's EN_Status through dicArc_En_Status.
                        If TipoEscenarioINPFile = Tipo_DemandaINPFile.Clement Then
                            CVExpr = "Open"

                        ElseIf TipoEscenarioINPFile = Tipo_DemandaINPFile.AllOpen Then
                            CVExpr = "Open"

                        ElseIf TipoEscenarioINPFile = Tipo_DemandaINPFile.TurnBased Then
                            CVExpr = "Open"

                        Else
                            CVExpr = "Open"
                            If oArc.EN_Status IsNot Nothing Then
                                ' A failed TryGetValue overwrites CVExpr with Nothing, so "Open"
                                ' has to be set again in the Else branch.
                                If dicArc_En_Status.TryGetValue(oArc.EN_Status, CVExpr) Then
                                    'do nothing
                                Else
                                    CVExpr = "Open"
                                End If
                            End If
                        End If

                        ' An EN_Status of "CV" makes the pipe a check valve in every scenario,
                        ' after the scenario choice above.
                        If oArc.EN_Status = "CV" Then
                            CVExpr = "CV"
                        End If

                        strBDY.AppendLine(oRArc & vbTab & UpNode & vbTab & AwayNode & vbTab & Replace(PipeLenght, ",", ".") & vbTab & Replace(dPipeDiameter, ",", ".") & vbTab &
                                                       Replace((dPipeRugos * 1), ",", ".") & vbTab & Replace(PipeSetting, ",", ".") & vbTab & CVExpr & vbTab & "; ")

                    End If
                Next
            Else
                For Each oArc In vResArcos  'One row in the input file equals one row in the arcList, if you want to add something there use this
                    oRArc = oArc.IDArc
                    Dim UpNode As String = oArc.lNodesArc(0).IDNode
                    Dim AwayNode As String = oArc.lNodesArc(1).IDNode
                    Dim AwayNodeTipo = oArc.lNodesArc(1).TIPUS

                    If AwayNodeTipo <> "EB" And AwayNodeTipo <> "VRP" And AwayNodeTipo <> "CRC" And oArc.lNodesArc(0).TIPUS <> "VSP" And oArc.lNodesArc(1).bVRPHid = False Then


                        ' In drip mode, laterals use their real length, because their drips are
                        ' modelled by the drip links written below.
                        PipeLenght = oArc.dLongitud + oArc.lNodesArc(1).dH
                        Dim dPipeDiameter As Double = oArc.TUB_DInt

                        Dim dPipeRugos As Double = oArc.TUB_Rugosidad
                        If dPipeDiameter = -1 Then
                            dPipeDiameter = 99999
                            If sHeadLossFormula = "D-W" Then
                                dPipeRugos = 0.1
                            Else
                                dPipeRugos = 140
                            End If

                            If AlertaNoMaterial Then
                                MsgBox(oProjecte.oGlobals.oRegional.GetRegionalText("spmsg13", oRArc, "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                                WriteENetInputFile = False
                                Exit Function
                            End If
                        End If


                        PipeSetting = "0"
                        CVExpr = "Open"
                        If oArc.EN_Status IsNot Nothing Then
                            If dicArc_En_Status.TryGetValue(oArc.EN_Status, CVExpr) Then
                                CVExpr = CVExpr
                                'do nothing
                            Else
                                CVExpr = "Open"
                            End If
                        End If
                        ' With drainage modelling, a pipe that ends at a DES node is always open,
                        ' whatever its mapped status.
                        If bModelaDesagues And AwayNodeTipo = "DES" Then
                            CVExpr = "Open"
                        End If

                        strBDY.AppendLine(oRArc & vbTab & UpNode & vbTab & AwayNode & vbTab & Replace(PipeLenght, ",", ".") & vbTab & Replace(dPipeDiameter, ",", ".") & vbTab &
                                                       Replace((dPipeRugos * 1), ",", ".") & vbTab & Replace(PipeSetting, ",", ".") & vbTab & CVExpr & vbTab & "; ")

                    End If
                Next


                'now lateral drips
                CVExpr = "Open"
                ' Each lateral's drip links are written with their own stored geometry and are
                ' always open.
                For Each oArc In vResArcos.FindAll(Function(w As cArcos) w.TIPUS = "L")
                    For Each oDripLink As cDripLinks In oArc.lLateralLinks
                        strBDY.AppendLine(oDripLink.Label & vbTab & oDripLink.Node1 & vbTab & oDripLink.Node2 & vbTab & Replace(oDripLink.Length, ",", ".") & vbTab & Replace(oDripLink.Diameter, ",", ".") & vbTab &
                                                       Replace(oDripLink.Roughness, ",", ".") & vbTab & Replace(oDripLink.MinorLoss, ",", ".") & vbTab & CVExpr & vbTab & "; ")
                    Next
                Next

            End If

            If bUseArcosMalla Then
                ' Mesh arcs come from the whole project. They skip only the EB, VRP, CRC and VSP
                ' cases, not the bVRPHid check, and they are always open.
                For Each oArc In oProjecte.lArcosMalla
                    oRArc = oArc.IDArc
                    Dim UpNode As String = oArc.lNodesArc(0).IDNode
                    Dim AwayNode As String = oArc.lNodesArc(1).IDNode
                    Dim AwayNodeTipo = oArc.lNodesArc(1).TIPUS

                    If AwayNodeTipo <> "EB" And AwayNodeTipo <> "VRP" And AwayNodeTipo <> "CRC" And oArc.lNodesArc(0).TIPUS <> "VSP" Then


                        PipeLenght = oArc.dLongitud + oArc.lNodesArc(1).dH
                        Dim dPipeDiameter As Double = oArc.TUB_DInt

                        Dim dPipeRugos As Double = oArc.TUB_Rugosidad
                        If dPipeDiameter = -1 Then
                            dPipeDiameter = 99999
                            If sHeadLossFormula = "D-W" Then
                                dPipeRugos = 0.1
                            Else
                                dPipeRugos = 140
                            End If

                            If AlertaNoMaterial Then
                                MsgBox(oProjecte.oGlobals.oRegional.GetRegionalText("spmsg13", oRArc, "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                                WriteENetInputFile = False
                                Exit Function
                            End If
                        End If
                        PipeSetting = "0"
                        CVExpr = "Open"


                        strBDY.AppendLine(oRArc & vbTab & UpNode & vbTab & AwayNode & vbTab & Replace(PipeLenght, ",", ".") & vbTab & Replace(dPipeDiameter, ",", ".") & vbTab &
                                          Replace((dPipeRugos * 1), ",", ".") & vbTab & Replace(PipeSetting, ",", ".") & vbTab & CVExpr & vbTab & "; ")

                    End If
                Next
            End If

            pat = ""

            strBDY.AppendLine("")
            strBDY.AppendLine("[PUMPS]")
            ErrLabel = "PUMPS"
            strBDY.AppendLine(";ID                  Node1               Node2               Parameters")

            Dim PU_Numpat As String
            Dim oEstBomb As cEstacionBombeo2
            Dim AguasArriba As String
            Dim AguasAbajo As String
            Dim PU_Qmax As Double
            Dim PU_Qmin As Double
            Dim ConsEnerg As Double


            Dim oPump As cEstacionBombeo2.cENPump

            Dim lstListaEstacBombeo As New List(Of cEstacionBombeo2)
            Dim lstoResNodEB As New List(Of cNodos)

            ' Each EB node becomes a station object, and one pump row is written for each of its
            ' pumps. The link runs from the start node of the station's parent arc to the EB node,
            ' which replaces the parent pipe left out above.
            For Each pEB As cNodos In vResNodes.FindAll(Function(W As cNodos) W.TIPUS = "EB")

                Dim theEB As cNodos = pEB
                theTipus = theEB.TIPUS

                Select Case theTipus
                    Case "EB"
                        oEstBomb = New cEstacionBombeo2(theEB, oProjecte.oGlobals.sGeoPath, oProjecte.oGlobals.sinpEBFileFolder)
                        lstListaEstacBombeo.Add(oEstBomb)
                        lstoResNodEB.Add(pEB)
                        AguasArriba = theEB.oArcPare.lNodesArc(0).IDNode
                        AguasAbajo = theEB.IDNode
                        ' An inactive station (EN_STATUS 0) gets a single pump with the HEAD_ZERO
                        ' curve defined later, which has almost no head.
                        If oEstBomb.oEBNodo.EN_STATUS = 0 Then
                            strBDY.AppendLine("P" & AguasAbajo & "-1" & vbTab & AguasArriba & vbTab & AguasAbajo & vbTab & "HEAD HEAD_ZERO" & vbTab & " SPEED 1" & " ; ")

                        Else
                            If oEstBomb.lPumps.Count > 0 Then
                                ' Pump IDs are "P", the station node ID, "-" and the pump number,
                                ' for example P12-2. The rules section builds the same names, so
                                ' both must stay in step.
                                For Each oPump In oEstBomb.lPumps
                                    oRArc = "P" & oEstBomb.oEBNodo.IDNode & "-" & oPump.N
                                    PU_Numpat = "QH" & oPump.CurveQH.ID
                                    ConsEnerg = oPump.VelocitySetting
                                    strBDY.AppendLine(oRArc & vbTab & AguasArriba & vbTab & AguasAbajo & vbTab & "HEAD " & PU_Numpat & vbTab & " SPEED " & Replace(ConsEnerg, ",", ".") & "; ")
                                Next
                            Else
                                ' An active station without catalogued pumps gets one pump on a
                                ' curve named after the node, built later from that node's dH.
                                strBDY.AppendLine("P" & AguasAbajo & "-1" & vbTab & AguasArriba & vbTab & AguasAbajo & vbTab & "HEAD HNODE_" & AguasAbajo & vbTab & " SPEED 1" & " ; ")

                            End If
                        End If

                End Select


            Next
            strBDY.AppendLine("")
            strBDY.AppendLine("[VALVES]")
            ErrLabel = "VALVES"
            strBDY.AppendLine(";ID                  Node1               Node2               Diameter        Type    Setting         MinorLoss   ")

            Dim Valvediam As Double
            Dim pIndx As Integer


            For Each oRes As cNodos In vResNodes
                theIDnode = oRes.IDNode
                theTipus = oRes.TIPUS
                ' VRP and CRC nodes, and hydrants flagged bVRPHid, become a PRV from the parent
                ' arc's start node to the node itself. The node's EN_Setting is the valve setting.
                ' The source node is skipped, since it is already the root of the model.
                If theTipus = "VRP" Or theTipus = "CRC" Or (oRes.TIPUS = "HID" And oRes.bVRPHid) Then
                    If theIDnode <> oResNodo.IDNode Then  'we check if it is the res node that we are modelling and we do not process
                        oRArc = "V" & theIDnode & "-1"
                        Valvediam = oRes.oArcPare.TUB_DInt
                        AguasArriba = oRes.oArcPare.lNodesArc(0).IDNode
                        AguasAbajo = theIDnode
                        PU_Qmax = oRes.EN_Setting
                        PU_Qmin = 0
                        strBDY.AppendLine(oRArc & vbTab & AguasArriba & vbTab & AguasAbajo & vbTab & Replace(Valvediam, ",", ".") & vbTab & "PRV" & vbTab & Replace(PU_Qmax, ",", ".") & vbTab & Replace(PU_Qmin, ",", ".") & vbTab & "; ")
                    End If

                ElseIf theTipus = "VSP" Then
                    If theIDnode <> oResNodo.IDNode Then
                        AguasArriba = theIDnode
                        pIndx = 0
                        For Each oArcFill As cArcos In oRes.lArcsFills
                            pIndx = pIndx + 1
                            oRArc = "VSP" & theIDnode & "-" & pIndx
                            Valvediam = oRes.oArcPare.TUB_DInt
                            AguasAbajo = oArcFill.lNodesArc(1).IDNode
                            PU_Qmax = oRes.EN_Setting
                            PU_Qmin = 0
                            strBDY.AppendLine(oRArc & vbTab & AguasArriba & vbTab & AguasAbajo & vbTab & Replace(Valvediam, ",", ".") & vbTab & "PSV" & vbTab & Replace(PU_Qmax, ",", ".") & vbTab & Replace(PU_Qmin, ",", ".") & vbTab & "; ")
                        Next
                    End If
                End If
            Next
            strBDY.AppendLine("")
            strBDY.AppendLine("[TAGS]")
            strBDY.AppendLine("")
            strBDY.AppendLine("[DEMANDS]")
            strBDY.AppendLine(";Junction            Demand          Pattern             Category")
            strBDY.AppendLine("")
            strBDY.AppendLine("[STATUS]")
            ErrLabel = "STATUS"
            strBDY.AppendLine(";ID                  Status/Setting")
            strBDY.AppendLine("")
            strBDY.AppendLine("[PATTERNS]")
            strBDY.AppendLine(";ID                  Multipliers")

            ' Each turn key gets a pattern with a 1 in its own position and 0 elsewhere. For keys
            ' A, B and C this gives TA 1 0 0, TB 0 1 0 and TC 0 0 1, so with hourly pattern steps
            ' each turn is active only in its own hour. Junction patterns "T"&TURNO must match
            ' these keys.
            If Usepatterns Then
                If oProjecte.dicTurnosNodes IsNot Nothing Then


                    Dim j1 As Integer = 0
                    Dim k13 As Integer = 0
                    Dim tst As String
                    For Each nId As String In oProjecte.dicTurnosNodes.Keys
                        tst = "T" & nId
                        j1 = j1 + 1
                        k13 = 0
                        For Each nOtherId As String In oProjecte.dicTurnosNodes.Keys
                            k13 = k13 + 1
                            If j1 = k13 Then
                                tst = tst & vbTab & "1"

                            Else
                                tst = tst & vbTab & "0"

                            End If

                        Next
                        strBDY.AppendLine(tst)
                    Next
                End If
            End If
            strBDY.AppendLine("")

            strBDY.AppendLine("[CURVES]")
            strBDY.AppendLine(";ID                  Flow         Head")
            ErrLabel = "CURVES"
            Dim prevoius As Boolean
            ' QH curves are written only from the catalog of the first station that has pumps,
            ' because the flag is set after it. Stations without pumps get a two-point curve from
            ' their dH: dH+0.01 at zero flow, falling to dH at a very large flow.
            If lstListaEstacBombeo.Count > 0 Then
                prevoius = False
                For Each EBomb As cEstacionBombeo2 In lstListaEstacBombeo
                    If EBomb.lPumps.Count > 0 Then


                        If prevoius = False Then
                            prevoius = True
                            For Each cEb As cEstacionBombeo2.cENCurve In EBomb.lCatalogCurvas.FindAll(Function(w As cEstacionBombeo2.cENCurve) w.Tipo = "QH")


                                strBDY.AppendLine(";PUMP: CURVE_" & oRArc)
                                oRArc = "QH" & cEb.ID
                                For Each pNode As PointF In cEb.XYList
                                    strBDY.AppendLine(oRArc & vbTab & Replace(pNode.X, ",", ".") & vbTab & Replace(pNode.Y, ",", "."))
                                Next
                            Next
                        End If
                    Else
                        strBDY.AppendLine(";PUMP: CURVE: HNODE_" & EBomb.oEBNodo.IDNode)
                        oRArc = "HNODE_" & EBomb.oEBNodo.IDNode
                        strBDY.AppendLine(oRArc & vbTab & 0 & vbTab & Replace(EBomb.oEBNodo.dH + 0.01, ",", "."))
                        strBDY.AppendLine(oRArc & vbTab & 999999999 & vbTab & Replace(EBomb.oEBNodo.dH, ",", "."))
                    End If
                Next
                ' HEAD_ZERO is written whenever any station exists, because inactive stations
                ' refer to it.
                strBDY.AppendLine(";PUMP: CURVE: HEAD_ZERO")
                strBDY.AppendLine("HEAD_ZERO" & vbTab & 0 & vbTab & Replace(0.001, ",", "."))
                strBDY.AppendLine("HEAD_ZERO" & vbTab & 999999999 & vbTab & Replace(0, ",", "."))
            End If

            strBDY.AppendLine("")
            strBDY.AppendLine(";ID                  Flow         Effic.")

            ErrLabel = "CURVES"
            ' Efficiency curves come only from the first station, and only if it has pumps. Their
            ' IDs drop 1000, so catalog curve 1003 is written as EF3.
            If lstListaEstacBombeo.Count > 0 Then
                Dim oEBomB = lstListaEstacBombeo.Item(0)
                If oEBomB.lPumps.Count > 0 Then

                    For Each cEb As cEstacionBombeo2.cENCurve In oEBomB.lCatalogCurvas.FindAll(Function(w As cEstacionBombeo2.cENCurve) w.Tipo = "EF")


                        strBDY.AppendLine(";EFFICIENCY: CURVE_" & oRArc)
                        oRArc = "EF" & cEb.ID - 1000
                        For Each pNode As PointF In cEb.XYList
                            strBDY.AppendLine(oRArc & vbTab & Replace(pNode.X, ",", ".") & vbTab & Replace(pNode.Y, ",", "."))
                        Next
                    Next
                End If

            End If

            strBDY.AppendLine(";HEADLOSS: ")
            ErrLabel = "HEADLOSS"
            strBDY.AppendLine("")
            strBDY.AppendLine("[CONTROLS]")
            strBDY.AppendLine("")
            ErrLabel = "RULES"
            strBDY.AppendLine("[RULES]")
            Dim rulcount As Integer
            Dim qStartStop As Double
            Dim qStopStop As Double
            Dim nPumpEstbom As Integer
            Dim PuName As String
            Dim pLineaOut As cArcos
            Dim otheresNode As cNodos
            ' Each pump of an active station gets a numbered rule that watches the first child arc
            ' of the station node. A pump with QStart 10 and QStop 25 is open when 10 < flow <=
            ' 25. The numbers continue across stations, and a station node with no child arcs
            ' throws, which is caught below.
            For Each estbom As cEstacionBombeo2 In lstListaEstacBombeo
                If estbom.oEBNodo.EN_STATUS <> 0 Then
                    theIDnode = estbom.oEBNodo.IDNode
                    otheresNode = lstoResNodEB.Find(Function(w As cNodos) w.IDNode = theIDnode)
                    pLineaOut = otheresNode.lArcsFills.Item(0)


                    For Each obomba As cEstacionBombeo2.cENPump In estbom.lPumps
                        rulcount = rulcount + 1
                        qStartStop = obomba.QStart
                        qStopStop = obomba.QStop
                        nPumpEstbom = obomba.N
                        PuName = "P" & estbom.oEBNodo.IDNode & "-" & obomba.N

                        strBDY.AppendLine("RULE " & rulcount)
                        strBDY.AppendLine("IF LINK " & pLineaOut.IDArc & " FLOW > " & Replace(qStartStop, ",", "."))
                        strBDY.AppendLine("AND LINK " & pLineaOut.IDArc & " FLOW <= " & Replace(qStopStop, ",", "."))
                        strBDY.AppendLine("THEN PUMP " & PuName & " STATUS IS OPEN")
                        strBDY.AppendLine("ELSE PUMP " & PuName & " STATUS IS CLOSED")
                        strBDY.AppendLine("")
                    Next
                End If
            Next
            strBDY.AppendLine("")
            strBDY.AppendLine("[ENERGY]")
            strBDY.AppendLine(" Global Efficiency   75")
            strBDY.AppendLine(" Global Price        0")
            strBDY.AppendLine(" Demand Charge       0")
            strBDY.AppendLine("")
            strBDY.AppendLine("[EMITTERS]")
            strBDY.AppendLine(";Junction            Coefficient            Exponent")
            ErrLabel = "EMITTERS"


            ' In-memory simulation writes an emitter only for nodes with non-zero simulated
            ' demand, and scales the coefficient by EMI_CalculaAjusteQ. InFarm writes only nodes
            ' with EN_STATUS above 0, and applies the adjustment to the exponent instead.
            For Each oRes As cNodos In vResNodes.FindAll(Function(w As cNodos) w.TIPUS = "EMI")


                theIDnode = oRes.IDNode

                If TipoEscenarioINPFile = Tipo_DemandaINPFile.InMemorySimulation Then
                    ResNodeQ = aclsSimulation.GetNode(theIDnode).NodeDem
                    If ResNodeQ <> 0 Then
                        k1 = oRes.C * oRes.EMI_CalculaAjusteQ()
                        c2 = oRes.Exp1
                        strBDY.AppendLine(theIDnode & vbTab & Replace(k1, ",", ".") & vbTab & Replace(c2, ",", "."))
                    End If
                ElseIf TipoEscenarioINPFile = Tipo_DemandaINPFile.InFarm Then
                    Dim dDem As Double = oRes.EN_STATUS
                    If dDem > 0 Then
                        k1 = oRes.C
                        c2 = oRes.Exp1 * oRes.EMI_CalculaAjusteQ()
                        strBDY.AppendLine(theIDnode & vbTab & Replace(k1, ",", ".") & vbTab & Replace(c2, ",", "."))
                    End If
                Else
                    ' In other scenarios, only emitters with Q_user -1 are written. These are the
                    ' same nodes that got zero junction demand, so their flow depends on pressure.
                    If oRes.Q_user = -1 Then 'sino alocada q_user=0
                        k1 = oRes.C * oRes.EMI_CalculaAjusteQ()
                        c2 = oRes.Exp1

                        strBDY.AppendLine(theIDnode & vbTab & Replace(k1, ",", ".") & vbTab & Replace(c2, ",", "."))
                    End If
                End If
            Next
            strBDY.AppendLine("")
            strBDY.AppendLine("[QUALITY]")
            strBDY.AppendLine(";Node                InitQual")
            strBDY.AppendLine("")
            strBDY.AppendLine("[SOURCES]")
            strBDY.AppendLine(";Node                Type            Quality         Pattern")
            strBDY.AppendLine("")
            strBDY.AppendLine("[REACTIONS]")
            strBDY.AppendLine(";Type        Pipe/Tank           Coefficient")
            strBDY.AppendLine("")
            strBDY.AppendLine("")
            strBDY.AppendLine("[REACTIONS]")
            strBDY.AppendLine(" Order Bulk              1")
            strBDY.AppendLine(" Order Tank              1")
            strBDY.AppendLine(" Order Wall              1")
            strBDY.AppendLine(" Global Bulk             0")
            strBDY.AppendLine(" Global Wall             0")
            strBDY.AppendLine(" Limiting Potential      0")
            strBDY.AppendLine(" Roughness Correlation   0")
            strBDY.AppendLine("")
            strBDY.AppendLine("[MIXING]")
            strBDY.AppendLine(";Tank                Model")
            strBDY.AppendLine("")


            strBDY.AppendLine("[TIMES]")
            strBDY.AppendLine(" Duration            " & iNumStep)
            strBDY.AppendLine(" Hydraulic Timestep  1:00")
            strBDY.AppendLine(" Quality Timestep    0:05")
            strBDY.AppendLine(" Pattern Timestep    1:00")
            strBDY.AppendLine(" Pattern Start       0:00")
            strBDY.AppendLine(" Report Timestep     1:00")
            strBDY.AppendLine(" Report Start        0:00")
            strBDY.AppendLine(" Start ClockTime     12 am")
            strBDY.AppendLine(" Statistic           None")
            strBDY.AppendLine("")
            strBDY.AppendLine("[REPORT]")
            strBDY.AppendLine(" Status              FULL")
            strBDY.AppendLine(" Summary             YES")
            strBDY.AppendLine(" Messages               YES")
            strBDY.AppendLine(" Nodes                  ALL")
            strBDY.AppendLine(" Links                  ALL")
            strBDY.AppendLine(" Page                0")
            strBDY.AppendLine("")
            strBDY.AppendLine("[OPTIONS]")
            ' LPS units mean all flows and demands written above are read as litres per second.
            strBDY.AppendLine(" Units               LPS")
            ' The head-loss formula text goes into the options unchanged. It is the same string
            ' that chose the default roughness for pipes without material.
            strBDY.AppendLine(" Headloss            " & sHeadLossFormula)
            strBDY.AppendLine(" Specific Gravity    1")
            strBDY.AppendLine(" Viscosity           1")
            strBDY.AppendLine(" Trials              100")
            strBDY.AppendLine(" Accuracy            " & Replace(t4, ",", "."))
            strBDY.AppendLine(" Unbalanced          Continue 100")
            strBDY.AppendLine(" Pattern             1")
            strBDY.AppendLine(" Demand Multiplier   1.0")
            strBDY.AppendLine(" Emitter Exponent    " & Replace(dEmiExponent, ",", "."))
            strBDY.AppendLine(" Quality             None mg/L")
            strBDY.AppendLine(" Diffusivity         1")
            strBDY.AppendLine(" Tolerance           " & Replace(tt, ",", "."))
            strBDY.AppendLine("")
            strBDY.AppendLine("[COORDINATES]")
            strBDY.AppendLine(";Node                X-Coord             Y-Coord")
            ErrLabel = "COORDINATES"
            Dim ODLCoordX As Double
            Dim ODLCoordY As Double
            Dim maxX As Double = 0
            Dim maxY As Double = 0
            ' Coordinates are shifted so the bounding-box minimum sits at 0, and the largest
            ' shifted values size the backdrop. Drip coordinates are shifted too but do not raise
            ' maxX or maxY.
            For Each r As cNodos In vResNodes
                ODLCoordX = r.X - minX
                ODLCoordY = r.Y - minY
                strBDY.AppendLine(r.IDNode & vbTab & Replace(ODLCoordX, ",", ".") & vbTab & Replace(ODLCoordY, ",", "."))
                If ODLCoordX > maxX Then maxX = ODLCoordX
                If ODLCoordY > maxY Then maxY = ODLCoordY
            Next
            If ExportDrips Then
                For Each oArc In vResArcos.FindAll(Function(w As cArcos) w.TIPUS = "L")
                    For Each oDrip In oArc.lLateralDrips
                        strBDY.AppendLine(oDrip.Label & vbTab & Replace(oDrip.X - minX, ",", ".") & vbTab & Replace(oDrip.Y - minY, ",", "."))
                    Next

                Next
            End If
            strBDY.AppendLine("")
            strBDY.AppendLine("[VERTICES]")
            ErrLabel = "VERTICES"
            strBDY.AppendLine(";Link                X-Coord             Y-Coord")
            Dim xNodo1 As Double
            Dim yNodo1 As Double
            Dim xNodo2 As Double
            Dim yNodo2 As Double
            Dim pendient As Double
            Dim theApt As Integer
            Dim aleft As Integer
            Dim apar As Integer
            Dim Vertex As Integer = 5
            For Each EstbB As cEstacionBombeo2 In lstListaEstacBombeo
                theIDnode = EstbB.oEBNodo.IDNode

                Dim oResAB As cNodos = lstoResNodEB.Find(Function(w As cNodos) w.IDNode = theIDnode)
                Dim oLinAb As cArcos = oResAB.oArcPare

                AguasArriba = oLinAb.lNodesArc(0).IDNode
                AguasAbajo = EstbB.oEBNodo.IDNode
                xNodo1 = oLinAb.lNodesArc(0).X - minX
                yNodo1 = oLinAb.lNodesArc(0).Y - minY
                xNodo2 = oLinAb.lNodesArc(1).X - minX
                yNodo2 = oLinAb.lNodesArc(1).Y - minY
                ' The slope of the station's parent arc decides the direction of the pump offsets.
                ' For a vertical arc, the division gives Infinity and the offset goes along X; if
                ' both ends coincide, the result is NaN, the test fails and the offset goes along
                ' Y.
                pendient = (yNodo2 - yNodo1) / (xNodo2 - xNodo1)
                theApt = 0
                For Each oBomb As cEstacionBombeo2.cENPump In EstbB.lPumps
                    theApt = theApt + 1
                    ' Pump 1 sits at the arc midpoint, with offset 0. Pump 2 is +10 and pump 3 is
                    ' -10 along the chosen axis, then pump 4 is +20, and so on in steps of Vertex
                    ' (5).
                    If theApt / 2 = Int(theApt / 2) Then  'las pares son a la derecha y las impares a la izquierda
                        aleft = 1
                        apar = theApt
                    Else
                        aleft = -1
                        apar = theApt - 1
                    End If

                    Dim ptoXpump As Double
                    Dim ptoYpump As Double
                    If Math.Abs(pendient) > 1 Then
                        ptoXpump = (xNodo2 + xNodo1) / 2 + apar * Vertex * aleft
                        ptoYpump = (yNodo2 + yNodo1) / 2
                    Else
                        ptoXpump = (xNodo2 + xNodo1) / 2
                        ptoYpump = (yNodo2 + yNodo1) / 2 + apar * Vertex * aleft
                    End If

                    strBDY.AppendLine(oBomb.ID & vbTab & Replace(ptoXpump, ",", ".") & vbTab & Replace(ptoYpump, ",", "."))
                    If ptoXpump > maxX Then maxX = ptoXpump
                    If ptoYpump > maxY Then maxY = ptoYpump
                Next
            Next
            strBDY.AppendLine("")

            strBDY.AppendLine("[LABELS]")
            strBDY.AppendLine(";X-Coord           Y-Coord          ")
            strBDY.AppendLine("")
            strBDY.AppendLine("[BACKDROP]")
            ErrLabel = "COORDINATES"
            ' The backdrop runs from -5% to 105% of the largest shifted coordinate; maxX 1000
            ' gives -50 to 1050.
            strBDY.AppendLine("DIMENSIONS" & vbTab & Replace(maxX - (maxX * 1.05), ",", ".") & vbTab & Replace(maxY - (maxY * 1.05), ",", ".") & vbTab &
                            Replace(maxX * 1.05, ",", ".") & vbTab & Replace(maxY * 1.05, ",", ".") & "        ")
            strBDY.AppendLine(" UNITS           None")
            strBDY.AppendLine(" FILE            ")
            strBDY.AppendLine(" OFFSET          0.00                0.00            ")
            strBDY.AppendLine("")
            strBDY.AppendLine("[END]")
            strBDY.AppendLine("")

            ' The whole text is written at once in ASCII, so the file has no content until every
            ' section has been built.
            ModGenerals.WriteLineInFile(InputFileName, strBDY.ToString, "ASCII")
            WriteENetInputFile = True
        Catch ex As Exception
            ' The message names the last section reached, the error, the stack trace and the last
            ' node ID handled, which helps locate the bad element.
            theInpFileStream.Close()
            MsgBox(ErrLabel & ":  " & Err.Description & ex.StackTrace & " IDNode=" & theIDnode)
            WriteENetInputFile = False
        End Try

    End Function
End Class
