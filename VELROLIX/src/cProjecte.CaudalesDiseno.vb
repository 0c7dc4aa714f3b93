' Holds the project's collections of allocations, irrigation patterns, parcels, arcs and nodes,
' and runs per-month design-flow calculations over them. The path depends on the regulation type
' and on bToma: demand and shift projects go through the opening-probability step and then either
' the intake or the hydrant flow routine, while interior projects use the RI routine. The
' full-network entry point and the single-arc entry point both check oValidador first and stop on
' failure. It also sums annual irrigation volumes as the twelve monthly allocations times area in
' hectares, combines downstream and upstream overpressure into one value per node, and derives
' each pipe's static pressure from its end nodes and vertices. Option Compare Text makes every
' string test here, such as TIPUS = "TOM", case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

Imports Newtonsoft.Json


Imports System.Collections.Generic


Imports System.Linq

Partial Public Class cProjecte
    Public Property iMes As Short
    Public Property lDotacions As List(Of cDotaciones)
    Public Property lPatronsReg As List(Of cPatronesReg)

    Public Property lParceles As List(Of cParcelas)
    Public Property lArcos As List(Of cArcos)
    Public Property lNodosRED As List(Of cNodosRed)
    Public Property lNodes As List(Of cNodos)
    Public Property lGarantiaSuministres As List(Of cGarantiaSuministro)
    ''' <summary>
    ''' Chooses between the intake (Toma) and hydrant (Hid) design-flow paths. Calcular2_ArcoQDiseno
    ''' sets it to True for shift projects, and it stays True for later calls.
    ''' </summary>
    Public Property bToma As Boolean
    Public Property iTipoProj As Tipo_Reg
    ''' <summary>
    ''' Network code that CalcularCaudalesDiseno uses to filter lArcos. It also filters the Q_Mes
    ''' pass and the call to AsignaTurnosTomas.
    ''' </summary>
    Public Property sRED As String
    Public Property lTab_VariacionP As List(Of cTab_VariacionP)
    Public Property oValidador As cValidador
    Public Property dicTabRamals As Dictionary(Of String, cTab_Ramals)

    ''' <summary>
    ''' TryGetValue leaves oRamal as Nothing when the key is absent, so an unknown branch ID gives a
    ''' start chainage of 0 instead of an exception. A Nothing key still throws, as Dictionary does
    ''' not accept null keys.
    ''' </summary>
    Friend Function GetRamalPKIni(ByVal theIDRamal As String) As Double
        Dim oRamal As cTab_Ramals = Nothing
        dicTabRamals.TryGetValue(theIDRamal, oRamal)
        If oRamal IsNot Nothing Then
            Return oRamal.pkini
        Else
            Return 0
        End If
    End Function

    Public Sub CalcularCaudalesDiseno(ByVal TipoReg As Tipo_Reg, Optional ByVal iNumeroTurno As Short = -1,
                                      Optional ByVal oArco As cArcos = Nothing, Optional ByVal aMes As Integer = -1)
        ' The validator must pass before any flow is computed. On failure its warnings are shown
        ' and no arc or node is changed.
        oValidador.ValidatePatronesdeRiego()
        If Not oValidador.bValidat Then
            oValidador.ShowWarnings(Nothing)
            Exit Sub
        End If

        ' With aMes = -1 the list holds index 0 followed by months 1 to 12, so every calculation
        ' below runs thirteen times. Any other value runs only that index.
        Dim lMeses As New List(Of Integer)
        If aMes = -1 Then
            lMeses.Add(0)
            lMeses.Add(1)
            lMeses.Add(2)
            lMeses.Add(3)
            lMeses.Add(4)
            lMeses.Add(5)
            lMeses.Add(6)
            lMeses.Add(7)
            lMeses.Add(8)
            lMeses.Add(9)
            lMeses.Add(10)
            lMeses.Add(11)
            lMeses.Add(12)
        Else
            lMeses.Add(aMes)
        End If
        Try

            Dim lAuxArcos As List(Of cArcos)
            If TipoReg = Tipo_Reg.Reg_Demanda Or TipoReg = Tipo_Reg.Reg_Turnos Then
                ' Intakes are assigned to shifts only for demand projects that are not in intake
                ' mode, and this is done once, before the month loop.
                If bToma = False Then
                    If TipoReg = Tipo_Reg.Reg_Demanda Then
                        'FEBRERO 22
                        AsignaTurnosTomas(sRED)
                    End If

                End If
                For Each iMess In lMeses
                    ' The opening probability for a month is computed before that month's flow
                    ' routine runs, on every pass.
                    CalcularProbabilitatAbertura(CShort(iMess))
                    If bToma = True Then
                        If oArco Is Nothing Then
                            CalcularCaudalDisenyToma(TipoReg, lArcos.FindAll(Function(w) w.RED = sRED), CShort(iMess), True, True)
                        Else
                            lAuxArcos = New List(Of cArcos)
                            lAuxArcos.Add(oArco)
                            ' When a single arc is given, the fourth argument is False, whereas
                            ' the whole-network call passes True.
                            CalcularCaudalDisenyToma(TipoReg, lAuxArcos, CShort(iMess), False, True)
                        End If
                    Else

                        If oArco Is Nothing Then
                            CalcularCaudalDisenyHid(lArcos.FindAll(Function(w) w.RED = sRED), CShort(iMess), iNumeroTurno, True, True)
                        Else
                            lAuxArcos = New List(Of cArcos)
                            lAuxArcos.Add(oArco)
                            CalcularCaudalDisenyHid(lAuxArcos, CShort(iMess), iNumeroTurno, True, True)
                        End If

                    End If
                Next

                'añadido el 26 de septiembre, con esto se consigue que si hay varios meses y uno de ellos esta registrado se lea directamente, si no uno si les registros
                If aMes = -1 Then

                    ' The loop variable reuses the oArco parameter, so the arc passed in is
                    ' overwritten from here on. Nothing after this loop reads it.
                    For Each oArco In lArcos.FindAll(Function(w) w.TIPUS = "R" And w.RED = sRED)
                        Dim dQMax As Double
                        Dim lpf2 = New List(Of DatosClementMensualesArcos)
                        ' Only month entries (iMes <> 0) compete. The arc's Q_Mes becomes the
                        ' single month with the largest dQ_Clement. For example, if only month 7
                        ' reaches 12.5, Q_Mes is 7. If months 3 and 7 both reach 12.5, or no month
                        ' entries exist, Q_Mes is -1.
                        Dim lpff = oArco.lParamClementMensuals.FindAll(Function(s) s.iMes <> 0)
                        dQMax = 0
                        If lpff.Count > 0 Then

                            dQMax = lpff.Max(Function(w) w.dQ_Clement)
                            lpf2 = lpff.FindAll(Function(s) s.iMes <> 0).FindAll(Function(w) w.dQ_Clement = dQMax)
                        End If

                        If lpf2.Count = 1 Then
                            oArco.Q_Mes = lpf2(0).iMes
                        Else
                            oArco.Q_Mes = -1

                        End If
                    Next

                End If


            ElseIf TipoReg = Tipo_Reg.Reg_Interior Then

                CalcularCaudalDisenyRI(lArcos.FindAll(Function(w) w.RED = sRED))

            End If

            ' This runs for every regulation type. It copies a parent arc's user flow onto each
            ' RED node of the whole project, not only those of sRED. A RED node with no parent arc
            ' throws, and the handler below catches it.
            For Each oNodo In lNodes.FindAll(Function(w) w.TIPUS = "RED")
                If oNodo.oArcPare.Q_User IsNot Nothing Then
                    oNodo.Q_user = oNodo.oArcPare.Q_User.Value
                End If
            Next
        Catch ex As Exception
            ' Errors are shown to the user and swallowed. Any months or arcs processed before the
            ' failure keep their new values.
            MsgBox(ex.Message + vbCrLf + ex.StackTrace)
        End Try

    End Sub

    'Este metodo calculara la superficie de cada nodo de tipo TOM y las ira sumando a SupMaj
    Public Sub CalcularVolumenRiegoAnual(ByVal oNodoCabecera As cNodos, ByRef SumV As Double, ByRef SumSup As Double, ByRef oNodAlto As cNodos)
        ' Only TOM nodes downstream of the head node are counted, because RED nodes pass the
        ' filter but are skipped. oNodAlto becomes the TOM node with the greatest Z + PMin − head
        ' Z. If there are no TOM nodes, the caller's value is left as passed.
        SumV = 0
        SumSup = 0
        Dim MAXcota As Double = -999999

        For Each oNodo In oNodoCabecera.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM" Or w.TIPUS = "RED")
            If (oNodo.TIPUS = "TOM") Then


                Dim oPatro = oNodo.oPatroReg

                'Obtenemos la cota maxima 
                Dim dDIfcota As Double
                dDIfcota = oNodo.Z + oNodo.PMin - oNodoCabecera.Z
                If dDIfcota > MAXcota Then
                    oNodAlto = oNodo
                    MAXcota = dDIfcota
                End If

                ' dSuperficieMaj is divided by 10000 to give hectares. For example, 25000 becomes
                ' 2.5, and a monthly allocation sum of 6000 then gives 15000.
                Dim dSupM As Double = oNodo.dSuperficieMaj / 10000
                ' The first dominated parcel is used only in the missing-allocation message, but
                ' an empty list throws here for every TOM node.
                Dim oParc As cParcelas = oNodo.lParcelesDominades(0)
                Dim dVolumenAnualTomaAux As Double = 0
                Dim oDot As cDotaciones = lDotacions.Find(Function(w) w.ID_HID = oPatro.ID_DOT)
                If Not oDot Is Nothing Then

                    With oDot
                        dVolumenAnualTomaAux = .M1 + .M2 + .M3 + .M4 + .M5 + .M6 + .M7 + .M8 + .M9 + .M10 + .M11 + .M12
                        dVolumenAnualTomaAux = dVolumenAnualTomaAux * dSupM
                    End With
                Else
                    ' A node with no allocation adds 0 to SumV but its area is still added to
                    ' SumSup.
                    MsgBox("Parcela ID_PAR=" + oParc.ID_PAR + " sin dotacón!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "SIGOPRAM")
                End If
                SumV = SumV + dVolumenAnualTomaAux
                SumSup = SumSup + dSupM
            End If
        Next
    End Sub

    ''Este método calcula el volumen neto realmente aportado a la parcela
    ''y Añadir el volumen anual necesitado
    Public Function CalcularVolumenRiegoAnual(ByVal aRed As String) As Double
        ' Each parcel contributes its pattern's twelve monthly allocations times its net area,
        ' enlarged by IncArea and converted to hectares. For example, a sum of 5000 with AREA_NETA
        ' 20000 and IncArea 0.1 gives 5000 × 2.2 = 11000.
        Dim dVolumenAnualTomaTotal As Double = 0
        ' Parcels of other networks and with ID_HID -1 are skipped. Each remaining parcel needs
        ' a pattern and an allocation, or the With block fails.
        For Each oParc As cParcelas In lParceles.FindAll(Function(w) w.ID_HID <> -1 And w.RED = aRed)

            Dim oIP As cPatronesReg = lPatronsReg.Find(Function(w) w.ID_HID = oParc.ID_HID)

            Dim oDot As cDotaciones = lDotacions.Find(Function(w) w.ID_HID = oIP.ID_DOT)
            Dim dVolumenAnualTomaAux As Double
            With oDot
                dVolumenAnualTomaAux = .M1 + .M2 + .M3 + .M4 + .M5 + .M6 + .M7 + .M8 + .M9 + .M10 + .M11 + .M12
                dVolumenAnualTomaAux = dVolumenAnualTomaAux * oParc.AREA_NETA * (1 + oIP.IncArea) / 10000
            End With

            dVolumenAnualTomaTotal += dVolumenAnualTomaAux
        Next

        Return dVolumenAnualTomaTotal
    End Function

    ''' <summary>
    ''' Runs only on the selected arcs and takes the type from iTipoProj. It skips validation, shift
    ''' assignment and the Q_Mes pass. The hydrant call passes False as its last argument, whereas
    ''' the full-network version passes True.
    ''' </summary>
    Public Sub CalcularCaudalesDiseno(ByVal lSelArcos As List(Of cArcos))

        Select Case iTipoProj
            Case Tipo_Reg.Reg_Demanda, Tipo_Reg.Reg_Turnos
                For iMes As Short = 0 To 12
                    'mesos
                    CalcularProbabilitatAbertura(iMes)
                    If bToma = True Then
                        CalcularCaudalDisenyToma(iTipoProj, lSelArcos, iMes, False, True)
                    Else
                        CalcularCaudalDisenyHid(lSelArcos, iMes, -1, True, False)
                    End If
                Next


            Case Tipo_Reg.Reg_Interior
                CalcularCaudalDisenyRI(lSelArcos)

        End Select
    End Sub

    Public Sub Calcular2_ArcoQDiseno(ByVal oArco As cArcos, Optional ByVal iMes As Integer = -1)
        oValidador.ValidatePatronesdeRiego()
        If Not oValidador.bValidat Then
            oValidador.ShowWarnings(Nothing)
            Exit Sub
        End If

        Select Case iTipoProj
            Case Tipo_Reg.Reg_Demanda, Tipo_Reg.Reg_Turnos
                'Valores enlos nodos
                For Each [oN] In oArco.lNodosAvall.FindAll(Function(w) w.Qn <> -1)
                    If [oN].TIPUS = "TOM" Then
                        [oN].CalcularCaudalNominal([oN])
                    Else
                        [oN].CalcularCaudalNominal([oN])
                        [oN].CalcularCaudalNominalHid([oN])
                    End If
                Next


                ' The calculator is built from the arc's downstream nodes, but its three lists are
                ' then cleared and refilled by node type. lNodos holds HID or TOM nodes depending
                ' on bToma.
                Dim oHC As New cHydraulicCalculations(lGarantiaSuministres, oArco.lNodosAvall, lTab_VariacionP)
                With oHC
                    .lNodos.Clear()
                    .lNodosRED.Clear()
                    .lNodosToma.Clear()
                    If bToma = False Then
                        .lNodos.AddRange(oArco.lNodosAvall.FindAll(Function(x) x.TIPUS = "HID"))
                    Else
                        .lNodos.AddRange(oArco.lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM"))
                    End If

                    .lNodosRED.AddRange(oArco.lNodosAvall.FindAll(Function(x) x.TIPUS = "RED"))
                    .lNodosToma.AddRange(oArco.lNodosAvall.FindAll(Function(x) x.TIPUS = "TOM"))
                    .sRed = oArco.RED
                End With
                'aqui es donde se actualiza el fijo o no para los calculos
                If iTipoProj = Tipo_Reg.Reg_Turnos Then
                    ' Shift projects are forced onto the intake path, and this change to the
                    ' project field persists after the call.
                    bToma = True
                End If
                If bToma = True Then
                    ' iMes = -1 runs index 0 and then 1 to 12. Any other value computes only
                    ' that month.
                    If iMes = -1 Then

                        ' Index 0 is computed first and then months 1 to 12, matching the month
                        ' list of CalcularCaudalesDiseno.
                        CalcularProbabilitatAbertura2(oArco.lNodosAvall, 0)
                        CalcularCaudalDisenyToma2(oArco, oHC, iTipoProj, 0)
                        For iMesAux As Integer = 1 To 12
                            CalcularProbabilitatAbertura2(oArco.lNodosAvall, CShort(iMesAux))
                            CalcularCaudalDisenyToma2(oArco, oHC, iTipoProj, iMesAux)
                        Next

                    Else
                        CalcularProbabilitatAbertura2(oArco.lNodosAvall, CShort(iMes))
                        CalcularCaudalDisenyToma2(oArco, oHC, iTipoProj, iMes)
                    End If
                Else
                    'hid
                    If iMes = -1 Then
                        CalcularProbabilitatAbertura2(oArco.lNodosAvall, 0)
                        CalcularCaudalDisenyHidAux2(oArco, CShort(0), -1, True)
                        For iMesAux As Integer = 1 To 12
                            'mesos
                            CalcularProbabilitatAbertura2(oArco.lNodosAvall, CShort(iMesAux))
                            CalcularCaudalDisenyHidAux2(oArco, CShort(iMesAux), -1, True)
                        Next
                    Else
                        CalcularProbabilitatAbertura2(oArco.lNodosAvall, -1)
                        CalcularCaudalDisenyHidAux2(oArco, CShort(iMes), -1, True)
                    End If


                End If

            Case Tipo_Reg.Reg_Interior
                Calcular2_ArcoQDisenoRI(oArco)

        End Select
    End Sub

    Public Sub CalcularSobrePresionEstatica(aRede As String, derivaHid As String, sFunctionParam As String)
        Dim oProjecte As cProjecte = Me
        Dim bMeanVariation As Boolean
        ' "1" and "3" both select the combined mode "M". "0" runs a single pass with
        ' bMeanVariation False. Any other value exits before anything is reset.
        Select Case UCase(derivaHid)
            Case "1"
                derivaHid = "M"
            Case "0"
                bMeanVariation = False
            Case "3"
                derivaHid = "M"
            Case Else
                Exit Sub
        End Select
        'Iniciem la pressió disponible a 0
        oProjecte.lNodes.ForEach(Sub(w) w.NOD_SP = 0)

        'Solo cojemos las bombas que queremos trabajar. 
        Dim subBombes As List(Of cArcos) = lArcos.FindAll(Function(w) w.SP_User > 0)
        'para las bombas del sistema actualizamos los nodos con la sobrepresión.
        For Each solarbomba As cArcos In subBombes
            'actualizamos el nodo aguas abajo
            solarbomba.lNodesArc(1).NOD_SP = solarbomba.SP_User
        Next
        ' Each node gets the geometric mean of its downstream and upstream results. For example,
        ' 16 and 25 give √400 = 20. A node missing from either dictionary throws
        ' KeyNotFoundException, and a negative product gives NaN.
        If derivaHid = "M" Then
            Dim lValsSP_Aguasabajo As New Dictionary(Of String, Double)
            Dim lValsSP_Aguasarriba As New Dictionary(Of String, Double)

            lValsSP_Aguasabajo = oProjecte.CalcularSP(True, sFunctionParam, aRede)
            lValsSP_Aguasarriba = oProjecte.CalcularSP(False, sFunctionParam, aRede)

            For Each [oN] In oProjecte.lNodes
                [oN].NOD_SP = Math.Sqrt(lValsSP_Aguasabajo([oN].IDNode) * lValsSP_Aguasarriba([oN].IDNode))
            Next
        Else
            ' The returned dictionary is not used here, so only whatever CalcularSP writes to the
            ' nodes is kept.
            oProjecte.CalcularSP(bMeanVariation, sFunctionParam, aRede)
        End If
    End Sub
    Public Sub CalculaPresionEstaticaArcos(iOption As Integer)
        Try
            'primero sustituimos la presion estatica de los nodos e tipo RED o TOM
            CalcularPresionEstaticaNodos()
            'ahora tenemos en cuenta si hay vertices
            For Each oA As cArcos In lArcos
                If iOption = 2 Then


                    If oA.lVertices.Count > 0 Then
                        ' With vertices, each end's pressure is raised by the drop from that end
                        ' to the lowest vertex. For example, ends at pressure 30 and Z 100 and at
                        ' pressure 40 and Z 95, with zmin 90, give 40 and 45, so the pipe gets 45.
                        Dim zmin = oA.lVertices.Min(Function(w) w.Z)

                        Dim Z1 = oA.lNodesArc(0).NOD_PEstatica + (oA.lNodesArc(0).Z - zmin)
                        Dim Z2 = oA.lNodesArc(1).NOD_PEstatica + (oA.lNodesArc(1).Z - zmin)
                        oA.TUB_PEstatica = Math.Max(Z2, Z1)

                        Dim ZS1 = oA.lNodesArc(0).NOD_SubPEstatica + (oA.lNodesArc(0).Z - zmin)
                        Dim ZS2 = oA.lNodesArc(1).NOD_SubPEstatica + (oA.lNodesArc(1).Z - zmin)
                        oA.TUB_SubPEstatica = Math.Max(ZS2, ZS1)

                    Else
                        oA.TUB_PEstatica = Math.Max(oA.lNodesArc(0).NOD_PEstatica, oA.lNodesArc(1).NOD_PEstatica)
                        oA.TUB_SubPEstatica = Math.Max(oA.lNodesArc(0).NOD_SubPEstatica, oA.lNodesArc(1).NOD_SubPEstatica)
                    End If
                ElseIf iOption = 1 Then
                    ' Option 1 marks arcs with a missing end node with -99, while option 2 has no
                    ' such check. Any other iOption leaves arc values unchanged.
                    If Not (oA.lNodesArc(0) Is Nothing Or oA.lNodesArc(1) Is Nothing) Then
                        oA.TUB_PEstatica = Math.Max(oA.lNodesArc(0).NOD_PEstatica, oA.lNodesArc(1).NOD_PEstatica)
                        oA.TUB_SubPEstatica = Math.Max(oA.lNodesArc(0).NOD_SubPEstatica, oA.lNodesArc(1).NOD_SubPEstatica)
                    Else
                        oA.TUB_PEstatica = -99
                        oA.TUB_SubPEstatica = -99
                    End If


                End If
            Next oA


        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try
    End Sub
    Public Sub InformaPresionesArcosVertices()

        ' A single lenti variable, starting at 0, is passed to InformaVertices for every arc in
        ' lArcos, across all networks.
        Dim lenti As Integer
        For Each oA In lArcos
            oA.InformaVertices(lenti)

        Next

    End Sub

End Class
