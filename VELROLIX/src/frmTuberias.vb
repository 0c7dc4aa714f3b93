' Shows the rows of the TAB_Tuberias geodatabase table in an editable grid, filters them with
' three checklists (material, DN, PN) and writes the whole grid back to the table. On load,
' FillTuberiasForm reads the table through a cursor into a DataTable of text columns and binds it
' to the grid. ConfigDatagrid then restyles the generated columns and swaps Utilisar for a
' checkbox column, and the checklists are filled with every distinct value ticked. The filter
' handler hides rows whose values are unticked and only runs once m_formHasLoaded is set. Button1
' deletes and recreates every table row inside one transaction, and Button2 reloads the grid and
' reapplies the filter.
Imports ESRI.ArcGIS.Geodatabase

Public Class frmTuberias
    ''' <summary>
    ''' Where clause passed to the table cursor both on first load and on every Button2 reload.
    ''' </summary>
    Dim strwhereclause As String = ""
    ''' <summary>
    ''' Set to True only after the first FillTuberiasForm completes and reset on close; the shared
    ''' filter handler does nothing while it is False.
    ''' </summary>
    Private m_formHasLoaded As Boolean = False
    ''' <summary>
    ''' Must run after DataSource is set, because it looks up the columns AutoGenerateColumns built
    ''' from the DataTable by their names and restyles them in place.
    ''' </summary>
    Private Sub ConfigDatagrid()


        '// ****************************************************
        '// Apariencia Gridview
        '// ****************************************************
        Dim CellStyleAlternating As New DataGridViewCellStyle
        Dim CellStyleHeader As New DataGridViewCellStyle
        Dim CellStyleRows As New DataGridViewCellStyle
        Dim CellStyleColumns As New DataGridViewCellStyle
        Dim CellStyleTopRow As New DataGridViewCellStyle

        Dim index As Integer

        With Me.DataGridView1
            .AllowUserToOrderColumns = True
            .AllowUserToResizeRows = False
            ' Every other row gets a pale yellow background.
            CellStyleAlternating.BackColor = Color.FromArgb(255, 255, 192)
            .AlternatingRowsDefaultCellStyle = CellStyleAlternating
            .Anchor = (AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right)
            CellStyleHeader.Alignment = DataGridViewContentAlignment.MiddleCenter
            CellStyleHeader.BackColor = SystemColors.Control
            CellStyleHeader.Font = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            CellStyleHeader.ForeColor = SystemColors.WindowText
            CellStyleHeader.SelectionBackColor = SystemColors.Highlight
            CellStyleHeader.SelectionForeColor = SystemColors.HighlightText
            CellStyleHeader.WrapMode = DataGridViewTriState.True
            .ColumnHeadersDefaultCellStyle = CellStyleHeader

            ' The fixed 50-pixel header, together with the header WrapMode set above, lets long
            ' headers such as "Rugosidad Absoluta (m)" wrap onto a second line instead of being
            ' cut.
            .ColumnHeadersHeight = 50
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            CellStyleRows.Alignment = DataGridViewContentAlignment.MiddleCenter
            CellStyleRows.BackColor = SystemColors.Window
            CellStyleRows.Font = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            CellStyleRows.ForeColor = SystemColors.ControlText
            CellStyleRows.SelectionBackColor = SystemColors.Highlight
            CellStyleRows.SelectionForeColor = SystemColors.HighlightText
            CellStyleRows.WrapMode = DataGridViewTriState.[False]
            .DefaultCellStyle = CellStyleRows

            .Location = New Point(133, 12)
            .Name = "DataGridView1"
            CellStyleColumns.Alignment = DataGridViewContentAlignment.MiddleCenter
            CellStyleColumns.BackColor = SystemColors.Control
            CellStyleColumns.Font = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            CellStyleColumns.ForeColor = SystemColors.WindowText
            CellStyleColumns.SelectionBackColor = SystemColors.Highlight
            CellStyleColumns.SelectionForeColor = SystemColors.HighlightText
            CellStyleColumns.WrapMode = DataGridViewTriState.[True]
            .RowHeadersDefaultCellStyle = CellStyleColumns
            .RowHeadersWidth = 30
            CellStyleTopRow.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowsDefaultCellStyle = CellStyleTopRow
            .Size = New Size(1058, 670)
            .TabIndex = 3


            ' Referencia is frozen and read-only because CellEndEdit rebuilds it from DN, PN and
            ' Material.
            With .Columns("Referencia")
                .Frozen = True
                .HeaderText = "Referencia"
                .Name = "Referencia"
                .ReadOnly = True
                .Width = 85
            End With

            ' OBJECTID is kept but hidden; Button1 never writes it back, because each saved row
            ' gets a new OID from CreateRow.
            With .Columns("OBJECTID")
                .HeaderText = "Column1"
                .Name = "OBJECTID"
                .Visible = False
                .Width = 73
            End With

            ' Dext is hidden but still saved: Button1 copies its cell value into every new row.
            With .Columns("Dext")
                .Visible = False
            End With

            With .Columns("Material")
                .HeaderText = "Material"
                .Name = "Material"
                .Width = 86
            End With

            With .Columns("DN")
                .HeaderText = "DN"
                .Name = "DN"
                .Width = 85
            End With

            With .Columns("PN")
                .HeaderText = "PN"
                .Name = "PN"
                .Width = 86
            End With

            ' The column was generated as "Dint"; it is looked up as spelt (Mono matches column
            ' names with case).
            With .Columns("Dint")
                .HeaderText = "DInt"
                .Name = "Dint"
                .Width = 85
            End With

            With .Columns("Rugosidad")
                ' Null cells in this column show as empty.
                Dim CellS As New DataGridViewCellStyle
                CellS.Format = "N6"
                CellS.NullValue = Nothing
                .DefaultCellStyle = CellS

                .HeaderText = "Rugosidad Absoluta (m)"
                .Name = "Rugosidad"
                .ToolTipText = "Rugosidad absoluta para calculo del factor de fricción segun Darcy Weisbach"
                .Width = 86
            End With


            With .Columns("Coste")
                Dim CellS As New DataGridViewCellStyle
                CellS.Format = "C2"
                CellS.NullValue = Nothing
                .DefaultCellStyle = CellS

                .HeaderText = "Coste (€)"
                .Name = "Coste"
                .Width = 85
            End With

            With .Columns("Espesor")
                .HeaderText = "Espessor (m)"
                .Name = "Espesor"
                .Width = 86
            End With

            With .Columns("PTrabajo")
                .HeaderText = "Pres. Trabajo (m)"
                .Name = "PTrabajo"
                .Width = 85
            End With

            With .Columns("PMaxima")
                .HeaderText = "Pres. Maxima (m)"
                .Name = "PMaxima"
                .Width = 86
            End With

            With .Columns("Peso")
                .HeaderText = "Peso (kg)"
                .Name = "Peso"
                .Width = 85
            End With

            With .Columns("Utilisar")
                .HeaderText = "Utilizar"
                .Name = "Utilisar"
                .Resizable = DataGridViewTriState.[True]
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 86
                index = .Index
            End With
            ' The generated Utilisar column shows the Boolean as text, so it is removed and
            ' replaced by a checkbox column bound to the same field through DataPropertyName.
            .Columns.RemoveAt(index)
            '// Las creamos como checkbox
            Dim CheckColumnUtilisar As New DataGridViewCheckBoxColumn()
            CheckColumnUtilisar.Name = "Utilisar"
            CheckColumnUtilisar.HeaderText = "Utilizar"
            CheckColumnUtilisar.DataPropertyName = "Utilisar"
            ' Add appends, so Utilisar ends up as the grid's last column.
            .Columns.Add(CheckColumnUtilisar)

        End With

    End Sub

    ''' <summary>
    ''' Clears the module-level theTuberiasForm reference to this form and the loaded flag, so the
    ''' filter handler stays idle until the next load.
    ''' </summary>
    Private Sub frmTuberias_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        theTuberiasForm = Nothing
        Me.m_formHasLoaded = False
    End Sub
    
    ''' <summary>
    ''' Reads every row the cursor returns into a new DataTable and collects the distinct DN and PN
    ''' values as Integers and the distinct materials as strings. It binds the table, configures the
    ''' grid and, when refreshFiltros is True, rebuilds the checklists from those lists. For
    ''' example, DN values 110, 90, 110 give the list {110, 90}, which sorts to {90, 110}.
    ''' </summary>
    Private Sub FillTuberiasForm(ByVal strWhereClause As String, refreshFiltros As Boolean)
        Dim ilist As New ArrayList
        Dim listMAT As New ArrayList
        Dim listPN As New ArrayList
        Dim i As Integer


        ' Columns.Add(name) creates String columns. Every value but the Utilisar boolean, which the
        ' checkbox column shows (Mono's shows text "True" unticked), is held as text, also the
        ' rounded numbers.
        Dim dgtable As New DataTable

        dgtable.Columns.Add("Referencia")
        dgtable.Columns.Add("OBJECTID")
        dgtable.Columns.Add("Material")
        dgtable.Columns.Add("DN")
        dgtable.Columns.Add("PN")
        dgtable.Columns.Add("Dint")
        dgtable.Columns.Add("Dext")
        dgtable.Columns.Add("Rugosidad")
        dgtable.Columns.Add("Coste")
        dgtable.Columns.Add("Espesor")
        dgtable.Columns.Add("PTrabajo")
        dgtable.Columns.Add("PMaxima")
        dgtable.Columns.Add("Peso")
        dgtable.Columns.Add("Utilisar", GetType(Boolean))


        Dim pCur As ICursor
        Dim pFeat As IRow
        'sin orden e igual por defecto es por la columna OBJECTID en ESTE caso
        pCur = getTabCursorFromGeodatabase(g_GeoPath, "TAB_Tuberias", strWhereClause, False, "", "", "")
        ' Only the reading loop is guarded: on failure the COM cursor is released and the
        ' exception is rethrown. On success it is released further down, after binding.
        Try
        pFeat = pCur.NextRow



        i = 0
        Me.DataGridView1.AutoGenerateColumns = True

        Dim datarowData As DataRow

        Dim vDN As String
        Dim vPN As String
        Dim vMAT As String

        While Not pFeat Is Nothing

            datarowData = dgtable.NewRow()
            ' DataTable column lookup falls back to a case-insensitive match, so "ObjectID" fills
            ' the OBJECTID column.
            datarowData("ObjectID") = pFeat.Value(pFeat.Fields.FindField("ObjectID"))

            vDN = pFeat.Value(pFeat.Fields.FindField("DN"))
            datarowData("DN") = vDN
            ' ArrayList.Contains compares with Equals, so the Integer conversion is what makes DN
            ' values deduplicate; for example, 110 is added only once however many rows carry it.
            If Not ilist.Contains(CInt(vDN)) Then
                ilist.Add((CInt(vDN)))
            End If
            ' Rounded before being stored as text; for example, 0.102366 becomes 0.1024.
            datarowData("Dint") = System.Math.Round(pFeat.Value(pFeat.Fields.FindField("Dint")), 4)
            datarowData("Dext") = pFeat.Value(pFeat.Fields.FindField("Dext"))
            ' Rugosidad is kept to 5 decimals.
            datarowData("Rugosidad") = System.Math.Round(pFeat.Value(pFeat.Fields.FindField("Rugosidad")), 5)
            datarowData("Espesor") = pFeat.Value(pFeat.Fields.FindField("Espesor"))
            datarowData("PTrabajo") = pFeat.Value(pFeat.Fields.FindField("PTrabajo"))
            datarowData("PMaxima") = pFeat.Value(pFeat.Fields.FindField("PMaxima"))
            ' Coste is rounded to cents; for example, 12.3456 becomes 12.35.
            datarowData("Coste") = System.Math.Round(pFeat.Value(pFeat.Fields.FindField("Coste")), 2)
            datarowData("Peso") = pFeat.Value(pFeat.Fields.FindField("Peso"))
            datarowData("Referencia") = pFeat.Value(pFeat.Fields.FindField("Referencia"))

            vPN = pFeat.Value(pFeat.Fields.FindField("PN"))
            datarowData("PN") = vPN
            If Not listPN.Contains(CInt(vPN)) Then
                listPN.Add((CInt(vPN)))
            End If

            vMAT = pFeat.Value(pFeat.Fields.FindField("Material"))
            datarowData("Material") = vMAT
            ' Materials are deduplicated as strings and keep the order in which they first appear;
            ' only DN and PN are sorted below.
            If Not listMAT.Contains(vMAT) Then
                listMAT.Add((vMAT))
            End If

            ' A stored 1 becomes True; any other stored value becomes False.
            datarowData("Utilisar") = (pFeat.Value(pFeat.Fields.FindField("Utilisar")) = 1)
            dgtable.Rows.Add(datarowData)

            pFeat = pCur.NextRow()
            i = i + 1

        End While
        Catch
            If System.Runtime.InteropServices.Marshal.IsComObject(pCur) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCur)
            Throw
        End Try
        '// Asignamos el datatable que tiene los datos a un datasource
        DataGridView1.DataSource = dgtable

        '// Configuramos el datagridview, el método viene definido a parte
        ConfigDatagrid()
        ' Releases the cursor on the success path, once the rows are bound.
        If System.Runtime.InteropServices.Marshal.IsComObject(pCur) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCur)

        'Ahora actualizao los checklistbox a partir del codigo de las listas que tenemos
        ilist.Sort()
        ' Sorted as Integers, so PN 6, 10, 16 lists in that order rather than in string order.
        listPN.Sort()

        ' Button2 passes False, so the checklist items and their ticks survive a reload and the
        ' filter can be reapplied.
        If refreshFiltros = True Then
            With Me.chkDN
                .Items.Clear()
                ' Each value is converted to String by the loop variable and back to Integer for
                ' the item. Every item starts ticked, so no row is hidden until the user unticks
                ' one.
                For Each vValue As String In ilist
                    .Items.Add(CInt(vValue), True)
                Next
            End With
            With Me.chkPN
                .Items.Clear()
                For Each vValue As String In listPN
                    .Items.Add(CInt(vValue), True)
                Next
            End With
            With Me.chkMat
                .Items.Clear()
                For Each vValue As String In listMAT
                    ' Materials appear in the order they were first read.
                    .Items.Add(vValue, True)
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' Does the first fill with checklist rebuild, then enables the filter handler.
    ''' </summary>
    Private Sub frmDNTomas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        FillTuberiasForm(strwhereclause, True)
        Me.m_formHasLoaded = True
    End Sub

    ''' <summary>
    ''' Replaces the entire table content with the grid's rows in a single transaction: delete
    ''' everything, recreate one row per grid row, renumber ORDEN and commit. Any exception aborts
    ''' the transaction and reports i, the grid row index reached.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pTrans As ESRI.ArcGIS.Geodatabase.ITransactions
        Dim i As Integer

        Try
            ' The workspace is used through its ITransactions interface so the delete, inserts and
            ' update commit or abort together.
            pTrans = g_workspace
            pTrans.StartTransaction()

            OpenGeoCon(g_GeoPath)

            ' SDE workspaces get the standard DELETE syntax; the other workspace types get the
            ' DELETE * form.
            If g_strWSType = "SDE" Then
                g_workspace.ExecuteSQL("DELETE FROM TAB_TUBERIAS")
            Else
                g_workspace.ExecuteSQL("DELETE * FROM TAB_TUBERIAS")
            End If

            Dim pfeature As IRow
            Dim ptable As ESRI.ArcGIS.Geodatabase.ITable

            ptable = GetTableFromGeoDataBase(g_GeoPath, "TAB_TUBERIAS")

            Dim CodMin As Int32
            CodMin = -1

            With DataGridView1
                ' RowCount - 2 leaves out the last grid row, the new-row placeholder; for example,
                ' 10 data rows plus the placeholder give RowCount 11 and a loop over 0 to 9. Rows
                ' hidden by the filters are saved too, since visibility is not checked.
                For i = 0 To DataGridView1.RowCount - 2
                    ' A row with no value at all is a new row left untouched, which Mono's grid keeps when Tab or Enter
                    ' leaves the last row (.NET drops it): it is no pipe.
                    If .Rows(i).Cells.Cast(Of DataGridViewCell)().All(Function(c) Convert.ToString(c.Value) = "") Then Continue For

                    ' Each grid row becomes a brand-new table row with its own OID.
                    pfeature = ptable.CreateRow

                    ' CodMin remembers the OID of the first row created, for the ORDEN renumbering
                    ' after the loop.
                    If CodMin = -1 Then
                        CodMin = pfeature.OID
                    End If

                    ' Grid cells hold text; each value is written into the field of the same name.
                    pfeature.Value(pfeature.Fields.FindField("DN")) = DataGridView1.Rows(i).Cells("DN").Value
                    pfeature.Value(pfeature.Fields.FindField("Dext")) = DataGridView1.Rows(i).Cells("Dext").Value
                    pfeature.Value(pfeature.Fields.FindField("Dint")) = DataGridView1.Rows(i).Cells("Dint").Value
                    pfeature.Value(pfeature.Fields.FindField("Rugosidad")) = DataGridView1.Rows(i).Cells("Rugosidad").Value
                    pfeature.Value(pfeature.Fields.FindField("Espesor")) = DataGridView1.Rows(i).Cells("Espesor").Value
                    pfeature.Value(pfeature.Fields.FindField("PTrabajo")) = DataGridView1.Rows(i).Cells("PTrabajo").Value
                    pfeature.Value(pfeature.Fields.FindField("PMaxima")) = DataGridView1.Rows(i).Cells("PMaxima").Value
                    pfeature.Value(pfeature.Fields.FindField("Coste")) = DataGridView1.Rows(i).Cells("Coste").Value
                    pfeature.Value(pfeature.Fields.FindField("Peso")) = DataGridView1.Rows(i).Cells("Peso").Value
                    pfeature.Value(pfeature.Fields.FindField("Referencia")) = DataGridView1.Rows(i).Cells("Referencia").Value
                    pfeature.Value(pfeature.Fields.FindField("PN")) = DataGridView1.Rows(i).Cells("PN").Value
                    pfeature.Value(pfeature.Fields.FindField("Material")) = DataGridView1.Rows(i).Cells("Material").Value

                    ' The grid's Utilisar values are True or False (compared with "True" as a
                    ' Boolean). Only True stores 1. Nothing, DBNull and anything else store 0.
                    If DataGridView1.Rows(i).Cells("Utilisar").Value Is Nothing Or IsDBNull(DataGridView1.Rows(i).Cells("Utilisar").Value) Then
                        pfeature.Value(pfeature.Fields.FindField("Utilisar")) = 0
                    ElseIf (DataGridView1.Rows(i).Cells("Utilisar").Value = "True") Then
                        pfeature.Value(pfeature.Fields.FindField("Utilisar")) = 1
                    Else
                        pfeature.Value(pfeature.Fields.FindField("Utilisar")) = 0
                    End If

                    ' Writes the row, still inside the open transaction.
                    pfeature.Store()

                Next i

            End With

            ' Añadido Debido a que no esta ordenado por el OBJECTID en la BDD a Borrar
            If g_strWSType = "SDE" Then
                ' ORDEN = OBJECTID - (CodMin - 1), so the first saved row gets ORDEN 1; for
                ' example, CodMin 57 gives ORDEN = OBJECTID - 56, and OIDs 57, 58, 59 get 1, 2, 3.
                ' When nothing was saved, CodMin stays -1 and the table is empty.
                g_workspace.ExecuteSQL("UPDATE TAB_TUBERIAS SET ORDEN=OBJECTID-" & CStr(CodMin - 1))
            Else
                g_workspace.ExecuteSQL("UPDATE TAB_TUBERIAS SET ORDEN=OBJECTID-" & CStr(CodMin - 1))
            End If

            ' Only here do the delete, inserts and update become permanent together.
            pTrans.CommitTransaction()

        Catch ex As Exception

            ' Rolls back the delete as well, so the table keeps its previous content.
            pTrans.AbortTransaction()
            ' i is the grid row index the loop had reached when the error happened.
            MsgBox(Err.Description.ToString & "Linea " & i, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Reloads the grid from the database, discarding unsaved edits but keeping the checklist
        ' ticks. The columns go first, with them every row: Mono's grid keeps a last row that is not its
        ' placeholder (left there by Tab or Return) through a new source, with the cells of the Utilisar column alone.
        DataGridView1.Columns.Clear()
        FillTuberiasForm(strwhereclause, False)
        ' After the reload every row is visible again; calling the filter handler re-hides rows
        ' according to the kept checklist ticks.
        chkMat_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub DataGridView1_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit


    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Runs after every cell edit: it rebuilds Referencia when DN, PN or Material changed, then
    ''' commits the edit to the bound row.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit


        ' Metodo por el cual la referencia se lo construimos nosotros a partir de DN CLASE y MATERIAL
        If UCase(DataGridView1.Columns(Me.DataGridView1.CurrentCell.ColumnIndex).Name) = "DN" Or UCase(DataGridView1.Columns(Me.DataGridView1.CurrentCell.ColumnIndex).Name) = "PN" Or UCase(DataGridView1.Columns(Me.DataGridView1.CurrentCell.ColumnIndex).Name) = "MATERIAL" Then
            Dim vDN As String
            Dim vPN As String
            Dim vMAT As String
            Dim vREF As String

            ' Appending "" turns a Nothing or DBNull cell into an empty string, so a half-filled
            ' row still gets a Referencia.
            vDN = DataGridView1.CurrentRow.Cells("DN").Value & ""
            vPN = DataGridView1.CurrentRow.Cells("PN").Value & ""
            vMAT = DataGridView1.CurrentRow.Cells("MATERIAL").Value & ""

            ' For example, DN 110, Material PVC and PN 10 give "110_(PVC-10)".
            vREF = vDN & "_(" & vMAT & "-" & vPN & ")"

            DataGridView1.CurrentRow.Cells("REFERENCIA").Value = vREF
        End If

        ' Mono's grid drops the pending edit of a row when Tab or Enter leaves it for the new row: each cell edit
        ' goes into its row at once (.NET commits it when the row is left).
        BindingContext(DataGridView1.DataSource).EndCurrentEdit()

    End Sub

    Private Sub DataGridView1_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles DataGridView1.DataBindingComplete
        ' Runs after every rebind, including each Button2 reload.
        EndGridNewRowMode(DataGridView1)
    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridView1.MouseDown
        ' Every mouse press on the grid is handed to the shared helper together with the click
        ' position.
        AddGridNewRowOnClick(DataGridView1, e)
    End Sub

    Private Sub DataGridView1_RowEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.RowEnter
        ' Mono's grid, entering its new row, first moves to the row above it; a row the filters hide there left it on the
        ' new row it removes (ArgumentOutOfRange, the host ended): that row is shown for the move and hidden again after.
        If e.RowIndex > 0 AndAlso e.RowIndex = DataGridView1.NewRowIndex AndAlso Not DataGridView1.Rows(e.RowIndex - 1).Visible Then
            Dim oFila As DataGridViewRow = DataGridView1.Rows(e.RowIndex - 1)
            oFila.Visible = True
            ' BeginInvoke defers re-hiding until the current event has finished, so the row is
            ' visible only while the move into the new row happens.
            BeginInvoke(New Action(Sub() oFila.Visible = False))
        End If
    End Sub

    Private Sub cbxMat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Shared by the three checklists and by column header clicks. It collects the unticked values
    ''' of each checklist and hides every row whose Material, PN or DN is among them; every other
    ''' row is made visible.
    ''' </summary>
    Private Sub chkMat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMat.SelectedIndexChanged, chkDN.SelectedIndexChanged, chkPN.SelectedIndexChanged, DataGridView1.ColumnHeaderMouseClick
        If m_formHasLoaded = True Then

            Try
                Dim listDN As New ArrayList
                Dim listPN As New ArrayList
                Dim listMAT As New ArrayList

                Dim j As Integer

                Dim selectedItems As ListBox.SelectedObjectCollection = Nothing
                selectedItems = chkMat.SelectedItems

                Dim value As String

                ' Only unticked items are collected: these are the values to hide.
                For j = 0 To chkMat.Items.Count - 1
                    If Not chkMat.GetItemChecked(j) Then
                        value = chkMat.Items(j)
                        listMAT.Add(value)
                    End If
                Next j

                ' Aquellas lineas que contengan un DN que no de seleccionado se meten en la lista
                For j = 0 To chkDN.Items.Count - 1
                    If Not chkDN.GetItemChecked(j) Then
                        ' Assigning the Integer item to a String gives text, which matches the
                        ' text cells of the grid; for example, unticking 110 gives "110", which
                        ' matches a DN cell holding "110".
                        value = chkDN.Items(j)
                        listDN.Add(value)
                    End If
                Next j
                'Igual con las Presiones

                For j = 0 To chkPN.Items.Count - 1
                    If Not chkPN.GetItemChecked(j) Then
                        value = chkPN.Items(j)
                        listPN.Add(value)
                    End If
                Next

                With DataGridView1
                    ' Rows.Count includes the new row; its cells are empty, match no list and
                    ' leave it visible.
                    For j = 0 To DataGridView1.Rows.Count - 1
                        ' One unticked attribute is enough to hide a row, since the three tests
                        ' are joined with Or.
                        If listMAT.Contains(.Rows(j).Cells("Material").Value) Or listPN.Contains(.Rows(j).Cells("PN").Value) Or listDN.Contains(.Rows(j).Cells("DN").Value) Then
                            ' The row holding the current cell cannot be hidden, so the current
                            ' cell is cleared first; nor can the row at the currency manager's position,
                            ' which that leaves in place: it goes to another visible row.
                            .CurrentCell = Nothing
                            ' Moves the binding position to the first other visible, non-new row.
                            ' When no such row exists, First raises an exception that the Catch
                            ' below shows.
                            If BindingContext(.DataSource).Position = j Then BindingContext(.DataSource).Position = .Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Visible AndAlso Not r.IsNewRow AndAlso r.Index <> j).Index
                            .Rows(j).Visible = False

                        Else
                            .Rows(j).Visible = True
                        End If
                    Next j
                End With

            Catch ex As Exception
                ' Any failure in the filtering loop is only reported, which can leave visibility
                ' partly updated.
                MsgBox(ex.Message)

            End Try
        End If

    End Sub

    Private Sub DataGridView1_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        ' He dejado de gestionar el click aqui, ya que lo hace en el evento mouseDWON el multiple select
    End Sub

    ''' <summary>
    ''' With several rows selected, a click on a Utilisar checkbox can apply the opposite of the
    ''' clicked cell's current value to every selected visible row, after the user confirms.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown

        Try
            Dim Resp As New MsgBoxResult
            ' Column 0 is never Utilisar, which ConfigDatagrid appends last.
            If e.ColumnIndex > 0 Then
                ' Actuo sobre la columna de utilizar
                If UCase(DataGridView1.Columns(e.ColumnIndex).Name) = "UTILISAR" Then
                    ' Row index -1 is the column header.
                    If Not e.RowIndex = -1 Then  ' si es el Header me salgo
                        Dim vvalue As Boolean

                        ' The value is read on mouse down, before the click toggles the checkbox,
                        ' so vvalue is the clicked cell's old state.
                        If ((DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing) Or (IsDBNull(DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))) Then
                            vvalue = False
                        ElseIf (DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "True") Then
                            vvalue = True
                        Else
                            vvalue = False
                        End If
                        ' en la columna Utilizar cuando hay rows seleccionados
                        ' si Mas de un row esta selccionado ->ponemos en todas las filas seleccionadas el contrario al que acabo de hacerle click
                        If DataGridView1.SelectedRows.Count > 1 Then
                            Resp = MsgBox("Aplicar a todos los registros seleccionados?", MsgBoxStyle.YesNo)
                            If Resp = MsgBoxResult.Yes Then
                                Dim v As Integer
                                For v = 0 To DataGridView1.SelectedRows.Count - 1
                                    If DataGridView1.SelectedRows(v).Visible() Then
                                        ' For example, clicking an unticked cell with three rows
                                        ' selected sets every visible selected row to True,
                                        ' matching what the clicked box will become. Selected rows
                                        ' hidden by the filters are left as they are.
                                        DataGridView1.SelectedRows(v).Cells("UTILISAR").Value = Not (vvalue)
                                    End If

                                Next
                            End If
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            ' Errors are only shown, so a partly applied multi-row change stays in the grid.
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub DataGridView1_CellMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseUp

    End Sub

    Private Sub DataGridView1_CellParsing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles DataGridView1.CellParsing


    End Sub

    Private Sub DataGridView1_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged

    End Sub
End Class
