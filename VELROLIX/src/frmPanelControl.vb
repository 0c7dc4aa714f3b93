' Runs the maintenance and calculation tasks chosen on the control panel, one block per check box,
' over the networks selected in ListBox1. Each block reads the list's text entries as network
' names and passes them to shared helpers, mostly on g_oGlobalsArcGis, g_oProjecte and g_oGlobals.
' The blocks run in the fixed order written, not in the order the boxes were ticked. A block can
' rely on the feature classes loaded by the opening GetProjectFClasses call, and several blocks
' replace the shared g_oProjecte. One Try covers every block, so an exception or a Cancel answer
' ends the whole run at that point.
Imports System.Math
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ESRI.ArcGIS.DataSourcesRaster
Imports Microsoft.Office.Interop.Access
Imports System.Runtime.InteropServices

Partial Public Class frmPanelControl
    Inherits System.Windows.Forms.Form


    ' Second version of cmdCalcular_Click, left out of the build: it reads check boxes (CheckBox21..36, chkExportKMZ,
    ' optFlagNode, optRamlas*) that the form's Designer does not create; the copy in frmPanelControl.Calcular.vb is built.
#If False Then
    ''' <summary>
    ''' Click handler for the Calculate button. It has no Handles clause, so it runs only if wired
    ''' elsewhere. Several options can be ticked together, and each finished block usually shows its
    ''' own completion message before the next block starts.
    ''' </summary>
    Private Sub cmdCalcular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            ' Loads the project's feature classes for the current licence flag. If that fails, the
            ' handler returns before any option runs.
            If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) = False Then
                Exit Sub
            End If
            ' sRed is shared across blocks and is reassigned by each loop. After a loop it still
            ' holds the last network handled.
            Dim sRed As String

            Dim nodos_Layer As IFeatureLayer = Nothing


            If CheckBox31.Checked = True Then
                ' Toggle on the form field: when no frmCreaPK instance is held, one is created and
                ' shown. On the next run with the field already set, the field is only cleared and
                ' nothing is shown.
                If (theFrmCreapKForm Is Nothing) Then
                    theFrmCreapKForm = New frmCreaPK
                    ' The modeless form gets the ArcMap window as owner. SetWindowLong with
                    ' GWL_HWNDPARENT then ties it to that window so it stays in front of it.
                    theFrmCreapKForm.Show(New Win32HWNDWrapper(g_App.hWnd))
                    SetWindowLong(theFrmCreapKForm.Handle.ToInt32, GWL_HWNDPARENT, g_App.hWnd)
                    ' Show returns at once for a modeless form, so this message appears while the
                    ' form is still open.
                    MsgBox("Proceso terminado", MsgBoxStyle.Information, "SIGOPRAM")
                Else
                    theFrmCreapKForm = Nothing
                End If
            End If


            If CheckBox35.Checked = True Then
                Call Me.CalibraEjesZM()
            End If


            If CheckBox33.Checked = True Then

                Call Me.ActualizarTab_Tematicos()

            End If


            If CheckBox32.Checked = True Then
                ' SelectedItems keeps list order, so profiles are exported one network at a time
                ' in that order.
                For Each Item As String In ListBox1.SelectedItems
                    Call Me.JALVOTRO_Utils_ExportaPerfilesPTs(Item)
                Next
            End If


            If CheckBox34.Checked = True Then
                For Each Item As String In ListBox1.SelectedItems
                    Call Me.ColocarHidrantesSobreNodosHID(Item)
                Next

            End If

            If CheckBox36.Checked = True Then

                For Each Item As String In ListBox1.SelectedItems
                    g_oGlobalsArcGis.CreateMissingEjesZM(Item)
                Next
            End If
            If CheckBox29.Checked = True Then
                ' Copies the selection into a List so the trench calculation gets every selected
                ' network in one call rather than one call per network.
                Dim oListaRed As New List(Of String)
                For Each s As String In ListBox1.SelectedItems
                    oListaRed.Add(s)

                Next
                Call Me.CalculaZanja_(oListaRed)
            End If

            If CheckBox30.Checked Then
                If (theAjustaTrazadoForm Is Nothing) Then
                    theAjustaTrazadoForm = New frmAjustaTrazado
                    ' The form receives only the first selected network. With no selection, index
                    ' 0 throws and the Catch below ends the run.
                    theAjustaTrazadoForm.sRed = CStr(ListBox1.SelectedItems(0))
                    theAjustaTrazadoForm.Show(New Win32HWNDWrapper(g_App.hWnd))
                    ' Same owner pattern as for frmCreaPK, but the parent handle comes from
                    ' m_application rather than g_App.
                    SetWindowLong(theAjustaTrazadoForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
                Else
                    theAjustaTrazadoForm = Nothing
                End If

            End If


            If CheckBox22.Checked = True Then
                ' Loads every network metadata row, then releases the loader before filtering the
                ' list in memory.
                Dim oLMeta As New cMeta(g_oGlobals.sConnString)
                Dim lMeta As List(Of cMeta) = oLMeta.GetListOfMeta()
                oLMeta.Dispose()
                ' Counts networks of interior-irrigation type. With zero of them, emitter coding
                ' is skipped and a warning is shown instead.
                Dim nInteriorRedes As Integer = lMeta.FindAll(Function(w) w.eTipo_Red = cMeta.enumTipo_Reg.Reg_Interior).Count
                If nInteriorRedes < 1 Then
                    MsgBox(("No hay redes de riego interior en este proyecto SIGOPRAM!"), MsgBoxStyle.Exclamation, "SIGOPRAM")
                ElseIf g_oGlobalsArcGis.CodificaEmisoresParcelas() = True Then
                    MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
                End If

            End If

            If CheckBox25.Checked = True Then
                ' The InputBox text is converted implicitly to Double, with a default of 10. Empty
                ' or non-numeric input makes the conversion throw, and the Catch then ends the
                ' run.
                Dim nDistanciaMin As Double = InputBox("Distancia mínima terciaria", "SIGOPRAM", 10)

                For Each Item As String In ListBox1.SelectedItems
                    Call g_oGlobalsArcGis.DrawArcoTerciarias(Item, nDistanciaMin, "")
                Next
                ' The map view is refreshed once after all networks have been drawn, not after
                ' each one.
                g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox27.Checked = True Then
                Dim nRes As MsgBoxResult
                For Each Item As String In ListBox1.SelectedItems
                    ' Asks once per selected network, so the user can convert end nodes for some
                    ' networks and skip others.
                    nRes = MsgBox(("Convertir nodos extremos de la red " & Item & " en Hidrantes ?"), MsgBoxStyle.YesNo, "SIGOPRAM")
                    If nRes = MsgBoxResult.Yes Then
                        g_oGlobalsArcGis.NodosExtremosToHidrantes(Item)
                    End If
                Next
                g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If Me.chkExportKMZ.Checked Then
                ' The output path is the simulation folder plus the simulation name plus
                ' ExportGEarth.kmz, and the layout comes from a fixed mxd under the layers path.
                Dim sKMZFical As String = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\ExportGEarth.kmz"
                Dim sMxd As String = g_oGlobals.sLyrsPath & "\mxd\kmz.mxd"
                ExportKMZ(sMxd, sKMZFical)
                ' Opens the written KMZ with the program Windows associates with that file type.
                Diagnostics.Process.Start(sKMZFical)

            End If

            If CheckBox21.Checked = True Then


                ' Confirmation is needed because this block rebuilds the topology from the node
                ' and arc feature classes.
                Dim nRes As MsgBoxResult = MsgBox(("Está seguro de querer reconstruir topologia de rede?"), MsgBoxStyle.YesNo, "SIGOPRAM")
                If nRes = MsgBoxResult.Yes Then
                    Call CrearTopologia(g_oGlobalsArcGis.oNodFClass, g_oGlobalsArcGis.oArcFClass)

                    ' Replaces the shared g_oProjecte with a freshly loaded project; the empty
                    ' network name is passed as given. Arc direction and connectivity are checked
                    ' on it before GOT nodes are updated and the topological data is saved.
                    g_oProjecte = New cProjecte(g_oGlobals.sConnString, "", g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
                    Call g_oProjecte.CheckArcsDirection()
                    Call g_oProjecte.CheckConectividad()

                    Call g_oProjecte.UpdateNodosGOT()
                    Call NetClass_SaveTopologicalData(g_oProjecte, "", True)
                    MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")


                End If

            End If

            If CheckBox15.Checked = True Then

                ' Same reload and checks as the topology block, but without rebuilding topology or
                ' updating GOT nodes. It saves through the second save routine with its flag set
                ' to False.
                g_oProjecte = New cProjecte(g_oGlobals.sConnString, "", g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
                Call g_oProjecte.CheckArcsDirection()
                Call g_oProjecte.CheckConectividad()
                NetClass_SaveTopologicalData2(g_oProjecte, "", False)
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox5.Checked = True Then
                Dim nTramos As Long
                ' FeatureCount with no filter counts every arc in the class, not only the selected
                ' network's arcs. That total is compared with the licence's node limit.
                nTramos = g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing)
                ' The action is blocked only when both hold: demo mode, and more arcs than
                ' nMaxNodes. For example, with a limit of 500, demo mode and 600 arcs the message
                ' shows. The same 600 arcs outside demo mode run normally.
                If nTramos > g_oLicense.nMaxNodes And g_oLicense.bDemoMode = True Then
                    MsgBox("EJECUCIÓN EN MODO DEMO. RED CON MAS DE " & CStr(g_oLicense.nMaxNodes) & " NODOS. ACCIÓN ABORTADA", MsgBoxStyle.Critical, "SIGOPRAM")
                Else

                    Dim oQFilter As IQueryFilter = New QueryFilter
                    For Each Item As String In ListBox1.SelectedItems
                        sRed = Item

                        ' Yes recalculates sprinkler bearings before rebuilding the wet circles.
                        ' No rebuilds the circles with the current bearings.
                        Dim niRes As MsgBoxResult = MsgBox(("Desea recalcular los angulos de varrido de los aspersores sectoriales"), MsgBoxStyle.YesNoCancel, "SIGOPRAM")
                        If niRes = MsgBoxResult.Yes Then
                            ActualizaNodosRumbos(sRed)
                            CreateWetCirclesFC(Item, False)
                        ElseIf niRes = MsgBoxResult.No Then
                            CreateWetCirclesFC(Item, False)
                        ElseIf niRes = MsgBoxResult.Cancel Then
                            ' Cancel leaves the whole handler, so later networks and every later
                            ' block are skipped as well.
                            Exit Sub
                        End If
                        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                    Next
                End If

            End If

            If CheckBox20.Checked = True Then


                ' Both InputBox answers are converted implicitly to Long with a default of "0".
                ' Non-numeric text throws and ends the run through the Catch.
                Dim nCarOID As Long = InputBox(g_oRegional.GetRegionalText("spmsg135", "", "", "", ""), "SIGOPRAM", "0")
                Dim nNENOID As Long = InputBox(g_oRegional.GetRegionalText("spmsg136", "", "", "", ""), "SIGOPRAM", "0")

                Recodifica_OIDs(g_oGlobals.sGeoPath, True, nNENOID, nCarOID, 0L)

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox1.Checked = True Then
                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    ' Single quotes in the network name are doubled so the name stays one SQL
                    ' string literal. For example, Sec'1 becomes 'Sec''1'.
                    Actualiza_Puntos_X_Y_Z("Nodos", " And Nodos.RED='" & sRed.Replace("'", "''") & "'", False)
                Next
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox2.Checked = True Then

                ' Writes the Version metadata value between opening and closing the geodatabase
                ' connection, before any network is processed.
                OpenGeoCon(g_oGlobals.sGeoPath)
                SetMetaInfo("Version", "XX")
                CloseDioCon()

                ' Iterates ListBox1.Items, not SelectedItems, so every listed network is
                ' reclassified whatever the selection.
                For Each Item As String In ListBox1.Items
                    sRed = Item

                    Dim oProjecte As New cProjecte(g_oGlobals.sConnString, sRed.ToString, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)

                    g_oGlobalsArcGis.ActualizaTab_Ramales(oProjecte)
                    ' Branch ids are reset to -1 so that classification from flag nodes starts
                    ' with no branch assignments left over from before.
                    For Each oArc As cArcos In oProjecte.lArcos
                        oArc.iRamalId = -1
                    Next
                    oProjecte.CalsificaRamalsFromFlagNodes(sRed.ToString)
                    oProjecte.ClasificaNodosConRamalPks()

                Next

                MsgBox(g_oRegional.GetRegionalText("spmsg24", "", "", "", ""), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox3.Checked = True Then


                Call InicializaParcelario()

            End If

            If CheckBox4.Checked = True Then
                ' When every listed network is selected, Nothing is passed and the net area is
                ' computed without a filter. Otherwise the shared g_ParQueryDef filter is passed.
                ' For example, 3 listed and 3 selected gives Nothing, while 3 listed and 2
                ' selected gives g_ParQueryDef.
                If ListBox1.SelectedItems.Count = ListBox1.Items.Count Then

                    CalculaAreaNeta(Nothing)
                Else
                    CalculaAreaNeta(g_ParQueryDef)
                End If

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")


            End If

            If CheckBox6.Checked = True Then

                ' The parcel filter is widened with OR so that parcels whose Red is '?' or empty
                ' are marked as well.
                MarcaAbastecidas(g_ParQueryDef & " OR Parcelas.Red='?'  OR Parcelas.Red=''", g_NodosQueryDef)
                Dim oLMeta As New cMeta(g_oGlobals.sConnString)
                Dim lMeta As List(Of cMeta) = oLMeta.GetListOfMeta()
                oLMeta.Dispose()
                Dim nInteriorRedes As Integer = lMeta.FindAll(Function(w) w.eTipo_Red = cMeta.enumTipo_Reg.Reg_Interior).Count
                ' Emitter coding runs only when at least one interior-irrigation network exists,
                ' using the same count as the emitter block above. Parcel shift update runs in
                ' either case.
                If Not nInteriorRedes < 1 Then
                    Call g_oGlobalsArcGis.CodificaEmisoresParcelas()
                End If

                Net_ClassUpdateParcelasTurnos()


                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox7.Checked = True Then

                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    Dim nTramos As Long
                    ' The count and the demo check repeat for each selected network. Since the
                    ' count covers the whole arc class, the result is the same on every pass.
                    nTramos = g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing)
                    If nTramos > g_oLicense.nMaxNodes And g_oLicense.bDemoMode = True Then
                        MsgBox("EJECUCIÓN EN MODO DEMO. RED CON MAS DE " & CStr(g_oLicense.nMaxNodes) & " NODOS. ACCIÓN ABORTADA", MsgBoxStyle.Critical, "SIGOPRAM")
                    Else

                        Dim oQFilter As IQueryFilter = New QueryFilter

                        ' Passes True here, where the sprinkler block above passes False.
                        CreateWetCirclesFC(Item, True)

                        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                    End If

                Next
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox8.Checked = True Then
                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    ' The filter is a bare RED condition without a table prefix, unlike the
                    ' Nodos.RED filters used elsewhere.
                    ActualizaPuntosZ("RED='" & sRed.Replace("'", "''") & "'")
                Next
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox9.Checked Then

                ' Runs once for the whole project with an empty argument, ignoring the selection.
                CreaAgrupaciones("")
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox10.Checked Then

                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item

                    Call g_oGlobalsArcGis.DimensionaHidrantes(sRed, -1, Nothing)
                Next
                ' The OLE DB geodatabase connection is closed once, after all hydrants have been
                ' sized.
                CloseOLEDBGeoCon()
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox11.Checked = True Then

                ' The first option asks for confirmation per network and writes the PMin field.
                ' The auto option asks nothing and writes PMinAuto. Both act only on nodes of type
                ' TOM in that network.
                If optSetPmin.Checked = True Then
                    Dim nRes As MsgBoxResult
                    For Each Item As String In ListBox1.SelectedItems
                        sRed = Item
                        nRes = MsgBox(g_oRegional.GetRegionalText("spmsg30", "", "", "", ""), MsgBoxStyle.YesNo, "SIGOPRAM")
                        If nRes = MsgBoxResult.Yes Then
                            SetFieldToPMinAuto("TIPUS = 'TOM' AND RED ='" & sRed.Replace("'", "''") & "'", "PMin", sRed)
                        End If
                    Next
                ElseIf optSetPminAuto.Checked = True Then
                    For Each Item As String In ListBox1.SelectedItems
                        sRed = Item

                        SetFieldToPMinAuto("TIPUS = 'TOM' AND RED ='" & sRed.Replace("'", "''") & "'", "PMinAuto", sRed)
                    Next
                End If

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox12.Checked = True Then

                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item

                    ' The text box is converted with CDbl on every pass. Text that is not a number
                    ' throws on the first network and ends the run.
                    AjustarPMinNodosCriticos("(TIPUS = 'HID' OR TIPUS ='NOD' OR TIPUS = 'TOM') AND RED ='" & sRed.Replace("'", "''") & "'", CDbl(txtdZBassa.Text), sRed)
                Next
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox16.Checked = True Then


                Dim sCampo As String
                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    ' Choosing LDs calls CalculaLDS. Otherwise the field name comes from whichever
                    ' of the four options is checked. If none is checked, sCampo is passed without
                    ' a value.
                    If optLDs.Checked = True Then
                        CalculaLDS(sRed)
                    Else
                        If optPmax.Checked = True Then
                            sCampo = "PMAX"
                        End If
                        If optJ.Checked = True Then
                            sCampo = "J"
                        End If
                        If optL.Checked = True Then
                            sCampo = "L"
                        End If
                        If optV.Checked = True Then
                            sCampo = "V"
                        End If
                        PendienteHidraulicaMedia((sRed), sCampo)
                    End If

                Next

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox17.Checked = True Then
                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    ' If the Hidrantes feature class is not found in the geodatabase it is created
                    ' from the network's nodes, otherwise the network's hydrants are appended to
                    ' it. The grouping correction runs after either path.
                    If (g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Hidrantes", True) Is Nothing) Then
                        Call CreaCapaHidrantes("Nodos.RED='" & sRed.Replace("'", "''") & "'")
                    Else
                        Call AppendCapaHidrantes("Nodos.RED='" & sRed.Replace("'", "''") & "'")

                    End If
                    Call CorrigeAgrupacioHidrantesParcelasRec(sRed)
                Next

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox23.Checked = True Then

                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    Dim oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)

                    ' Picks the network's Pk node, which is the root passed to cRamals below.
                    Dim oNodePk = oProjecte.lNodes.Find(Function(x) x.eTipNode = cNodos.enumTipo_Node.Pk And x.iRed = sRed)


                    ' Clears every arc's branch id so that the chosen classification assigns all
                    ' ids afresh.
                    For Each oArc As cArcos In oProjecte.lArcos
                        oArc.iRamalId = -1
                    Next

                    ' The flag-node option only renames branches through UpdateRamalNames. The
                    ' other options build the branches from the Pk node by diameter, by flow or by
                    ' LDs.
                    If optFlagNode.Checked = True Then
                        Call g_oGlobalsArcGis.UpdateRamalNames(oProjecte, sRed, True, -1)

                    Else

                        Dim oRamals As New cRamals(oNodePk)

                        If optRamlasDN.Checked Then
                            oRamals.ClasificaRamals(oNodePk, 10, Enumerations.enumOptimitzationMode.HazenDN)
                        ElseIf optRamlasQ.Checked Then
                            oRamals.ClasificaRamals(oNodePk, 10, Enumerations.enumOptimitzationMode.MQ)
                        ElseIf optRamlasLds.Checked Then
                            oRamals.ClasificaRamals(oNodePk, 10, Enumerations.enumOptimitzationMode.MQPL)
                        End If


                        ' Generated-branch ids on all nodes are reset before flag nodes are found
                        ' and branches are saved, so nodes are classified against the new branches
                        ' only.
                        For Each oNode As cNodos In oProjecte.lNodes
                            oNode.idRamalGen = -1
                        Next

                        oRamals.FindFlagNodes(sRed)
                        Call oRamals.SaveRamal(g_oGlobals.sConnString)
                        oProjecte.ClasificaNodosConRamalPks()


                        ' The node branch Pk values worked out in memory are written back to the
                        ' node layer for this network.
                        g_oGlobalsArcGis.Nodos_UpdateRamalPk(sRed, oProjecte.lNodes)
                    End If

                Next

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")

            End If

            If CheckBox13.Checked = True Then
                Dim nRes As MsgBoxResult
                For Each Item As String In ListBox1.SelectedItems


                    sRed = Item
                    nRes = MsgBox(g_oRegional.GetRegionalText("spmsg31", "", "", "", ""), MsgBoxStyle.YesNo, "SIGOPRAM")
                    If nRes = MsgBoxResult.Yes Then
                        Call ZonaRegable("PMIN", "PMin", sRed, "")
                    End If
                    ' Node coordinates are refreshed from the Puntos_Z layer only when CreaPuntosZ
                    ' reports success.
                    If (CreaPuntosZ(True, g_ParQueryDef, sRed)) Then
                        Actualiza_Puntos_X_Y_Z("Puntos_Z", " And Nodos.RED='" & sRed.Replace("'", "''") & "'", False)
                    End If

                    g_oGlobalsArcGis.oStatusBar.Message(0) = (g_oRegional.GetRegionalText("spmsg113", "", "", "", ""))

                Next
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox24.Checked = True Then

                ' Same toggle as the other child forms. It is shown modally with the ArcMap owner,
                ' after its network list is cleared and refilled with the selected names.
                If (thePiezasEspecialesForm Is Nothing) Then
                    thePiezasEspecialesForm = New frmPiezasEspeciales
                    thePiezasEspecialesForm.m_lRedes.Clear()
                    For Each Item As String In ListBox1.SelectedItems
                        sRed = Item
                        thePiezasEspecialesForm.m_lRedes.Add(sRed)
                    Next

                    thePiezasEspecialesForm.ShowDialog(g_oGlobalsArcGis.ArcMapOwner)
                Else
                    thePiezasEspecialesForm = Nothing
                End If
            End If

            If (CheckBox14.Checked = True) Then
                Dim nLayerPos As Integer
                Dim sRasterFile As String
                If Me.optPmin.Checked = True Then
                    For Each Item As String In Me.ListBox1.SelectedItems
                        sRed = Item
                        Call g_oGlobalsArcGis.CreaatePDispRasterV3(sRed, "PMIN")
                        ' RemoveLayer returns where the old raster layer sat. AddLayer puts the
                        ' new one back at that position under the same name.
                        nLayerPos = RemoveLayer("P.Disponible - Pmin -" & sRed)
                        ' Raster path is the simulation folder, the simulation name, Temp and the
                        ' network name. For example, a simulation folder P, name N and network R
                        ' give P\N\Temp\R.
                        sRasterFile = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\" & sRed
                        AddLayer(sRasterFile, "Grid_PdispPMin.lyr", nLayerPos, "P.Disponible - Pmin -" & sRed, True, True, True, False)
                    Next
                ElseIf Me.optPdin.Checked = True Then
                    For Each Item As String In Me.ListBox1.SelectedItems
                        sRed = Item
                        Call g_oGlobalsArcGis.CreaatePDispRasterV3(sRed, "PDIN")
                        nLayerPos = RemoveLayer("Presion Disponible - PDin - " & sRed)
                        sRasterFile = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\" & sRed
                        AddLayer(sRasterFile, "Grid_PdispPDin.lyr", nLayerPos, "Presion Disponible - PDin - " & sRed, True, True, True, False)
                    Next
                End If

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If


            If CheckBox18.Checked = True Then
                OpenGeoCon(g_oGlobals.sGeoPath)
                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    ' Local database workspaces use Jet syntax (UPDATE…INNER JOIN…SET) against the
                    ' saved query [51_Arcos_VRP_LEQ]. Other workspaces use the SQL Server
                    ' UPDATE…SET…FROM form against the view V51_Arcos_VRP_LEQ.
                    If g_oGlobalsArcGis.oWorkspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE Nodos INNER JOIN [51_Arcos_VRP_LEQ] ON Nodos.IDNode = [51_Arcos_VRP_LEQ].IDNode SET Nodos.dH = newLeq where nodos.red='" & sRed.Replace("'", "''") & "';")
                    Else
                        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE Nodos SET Nodos.dH = newLeq FROM Nodos INNER JOIN V51_Arcos_VRP_LEQ ON Nodos.IDNode = V51_Arcos_VRP_LEQ.IDNode where nodos.red='" & sRed.Replace("'", "''") & "';")
                    End If
                Next
                CloseOLEDBGeoCon()
                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If


            If CheckBox19.Checked = True Then
                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item
                    ' Passes Nothing as the second argument. Unlike most blocks, no completion
                    ' message follows.
                    Call TelescopicidadCheck(sRed, Nothing)
                Next
            End If

            If CheckBox26.Checked = True Then

                ' Answering No skips the table update, but the connection is still closed and the
                ' completion message is still shown.
                Dim nRes As MsgBoxResult = MsgBox(("Se informará ta tabla Arcos_T en Geo.mdb. desea continuar?"), MsgBoxStyle.YesNo, "SIGOPRAM")
                If nRes = MsgBoxResult.Yes Then
                    For Each Item As String In ListBox1.SelectedItems
                        sRed = Item
                        Call g_oGlobalsArcGis.ActualizaTabla_Arcos_T(sRed)
                    Next
                End If


                CloseOLEDBGeoCon()

                MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
            End If

            If CheckBox28.Checked = True Then


                For Each Item As String In ListBox1.SelectedItems
                    sRed = Item


                    ' Replaces the shared g_oProjecte for each network, with 6 as the fourth
                    ' argument where the other blocks pass 2. Arc vertices and segments are then
                    ' built against the elevation model.
                    g_oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 6, True, False, False, True, False, Nothing, False, False)
                    Call g_oGlobalsArcGis.GetArcosVerticesSegments(g_oProjecte, g_oGlobalsArcGis.oMDT, "", "", True)

                    For Each oArc As cArcos In g_oProjecte.lArcos
                        ' Each arc's 3D length is the sum of its segments' 3D lengths. For
                        ' example, segments of 10.2 and 5.1 give 15.3.
                        oArc.dLongitud3D = oArc.lSegmentos.Sum(Function(w) w.dLongitud3D)
                    Next
                    ' The completion message appears once per network, and only when the 3D
                    ' lengths were saved successfully.
                    If NetClass_Save3DLength(g_oProjecte) Then
                        MsgBox(("Proceso Concluido."), MsgBoxStyle.Information, "SIGOPRAM")
                    End If

                Next
            End If

        Catch ex As Exception
            ' Restores the normal cursor and shows the error with its stack trace. The blocks
            ' after the failing one do not run.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox(ex.Message & ex.StackTrace)
        End Try


    End Sub
#End If

End Class
