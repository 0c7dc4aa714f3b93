' Runs a batch of geodatabase maintenance and hydraulic calculation steps for the current
' simulation. Each checked box enables one step, and most steps repeat for every network selected
' in ListBox1. The steps run in the fixed order of the code, not the order of the boxes on the
' form, so each step sees the data left by the steps before it. Nothing runs unless
' CheckCurrentSimul(False) returns True. Some steps open and close the geodatabase themselves
' around g_workspace. Other steps leave that to the routines they call.
Imports ESRI.ArcGIS.Geodatabase

Partial Public Class frmPanelControl
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each checkbox enables one step in cmdCalcular_Click; the numbers in their names do not
    ''' follow the order in which the steps run.
    ''' </summary>
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox16 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' optPmin and optPdin choose which available-pressure grid the CheckBox14 step builds; if
    ''' neither is checked, that step does nothing.
    ''' </summary>
    Friend WithEvents optPmin As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Read only by the CheckBox12 step, through CDbl; text that does not convert throws and ends
    ''' the whole run in the Catch block.
    ''' </summary>
    Friend WithEvents txtdZBassa As System.Windows.Forms.TextBox
    Friend WithEvents optPdin As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' optSetPmin and optSetPminAuto choose whether the CheckBox11 step writes the PMin field
    ''' (after asking) or the PMinAuto field (without asking).
    ''' </summary>
    Friend WithEvents optSetPminAuto As System.Windows.Forms.RadioButton
    Friend WithEvents optSetPmin As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' optL, optJ, optPmax and optV pick the Tipo passed to PendienteHidraulicaMedia, while optLDs
    ''' sends the CheckBox16 step to CalculaLDS instead.
    ''' </summary>
    Friend WithEvents optL As System.Windows.Forms.RadioButton
    Friend WithEvents optJ As System.Windows.Forms.RadioButton
    Friend WithEvents optPmax As System.Windows.Forms.RadioButton
    Friend WithEvents optV As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents optLDs As System.Windows.Forms.RadioButton

    Private Sub cmdCalcular_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            'Si se ha recalculado Pmax entonces hay que Actualizar Parcelas y Redes. (Esta == TRUE)
            If CheckCurrentSimul(False) = True Then
                Dim Red As String
                Dim Tipo As String
                Dim IDMIN_Nodos As Long
                Dim IDMIN_Arcos As Long
                If CheckBox20.Checked = True Then
                    ' InputBox returns a string that is implicitly converted to Long, so Cancel,
                    ' an empty answer or non-numeric text throws and stops all later steps.
                    IDMIN_Nodos = InputBox("Nuevo ID minino de Nodos", "SIGOPRAM")
                    IDMIN_Arcos = InputBox("Nuevo ID minino de Arcos", "SIGOPRAM")
                    ' Renumbering runs before every other step so they all see the new IDs; note
                    ' that arcs are passed before nodes, the reverse of the prompt order.
                    Recodifica_OIDs(g_GeoPath, True, IDMIN_Arcos, IDMIN_Nodos)
                End If

                If CheckBox1.Checked = True Then
                    ' Each network name is quoted for SQL with single quotes doubled; a network
                    ' named Sur'1 gives the clause " AND Nodos.RED='Sur''1'".
                    For Each Red In ListBox1.SelectedItems
                        Call Actualiza_Puntos_X_Y_Z("Nodos", " AND Nodos.RED='" & Replace(Red, "'", "''") & "'", False)
                    Next
                End If

                If CheckBox2.Checked = True Then
                    OpenGeoCon(g_GeoPath)
                    ' Only the stored version value is changed here; the message below tells the
                    ' user that the structure is corrected when the database is opened again.
                    SetMetaInfo("Version", "XX") 'La version solo se almacena a nivel de Base de Datos horr!
                    CloseDioCon()
                    MsgBox("Debe de cerrar y volver a abrir la simulación." & vbCrLf & "La estructura de la Geo.mdb será corregida al abrir la BD!")

                End If

                If CheckBox3.Checked = True Then Call InicializaParcelario()
                If CheckBox4.Checked = True Then
                    'Si hay seleccionadas todas las redes, simplifico el cálculo de areas netas ...
                    If ListBox1.SelectedItems.Count = ListBox1.Items.Count Then
                        Call CalculaAreaNeta(Nothing)
                    Else
                        Call CalculaAreaNeta(g_ParQueryDef)
                    End If
                End If


                ' The two OR clauses are appended to whatever g_ParQueryDef holds without
                ' parentheses, so parcels whose Red is '?' or empty are also considered.
                If CheckBox6.Checked = True Then Call MarcaAbastecidas(g_ParQueryDef & " OR Parcelas.Red='?' " & " OR Parcelas.Red=''", g_NodosQueryDef)
                If CheckBox7.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        Call Actualiza_Puntos_X_Y_Z("Puntos_L", " AND Nodos.RED='" & Replace(Red, "'", "''") & "'", False)
                    Next
                End If
                If CheckBox8.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        ' Unlike Actualiza_Puntos_X_Y_Z, this routine gets a bare condition with
                        ' no leading " AND " and no table prefix.
                        Call ActualizaPuntosZ(("RED='" & Replace(Red, "'", "''") & "'"))
                    Next
                End If
                ' Runs once for the whole database, not once per selected network.
                If CheckBox9.Checked = True Then Call CreaAgrupaciones("")
                If CheckBox10.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        ' The connection is opened on each pass but closed only once, after the
                        ' loop.
                        OpenGeoCon(g_GeoPath)

                        ' Local databases take the join-in-UPDATE syntax, while other workspaces
                        ' take UPDATE ... FROM. Neither statement filters by Red, so every pass
                        ' rewrites all rows the same way. Tomas_Lin and Hidrantes get the RED of
                        ' the node that the matching parcel's ID_HID points to.
                        If g_workspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                            g_workspace.ExecuteSQL("UPDATE (Parcelas INNER JOIN Tomas_Lin ON Parcelas.EXPLOTACIO = Tomas_Lin.EXPLOTACIO) INNER JOIN Nodos ON Parcelas.ID_HID = Nodos.IDNode SET Tomas_Lin.RED = [NODOS].[RED];")
                            g_workspace.ExecuteSQL("UPDATE (Hidrantes INNER JOIN Parcelas ON Hidrantes.AGRUPACIO = Parcelas.AGRUPACIO) INNER JOIN Nodos ON Parcelas.ID_HID = Nodos.IDNode SET Hidrantes.RED = [Nodos].[RED];")
                        Else
                            g_workspace.ExecuteSQL("UPDATE Tomas_Lin Set Tomas_Lin.RED = [NODOS].[RED] FROM Parcelas,Tomas_Lin, Nodos Where Parcelas.EXPLOTACIO = Tomas_Lin.EXPLOTACIO AND Parcelas.ID_HID = Nodos.IDNode")
                            g_workspace.ExecuteSQL("UPDATE HIDRANTES SET Hidrantes.RED = [Nodos].[RED] FROM Hidrantes, Parcelas, Nodos Where Hidrantes.AGRUPACIO = Parcelas.AGRUPACIO AND Parcelas.ID_HID = Nodos.IDNode")
                        End If

                        Dim Obra_T0 As Boolean '¿se calcula tra Escenario?
                        Dim Toma_Cent As Boolean '¿se calcula tra Centro?
                        Obra_T0 = GetMetaRedInfo("Obra_T0", Red, True)
                        Toma_Cent = GetMetaRedInfo("Toma_Cent", Red, True)
                        ' The per-network Toma_Cent flag read just above decides how the intakes
                        ' of this network are drawn.
                        Call dibujatomas("RED='" & Replace(Red, "'", "''") & "'", Toma_Cent)

                        ' Hydrants are sized only after the intakes of the same network have been
                        ' drawn.
                        Call DimensionaHidrantesTipo2("RED='" & Replace(Red, "'", "''") & "'")
                    Next
                    CloseGeoCon()
                End If


                If CheckBox11.Checked = True Then
                    If optSetPmin.Checked = True Then
                        For Each Red In ListBox1.SelectedItems
                            Dim Resp As MsgBoxResult
                            ' The question is asked once per network; answering No skips only that
                            ' network, and the loop goes on to the next.
                            Resp = MsgBox("Se borraran las actuales pressiones de consigna! Desea continuar?", MsgBoxStyle.YesNo, "SIGOPRAM")
                            If Resp = MsgBoxResult.Yes Then SetFieldToPMinAuto("TIPUS = 'TOM' AND RED ='" & Replace(Red, "'", "''") & "'", "PMin", Red)
                        Next
                    ElseIf optSetPminAuto.Checked = True Then
                        For Each Red In ListBox1.SelectedItems
                            SetFieldToPMinAuto("TIPUS = 'TOM' AND RED ='" & Replace(Red, "'", "''") & "'", "PMinAuto", Red)
                        Next
                    End If

                End If

                If CheckBox12.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        ' Unlike the CheckBox11 step, this filter covers hydrant, plain node and
                        ' intake types together.
                        Call AjustarPMinNodosCriticos("(TIPUS = 'HID' OR TIPUS ='NOD' OR TIPUS = 'TOM') AND RED ='" & Replace(Red, "'", "''") & "'", CDbl(txtdZBassa.Text), Red)
                    Next
                End If

                If CheckBox15.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        Call Actualiza_Puntos_X_Y_Z("Hidrantes", " AND Nodos.RED='" & Replace(Red, "'", "''") & "'", False)
                    Next
                End If

                If CheckBox16.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        If optLDs.Checked = True Then
                            CalculaLDS(Red)
                        Else

                            ' Each option that is checked overwrites Tipo, so the last matching
                            ' line wins; if none is checked, Tipo is still Nothing when passed.
                            If optPmax.Checked = True Then Tipo = "PMAX"
                            If optJ.Checked = True Then Tipo = "J"
                            If optL.Checked = True Then Tipo = "L"
                            If optV.Checked = True Then Tipo = "V"
                            PendienteHidraulicaMedia(Red, Tipo)
                        End If
                    Next
                End If


                If CheckBox17.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        ' The existence test is repeated for each network, so once the Hidrantes
                        ' class exists, the remaining networks are appended to it.
                        If GetFClassFromGeoDataBase(g_GeoPath, "Hidrantes") Is Nothing Then
                            CreaCapaHidrantes("Nodos.RED='" & Replace(Red, "'", "''") & "'")
                        Else
                            AppendCapaHidrantes("Nodos.RED='" & Replace(Red, "'", "''") & "'")
                        End If
                    Next
                End If


                If CheckBox13.Checked = True Then
                    Dim Resp As MsgBoxResult
                    Resp = MsgBox("Desea actualizar la capa de presiones disponibles segun PMin?", MsgBoxStyle.YesNo, "SIGOPRAM")
                    ' Answering No skips only the pressure zones; the Z points below are still
                    ' rebuilt.
                    If Resp = MsgBoxResult.Yes Then
                        For Each Red In ListBox1.SelectedItems
                            Call ZonaRegable("PMIN", "PMin", Red, "")
                        Next
                    End If
                    ' Coordinates are filled only when the rebuild reports success.
                    If CreaPuntosZ(True, g_ParQueryDef) Then 'Añado True para que elimine todas las actuales filas antes de añadir los nuevos nodos.
                        For Each Red In ListBox1.SelectedItems
                            Call Actualiza_Puntos_X_Y_Z("Puntos_Z", " AND Nodos.RED='" & Replace(Red, "'", "''") & "'", False)
                        Next
                    End If
                    ' This message is set even when CreaPuntosZ returns False.
                    g_StatusBar.Message(0) = "Puntos Z creados con éxito"
                End If

                If CheckBox14.Checked = True Then

                    If optPmin.Checked = True Then
                        For Each Red In ListBox1.SelectedItems
                            Call ZonaRegable("PMIN", "PMin", Red, "")
                            ' The index returned by RemoveLayer places the new layer where the old
                            ' one was. The grid is read from the Temp folder named after the
                            ' network, so network X uses <g_SimulPath>\<g_Simul>\Temp\X.
                            Dim index% = RemoveLayer("P.Disponible - Pmin -" & Red)
                            Dim sFile As String = g_SimulPath & "\" & g_Simul & "\Temp\" & Red
                            AddLayer(sFile, "Grid_PdispPMin.lyr", index%, "P.Disponible - Pmin -" & Red)
                        Next
                    ElseIf optPdin.Checked = True Then
                        For Each Red In ListBox1.SelectedItems
                            Call ZonaRegable("NOD_PDinamica", "PDin", Red, "")
                            ' The layer name must match the one given to AddLayer exactly, or the
                            ' old layer is not found and the new one is added beside it.
                            Dim index% = RemoveLayer("Presion Disponible - PDin - " & Red)
                            Dim sFile As String = g_SimulPath & "\" & g_Simul & "\Temp\" & Red
                            AddLayer(sFile, "Grid_PdispPDin.lyr", index%, "Presion Disponible - PDin - " & Red)
                        Next
                    End If


                End If

                If CheckBox18.Checked = True Then
                    ' One connection serves every selected network in this step.
                    OpenGeoCon(g_GeoPath)
                    For Each Red In ListBox1.SelectedItems
                        Dim RedSql As String = Replace(Red, "'", "''")
                        If g_workspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                            ' The local database reads newLeq from the table [51_Arcos_VRP_LEQ],
                            ' while other workspaces read it from V51_Arcos_VRP_LEQ. In both cases
                            ' only nodes of the current network are updated.
                            g_workspace.ExecuteSQL("UPDATE Nodos INNER JOIN [51_Arcos_VRP_LEQ] ON Nodos.IDNode = [51_Arcos_VRP_LEQ].IDNode SET Nodos.dH = newLeq where nodos.red='" & RedSql & "';")
                        Else
                            g_workspace.ExecuteSQL("UPDATE Nodos SET Nodos.dH = newLeq FROM Nodos INNER JOIN V51_Arcos_VRP_LEQ ON Nodos.IDNode = V51_Arcos_VRP_LEQ.IDNode where nodos.red='" & RedSql & "';")
                        End If
                    Next

                    CloseGeoCon()
                End If

                If CheckBox19.Checked = True Then
                    For Each Red In ListBox1.SelectedItems
                        TelescopicidadCheck(Red, Nothing)
                    Next
                End If


            End If

        Catch ex As Exception

            ' Any failure ends the run at the failing step, and steps already done stay applied.
            MsgBox(Err.Description)

        End Try
    End Sub

End Class
