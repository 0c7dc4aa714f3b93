Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The catalogue jobs (J48 drains, J49 drippers, J50 air valves, J51 pipes) from the host start on a sample project:
''' the command opens its form, the grid is edited (once with a mistyped number the save rejects) and saved.
''' </summary>
Public Class CatalogueJobsTests

    ''' <summary>A mouse down on the column's cell of the grid's new row, then Tab, as the user does.</summary>
    Private Sub ClickNewRowThenTab(g As DataGridView, col As String)
        Dim rc = g.GetCellDisplayRectangle(g.Columns(col).Index, g.NewRowIndex, False)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New MouseEventArgs(MouseButtons.Left, 1, rc.X + 2, rc.Y + 2, 0)})
        GetType(Control).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {Keys.Tab})
    End Sub

    ''' <summary>Adds a row to a grid (unbound: a new grid row; bound: a new row of its DataTable) with the given cells.</summary>
    Private Sub AddRow(g As DataGridView, ParamArray cells() As Object)
        If TypeOf g.DataSource Is DataTable Then
            Dim r = CType(g.DataSource, DataTable).NewRow()
            For i = 0 To cells.Length - 1 Step 2 : r(CStr(cells(i))) = cells(i + 1) : Next
            CType(g.DataSource, DataTable).Rows.Add(r)
        Else
            Dim n = g.Rows.Add()
            For i = 0 To cells.Length - 1 Step 2 : g.Rows(n).Cells(CStr(cells(i))).Value = cells(i + 1) : Next
        End If
    End Sub

    <Fact>
    Public Sub J48_drains_catalogue_is_saved_as_chained_ranges_and_cancel_reloads_it()
        Dim oHost = New TestHost("INSERT INTO Tab_Desagues (ID, DN, Tub_DintMax, Tub_DintMin) VALUES (1, 80, 200, 0);")
        Using oDlg As New Dialogs()
            Try
                oHost.Command("VELROLIX.cmdTab_Desagues").OnClick()
                Dim g = theTab_DesaguesForm.DataGridView1
                Assert.Equal(80.0, CDbl(g.Rows(0).Cells("DN").Value))
                AddRow(g, "DN", "100", "Tub_DintMax", "3OO")
                ' A diameter typed with letters stops the save: the message is shown and the table stays as it was.
                TestHost.Pulsa(theTab_DesaguesForm, "cmdGuardar")
                Assert.NotEmpty(oDlg.Seen)
                Assert.Equal(1L, CLng(oHost.Scalar("SELECT COUNT(*) FROM Tab_Desagues")))
                g.Rows(1).Cells("Tub_DintMax").Value = "312.5"
                AddRow(g, "DN", "50", "Tub_DintMax", "100")
                TestHost.Pulsa(theTab_DesaguesForm, "cmdGuardar")
                ' Ranges 0-100 (DN 50), 100-200 (DN 80), 200-312.5 (DN 100): a typed period reads as the decimal comma.
                Assert.Equal(3L, CLng(oHost.Scalar("SELECT COUNT(*) FROM Tab_Desagues")))
                Assert.Equal("200.0-312.5", CStr(oHost.Scalar("SELECT Tub_DintMin || '-' || Tub_DintMax FROM Tab_Desagues WHERE DN=100")))
                Assert.Equal(0.0, CDbl(oHost.Scalar("SELECT Tub_DintMin FROM Tab_Desagues WHERE DN=50")))
                g.Rows(0).Cells("DN").Value = "999"
                TestHost.Pulsa(theTab_DesaguesForm, "cmdCancelar")
                Assert.Equal(3, g.RowCount - 1)
                Assert.Equal(50.0, CDbl(g.Rows(0).Cells("DN").Value))
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J48_drains_catalogue_keeps_a_typed_decimal_point_under_a_point_decimal_culture()
        Dim oCultura = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Dim oHost = New TestHost()
        Using oDlg As New Dialogs()
            Try
                oHost.Command("VELROLIX.cmdTab_Desagues").OnClick()
                AddRow(theTab_DesaguesForm.DataGridView1, "DN", "50", "Tub_DintMax", "52.4")
                TestHost.Pulsa(theTab_DesaguesForm, "cmdGuardar")
                Assert.Equal(52.4, CDbl(oHost.Scalar("SELECT Tub_DintMax FROM Tab_Desagues WHERE DN=50")))
            Finally
                TestHost.CerrarFormularios()
                Threading.Thread.CurrentThread.CurrentCulture = oCultura
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J49_drippers_catalogue_gives_new_rows_the_next_ids_and_stores_metres()
        Dim oHost = New TestHost("INSERT INTO TAB_Goteros (OBJECTID, ID, Fabricante, Modelo, QnLH, Material, Dint, Ks, DN, PN, PMin, PMax, Rugosidad, C_HW) VALUES " &
                            "(5, 3, 'F', 'M1', 2, 'PE', 0.016, 1, '16', '10', 5, 40, 0.00001, 140);")
        Using oDlg As New Dialogs()
            Try
                oHost.Command("VELROLIX.cmdTab_Goteros").OnClick()
                Dim g = theTab_GoterosForm.DataGridView1
                Assert.Equal("16", CStr(g.Rows(0).Cells("Dinterior").Value))
                ' A value typed into the last cell of the last row, which Tab then leaves (Mono's grid keeps an empty new
                ' row there): the value is saved, the empty row is not.
                g.CurrentCell = g.Rows(0).Cells("C_HW")
                g.BeginEdit(True)
                g.EditingControl.Text = "145"
                GetType(Control).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {Keys.Tab})
                TestHost.Pulsa(theTab_GoterosForm, "cmdGuardar")
                Assert.Equal(145L, CLng(oHost.Scalar("SELECT C_HW FROM TAB_Goteros")))
                ' Cancelar there (the current cell on the new row) shows the stored dripper again, and the saves below keep it.
                TestHost.Pulsa(theTab_GoterosForm, "cmdCancelar")
                Assert.Equal("M1", CStr(g.Rows(0).Cells("Modelo").Value))
                Dim lCells() As Object = {"Modelo", "M2", "Qn", "2.2", "Dinterior", "20", "Fabricante", "F", "Ks", "1",
                                          "DN", "20", "PN", "10", "PMin", "5", "PMax", "40", "Rugosidad", "1", "C_HW", "150"}
                AddRow(g, lCells)
                ' A click into the new row's Qn cell, then Tab before any typing (this ended the host).
                ClickNewRowThenTab(g, "Qn")
                ' A row left without its material stops the save before anything is deleted.
                TestHost.Pulsa(theTab_GoterosForm, "cmdGuardar")
                Assert.NotEmpty(oDlg.Seen)
                Assert.Equal(1L, CLng(oHost.Scalar("SELECT COUNT(*) FROM TAB_Goteros")))
                g.Rows.Cast(Of DataGridViewRow)().Single(Function(r) "M2".Equals(r.Cells("Modelo").Value)).Cells("Material").Value = "PE"
                TestHost.Pulsa(theTab_GoterosForm, "cmdGuardar")
                Assert.Equal(2L, CLng(oHost.Scalar("SELECT COUNT(*) FROM TAB_Goteros")))
                Assert.Equal(0.016, CDbl(oHost.Scalar("SELECT Dint FROM TAB_Goteros WHERE OBJECTID=5 AND ID=3")), 6)
                Assert.Equal(2.2, CDbl(oHost.Scalar("SELECT QnLH FROM TAB_Goteros WHERE OBJECTID=6 AND ID=4 AND Modelo='M2'")))
                Assert.Equal(0.02, CDbl(oHost.Scalar("SELECT Dint FROM TAB_Goteros WHERE OBJECTID=6")), 6)
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J49_drippers_catalogue_save_keeps_the_hidden_flow_law()
        Dim oHost = New TestHost("INSERT INTO TAB_Goteros (OBJECTID, ID, Fabricante, Modelo, Autocompensante, QnLH, Material, Dint, Ks, DN, PN, PMin, PMax, C, Exp, Rugosidad, C_HW) VALUES " &
                            "(5, 3, 'F', 'M1', 0, 2, 'PE', 0.016, 1, '16', '10', 5, 40, 0.9, 0.5, 0.00001, 140);")
        Using oDlg As New Dialogs()
            Try
                oHost.Command("VELROLIX.cmdTab_Goteros").OnClick()
                TestHost.Pulsa(theTab_GoterosForm, "cmdGuardar")
                ' The hidden columns (not self-compensating, C, exponent) are written back as they were stored.
                Assert.Equal("0:0.9:0.5", CStr(oHost.Scalar("SELECT Autocompensante || ':' || C || ':' || Exp FROM TAB_Goteros WHERE OBJECTID=5")))
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J50_air_valve_catalogue_is_replaced_by_the_grid()
        Dim oHost = New TestHost("INSERT INTO TAB_VENTOSAS (OBJECTID, DVentosa, QinMin_m3h, QinMax_m3h, Tipo) VALUES (7, '1', 0, 10, 'V');")
        Using oDlg As New Dialogs()
            Try
                oHost.Command("VELROLIX.cmdTab_Ventosas").OnClick()
                Dim g = theTab_VentosasForm.DataGridView1
                Assert.Equal("1", CStr(g.Rows(0).Cells("DN").Value))
                AddRow(g, "DN", "2", "QMin", "1O", "QMax", "312.5", "Tipo", "A")
                ' A flow typed with a letter stops the save.
                TestHost.Pulsa(theTab_VentosasForm, "cmdGuardar")
                Assert.NotEmpty(oDlg.Seen)
                Assert.Equal(7L, CLng(oHost.Scalar("SELECT OBJECTID FROM TAB_VENTOSAS")))
                g.Rows(1).Cells("QMin").Value = "10"
                TestHost.Pulsa(theTab_VentosasForm, "cmdGuardar")
                ' Renumbered from 1 in grid order.
                Assert.Equal(2L, CLng(oHost.Scalar("SELECT COUNT(*) FROM TAB_VENTOSAS")))
                Assert.Equal("A", CStr(oHost.Scalar("SELECT Tipo FROM TAB_VENTOSAS WHERE OBJECTID=2 AND DVentosa='2' AND QinMin_m3h=10 AND QinMax_m3h=312.5")))
                Assert.Equal("V", CStr(oHost.Scalar("SELECT Tipo FROM TAB_VENTOSAS WHERE OBJECTID=1 AND DVentosa='1'")))
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J51_pipe_catalogue_is_rewritten_in_grid_order_filtered_rows_included()
        Dim oHost = New TestHost("INSERT INTO TAB_TUBERIAS (OBJECTID, Referencia, Material, DN, PN, Dint, Rugosidad, Coste, Espesor, PTrabajo, PMaxima, Peso, Utilisar) VALUES " &
                            "(10, '110_(PVC-10)', 'PVC', 110, 10, 100, 0, 5, 2, 100, 120, 3, 1), (11, '160_(PE-6)', 'PE', 160, 6, 150, 0, 9, 5, 60, 70, 4, 1);")
        Using oDlg As New Dialogs()
            Try
                oHost.Command("VELROLIX.cmdTuberias").OnClick()
                Dim g = theTuberiasForm.DataGridView1
                Assert.Equal("160_(PE-6)", CStr(g.Rows(1).Cells("Referencia").Value))
                ' A pipe stored in use shows its "Utilizar" box ticked (the box shows a Boolean only).
                Assert.Equal(Of Object)(True, g.Rows(1).Cells("Utilisar").Value)
                Assert.Equal(New Object() {"PE", "PVC"}, theTuberiasForm.chkMat.Items.Cast(Of Object).ToArray())
                ' A click into the new row's Material cell, then Tab before any typing (this ended the host).
                ClickNewRowThenTab(g, "Material")
                ' An edit of the last pipe left with Return, then Cancelar: the stored pipes are shown again.
                g.CurrentCell = g.Rows(1).Cells("Peso") : g.BeginEdit(True) : g.EditingControl.Text = "8"
                GetType(Control).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {Keys.Enter})
                TestHost.Pulsa(theTuberiasForm, "Button2")
                Assert.Equal({"110_(PVC-10)", "160_(PE-6)", Nothing}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Referencia").Value)))
                ' Unticking DN 110, the pipe at the grid's position, hides it; ticking it shows it again.
                theTuberiasForm.chkDN.SetItemChecked(0, False) : theTuberiasForm.chkDN.SelectedIndex = 0
                Assert.False(g.Rows(0).Visible)
                theTuberiasForm.chkDN.SetItemChecked(0, True) : theTuberiasForm.chkDN.SelectedIndex = 1
                Assert.True(g.Rows(0).Visible)
                Assert.Empty(oDlg.Seen)
                ' The filter lists the materials sorted; unticking PE hides its row, the last pipe.
                theTuberiasForm.chkMat.SetItemChecked(0, False)
                theTuberiasForm.chkMat.SelectedIndex = 0
                ' A new pipe typed cell by cell with Tab, from the last pipe shown into the new row (the hidden pipe between
                ' ended the host) and out of its row too (Mono's grid keeps an empty new row there), whose "Utilizar" cell was
                ' left empty: it is stored as not in use, the empty row not at all; the hidden pipe stays hidden.
                g.CurrentCell = g.Rows(0).Cells("Utilisar")
                For Each v In {Nothing, Nothing, "PVC", "125", "16", "110", "0", "7", "6", "160", "190", "5", Nothing}
                    If v IsNot Nothing Then g.BeginEdit(True) : g.EditingControl.Text = v
                    GetType(Control).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {Keys.Tab})
                Next
                Application.DoEvents()
                Assert.False(g.Rows(1).Visible)
                TestHost.Pulsa(theTuberiasForm, "Button1")
                ' The hidden row is saved too; ORDEN numbers the rows in grid order.
                Assert.Equal(3L, CLng(oHost.Scalar("SELECT COUNT(*) FROM TAB_TUBERIAS")))
                Assert.Equal(1L, CLng(oHost.Scalar("SELECT Utilisar FROM TAB_TUBERIAS WHERE Referencia='160_(PE-6)' AND ORDEN=2 AND Dint=150")))
                Assert.Equal(0L, CLng(oHost.Scalar("SELECT Utilisar FROM TAB_TUBERIAS WHERE Referencia='125_(PVC-16)' AND ORDEN=3 AND PMaxima=190")))
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J51_pipe_catalogue_save_keeps_the_outer_diameters()
        Dim oHost = New TestHost("INSERT INTO TAB_TUBERIAS (OBJECTID, Referencia, Material, DN, PN, Dint, Dext, Rugosidad, Coste, Espesor, PTrabajo, PMaxima, Peso, Utilisar) VALUES " &
                            "(10, '110_(PVC-10)', 'PVC', 110, 10, 100, 110.5, 0, 5, 2, 100, 120, 3, 1);")
        Using oDlg As New Dialogs()
            Try
                oHost.Command("VELROLIX.cmdTuberias").OnClick()
                TestHost.Pulsa(theTuberiasForm, "Button1")
                ' The outer diameter, not shown in the grid, is written back as it was stored.
                Assert.Equal(110.5, CDbl(oHost.Scalar("SELECT Dext FROM TAB_TUBERIAS WHERE Referencia='110_(PVC-10)'")))
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

End Class
