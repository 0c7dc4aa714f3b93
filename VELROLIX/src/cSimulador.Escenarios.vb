' Runs batches of EPANET hydraulic simulations over turnos, opening percentages and repeated
' iterations, and gathers every run into a cSimulationsSet. SimulateNetScenarios2 drives the
' batch. It resets or prunes the shared g_ENResultsDic* dictionaries, starts EPANET, and then, for
' each turno, percent and iteration, opens hydraulics, applies a demand scenario through one of
' the CreateEscenario* subs, solves every time step and stores a clsSimulation. The scenario subs
' only write base demands (node parameter 1) or emitter coefficients (parameter 3) into the model
' held in memory. They use lDemandJunctionsIndexes, dOriginalDemands and dicIDNodeJunctionIndex,
' which the class shares. With Option Compare Text, string comparisons such as the TIPUS filters
' ignore case.
Option Compare Text
Imports System.Runtime.InteropServices
Imports bb = BalanceDeAguaClass
Partial Public Class cSimulador

#Region "Simulation sub functions"


    ''' <summary>
    ''' Returns an EPANET code: the ENclose code after a completed batch, the nonzero
    ''' StartEPANETClass code when startup fails, or the caught code (forced to -1 if it was 0)
    ''' after an exception. Whatever set the caller passes in theSimulationSet is replaced by a new
    ''' one once startup succeeds.
    ''' </summary>
    Function SimulateNetScenarios2(theStepPercent As Double,
                                theFromOpenPercent As Double,
                                theToOpenPercent As Double,
                                NIter As Integer,
                                theMonth As Integer,
                                TipoEscenario As TipoEscenarioEPANET,
                                Optional ByRef theSimulationSet As cSimulationsSet = Nothing) As Integer
        '************************************************************************************************TEST ERROS REPORT
        Dim OpenTurnesProv As clsEPANET
        OpenTurnesProv = New clsEPANET
        Dim sbprint As New System.Text.StringBuilder
        '*********************************************************************************************
        Dim i, [error] As Integer
        Dim j As Long
        Dim theProvNumIter As Long
        Dim ks, iTurnos, jCurve As Integer
        Dim CunitsStr As String
        Dim cNodeProvIDs() As String = Nothing
        Dim sJunctionIndex As String
        Dim iCounter As Integer
        Dim NumeroDeTurnos As Integer
        Try
            ' ENetIsBusy stays True for the whole batch, and each return path below sets it back
            ' to False before returning.
            ENetIsBusy = True
            '****************************************
            If g_ENResultsDic Is Nothing Then
                g_ENResultsDic = New Generic.Dictionary(Of String, Object)
                g_ENResultsDic2 = New Generic.Dictionary(Of String, Object)
                g_ENResultsDic1 = New Generic.Dictionary(Of String, Object)
                g_ENResultsDic3 = New Generic.Dictionary(Of String, Double)
                g_ENResultsDic4 = New Generic.Dictionary(Of String, Object)
                g_ENResultsDic5 = New Generic.Dictionary(Of String, Object)
                g_ENResultsDic6 = New Generic.Dictionary(Of String, Object)
            Else
                If TipoEscenario = TipoEscenarioEPANET.Apertura_ProbClement Or
            TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_100 Or
            TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_Aleatoria Or
            TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_ProbClement Or
            TipoEscenario = TipoEscenarioEPANET.Apertuta_Aleatoria Or
            TipoEscenario = TipoEscenarioEPANET.Escenarios_Hydrogen Or
            TipoEscenario = TipoEscenarioEPANET.RiegoInterior Then

                    g_ENResultsDic = New Generic.Dictionary(Of String, Object)
                    g_ENResultsDic2 = New Generic.Dictionary(Of String, Object)
                    g_ENResultsDic1 = New Generic.Dictionary(Of String, Object)
                    g_ENResultsDic3 = New Generic.Dictionary(Of String, Double)
                    g_ENResultsDic4 = New Generic.Dictionary(Of String, Object)
                    g_ENResultsDic5 = New Generic.Dictionary(Of String, Object)
                    g_ENResultsDic6 = New Generic.Dictionary(Of String, Object)
                Else
                    ' Scenario types not listed above and not User or QClement keep the existing
                    ' dictionaries untouched.
                    If Not g_ENResultsDic Is Nothing Then
                        If TipoEscenario = TipoEscenarioEPANET.Escenario_Usuario Then
                            If g_ENResultsDic.ContainsKey("User") Then g_ENResultsDic.Remove("User")
                            If g_ENResultsDic1.ContainsKey("User") Then g_ENResultsDic1.Remove("User")
                            If g_ENResultsDic2.ContainsKey("User") Then g_ENResultsDic2.Remove("User")
                            If g_ENResultsDic3.ContainsKey("User") Then g_ENResultsDic3.Remove("User")
                            If g_ENResultsDic4.ContainsKey("User") Then g_ENResultsDic4.Remove("User")
                            If g_ENResultsDic5.ContainsKey("User") Then g_ENResultsDic5.Remove("User")
                            If g_ENResultsDic6.ContainsKey("User") Then g_ENResultsDic6.Remove("User")
                        ElseIf TipoEscenario = TipoEscenarioEPANET.Escenario_para_generar_QClement Then
                            If g_ENResultsDic.ContainsKey("QClem") Then g_ENResultsDic.Remove("QClem")
                            If g_ENResultsDic1.ContainsKey("QClem") Then g_ENResultsDic1.Remove("QClem")
                            If g_ENResultsDic2.ContainsKey("QClem") Then g_ENResultsDic2.Remove("QClem")
                            If g_ENResultsDic3.ContainsKey("QClem") Then g_ENResultsDic3.Remove("QClem")
                            If g_ENResultsDic4.ContainsKey("QClem") Then g_ENResultsDic4.Remove("QClem")
                            If g_ENResultsDic5.ContainsKey("QClem") Then g_ENResultsDic5.Remove("QClem")
                            If g_ENResultsDic6.ContainsKey("QClem") Then g_ENResultsDic6.Remove("QClem")
                        End If
                    End If

                End If
            End If

            '****************************************

            [error] = StartEPANETClass()
            '******************************************************************************
            If [error] = 0 Then

                ' Reached only when StartEPANETClass returned 0. The outer loop iterates this
                ' dictionary. For the three turno-opening types it is the project's turno
                ' dictionary. For every other type it gets a single entry holding all nodes, so
                ' the outer loop runs exactly once.
                Dim TurnosIdNodeDic As New Dictionary(Of String, List(Of cNodos))
                'Generar los Turnos
                oProjecte.dicTurnosNodes = oProjecte.GetTurnosNodes
                'Si es una apertura de turnos hay tengo que recorrer un diccionario de turnos
                'para hacer las iteraciones
                If TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_Aleatoria Or
                TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_ProbClement Or
                TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_100 Then
                    TurnosIdNodeDic = oProjecte.dicTurnosNodes
                Else
                    '*********************************************SI NO ES UNA APERTURA DE TURNOS
                    '***************************************ESTO ES PARA QUE HAGA TODAS LAS ITERACIONES DEL
                    '******************************************************************NUMERO DE ITERACIONES
                    TurnosIdNodeDic.Add(1, oProjecte.lNodes)
                End If
                'Get the existent EBs
                lEBList = GetEBs()
                InicializaDiccionarios(theMonth)

                'Get el númerop total de turnos
                NumeroDeTurnos = CalculaNumeroDeTurnos(oProjecte.dicTurnosNodes)

                ' Total runs used as the progress maximum: iterations × percent steps × turnos.
                ' Example: NIter=10, from 0 to 100 step 25 gives Int(100/25)+1 = 5 steps, and with
                ' 1 turno the total is 50, which matches the nested loops below.
                theProvNumIter = NIter *
                    ((Microsoft.VisualBasic.Int((CInt(theToOpenPercent) - CInt(theFromOpenPercent)) / CInt(theStepPercent))) + 1) * NumeroDeTurnos
                '*****************************************************************
                'Inicixa el Form Progress
                If oProjecte.oGlobals.theProgressForm Is Nothing Then
                    ' The progress form is created only once and reused on later calls, and its
                    ' counter is reset just below.
                    oProjecte.oGlobals.theProgressForm = New SplashProgress
                    oProjecte.oGlobals.theProgressForm.Show(ModVar.g_AppWindow)
                    ' GWL_HWNDPARENT is the Win32 parent/owner slot. This makes the ArcMap window own
                    ' the progress form so it stays in front of it.
                    SetWindowLong(oProjecte.oGlobals.theProgressForm.Handle.ToInt32(), GWL_HWNDPARENT, CInt(ModVar.g_oGlobalsArcGis.oMxApp.hWnd))
                End If
                oProjecte.oGlobals.theProgressForm.ProgressBar1.Maximum = theProvNumIter
                oProjecte.oGlobals.theProgressForm.ProgressBar1.Value = 0
                oProjecte.oGlobals.theProgressForm.Label1.Text = "Simulando Escenario " & oProjecte.oGlobals.theProgressForm.ProgressBar1.Value & "/" & oProjecte.oGlobals.theProgressForm.ProgressBar1.Maximum
                oProjecte.oGlobals.theProgressForm.Refresh()
                iCounter = 0
                Dim bNewYear As Boolean
                Dim LastTurn As Boolean

                ' For the Hydrogen type the node configuration is read from the HydroGen output
                ' folder under the current simulation path.
                If TipoEscenario = TipoEscenarioEPANET.Escenarios_Hydrogen Then
                    cNodeProvIDs = FileToArray(oProjecte.oGlobals.sSimulPath & "\" & oProjecte.oGlobals.sSimulName & "\HydroGen\OutPutFiles\HydrConfigFName.gen")
                End If
                Dim theMonthBatchNum As Integer = 0
                Dim theMonthTurnosBatchList As New List(Of String)
                ' Copies the batch parameters into the new set so that consumers of the set can
                ' tell how its series were produced.
                theSimulationSet = New cSimulationsSet
                theSimulationSet.Simul = oProjecte.oGlobals.sSimulName
                theSimulationSet.NumIteraciones = NIter
                theSimulationSet.FromOpenPercent = theFromOpenPercent
                theSimulationSet.ToOpenPercent = theToOpenPercent
                theSimulationSet.TipoEscenariosApertura = TipoEscenario
                theSimulationSet.Red = oProjecte.sRED


                Dim thePercentID As String
                ' Grows by one per stored run across all turnos and percents, so the simulations
                ' of a batch are numbered 1 to the total.
                Dim theUniqueIDCounter As Int64 = 0
                For Each itemTurno In TurnosIdNodeDic
                    Dim theTurno = itemTurno.Key
                    ' Integer loop variable over Double bounds. VB rounds the bounds and step, so
                    ' 0 to 100 step 25 yields 0, 25, 50, 75 and 100.
                    For theOpenPercent As Integer = theFromOpenPercent To theToOpenPercent Step theStepPercent
                        ' Builds the series key for this turno and percent. Example: turno "2" at
                        ' 50 gives "T2_50%" for the random turno type, "T2_p50%" for ProbClement
                        ' turnos, "T2" for turno 100 and RiegoInterior, and "50%" for the default
                        ' random opening. QClem, User and PEst do not depend on the percent.
                        If TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_Aleatoria Then
                            thePercentID = "T" & theTurno & "_" & theOpenPercent & "%"
                        ElseIf TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_ProbClement Then
                            thePercentID = "T" & theTurno & "_p" & theOpenPercent & "%"
                        ElseIf TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_100 Then
                            thePercentID = "T" & theTurno
                        ElseIf TipoEscenario = TipoEscenarioEPANET.Escenario_para_generar_QClement Then
                            thePercentID = "QClem"
                        ElseIf TipoEscenario = TipoEscenarioEPANET.Escenario_Usuario Then
                            thePercentID = "User"
                        ElseIf TipoEscenario = TipoEscenarioEPANET.Apertura_ProbClement Then
                            thePercentID = "p" & theOpenPercent & "%"
                        ElseIf TipoEscenario = TipoEscenarioEPANET.RiegoInterior Then
                            thePercentID = "T" & theTurno
                        ElseIf TipoEscenario = TipoEscenarioEPANET.Apertura_PEstatica Then
                            thePercentID = "PEst"
                        Else
                            thePercentID = theOpenPercent & "%"
                        End If
                        ' The key is added once per percent step, before its iterations, and
                        ' StoreSimulation below files each iteration's run under the same key.
                        theSimulationSet.SeriesIDList.Add(thePercentID)
                        ' Lets the progress form repaint and the UI respond between series.
                        Application.DoEvents()
                        ' Each iteration is an independent hydraulic solve. ENopenH here is paired
                        ' with ENcloseH at the end of the iteration, and the random scenario subs
                        ' draw a fresh selection on every pass.
                        For j = 1 To NIter
                            '*******************************OPEN NEW EPANET SIMULATION
                            clsEPANET.ENopenH()
                            '************************************Counter
                            iCounter = iCounter + 1
                            '*************************
                            ks = -1
                            '****************************************

                            '************************************************************************
                            '********************************CREATE THE DEMAND SCENARIO******************************
                            '************************************************************************
                            If oProjecte.iTipoProj = cProjecte.Tipo_Reg.Reg_Demanda And oProjecte.bToma And
                TipoEscenario = TipoEscenarioEPANET.Apertuta_Aleatoria Then
                                'Se escogen Tomas de manera aleatoria
                                CreateEscenarioRandomTomas(theOpenPercent)
                            ElseIf oProjecte.iTipoProj = cProjecte.Tipo_Reg.Reg_Demanda And Not oProjecte.bToma And
                 TipoEscenario = TipoEscenarioEPANET.Apertuta_Aleatoria Then
                                'Se escogen Tomas de manera aleatoria
                                CreateEscenarioRandomTomas(theOpenPercent)
                                'Etsa entra cuando no hay tya tomas para hidrantes es un regadio
                            ElseIf TipoEscenario = TipoEscenarioEPANET.Apertura_PEstatica Then
                                'se cierran todos los nodos y se abre la red con presiones estaticas
                                CreateEscenarioAllClosed()
                            ElseIf TipoEscenario = TipoEscenarioEPANET.Escenario_Usuario Then
                                ' User scenarios scale each toma by its EN_STATUS and switch each
                                ' emitter on or off. Scenario types not matched in this chain
                                ' change no node value before the solve.
                                CreateEscenarioUser()
                            ElseIf TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_100 Then
                                ' The turno key is a string, and CreateEscenarioTurno100 converts
                                ' it with CInt. A non-numeric key throws and ends the batch
                                ' through the Catch below.
                                CreateEscenarioTurno100(theTurno)

                            End If




                            '****************************************************************************
                            ' ********************************************************************


                            '*****************************Progress Form
                            oProjecte.oGlobals.theProgressForm.ProgressBar1.Value = oProjecte.oGlobals.theProgressForm.ProgressBar1.Value + 1
                            ' Counter text shows the completed runs over the total computed above.
                            oProjecte.oGlobals.theProgressForm.Label1.Text = "Simulando Escenario " & oProjecte.oGlobals.theProgressForm.ProgressBar1.Value & "/" & oProjecte.oGlobals.theProgressForm.ProgressBar1.Maximum
                            oProjecte.oGlobals.theProgressForm.Refresh()
                            '
                            Dim ENTime As Long
                            ' tstep starts at 1 so the loop body runs at least once. ENnextH
                            ' returns 0 once the simulation duration is reached, which ends the
                            ' loop.
                            Dim tstep As Long = 1
                            ' In the EPANET toolkit, flag 0 neither reinitializes link flows nor
                            ' saves hydraulic results to the hydraulics file.
                            [error] = clsEPANET.ENinitH(0) 'Initialize and save the hydraulics to file
                            ' EPANET codes of 100 and above are errors. Lower nonzero codes are
                            ' warnings and let the run continue.
                            If [error] >= 100 Then Throw New Exception("EPANET Network Error!")
                            Do Until tstep <= 0
                                [error] = clsEPANET.ENrunH(ENTime) 'Run hydraulic analysis at time t
                                If [error] >= 100 Then Throw New Exception("EPANET Network Error!")
                                [error] = clsEPANET.ENnextH(tstep) 'Advancing to the next hydraulic period
                                If [error] >= 100 Then Throw New Exception("EPANET Network Error!")
                            Loop
                            '*****************************Counter****************************
                            theUniqueIDCounter = theUniqueIDCounter + 1
                            ' Created before ENcloseH, so the simulation object is built while the
                            ' solver still holds this run's final time step.
                            Dim theSim As New clsSimulation(oProjecte,
                                                            oEpanetNet,
                                                            thePercentID,
                                                            j,
                                                            theUniqueIDCounter,
                                                            bUseTurnos
                                                            )
                            theSimulationSet.StoreSimulation(thePercentID, theSim)
                            [error] = clsEPANET.ENcloseH() 'Close the solut eachile al works
                        Next j


                    Next theOpenPercent
                Next
                ' Rechecks the last stored code, which at this point comes from the final
                ' ENcloseH.
                If [error] >= 100 Then Throw New Exception("EPANET Network Error!")
                ' Closes the toolkit. Its code becomes the function's return value on a normal
                ' finish.
                [error] = clsEPANET.ENclose()
                '************************Progress Form
                oProjecte.oGlobals.theProgressForm.Close()
                '*******************************************************************
                ENetIsBusy = False
                Return [error]
            Else
                ' StartEPANETClass failed, so hydraulics and toolkit are closed and its code is
                ' returned without building a simulation set.
                ENetIsBusy = False
                clsEPANET.ENcloseH()
                clsEPANET.ENclose()
                GC.Collect()
                Return [error]
            End If
        Catch ex As Exception
            ' Any exception ends the whole run. The last stored EPANET code is returned, or -1
            ' when that code is 0.
            MsgBox(ex.Message)
            ENetIsBusy = False
            clsEPANET.ENclose()
            clsEPANET.ENcloseH()
            If Not oProjecte.oGlobals.theProgressForm Is Nothing Then oProjecte.oGlobals.theProgressForm.Close()
            GC.Collect()
            If [error] = 0 Then [error] = -1
            Return [error]
        End Try
    End Function
    ''' <summary>
    ''' Builds one cEstacionBombeo2 per node of type "EB", keyed by IDNode, using the project's geo
    ''' path and EB input folder. A repeated IDNode would make Add throw.
    ''' </summary>
    Function GetEBs() As Dictionary(Of String, cEstacionBombeo2)
        Dim lMouseNodeList As List(Of cNodos)
        Dim lEBNodeList As List(Of cNodos)
        lMouseNodeList = oProjecte.lNodes.FindAll(Function(w) (w.TIPUS = "EMI" Or w.TIPUS = "TOM" Or w.TIPUS = "RED"))
        lEBNodeList = oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "EB")
        Dim theEBDictionary As New Generic.Dictionary(Of String, cEstacionBombeo2)
        For Each theNode As cNodos In lEBNodeList
            Dim Eb As New cEstacionBombeo2(theNode, oProjecte.oGlobals.sGeoPath, oProjecte.oGlobals.sinpEBFileFolder)
            theEBDictionary.Add(theNode.IDNode, Eb)
        Next
        Return theEBDictionary
    End Function

    ''' <summary>
    ''' Collects arcs whose node pair forms one of three combinations, with the first node (index 0)
    ''' and second node (index 1): HID to VRP, RES to EB, and HID to EB. Each arc needs at least two
    ''' entries in lNodesArc. Because the three patterns are disjoint, no arc is added twice.
    ''' </summary>
    Function GetConexionesInvalidas(theArcosList As List(Of cArcos))
        Dim theArcosInvalidosList As New List(Of cArcos)
        Dim theArcList As List(Of cArcos)
        theArcList = theArcosList.FindAll(Function(w) w.lNodesArc(1).TIPUS = "VRP" And w.lNodesArc(0).TIPUS = "HID")
        theArcosInvalidosList.AddRange(theArcList)
        theArcList = theArcosList.FindAll(Function(w) w.lNodesArc(1).TIPUS = "EB" And w.lNodesArc(0).TIPUS = "RES")
        theArcosInvalidosList.AddRange(theArcList)
        theArcList = theArcosList.FindAll(Function(w) w.lNodesArc(1).TIPUS = "EB" And w.lNodesArc(0).TIPUS = "HID")
        theArcosInvalidosList.AddRange(theArcList)
        Return theArcosInvalidosList
    End Function


    ''' <summary>
    ''' Assigns demands to the tomas for a random draw. theRandomNum(i) is used as a 1-based
    ''' position into lDemandJunctionsIndexes. The first theClosedNumberOfTomas positions drawn get
    ''' their original demand, and every other toma gets demand 0, so that count is the number left
    ''' open.
    ''' </summary>
    Sub CreateEscenarioRandomTomas(ByVal theOpenPercent As Integer)
        Dim theNumTomas As Long
        theNumTomas = oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "TOM").Count
        Try
            Dim theRandomNum As Object()
            Dim theClosedNumberOfTomas As Integer
            ' Percent 0 leaves every toma at demand 0. Both branches draw over the full toma
            ' count.
            If theOpenPercent = 0 Then
                theClosedNumberOfTomas = 0
                theRandomNum = RandomNumbers(theNumTomas, 1, theNumTomas, True)
            Else
                ' Math.Round uses banker's rounding. Example: 40 tomas at 25% gives 10 open; 10
                ' tomas at 25% gives 2.5, which rounds to 2.
                theClosedNumberOfTomas = Math.Round(theOpenPercent / 100 * theNumTomas)
                theRandomNum = RandomNumbers(theNumTomas, 1, theNumTomas, True)
            End If
            For i As Integer = 0 To theNumTomas - 1
                Dim theTupleIndex As Integer = lDemandJunctionsIndexes(theRandomNum(i) - 1)
                If i > theClosedNumberOfTomas - 1 Then
                    clsEPANET.ENsetnodevalue(theTupleIndex, 1, 0)
                Else
                    Dim theValue As Double = dOriginalDemands(theTupleIndex)
                    clsEPANET.ENsetnodevalue(theTupleIndex, 1, theValue)
                End If
            Next
            '*********************************************************************************************
        Catch ex As Exception
            ' On an exception, the demands already written in this pass stay in the model.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For the current network in memory closes every toma. Then for a random selection
    ''' of Hids chooses one of their turnos at random and opens the tomas of that turno
    ''' with their original demand.
    ''' </summary>
    ''' <param name="theOpenPercentHid">Integer Value between 1 and 100</param>

    Sub CreateEscenarioRandomHidrantesTurnos(ByVal theOpenPercentHid As Integer,
                                             ByVal NOpenTurnosInsideHid As Integer)
        Dim theTurno As Integer = 1
        If theTurno = -1 Then theTurno = InputBox("Numero de turnos por Hidrante")
        Dim theHidList As List(Of cNodos)
        theHidList = oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "HID")
        Dim theNumHids As Integer = theHidList.Count
        Dim theIndexList As Integer
        Dim theRandomNumList As Object()
        Dim theClosedNumberOfHids As Integer
        If theOpenPercentHid = 0 Then
            theClosedNumberOfHids = 0
            theRandomNumList = Nothing
        Else
            ' Example: 12 hydrants at 50% gives 6 drawn hydrants. With 0%, the list stays Nothing
            ' and the hydrant loop below runs zero times.
            theClosedNumberOfHids = Math.Round(theOpenPercentHid / 100 * theNumHids)
            theRandomNumList = RandomNumbers(theNumHids, 1, theNumHids, True)
        End If

        'close every tom
        Dim theDemandJunctionIndex As Integer
        Dim theNumTomas As Long
        theNumTomas = oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "TOM").Count
        ' Zeroes the demand at the first theNumTomas entries of lDemandJunctionsIndexes before any
        ' hydrant is opened, so only the chosen turnos end up with demand.
        For i As Integer = 0 To theNumTomas - 1
            theDemandJunctionIndex = lDemandJunctionsIndexes(i)
            clsEPANET.ENsetnodevalue(theDemandJunctionIndex, 1, 0)
        Next
        Try
            For j As Integer = 0 To theClosedNumberOfHids - 1
                Dim theHid As cNodos
                ' Random values are 1-based positions into the hydrant list, and each hydrant's
                ' downstream tomas are then filtered by type.
                theHid = theHidList(theRandomNumList(j) - 1)
                Dim lTomas As List(Of cNodos)
                lTomas = theHid.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM")
                'Check the demand
                Dim theTurnoList As List(Of Integer)
                theTurnoList = theHid.GetDSTurnos
                Dim TurnosCount As Integer
                TurnosCount = theTurnoList.Count
                If theTurnoList.Count = 0 Then
                    MsgBox("o turnos")
                    Continue For
                End If
                ' Picks one turno per hydrant. A hydrant with no turnos shows the message and is
                ' skipped.
                Dim theRandomNumTurno As Integer = RandomNumber(TurnosCount - 1, 0)
                Dim theIDString As Integer = theTurnoList.Item(theRandomNumTurno)
                'End check demand

                For Each itemToma As cNodos In lTomas.FindAll(Function(w) w.Demand(theIDString) > 0)
                    ' A toma belongs to the chosen turno when its demand for that turno is
                    ' positive. Its junction index comes from the IDNode lookup, and it is
                    ' restored to its original demand.
                    theDemandJunctionIndex = dicIDNodeJunctionIndex.Item(itemToma.IDNode)
                    clsEPANET.ENsetnodevalue(theDemandJunctionIndex,
                                             1,
                                             dOriginalDemands(theDemandJunctionIndex))
                Next

            Next
            '*********************************************************************************************
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses each toma's and emitter's EN_STATUS as the scenario. Emitters with status 0 get
    ''' coefficient 0, and otherwise get their C value. Toma demand is multiplied by the status: a
    ''' demand of 2.5 becomes 0 with status 0 and stays 2.5 with status 1.
    ''' </summary>
    Sub CreateEscenarioUser()
        Dim NewValue As Double = 1
        Dim IDNode As String
        Dim Index As String
        For Each nodo As cNodos In oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "TOM" Or w.TIPUS = "EMI")
            IDNode = nodo.IDNode
            NewValue = nodo.EN_STATUS
            clsEPANET.ENgetnodeindex(IDNode, Index)
            If nodo.TIPUS = "EMI" Then
                If NewValue = 0 Then
                    clsEPANET.ENsetnodevalue(Index, 3, 0)
                Else
                    clsEPANET.ENsetnodevalue(Index, 3, nodo.C)
                End If
            Else
                Dim theCurrentOpenNodeDemand As Double
                ' Reads the base demand currently in the model, not dOriginalDemands, and
                ' multiplies that value.
                clsEPANET.ENgetnodevalue(CInt(Index), 1, theCurrentOpenNodeDemand)
                theCurrentOpenNodeDemand *= NewValue
                clsEPANET.ENsetnodevalue(Index, 1, theCurrentOpenNodeDemand)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Opens only the nodes whose TURNO equals aTurno. Matching emitters get coefficient C and
    ''' matching tomas get their original demand. All other tomas and emitters are set to 0, so each
    ''' pass fully defines the turno regardless of the previous state.
    ''' </summary>
    Sub CreateEscenarioTurno100(ByVal aTurno As String)
        Dim NewValue As Double = 1
        Dim IDNode As String
        Dim Index As String
        Dim theTurno100Demand As Double = 0
        For Each nodo As cNodos In oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "TOM" Or w.TIPUS = "EMI")
            IDNode = nodo.IDNode
            NewValue = nodo.EN_STATUS
            clsEPANET.ENgetnodeindex(IDNode, Index)
            If nodo.TIPUS = "EMI" Then
                If nodo.TURNO = CInt(aTurno) Then
                    clsEPANET.ENsetnodevalue(Index, 3, nodo.C)
                Else
                    clsEPANET.ENsetnodevalue(Index, 3, 0)
                End If
            Else
                If nodo.TURNO = CInt(aTurno) Then
                    Dim theNodeCurrentDemand As Double = dOriginalDemands(Index)
                    clsEPANET.ENsetnodevalue(Index, 1, theNodeCurrentDemand)
                    ' Running total of the demand opened for this turno.
                    theTurno100Demand = theTurno100Demand + theNodeCurrentDemand
                Else
                    clsEPANET.ENsetnodevalue(CInt(Index), 1, 0)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Sets the base demand to 0 over the node count reported by EPANET (count code 0), so the
    ''' solve gives pressures with no consumption.
    ''' </summary>
    Sub CreateEscenarioAllClosed()
        Dim iNjuncs As Integer
        Dim i As Integer
        clsEPANET.ENgetcount(0, iNjuncs)                      '  Get number of nodes
        For i = 0 To iNjuncs
            clsEPANET.ENsetnodevalue(i, 1, 0)
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Gives the turno multiplier for the progress total. It reads the class member TipoEscenario,
    ''' not the parameter of SimulateNetScenarios2. The four non-turno types always give 1. Other
    ''' types give the dictionary's entry count, or 1 when it is Nothing or empty. Example: three
    ''' turnos under Apertura_Turnos_100 give 3.
    ''' </summary>
    Function CalculaNumeroDeTurnos(ByVal TurnosIdNodeDic As Dictionary(Of String, List(Of cNodos))) As Integer
        If TipoEscenario = TipoEscenarioEPANET.Apertuta_Aleatoria Or
               TipoEscenario = TipoEscenarioEPANET.Apertura_ProbClement Or
               TipoEscenario = TipoEscenarioEPANET.Escenario_para_generar_QClement Or
               TipoEscenario = TipoEscenarioEPANET.Escenario_Usuario Then

            Dim NumeroDeTurnos = 1
            ' A dictionary created here is local and is not seen by the caller.
            If TurnosIdNodeDic Is Nothing Then
                TurnosIdNodeDic = New Dictionary(Of String, List(Of cNodos))
                TurnosIdNodeDic.Add(1, Nothing)
            End If
            ' An empty dictionary passed in is the caller's own object, so the entry with key 1
            ' added here remains in it after return.
            If TurnosIdNodeDic.Count = 0 Then
                TurnosIdNodeDic.Add(1, Nothing)
            End If
            Return NumeroDeTurnos
        Else
            If TurnosIdNodeDic Is Nothing Then
                Return 1
            Else
                If TurnosIdNodeDic.Count = 0 Then
                    Return 1
                Else
                    Return TurnosIdNodeDic.Count
                End If
            End If
        End If

    End Function

End Class
