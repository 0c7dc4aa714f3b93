Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

Public Class frmSDOPublicar

    ''' <summary>
    ''' Must be set before the form loads, because the Load handler passes it to the cSDO
    ''' constructor that builds the list the grid shows.
    ''' </summary>
    Public m_red As String
    ''' <summary>
    ''' Holds lSDO_publica, the list each grid row is matched back to by idRamal in SyncSDOPublica
    ''' and refrescaMapa.
    ''' </summary>
    Private m_oSDO As cSDO
    ''' <summary>
    ''' Stays False while FillForm adds rows and sets cells, so CellValueChanged ignores those
    ''' changes instead of syncing and running SQL for each one.
    ''' </summary>
    Private m_hasLoaded As Boolean = False
    ''' <summary>
    ''' Declared without a type, so it holds an Object. CellMouseDown sets it to True, and
    ''' RestoreSelecction clears it after one restore.
    ''' </summary>
    Private restoreSelectionOnce = False

    ''' <summary>
    ''' If cSDO reports an error, the grid stays empty and m_hasLoaded stays False, which keeps
    ''' CellValueChanged from doing anything.
    ''' </summary>
    Private Sub frmSDOPublicar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_oSDO = New cSDO(g_oGlobals, m_red)
        If m_oSDO.hasError Then
            MsgBox(m_oSDO.sErrorMsg, MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If
        ' The boxes are set by CellMouseDown and CellMouseClick alone: the grid's own toggle would come on top of theirs.
        dgridSDOPublicar.Columns.OfType(Of DataGridViewCheckBoxColumn)().ToList().ForEach(Sub(c) c.ReadOnly = True)
        FillForm()
        m_hasLoaded = True
    End Sub

    ''' <summary>
    ''' Adds one row per list entry whose hasFlagNode is set, in list order. Rows are written
    ''' through a counter that starts at 0, so the grid is expected to hold no rows when this runs.
    ''' </summary>
    Public Sub FillForm()
        Dim row As Integer


        Try
            With dgridSDOPublicar
                row = 0

                For Each oSDO As cSDO_Publica In m_oSDO.lSDO_publica.FindAll(Function(w) w.hasFlagNode)
                    .Rows.Add()
                    .Rows(row).Cells("IDRamal").Value = oSDO.idRamal
                    .Rows(row).Cells("clave_obra").Value = oSDO.clave_obra
                    .Rows(row).Cells("ramal").Value = oSDO.Ramal
                    .Rows(row).Cells("contratista").Value = oSDO.Contratista
                    .Rows(row).Cells("pki").Value = oSDO.pki
                    ' Only pkf is rounded up for display. For example, 1234.3 shows as 1235, while
                    ' pki is shown as stored.
                    .Rows(row).Cells("pkf").Value = Math.Ceiling(oSDO.pkf)
                    .Rows(row).Cells("movTerras").Value = oSDO.movterrasPPI
                    .Rows(row).Cells("tramstuberias").Value = oSDO.colocaTuberiasPPI
                    .Rows(row).Cells("hidrantes").Value = oSDO.hidrantes
                    .Rows(row).Cells("arquetas").Value = oSDO.estaciones
                    .Rows(row).Cells("terciarias").Value = oSDO.terciarias
                    .Rows(row).Cells("publicar").Value = oSDO.publicar
                    row += 1
                Next

            End With

        Catch ex As Exception
            ' Err.Description carries the same message as ex, so one failing cell stops the fill
            ' and leaves the rows added so far.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>
    ''' Resets every entry, shown in the grid or not, to its full PK range with all layers on and
    ''' publishing enabled. The terciarias flag is left as it is. It changes neither the grid nor
    ''' the database.
    ''' </summary>
    Private Sub ResetSDOPublica(aRed As Object)

        For Each oSDO As cSDO_Publica In m_oSDO.lSDO_publica
            With oSDO
                .pki = .minPK
                ' The upper bound is nudged past maxPK and then rounded to one decimal. For
                ' example, maxPK 1234.56 becomes Round(1234.57, 1) = 1234.6.
                .pkf = Math.Round(.maxPK + 0.01, 1)
                .movterrasPPI = True
                .colocaTuberiasPPI = True
                .hidrantes = True
                .estaciones = True
                .publicar = True
            End With
        Next


    End Sub

    ''' <summary>
    ''' Copies each grid row into the list entry with the same idRamal. A numeric pki is raised to
    ''' at least minPK, and a numeric pkf is lowered to at most maxPK. A non-numeric or empty value
    ''' is replaced by that bound and written back to the cell rounded up.
    ''' </summary>
    Public Sub SyncSDOPublica()
        Dim oSDO As cSDO_Publica
        Dim row As Integer

        Try
            With dgridSDOPublicar
                For row = 0 To .Rows.Count - 1
                    Dim idRamal As Integer = .Rows(row).Cells("IDRamal").Value
                    ' If no entry has this id, Find returns Nothing. The next access throws, the
                    ' Catch shows the message, and the rows after it are not synced.
                    oSDO = m_oSDO.lSDO_publica.Find(Function(w) w.idRamal = idRamal)
                    If IsNumeric(.Rows(row).Cells("pki").Value) Then
                        oSDO.pki = .Rows(row).Cells("pki").Value
                        If oSDO.pki < oSDO.minPK Then oSDO.pki = oSDO.minPK
                    Else
                        oSDO.pki = oSDO.minPK
                        dgridSDOPublicar.Rows(row).Cells("pki").Value = Math.Ceiling(oSDO.pki)
                    End If
                    If IsNumeric(.Rows(row).Cells("pkf").Value) Then
                        oSDO.pkf = .Rows(row).Cells("pkf").Value
                        If oSDO.pkf > oSDO.maxPK Then oSDO.pkf = oSDO.maxPK
                    Else
                        oSDO.pkf = oSDO.maxPK
                        dgridSDOPublicar.Rows(row).Cells("pkf").Value = Math.Ceiling(oSDO.pkf)
                    End If
                    oSDO.movterrasPPI = dgridSDOPublicar.Rows(row).Cells("movTerras").Value
                    oSDO.colocaTuberiasPPI = dgridSDOPublicar.Rows(row).Cells("tramstuberias").Value
                    oSDO.hidrantes = dgridSDOPublicar.Rows(row).Cells("hidrantes").Value
                    oSDO.estaciones = dgridSDOPublicar.Rows(row).Cells("arquetas").Value
                    oSDO.terciarias = dgridSDOPublicar.Rows(row).Cells("terciarias").Value
                    ' Stored as the strings "SI"/"NO", the same values refrescaMapa tests and
                    ' writes to the Publicar columns.
                    oSDO.publicar = If(dgridSDOPublicar.Rows(row).Cells("publicar").Value = True, "SI", "NO")
                Next
            End With
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try


    End Sub

    ''' <summary>
    ''' Disposes and clears the shared form reference, so the next use creates a fresh form, and
    ''' shows g_App again.
    ''' </summary>
    Private Sub frmSDOPublicar_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        theSDOPublicarForm.Dispose()
        theSDOPublicarForm = Nothing
        g_App.Visible = True
    End Sub

    Private Sub cmdCrearSDO_Click(sender As Object, e As EventArgs)
        MsgBox("Falta implementar")
    End Sub

    ''' <summary>
    ''' Republishes every entry in the list, including ones without a grid row. The per-ramal map
    ''' refresh is suppressed, and the view is redrawn once at the end.
    ''' </summary>
    Private Sub refrescaMapa()

        Dim oSDO As cSDO_Publica, idRamal As Integer
        For Each oSDO In m_oSDO.lSDO_publica
            idRamal = oSDO.idRamal
            refrescaMapa(idRamal, False)
        Next
        g_oGlobalsArcGis.oMxDoc.ActivatedView.Refresh()

    End Sub

    ''' <summary>
    ''' Works in two passes. First it sets Publicar = 'NO' for all of the ramal's rows in the ten
    ''' layer tables. Then, only when publicar is "SI", it sets 'SI' on the rows whose pk lies in
    ''' [pki, pkf] for each enabled layer. The reset must come first, or rows outside a narrowed
    ''' range or in a layer just switched off would keep showing.
    ''' </summary>
    Private Sub refrescaMapa(IDRamal As Integer, Optional RefreshMap As Boolean = True)

        Dim oSDO As cSDO_Publica
        ' If no entry has this id, the NO updates still run, and the exception only comes at the
        ' publicar test, which this method does not catch.
        oSDO = m_oSDO.lSDO_publica.Find(Function(w) w.idRamal = IDRamal)
        With CType(m_oSDO.oSDOFWS, IWorkspace)
            ' Invalidamos todos para este ramal (Puedes ser que lo estemos intentando publicar ahora y no nos interesa que esté dibujado).
            .ExecuteSQL("UPDATE Hidrantes_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE Estaciones_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE Tomas_lin_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE MovTerras_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE TramosTuberias_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE Ejes_ZM_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE pk_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE terciarias_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE terciariasPPIs_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)
            .ExecuteSQL("UPDATE acometidas_SDO Set Publicar ='NO' WHERE IDRamal=" & IDRamal)


            If oSDO.publicar = "SI" Then

                ' Replace turns any comma into a dot so the SQL literal uses a dot decimal. Str
                ' puts a leading space before non-negative numbers, so 12.5 is written as " 12.5".
                If oSDO.movterrasPPI Then .ExecuteSQL("UPDATE MovTerras_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                If oSDO.estaciones Then .ExecuteSQL("UPDATE estaciones_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                ' Hydrants also publish their linear taps and service connections over the same PK
                ' range.
                If oSDO.hidrantes Then
                    .ExecuteSQL("UPDATE Hidrantes_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                    .ExecuteSQL("UPDATE Tomas_lin_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                    .ExecuteSQL("UPDATE acometidas_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                End If
                If oSDO.terciarias Then
                    .ExecuteSQL("UPDATE terciarias_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                    .ExecuteSQL("UPDATE terciariasPPis_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                End If
                If oSDO.colocaTuberiasPPI Then .ExecuteSQL("UPDATE TramosTuberias_SDO Set Publicar ='SI' Where idramal=" & IDRamal & " and pk>=" & Replace(Str(oSDO.pki), ",", ".") & " And pk<=" & Replace(Str(oSDO.pkf), ",", "."))
                ' Axes and PK markers are published for the whole ramal, whatever the range and
                ' layer flags.
                .ExecuteSQL("UPDATE Ejes_ZM_SDO Set Publicar ='SI' WHERE IDRamal=" & IDRamal)
                .ExecuteSQL("UPDATE pk_SDO Set Publicar ='SI' WHERE IDRamal=" & IDRamal)

            End If
        End With

        ' Left False when called from the all-ramal loop, which redraws once after every ramal is
        ' updated.
        If RefreshMap Then g_oGlobalsArcGis.oMxDoc.ActivatedView.Refresh()

    End Sub

    ''' <summary>
    ''' Reads the current cell's column rather than e.ColumnIndex. It assumes the designer places
    ''' the six check box columns at indexes 6 to 11, from movTerras to publicar, after IDRamal,
    ''' clave_obra, ramal, contratista, pki and pkf.
    ''' </summary>
    Private Sub dgridSDOPublicar_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgridSDOPublicar.CellValueChanged

        If Not m_hasLoaded Then Exit Sub
        Dim col As Integer = dgridSDOPublicar.CurrentCell.ColumnIndex

        If col >= 6 And col <= 11 Then
            ' Checkboxes! Se gestiona en el mousedown. No se hace nada por aquí.
        Else
            ' pks. Cuando salga de pki o pkf para aqui y sincronizo 1
            If dgridSDOPublicar.SelectedCells.Count <= 1 Then
                ' Only single-cell edits are synced here. Multi-row changes go through
                ' CellMouseDown, which syncs and republishes every ramal.
                Dim idRamal As Integer = dgridSDOPublicar.CurrentRow.Cells("idRamal").Value
                SyncSDOPublica()
                refrescaMapa(idRamal)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Because the check box columns are read-only, this is where a single check box is toggled.
    ''' The grid is then synced and only the clicked row's ramal is republished.
    ''' </summary>
    Private Sub dgridSDOPublicar_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgridSDOPublicar.CellMouseClick

        Try
            Dim col As Integer = dgridSDOPublicar.CurrentCell.ColumnIndex

            If col >= 6 And col <= 11 Then
                ' Checkboxes! Las pongo yo a la fuerza = Voy a evitar que usen espacio, etc. para meterlas mal
                If dgridSDOPublicar.SelectedCells.Count = 1 Then
                    Dim curVal As Boolean = dgridSDOPublicar.CurrentCell.Value
                    ' The cast throws if the current cell is not a check box cell, and the Catch
                    ' below shows the message and stack.
                    Dim combo As DataGridViewCheckBoxCell = dgridSDOPublicar.CurrentCell
                    If curVal Then combo.Value = False Else combo.Value = True
                    Dim idRamal As Integer = dgridSDOPublicar.CurrentRow.Cells("idRamal").Value
                    SyncSDOPublica()
                    refrescaMapa(idRamal)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Captures the selected rows before the click changes the selection. It offers to apply one
    ''' value to all of them, then syncs, republishes every ramal and restores the selection. A
    ''' single selected row passes through to sync and republish with no prompt.
    ''' </summary>
    Private Sub dgridSDOPublicar_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgridSDOPublicar.CellMouseDown

        '
        ' CASOS:
        ' 1. Los pk y checkboxes los permito asignar a todos 
        ' 2. A las checkboxes les cambio el valor (_cellMouseClick)
        ' 3. A los pk les confirmo un valor intro. y si quiero a todas

        ' ESTABLEZCO que al CellMouseClick buguea con la selección, asi que la tomo en el CellMouseDOWN, la guardo (todas)
        '   y poebla luego restauro la selección.
        restoreSelectionOnce = True

        Dim dgrid As DataGridView = dgridSDOPublicar
        Dim selected As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In dgrid.SelectedRows
            selected.Add(row)
        Next

        Try

            ' Skips columns 0 and 1 and header clicks, whose column index is -1. For a single-row
            ' edit it still syncs and republishes every ramal.
            If e.ColumnIndex > 1 And selected.Count > 0 Then


                If UCase(dgrid.Columns(e.ColumnIndex).GetType.Name) = "DATAGRIDVIEWCHECKBOXCOLUMN" Then

                    Dim cur As Boolean
                    If e.RowIndex <> -1 Then
                        If Not (dgrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Or IsDBNull(dgrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)) Then
                            ' An empty or DBNull cell counts as unchecked. Each selected visible
                            ' row then gets the opposite of the clicked cell's value, so mixed
                            ' selections all end up with the same state.
                            If dgrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "True" Then
                                cur = True
                            Else
                                cur = False
                            End If
                        Else
                            cur = False
                        End If

                        Dim reply As MsgBoxResult
                        If selected.Count > 1 Then
                            reply = MsgBox("Aplicar a todos los registros seleccionados?", MsgBoxStyle.YesNo)
                            If reply = MsgBoxResult.Yes Then
                                For Each row As DataGridViewRow In selected
                                    If row.Visible Then row.Cells(e.ColumnIndex).Value = Not cur
                                Next
                            End If
                        End If
                    End If


                Else
                    Dim reply2 As MsgBoxResult
                    If selected.Count > 1 Then
                        reply2 = MsgBox("Desea asignar un mismo valor a todos los registros seleccionados?", MsgBoxStyle.YesNo)
                        If reply2 = MsgBoxResult.Yes Then
                            ' Cancelling the InputBox returns an empty string. That empty value is
                            ' written to every row, and SyncSDOPublica then resets it to minPK or
                            ' maxPK. For columns 2 and 3 the value only changes the grid, because
                            ' SyncSDOPublica reads neither back.
                            Dim val As String = InputBox("Introduzca Valor.", "SIGOPRAM")
                            ' The clicked cell is already in edit with its old text, which would come back over the value.
                            dgrid.CancelEdit()
                            For Each row As DataGridViewRow In selected
                                If row.Visible Then row.Cells(e.ColumnIndex).Value = val
                            Next
                        End If
                    End If


                End If


                ' Every ramal is republished because a bulk change may have touched many rows.
                SyncSDOPublica()
                refrescaMapa()


                RestoreSelecction(selected)

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs only once per mouse-down, guarded by the flag. It reselects the saved rows and leaves
    ''' the grid with no current cell.
    ''' </summary>
    Private Sub RestoreSelecction(selected As List(Of DataGridViewRow))
        If restoreSelectionOnce = False Then Exit Sub
        dgridSDOPublicar.ClearSelection()
        For Each row In selected
            row.Selected = True
        Next
        dgridSDOPublicar.CurrentCell = Nothing
        restoreSelectionOnce = False
    End Sub

    Private Sub dgridSDOPublicar_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgridSDOPublicar.CellContentClick


    End Sub

    ''' <summary>
    ''' When the current cell is a check box, its edit is committed at once, so the new value lands
    ''' in the cell without waiting for the cell to lose focus.
    ''' </summary>
    Private Sub dgridSDOPublicar_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgridSDOPublicar.CurrentCellDirtyStateChanged
        If TypeOf dgridSDOPublicar.CurrentCell Is DataGridViewCheckBoxCell Then
            dgridSDOPublicar.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

End Class
