Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The jobs of the menu "Perfiles y Ramales", each through its command or form as the host starts them,
''' on a sample network R1:
'''   N1 RES (0,0) --A1 (branch 1)--> N2 (100,0) --A2 (branch 1)--> N3 HID (200,0)
'''                                    N2 --A3 (branch 2)--> N4 HID (100,50);  A4 N3 --> N5 (250,0) has no branch.
''' TAB_Ramals: branch 1 "Principal", branch 2 without a name.
''' </summary>
Public Class MenuJobsTests

    ''' <summary>
    ''' A1 has a middle vertex at (60,0) with Z 97, so heights along it do not fall in a straight
    ''' line from 100 to 95. N5 and A4 have a NULL IDRamal, and branch 2's row has a NULL name and
    ''' contractor.
    ''' </summary>
    Friend Const Muestra As String =
        "INSERT INTO Meta (nomRed) VALUES ('R1');" &
        "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, IDRamal, TIPUS_RED) VALUES " &
        "('POINT ZM (0 0 100 0)', 'N1', 'RES', 'R1', 0, 0, 100, 1, 'R1'), ('POINT ZM (100 0 95 0)', 'N2', 'NUS', 'R1', 100, 0, 95, 1, NULL)," &
        "('POINT ZM (200 0 90 0)', 'N3', 'HID', 'R1', 200, 0, 90, 1, NULL), ('POINT ZM (100 50 92 0)', 'N4', 'HID', 'R1', 100, 50, 92, 2, NULL)," &
        "('POINT ZM (250 0 88 0)', 'N5', 'NUS', 'R1', 250, 0, 88, NULL, NULL);" &
        "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFIN, TIPUS, RED, IDRamal) VALUES " &
        "('MULTILINESTRING ZM ((0 0 100 0, 60 0 97 0, 100 0 95 0))', 'A1', 'N1', 'N2', 'R', 'R1', 1)," &
        "('MULTILINESTRING ZM ((100 0 95 0, 200 0 90 0))', 'A2', 'N2', 'N3', 'R', 'R1', 1)," &
        "('MULTILINESTRING ZM ((100 0 95 0, 100 50 92 0))', 'A3', 'N2', 'N4', 'R', 'R1', 2)," &
        "('MULTILINESTRING ZM ((200 0 90 0, 250 0 88 0))', 'A4', 'N3', 'N5', 'R', 'R1', NULL);" &
        "INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini, contratista) VALUES ('R1', 1, 'Principal', 0, 'C1'), ('R1', 2, NULL, 0, NULL);"

    ''' <summary>The sample project opened as the host does.</summary>
    Friend Shared Function Host(Optional sql As String = Muestra, Optional mdt As String = Nothing) As TestHost
        ' Passing "" opens an empty project with no network, which the J21 tests use.
        Return New TestHost(sql, mdt)
    End Function

    ''' <summary>The grid of the branch table form opened by its command.</summary>
    Private Function AbreTablaRamales(h As TestHost) As DataGridView
        ' The grid is found by name among all nested controls of the form that the command left in
        ' theTab_RamalsForm.
        h.Command("VELROLIX.cmdTab_Ramals").OnClick()
        Return CType(theTab_RamalsForm.Controls.Find("DataGridView1", True)(0), DataGridView)
    End Function

    ''' <summary>Types a value into a cell as the user does: the cell becomes current, then its value changes.</summary>
    Private Sub Escribe(g As DataGridView, fila As Integer, col As String, v As Object)
        g.CurrentCell = g.Rows(fila).Cells(col)
        g.Rows(fila).Cells(col).Value = v
    End Sub

    Private Sub Cierra()
        ' The Nothing check lets this run in a Finally block even when the form never opened.
        If theTab_RamalsForm IsNot Nothing Then theTab_RamalsForm.Close()
    End Sub

    <Fact>
    Public Sub J01_editing_a_branch_name_rewrites_the_table_and_names_its_arcs()
        Dim h = Host()
        Using d As New Dialogs()
            Dim g = AbreTablaRamales(h)
            Try
                ' The arc without a branch (A4) gets a row of its own (-1) when the form loads.
                Assert.Equal({-1, 1, 2}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("IDRamal").Value)).ToArray())
                ' Row 2 is branch 2, the branch that has no name yet.
                Escribe(g, 2, "Ramal", "Ramal Norte")
                ' Delete on the selected row asks, and its branch row goes from the table at once.
                g.ClearSelection()
                g.Rows(0).Selected = True
                ' OnKeyDown is protected, so it is invoked through reflection to give the grid the
                ' Delete key as the keyboard would. Row 0 is the -1 row.
                GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Delete)})
                Assert.Contains(d.Seen, Function(s) s.Contains("borrará el registro"))
                ' The -1 row is gone from TAB_Ramals at once, while the form is still open, and
                ' the grid no longer lists it.
                Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM TAB_Ramals WHERE IDRamal=-1"))
                Assert.Equal({1, 2}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("IDRamal").Value)).ToArray())
            Finally
                Cierra()
            End Try
        End Using
        ' The new name reaches TAB_Ramals and the Ramal column of A3, branch 2's arc, while N3 of
        ' branch 1 carries "Principal".
        Assert.Equal("Ramal Norte", h.Scalar("SELECT Ramal FROM TAB_Ramals WHERE IDRamal=2"))
        Assert.Equal("Ramal Norte", h.Scalar("SELECT Ramal FROM Arcos WHERE IDArc='A3'"))
        Assert.Equal("Principal", h.Scalar("SELECT Ramal FROM Nodos WHERE IDNode='N3'"))
    End Sub

    <Fact>
    Public Sub J01_a_flag_node_added_while_the_table_is_open_keeps_the_flags_of_the_branches()
        Dim h = Host()
        ' Every branch gets Projecte and Obra set to 'SI' before the form opens.
        h.Execute("UPDATE TAB_Ramals SET Projecte='SI', Obra='SI'")
        Using d As New Dialogs()
            Dim g = AbreTablaRamales(h)
            Try
                ' The flag tool adds branch 3 on the map; then the user edits a contractor.
                cGlobalEvents.addFlagNode(Nothing, "", "3")
                ' A new flag for branch 3 is added while the grid is open, and only then is branch
                ' 1's contractor edited in row 1.
                Escribe(g, 1, "contratista", "C9")
            Finally
                Cierra()
            End Try
        End Using
        ' The edit must write C9 and still leave Projecte and Obra at 'SI'.
        Assert.Equal("C9|SI|SI", h.Scalar("SELECT contratista || '|' || Projecte || '|' || Obra FROM TAB_Ramals WHERE IDRamal=1"))
    End Sub

    Private Sub Pulsa(nombre As String)
        ' The button is found by name anywhere in the form, including inside containers.
        Dim b = CType(theTab_RamalsForm.Controls.Find(nombre, True)(0), Button)
        ' The mouse reaches it: it stands inside the form.
        Assert.True(theTab_RamalsForm.ClientRectangle.Contains(b.Bounds), b.Bounds.ToString())
        b.PerformClick()
    End Sub

    <Fact>
    Public Sub J02_a_new_start_PK_recounts_the_branch_and_redoes_its_PK_ticks()
        Dim h = Host()
        Using d As New Dialogs()
            Dim g = AbreTablaRamales(h)
            Try
                ' The start PK of branch 1 is set to 1000 in its row, and Guardar applies it.
                Escribe(g, 1, "pkini", 1000.0)
                Pulsa("cmdGuardar")
            Finally
                Cierra()
            End Try
        End Using
        Assert.Equal(1000.0, h.Scalar("SELECT pkini FROM TAB_Ramals WHERE IDRamal=1"))
        ' A1 is 100 m long, so A2 starts at 1100, and N3 at A2's far end is at 1200.
        Assert.Equal(1100.0, h.Scalar("SELECT pk_ini FROM Arcos WHERE IDArc='A2'"))
        Assert.Equal(1200.0, h.Scalar("SELECT PK FROM Nodos WHERE IDNode='N3'"))
        ' Branch 1 is 200 m long: a tick every 10 m from 1+000 to 1+200, major every 100 m.
        Assert.Equal(21L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=1"))
        Assert.Equal(3L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=1 AND Tipus='MajorTick'"))
        ' The tick at 1150 is labelled "1+150": 1 km plus 150 m, padded to three digits.
        Assert.Equal("1+150", h.Scalar("SELECT label FROM pk WHERE IDRamal=1 AND pk=1150"))
        ' Branch 2 was not edited, and no ticks are written for it.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=2"))
    End Sub

    <Fact>
    Public Sub J03_full_resync_takes_the_chosen_names_redoes_every_branch_and_warns_of_the_arc_without_branch()
        Dim h = Host()
        ' The names are set to 'Explota 1' and 'Explota 2', which the full resync is expected to
        ' take as the branch names.
        h.Execute("UPDATE TAB_Ramals SET Ramal_Explota='Explota ' || IDRamal")
        Using d As New Dialogs("2")
            Dim g = AbreTablaRamales(h)
            Try
                Pulsa("cmdRefrescarPKs")
                ' The grid shows the names taken, and the next cell edit keeps them.
                Assert.Equal("Explota 2", g.Rows(2).Cells("Ramal").Value)
                ' The cell edit after the resync must not write the old names back over the new
                ' ones.
                Escribe(g, 2, "contratista", "C2")
            Finally
                Cierra()
            End Try
            ' A4, the arc with no branch, is named in a warning.
            Assert.Contains(d.Seen, Function(s) s.Contains("A4") AndAlso s.Contains("sin ramal"))
        End Using
        Assert.Equal("Explota 2", h.Scalar("SELECT Ramal FROM Arcos WHERE IDArc='A3'"))
        Assert.Equal("Explota 1", h.Scalar("SELECT Ramal FROM TAB_Ramals WHERE IDRamal=1"))
        ' Branch 1 (200 m) gets 21 ticks, one every 10 m. Branch 2 (A3, 50 m) gets 6, from 0 to
        ' 50.
        Assert.Equal(21L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=1"))
        Assert.Equal(6L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=2"))
    End Sub

    <Fact>
    Public Sub J10_PK_layer_form_writes_ticks_every_interval_of_each_branch()
        Dim h = Host()
        Using d As New Dialogs()
            h.Command("VELROLIX.cmdCreaPK").OnClick()
            Dim f = theFrmCreapKForm
            Try
                ' The interval "2,5" is refused with "Intervalo no válido", and no tick is
                ' written.
                f.Controls.Find("txtIntervalo", True)(0).Text = "2,5"
                CType(f.Controls.Find("cmdCrear", True)(0), Button).PerformClick()
                Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM pk"))
                f.Controls.Find("txtIntervalo", True)(0).Text = "25"
                CType(f.Controls.Find("cmdCrear", True)(0), Button).PerformClick()
                ' With an interval of 25, the 9 ticks of branch 1 plus the 3 of branch 2 give "12
                ' pks creados".
                Assert.Equal("12 pks creados", f.Controls.Find("lblEstado", True)(0).Text)
            Finally
                f.Close()
            End Try
            Assert.Contains(d.Seen, Function(s) s.Contains("Intervalo no válido"))
        End Using
        ' Branch 1 (200 m): 0, 25 ... 200; branch 2 (50 m): 0, 25, 50; a major tick at each 100 m.
        Assert.Equal(9L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=1"))
        Assert.Equal("0+175", h.Scalar("SELECT label FROM pk WHERE IDRamal=1 AND pk=175"))
        Assert.Equal(3L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=1 AND Tipus='MajorTick'"))
        Assert.Equal(3L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=2"))
    End Sub

    <Fact>
    Public Sub J11_flag_nodes_are_the_end_nodes_of_each_branch()
        Dim h = Host()
        ' N2, an inner node, carries a leftover idRamalGen of 7 before the search.
        h.Execute("UPDATE Nodos SET idRamalGen = 7 WHERE IDNode='N2'")
        Using d As New Dialogs()
            Dim oCmd = h.Command("VELROLIX.cmdFlagNodeBuscar")
            ' The command's Message names the IDRamalGen field it fills.
            Assert.Contains("IDRamalGen", oCmd.Message)
            oCmd.OnClick()
            Assert.Contains(d.Seen, Function(s) s.Contains("Topología guardada"))
        End Using
        ' Only the branch ends come out flagged: N3 for branch 1 and N4 for branch 2. N2 is not
        ' listed despite its old 7, and N1, the start, is not a flag.
        Assert.Equal("N3=1;N4=2", h.Scalar("SELECT group_concat(IDNode || '=' || idRamalGen, ';') FROM (SELECT * FROM Nodos WHERE FlagNode = 1 AND idRamalGen <> -1 ORDER BY IDNode)"))
    End Sub

    <Fact>
    Public Sub J12_stations_cluster_the_equipment_within_the_distance()
        Dim h = Host()
        ' Air valve 1 is at PK 50 of branch 1 with an empty Tag_Obra, and air valve 2 is on branch
        ' 2 at PK 45 with a NULL tag. A drain sits at PK 60 of branch 1.
        h.Execute("INSERT INTO Ventosas (SHAPE, ID, RED, IDRamal, pk, X, Y, Tag_Obra) VALUES ('POINT ZM (50 0 0 0)', 1, 'R1', 1, 50, 50, 0, ''), ('POINT ZM (100 45 0 0)', 2, 'R1', 2, 45, 100, 45, NULL);" &
                  "INSERT INTO Desagues (SHAPE, ID, RED, IDRamal, pk, X, Y) VALUES ('POINT ZM (60 0 0 0)', 1, 'R1', 1, 60, 60, 0)")
        ' The answers, in order, are two Yes, the distance "20", and Yes to the move that the next
        ' test's name refers to.
        Using d As New Dialogs(DialogResult.Yes, DialogResult.Yes, "20", DialogResult.Yes)
            h.Command("VELROLIX.cmdEstacionesCrear").OnClick()
        End Using
        ' The air valve and the drain 10 m apart make one station at their mean PK; the other air valve its own.
        Assert.Equal("1:2:55.0:55.0;2:1:45.0:100.0", h.Scalar("SELECT group_concat(IDRamal || ':' || NEquips || ':' || pk || ':' || X, ';') FROM (SELECT * FROM Estaciones ORDER BY IDRamal)"))
        ' The worked numbers in the station string are pk 55 = (50 + 60) / 2 and X 55 = (50 + 60)
        ' / 2. With the final Yes, the drain takes its station's tag.
        Assert.Equal(h.Scalar("SELECT tag_obra FROM Estaciones WHERE IDRamal=1"), h.Scalar("SELECT Tag_Obra FROM Desagues"))
    End Sub

    <Fact>
    Public Sub J12_answering_No_to_the_move_keeps_the_equipment_TAG_OBRA()
        Dim h = Host()
        h.Execute("INSERT INTO Desagues (SHAPE, ID, RED, IDRamal, pk, X, Y, Tag_Obra) VALUES ('POINT ZM (60 0 0 0)', 1, 'R1', 1, 60, 60, 0, 'D1')")
        ' The answers are the same as before except for a final No.
        Using d As New Dialogs(DialogResult.Yes, DialogResult.Yes, "20", DialogResult.No)
            h.Command("VELROLIX.cmdEstacionesCrear").OnClick()
        End Using
        ' A station is still made for the drain, but the drain keeps its own tag, D1.
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Estaciones"))
        Assert.Equal("D1", h.Scalar("SELECT Tag_Obra FROM Desagues"))
    End Sub

    <Fact>
    Public Sub J12_by_TAG_untagged_equipment_shares_a_station_only_at_the_same_spot()
        Dim h = Host()
        h.Execute("INSERT INTO Ventosas (SHAPE, ID, RED, IDRamal, pk, X, Y, Tag_Obra) VALUES ('POINT ZM (50 0 0 0)', 1, 'R1', 1, 50, 50, 0, ''), ('POINT ZM (100 45 0 0)', 2, 'R1', 2, 45, 100, 45, NULL);" &
                  "INSERT INTO Desagues (SHAPE, ID, RED, IDRamal, pk, X, Y) VALUES ('POINT ZM (50 0 0 0)', 1, 'R1', 1, 50, 50, 0)")
        ' With two No answers there is no distance prompt. Untagged equipment shares a station
        ' only when it sits at the same point.
        Using d As New Dialogs(DialogResult.No, DialogResult.No)
            h.Command("VELROLIX.cmdEstacionesCrear").OnClick()
        End Using
        ' The drain and the air valve at the same point make one station, the other air valve its own; each counted once.
        Assert.Equal("1:2;2:1", h.Scalar("SELECT group_concat(IDRamal || ':' || NEquips, ';') FROM (SELECT * FROM Estaciones ORDER BY IDRamal)"))
    End Sub

    <Fact>
    Public Sub J12_a_run_stopped_by_a_missing_branch_keeps_the_stations_it_was_to_delete()
        Dim h = Host()
        ' An existing station E1 is present, along with an air valve on branch 9, which has no row
        ' in TAB_Ramals.
        h.Execute("INSERT INTO Estaciones (SHAPE, ID, RED, IDRamal, pk, X, Y, tag_obra) VALUES ('POINT (60 0)', 1, 'R1', 1, 60, 60, 0, 'E1');" &
                  "INSERT INTO Ventosas (SHAPE, ID, RED, IDRamal, pk, X, Y) VALUES ('POINT ZM (50 0 0 0)', 1, 'R1', 9, 50, 50, 0)")
        Using d As New Dialogs(DialogResult.Yes, DialogResult.Yes, "20", DialogResult.Yes)
            h.Command("VELROLIX.cmdEstacionesCrear").OnClick()
            ' The run stops with a message naming Ramal_ID=9.
            Assert.Contains(d.Seen, Function(s) s.Contains("Ramal_ID=9"))
        End Using
        ' Because the run stopped, station E1 is not deleted.
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Estaciones WHERE tag_obra='E1'"))
    End Sub

    <Fact>
    Public Sub J12_stations_of_one_network_leave_the_generic_elements_of_another_alone()
        Dim h = Host()
        ' A second network, R2, holds one generic element.
        h.Execute("INSERT INTO Meta (nomRed) VALUES ('R2');" &
                  "INSERT INTO ElementosGenericos (SHAPE, RED, IDRamal, pk, X, Y, PROP1) VALUES ('POINT (50 500)', 'R2', 1, 50, 50, 500, 'Valvula')")
        Using d As New Dialogs(DialogResult.Yes, DialogResult.Yes, "20", DialogResult.Yes)
            h.Command("VELROLIX.cmdEstacionesCrear").OnClick()
        End Using
        ' The element keeps RED R2, and because R1 has no equipment, no station is made.
        Assert.Equal("R2", h.Scalar("SELECT group_concat(RED) FROM ElementosGenericos"))
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Estaciones"))
    End Sub

    ''' <summary>
    ''' Axis 1 runs (0,0) → (50,0.3) → (100,0) → (205,3), with its second vertex 0.3 m off the
    ''' chord. Axis 2 bends out to (130,25) and ends at (100,80).
    ''' </summary>
    Private Const EjesZM As String =
        "INSERT INTO Ejes_ZM (SHAPE, RED, IDRamal) VALUES ('MULTILINESTRING ZM ((0 0 100 0, 50 0.3 97.5 0, 100 0 95 0, 205 3 90 0))', 'R1', 1)," &
        "('MULTILINESTRING ZM ((100 0 95 0, 130 25 93 0, 100 80 92 0))', 'R1', 2)"

    <Fact>
    Public Sub J13_generalizing_Ejes_ZM_drops_the_vertices_within_the_tolerance_and_checks_the_starts()
        Dim h = Host()
        h.Execute(EjesZM)
        ' The tolerance typed with a period: 0.5 m under the comma-decimal settings the add-in is written for.
        Using d As New Dialogs("0.5")
            h.Command("VELROLIX.cmdGeneralizaEjesZM").OnClick()
            ' Only the vertex (50,0.3) lies within 0.5 m of the line from (0,0) to (100,0). Axis
            ' 2's (130,25) is far off its chord and stays.
            Assert.Contains(d.Seen, Function(s) s.Contains("Vértices eliminados de Ejes_ZM: 1"))
            ' The main axis starts on no other axis: the check names it.
            Assert.Contains(d.Seen, Function(s) s.Contains("Verifique inicio de polilínea FID: 1"))
        End Using
        ' Axis 1 keeps its two ends and the vertex (100,0).
        Assert.Equal("MULTILINESTRING ZM ((0 0 100 0, 100 0 95 0, 205 3 90 0))", h.Scalar("SELECT SHAPE FROM Ejes_ZM WHERE IDRamal=1"))
    End Sub

    <Fact>
    Public Sub Generalization_keeps_a_vertex_farther_than_the_tolerance()
        Dim h = Host()
        h.Execute(EjesZM)
        Using d As New Dialogs()
            ' Called directly with 0.2, the vertex 0.3 m off the chord exceeds the tolerance.
            g_oGlobalsArcGis.GeneralizaEjesM(0.2)
        End Using
        ' The vertex count is the number of commas plus one: 3 commas mean 4 vertices, so none was
        ' dropped.
        Assert.Equal(4L, h.Scalar("SELECT length(SHAPE) - length(replace(SHAPE, ',', '')) + 1 FROM Ejes_ZM WHERE IDRamal=1"))
    End Sub

    <Fact>
    Public Sub Missing_Ejes_ZM_of_a_branch_without_a_table_row_take_no_values_of_the_branch_before()
        Dim h = Host()
        ' Branch 2's row is removed, and branch 1's row gets a clave_obra, an Obra and a Projecte.
        h.Execute("DELETE FROM TAB_Ramals WHERE IDRamal=2; UPDATE TAB_Ramals SET clave_obra='K1', Obra='O1', Projecte='P1' WHERE IDRamal=1")
        Using d As New Dialogs()
            g_oGlobalsArcGis.CreateMissingEjesZM("R1")
        End Using
        ' Branch 1's axis takes all five values from its branch row.
        Assert.Equal("K1|Principal|C1|O1|P1", h.Scalar("SELECT clave_obra || '|' || Ramal || '|' || contratista || '|' || obra || '|' || projecte FROM Ejes_ZM WHERE IDRamal=1"))
        ' COUNT skips NULLs, so 0 means all five columns of branch 2's axis are NULL and none was
        ' carried over from branch 1.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(clave_obra) + COUNT(Ramal) + COUNT(contratista) + COUNT(obra) + COUNT(projecte) FROM Ejes_ZM WHERE IDRamal=2"))
    End Sub

    <Fact>
    Public Sub J14_flag_nodes_move_to_the_end_of_their_axis_within_the_safety_limit()
        Dim h = Host()
        ' N3 and N4 are made the flags of branches 1 and 2.
        h.Execute(EjesZM & ";UPDATE Nodos SET FlagNode=1, idRamalGen=IDRamal WHERE IDNode IN ('N3', 'N4')")
        ' "30" is the safety limit, in metres, for how far a flag may move.
        Using d As New Dialogs("30")
            Dim oCmd = h.Command("VELROLIX.cmd_MoverBanderolas")
            Assert.IsType(Of cmdAjustarBanderolas)(oCmd)
            oCmd.OnClick()
            ' N4 is 30 m from the end of axis 2: not moved.
            Assert.Contains(d.Seen, Function(s) s.Contains("anulado por seguridad en el eje: 2"))
        End Using
        ' N3 at (200,0) is √(5² + 3²) ≈ 5.8 m from axis 1's end at (205,3), within 30, so it moves
        ' there. A2's end and A4's start follow it.
        Assert.Equal("205.0,3.0", h.Scalar("SELECT X || ',' || Y FROM Nodos WHERE IDNode='N3'"))
        Assert.Contains("205 3", CStr(h.Scalar("SELECT SHAPE FROM Arcos WHERE IDArc='A2'")))
        Assert.StartsWith("MULTILINESTRING ZM ((205 3", CStr(h.Scalar("SELECT SHAPE FROM Arcos WHERE IDArc='A4'")))
        ' N4 keeps its place, since its move was refused.
        Assert.Equal("100.0,50.0", h.Scalar("SELECT X || ',' || Y FROM Nodos WHERE IDNode='N4'"))
    End Sub

    <Fact>
    Public Sub J18_layout_elements_go_back_onto_their_arcs_and_near_equipment_onto_its_station()
        Dim h = Host()
        ' Air valve 1 at (52,4) is near A1 and 2 m from station 5 at (50,1). Air valve 2 at
        ' (300,9) is past every arc and has a NULL branch. The drain at (103,20) lies beside A3.
        h.Execute("INSERT INTO Ventosas (SHAPE, ID, RED, IDRamal, X, Y) VALUES ('POINT ZM (52 4 0 0)', 1, 'R1', 1, 52, 4), ('POINT ZM (300 9 0 0)', 2, 'R1', NULL, 300, 9);" &
                  "INSERT INTO Desagues (SHAPE, ID, RED, IDRamal, X, Y) VALUES ('POINT ZM (103 20 0 0)', 1, 'R1', 2, 103, 20);" &
                  "INSERT INTO Estaciones (SHAPE, ID, RED, IDRamal, X, Y) VALUES ('POINT ZM (50 1 0 0)', 5, 'R1', 1, 50, 1)")
        ' The answer "3" covers the 2 m between air valve 1 and the station.
        Using d As New Dialogs(DialogResult.OK, "3")
            h.Command("VELROLIX.cmdSnapToArcos").OnClick()
        End Using
        ' Onto A1 at PK 52, then onto the station 2 m away (also put back on A1, at PK 50): its place, PK and height; the
        ' drain onto A3 at PK 20; the one without branch stays.
        Assert.Equal("A1:1:50.0:50.0,0.0:5", h.Scalar("SELECT IDArc || ':' || IDRamal || ':' || pk || ':' || X || ',' || Y || ':' || IDEstacion FROM Ventosas WHERE ID=1"))
        ' Z comes from A1's vertex heights: between (0,0,100) and (60,0,97), x 50 gives 100 − 3 ×
        ' 50/60 = 97.5. It is written both into the shape and into the Z column.
        Assert.Equal("POINT ZM (50 0 97.5 0):97.5", h.Scalar("SELECT SHAPE || ':' || Z FROM Ventosas WHERE ID=1"))
        ' The drain projects onto A3, which runs along x 100, at 20 m from N2.
        Assert.Equal("A3:2:20.0", h.Scalar("SELECT IDArc || ':' || IDRamal || ':' || pk FROM Desagues"))
        ' Air valve 2 keeps (300,9) and gets no IDArc.
        Assert.Equal("300.0,9.0:", h.Scalar("SELECT X || ',' || Y || ':' || ifnull(IDArc, '') FROM Ventosas WHERE ID=2"))
    End Sub

    <Fact>
    Public Sub J21_typical_trench_sections_are_added_drawn_and_saved()
        Dim h = Host()
        ' Two types are set up: Tierra (DExt 200, Mat1 '0') and Roca (DExt 300, NULL materials).
        h.Execute("DELETE FROM Tab_SeccionesTipo;INSERT INTO Tab_SeccionesTipo (ID, Nom, DExtmm, HTotal, BaseCama, SobreAnchoBase, Alfa, Recobrimento, HCambioTalude, HTVegetal, SobreAnchoTV, PendTalud1, PendTalud2, LTotalMax, H1Extra, H3Corte, Mat1, Mat2, Mat3, Mat4, H2Fija, ComputaV0, ComputaV1, ComputaV2, ComputaV3) VALUES " &
                  "(1, 'Tierra', 200, 1.5, 0.1, 0.2, 60, 0.3, 1, 0.2, 0.5, 1, 1, 10, 0.1, 0.5, '0', '1', '2', '3', 0, 1, 1, 1, 1), (2, 'Roca', 300, 1.2, 0.1, 0.2, 80, 0.3, 1, 0.2, 0.5, 5, 5, 8, 0.1, 0.5, NULL, NULL, NULL, NULL, 0, 1, 0, 0, 0)")
        ' A NULL Mat1 would make a row's concatenation NULL, and group_concat would then skip that
        ' row. Roca therefore shows up only once it has been saved with a Mat1.
        Dim sTipos = "SELECT group_concat(ID || ':' || ifnull(Nom, '') || ':' || CAST(DExtmm AS INT) || ':' || Mat1, ';') FROM (SELECT * FROM Tab_SeccionesTipo ORDER BY ID)"
        Using d As New Dialogs()
            h.Command("VELROLIX.cmdTab_SeccionTipo").OnClick()
            Dim f = theSeccionesTipoForm
            ' Teclea sets a box's text and then raises its protected OnKeyUp, so the form's key
            ' handler runs as if a key had been typed.
            Dim Box = Function(s As String) f.Controls.Find(s, True)(0)
            Dim Pulsa = Sub(s As String) CType(Box(s), Button).PerformClick()
            Dim Teclea = Sub(s As String, v As String)
                             Box(s).Text = v
                             GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box(s), {New KeyEventArgs(Keys.D0)})
                         End Sub
            Dim g = CType(Box("DataGridView1"), DataGridView)
            Dim pb = CType(Box("PictureBox1"), PictureBox)
            ' A row click, "+", "Refrescar" and "-" each leave a new drawing in the picture box, kept through its repaints.
            Dim Dibuja = Sub(a As Action)
                             Dim img = pb.Image
                             a()
                             Assert.NotSame(img, pb.Image)
                         End Sub
            Try
                ' The boxes show the selected type: Roca on opening (by name), the new type 3 after "+" (a key there
                ' changes type 3 only), Tierra after "-" removes type 3, Roca again after Cancelar drops an edit.
                Assert.Equal("300", Box("txtDN").Text)
                ' Clicking row 0, column 1 selects Roca and redraws it.
                Dibuja(Sub() GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(1, 0)}))
                ' The section's axis, in black at the middle of the box.
                Assert.Equal(Drawing.Color.Black.ToArgb(), CType(pb.Image, Drawing.Bitmap).GetPixel(pb.Width \ 2, pb.Height \ 2).ToArgb())
                ' "+" adds type 3 as a copy of the selected Roca, which is where the 300 in the
                ' saved list comes from.
                Dibuja(Sub() Pulsa("cmdAdd"))
                ' The new type is named in its cell.
                g.CurrentCell = g.Rows(2).Cells(1)
                ' BeginEdit(True) must succeed for "Arena" to be typed into the editing control,
                ' and EndEdit commits it.
                Assert.True(g.BeginEdit(True))
                g.EditingControl.Text = "Arena"
                g.EndEdit()
                ' Mat1 "9" goes to type 3 only.
                Teclea("txtMat1", "9")
                Dibuja(Sub() Pulsa("cmdDibujar"))
                Pulsa("cmdGuardar")
                ' Roca, inserted with a NULL Mat1, reads 0 after the save.
                Assert.Equal("1:Tierra:200:0;2:Roca:300:0;3:Arena:300:9", h.Scalar(sTipos))
                ' "-" removes type 3 and Tierra becomes the selected type, so the 250 typed next
                ' is Tierra's diameter.
                Dibuja(Sub() Pulsa("cmdRemove"))
                Teclea("txtDN", "250")
                Pulsa("cmdGuardar")
                ' The 999 is typed but never saved, because Cancelar drops it.
                Teclea("txtDN", "999")
                ' A depth inside the topsoil keeps the section last built; each key redraws it in the same place,
                ' its outline still in the section's own centimetres (trench base at 0).
                Dim tipo = CType(g.DataSource, List(Of cTab_SeccionesTipo))(g.CurrentCell.RowIndex)
                Dim contorno = tipo.SeccionGlobal.ToArray()
                ' A depth of 0 lies within Tierra's topsoil (HTVegetal 0.2). It is typed twice to
                ' show that repeated keys leave the outline unchanged.
                Teclea("txtProfTotal_Zanja", "0")
                Teclea("txtProfTotal_Zanja", "0")
                Assert.Equal(contorno, tipo.SeccionGlobal)
                Assert.Equal(0.0F, tipo.SeccionGlobal(0).Y)
                Pulsa("cmdCancelar")
                ' Cancelar reloads the types and Roca is selected again, showing 300.
                Assert.Equal("300", Box("txtDN").Text)
                Pulsa("cmdGuardar")
            Finally
                f.Close()
            End Try
        End Using
        ' The saved table holds Tierra at 250 and Roca at 300, with Arena removed and the 999
        ' never written.
        Assert.Equal("1:Tierra:250:0;2:Roca:300:0", h.Scalar(sTipos))
    End Sub

    <Fact>
    Public Sub J21_a_new_project_holds_a_type_to_copy()
        Dim h = Host("")
        Using d As New Dialogs()
            h.Command("VELROLIX.cmdTab_SeccionTipo").OnClick()
            Dim f = theSeccionesTipoForm
            Try
                TestHost.Pulsa(f, "cmdAdd")
                TestHost.Pulsa(f, "cmdGuardar")
            Finally
                f.Close()
            End Try
        End Using
        ' A new project holds type 1, "Tipo 1", with DExt 100. "+" copies it as type 2 with an
        ' empty name.
        Assert.Equal("1:Tipo 1:100.0;2::100.0", h.Scalar("SELECT group_concat(ID || ':' || Nom || ':' || DExtmm, ';') FROM Tab_SeccionesTipo"))
    End Sub

    <Fact>
    Public Sub J21_with_every_type_removed_the_form_goes_on_and_adds_type_1()
        Dim h = Host("")
        Using d As New Dialogs()
            h.Command("VELROLIX.cmdTab_SeccionTipo").OnClick()
            Dim f = theSeccionesTipoForm
            Dim Box = Function(s As String) f.Controls.Find(s, True)(0)
            ' Llama invokes a protected handler by name on the control's own type, through
            ' reflection.
            Dim Llama = Sub(o As Object, m As String, a As EventArgs) o.GetType().GetMethod(m, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, {a})
            ' Rueda writes a value, raises one wheel notch up (delta 120) and returns the text
            ' that results.
            Dim Rueda = Function(s As String)
                            Box("txtH3Corte").Text = s
                            Llama(Box("txtH3Corte"), "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
                            Return Box("txtH3Corte").Text
                        End Function
            ' Type 1 is held before it is removed, so its value can still be checked afterwards.
            Dim tipo = CType(CType(Box("DataGridView1"), DataGridView).DataSource, List(Of cTab_SeccionesTipo))(0)
            Try
                ' A key after the last type is removed changes no type; "-" again, saving the empty list and
                ' Cancelar (reloading it) go on, and so do drawing, a key, the wheel and a resize with no type.
                TestHost.Pulsa(f, "cmdRemove")
                Box("txtDN").Text = "250"
                ' The 250 is typed with no type selected.
                Llama(Box("txtDN"), "OnKeyUp", New KeyEventArgs(Keys.D0))
                For Each s In {"cmdRemove", "cmdGuardar", "cmdCancelar", "cmdDibujar"}
                    TestHost.Pulsa(f, s)
                Next
                Llama(Box("txtDN"), "OnKeyUp", New KeyEventArgs(Keys.D0))
                ' The wheel reads "1,5" as 1.5 and text that is no number as 0.
                Assert.Equal({"2,5", "1"}, {Rueda("1,5"), Rueda("0a")})
                ' A resize with no type selected must also pass without error.
                Llama(f, "OnResizeEnd", EventArgs.Empty)
                TestHost.Pulsa(f, "cmdAdd")
                TestHost.Pulsa(f, "cmdGuardar")
            Finally
                f.Close()
            End Try
            ' The removed type still has DExt 100, so the 250 typed with no type selected changed
            ' nothing.
            Assert.Equal(100.0, tipo.DExt_mm)
        End Using
        ' The final "+" adds a new type 1 with an empty name, DExt 100 and Mat1 0.
        Assert.Equal("1::100.0:0", h.Scalar("SELECT group_concat(ID || ':' || Nom || ':' || DExtmm || ':' || Mat1, ';') FROM Tab_SeccionesTipo"))
    End Sub

    <Fact>
    Public Sub J16_service_connections_follow_their_axis_from_the_main_axis_to_the_plot()
        Dim h = Host()
        ' The setup is hydrant group P01H001, plot node N6 at (160,25), service arc A5 from N3
        ' costing 94.34 over 47.17 m (2 per metre), the plot polygon, and the service axis
        ' (150,0.5) → (150,30).
        h.Execute(EjesZM & ";INSERT INTO Hidrantes (SHAPE, AGRUPACIO, RED) VALUES ('POINT ZM (150 30 0 0)', 'P01H001', 'R1');" &
                  "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z) VALUES ('POINT ZM (160 25 91 0)', 'N6', 'TOM', 'R1', 160, 25, 91);" &
                  "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFIN, TIPUS, RED, IDRamal, TUB_Coste, Shape_Length) VALUES ('MULTILINESTRING ZM ((200 0 90 0, 160 25 91 0))', 'A5', 'N3', 'N6', 'E', 'R1', 1, 94.34, 47.17);" &
                  "INSERT INTO Parcelas (SHAPE, AGRUPACIO, IDNode, RED) VALUES ('MULTIPOLYGON ZM (((140 20 0 0, 140 40 0 0, 160 40 0 0, 160 20 0 0, 140 20 0 0)))', 'P01H001', 'N6', 'R1');" &
                  "INSERT INTO Ejes_Acometidas (SHAPE, AGRUPACIO) VALUES ('MULTILINESTRING ZM ((150 0.5 95 0, 150 30 95 0))', 'P01H001')")
        ' Run twice: the second run finds the arc already on its axis and keeps its cost.
        For i As Integer = 1 To 2
            Using d As New Dialogs()
                h.Command("VELROLIX.cmdAjustarAcometidas").OnClick()
                Assert.Contains(d.Seen, Function(s) s.Contains("Proceso de ajuste de acometidas completado"))
            End Using
            ' Each run fills Ejes_Acometidas' Red with R1.
            Assert.Equal("R1", h.Scalar("SELECT Red FROM Ejes_Acometidas"))
            ' N6 moves to the axis end at (150,30). The axis start goes onto axis 1 at x 150, y =
            ' 3 × 50/105 ≈ 1.43, so the arc is 30 − 1.43 = 28.57 m long and costs 2 × 28.57 =
            ' 57.14.
            Assert.Equal("150.0,30.0", h.Scalar("SELECT X || ',' || Y FROM Nodos WHERE IDNode='N6'"))
            ' The axis start (0.93 m off Ejes_ZM) is snapped onto it; the arc keeps its cost per metre (2) on its new 28.57 m.
            Assert.Equal(57.144, CDbl(h.Scalar("SELECT TUB_Coste FROM Arcos WHERE IDArc='A5'")), 3)
        Next
    End Sub

    <Fact>
    Public Sub J16_without_plan_axes_the_plot_node_still_follows_its_service_connection()
        Dim h = Host()
        ' The data is the same as before, but with no Ejes_ZM plan axes.
        h.Execute("INSERT INTO Hidrantes (SHAPE, AGRUPACIO, RED) VALUES ('POINT ZM (150 30 0 0)', 'P01H001', 'R1');" &
                  "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z) VALUES ('POINT ZM (160 25 91 0)', 'N6', 'TOM', 'R1', 160, 25, 91);" &
                  "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFIN, TIPUS, RED, IDRamal, TUB_Coste, Shape_Length) VALUES ('MULTILINESTRING ZM ((200 0 90 0, 160 25 91 0))', 'A5', 'N3', 'N6', 'E', 'R1', 1, 94.34, 47.17);" &
                  "INSERT INTO Parcelas (SHAPE, AGRUPACIO, IDNode, RED) VALUES ('MULTIPOLYGON ZM (((140 20 0 0, 140 40 0 0, 160 40 0 0, 160 20 0 0, 140 20 0 0)))', 'P01H001', 'N6', 'R1');" &
                  "INSERT INTO Ejes_Acometidas (SHAPE, AGRUPACIO) VALUES ('MULTILINESTRING ZM ((150 0.5 95 0, 150 30 95 0))', 'P01H001')")
        Using d As New Dialogs()
            h.Command("VELROLIX.cmdAjustarAcometidas").OnClick()
            Assert.Contains(d.Seen, Function(s) s.Contains("Proceso de ajuste de acometidas completado"))
        End Using
        ' Even without plan axes, N6 still goes to the end of its service axis.
        Assert.Equal("150.0,30.0", h.Scalar("SELECT X || ',' || Y FROM Nodos WHERE IDNode='N6'"))
    End Sub

    <Fact>
    Public Sub J17_tertiaries_follow_their_axis_from_the_grouping_plot_to_the_farm_plot()
        Dim h = Host()
        ' N6 (HID, grouping plot P01H001:000) and N8 (TOM, farm plot P01H001:001) are both flags,
        ' joined by the tertiary A6. The Ejes_3rias rows are an axis for P01H001:001 with Rega
        ' 'SI' and one named 'mal' with Rega 'NO' that matches no plot.
        h.Execute("INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, FlagNode, Explotacio) VALUES ('POINT ZM (160 25 91 0)', 'N6', 'HID', 'R1', 160, 25, 91, 1, 'P01H001:000'), ('POINT ZM (155 65 91 0)', 'N8', 'TOM', 'R1', 155, 65, 91, 1, 'P01H001:001');" &
                  "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFIN, TIPUS, RED) VALUES ('MULTILINESTRING ZM ((160 25 91 0, 155 65 91 0))', 'A6', 'N6', 'N8', 'T', 'R1');" &
                  "INSERT INTO Parcelas (SHAPE, AGRUPACIO, EXPLOTACIO, ExplotacioColgant, NPARCELA, RED) VALUES ('MULTIPOLYGON ZM (((140 20 0 0, 140 40 0 0, 160 40 0 0, 160 20 0 0, 140 20 0 0)))', 'P01H001', 'P01H001:000', '', 'N6', 'R1')," &
                  "('MULTIPOLYGON ZM (((140 60 0 0, 140 80 0 0, 160 80 0 0, 160 60 0 0, 140 60 0 0)))', 'P01H001', 'P01H001:001', 'P01H001:000', 'N8', 'R1');" &
                  "INSERT INTO Ejes_3rias (SHAPE, Explotacio, Red, Rega) VALUES ('MULTILINESTRING ZM ((150 35 91 0, 150 70 91 0))', 'P01H001:001', 'R1', 'SI'), ('MULTILINESTRING ZM ((0 0 0 0, 1 1 0 0))', 'mal', 'R1', 'NO')")
        ' The answers are OK, then Yes.
        Using d As New Dialogs(DialogResult.OK, DialogResult.Yes)
            h.Command("VELROLIX.cmdAjustar3rias").OnClick()
            Assert.Contains(d.Seen, Function(s) s.Contains("Proceso de ajuste de terciarias completado"))
        End Using
        ' N6 goes to the axis start at (150,35) and N8 to its end at (150,70).
        Assert.Equal("150.0,35.0;150.0,70.0", h.Scalar("SELECT group_concat(X || ',' || Y, ';') FROM (SELECT * FROM Nodos WHERE IDNode IN ('N6', 'N8') ORDER BY IDNode)"))
        ' A6 starts at the new N6.
        Assert.Contains("150 35", CStr(h.Scalar("SELECT SHAPE FROM Arcos WHERE IDArc='A6'")))
    End Sub

    <Fact>
    Public Sub J15_branches_are_fitted_to_their_plan_axis()
        Dim h = Host()
        ' N3 and N4 take idRamalGen from their IDRamal, 1 and 2.
        h.Execute(EjesZM & ";UPDATE Nodos SET idRamalGen=IDRamal WHERE IDNode IN ('N3', 'N4')")
        Using d As New Dialogs()
            h.Command("VELROLIX.cmdAjustaRamal").OnClick()
            Dim f = theAjustaTrazadoForm
            Try
                Dim lst = CType(f.Controls.Find("lstEjesM", True)(0), ListBox)
                ' Both axes are selected, and "10" is the tolerance in metres.
                lst.SetSelected(0, True)
                lst.SetSelected(1, True)
                f.Controls.Find("TextBox1", True)(0).Text = "10"
                CType(f.Controls.Find("cmdAjustar", True)(0), Button).PerformClick()
            Finally
                f.Close()
            End Try
            ' N4 is 14 m from axis 2, beyond the tolerance: branch 2 is left as it was.
            Assert.Contains(d.Seen, Function(s) s.Contains("Proceso de ajuste de ramales concluido") AndAlso s.Contains("Error en ramal:   (2)"))
        End Using
        ' Branch 1 takes the shape of its axis; its end node goes to the nearest point of the axis, the arc after it follows.
        Assert.Equal("MULTILINESTRING ZM ((0 0 100 0, 50 0.3 97.5 0, 100 0 95 0))", h.Scalar("SELECT SHAPE FROM Arcos WHERE IDArc='A1'"))
        ' N3 (200,0) is projected onto axis segment (100,0)-(205,3): t = 100 × 105 / (105² + 3²) =
        ' 10500/11034 ≈ 0.9516, giving the point (199.918, 2.855).
        Assert.Equal(2.855, CDbl(h.Scalar("SELECT Y FROM Nodos WHERE IDNode='N3'")), 3)
        ' A4 starts where N3 now is.
        Assert.StartsWith("MULTILINESTRING ZM ((199.918", CStr(h.Scalar("SELECT SHAPE FROM Arcos WHERE IDArc='A4'")))
        ' N4 is beyond the tolerance, so it keeps its place.
        Assert.Equal("100.0,50.0", h.Scalar("SELECT X || ',' || Y FROM Nodos WHERE IDNode='N4'"))
    End Sub

    ''' <summary>The profile sample of the long-profile jobs with its profiles drawn (J04) and a trench section type for its pipes.</summary>
    Private Function ConPerfiles(Optional mdt As String = Nothing) As TestHost
        ' ProfileJobsTests.Sample plus type Tierra on every arc, with the given terrain or
        ' ProfileJobsTests.Terreno().
        Dim h = Host(ProfileJobsTests.Sample & "DELETE FROM Tab_SeccionesTipo;INSERT INTO Tab_SeccionesTipo (ID, Nom, DExtmm, HTotal, BaseCama, SobreAnchoBase, Alfa, Recobrimento, HCambioTalude, HTVegetal, SobreAnchoTV, PendTalud1, PendTalud2, LTotalMax, H1Extra, H3Corte, Mat1, Mat2, Mat3, Mat4, H2Fija, ComputaV0, ComputaV1, ComputaV2, ComputaV3) VALUES " &
                     "(1, 'Tierra', 200, 1.5, 0.1, 0.2, 60, 0.3, 1, 0.2, 0.5, 1, 1, 10, 0.1, 0.5, '0', '1', '2', '3', 0, 1, 1, 1, 1);UPDATE Arcos SET ID_Seccion=1", If(mdt, ProfileJobsTests.Terreno()))
        ' The thread is switched to a comma-decimal culture and left that way on return, which is
        ' why J19 and J20 reset it in their Finally blocks.
        Dim oCultura = CType(Globalization.CultureInfo.InvariantCulture.Clone(), Globalization.CultureInfo)
        oCultura.NumberFormat.NumberDecimalSeparator = ","
        oCultura.NumberFormat.NumberGroupSeparator = "."
        Threading.Thread.CurrentThread.CurrentCulture = oCultura
        Using d As New Dialogs()
            h.Command("VELROLIX.cmdPerfilesVentosasDesagues").OnClick()
            Dim f = theVentosasDesaguesForm
            ' DoEvents lets the form finish loading before its branch list is read.
            Application.DoEvents()
            ' All branches are selected, so profiles are drawn for each of them.
            For i = 0 To f.lstRamales.Items.Count - 1
                f.lstRamales.SetSelected(i, True)
            Next
            f.TabControl1.SelectedTab = f.TabPage7
            Application.DoEvents()
            f.cmdOK.PerformClick()
            f.Close()
        End Using
        Return h
    End Function

    ''' <summary>
    ''' The grid has 121 columns of 2.5 m from x −51.25, so cell c is centred at x = −50 + 2.5c with
    ''' height 100 + 0.05x: 97.5 at x −50, 100 at x 0, 112.5 at x 250. All 81 rows are identical.
    ''' </summary>
    <Fact>
    Public Sub J19_cross_sections_every_interval_along_the_selected_branch()
        ' The terrain falls 5 % westwards: across branch 2 (northwards along x 100).
        Dim h = ConPerfiles("ncols 121" & vbLf & "nrows 81" & vbLf & "xllcorner -51.25" & vbLf & "yllcorner -51.25" & vbLf & "cellsize 2.5" & vbLf & "NODATA_value -9999" & vbLf &
                            String.Join(vbLf, Enumerable.Repeat(String.Join(" ", Enumerable.Range(0, 121).Select(Function(c) (100 + 0.05 * (-50 + c * 2.5)).ToString(Globalization.CultureInfo.InvariantCulture))), 81)))
        ' The pipe catalogue gives PE200 its outer diameter.
        h.Execute("UPDATE TAB_TUBERIAS SET Dext = 200")
        Try
            Using d As New Dialogs()
                h.Command("VELROLIX.cmdPerfilesTrans").OnClick()
                Dim f = thePerfilesTransForm
                Try
                    Dim lst = CType(f.Controls.Find("lstPerfilesL", True)(0), ListBox)
                    lst.ClearSelected()
                    lst.SetSelected(0, True)
                    ' Only the first listed profile (branch 2) is selected, at an interval of 25.
                    f.Controls.Find("txtDeltaPK", True)(0).Text = "25"
                    CType(f.Controls.Find("cmdPerfilesTrans", True)(0), Button).PerformClick()
                    ' The preview of the last section is its drawing from the PK list (ResizeEnd draws it so), in a box within its page.
                    Dim pb = CType(f.Controls.Find("PictureBox1", True)(0), PictureBox)
                    ' The image is encoded to bytes so that two drawings can be compared byte for
                    ' byte.
                    Dim Img = Function() CType(New Drawing.ImageConverter().ConvertTo(pb.Image, GetType(Byte())), Byte())
                    Dim bGen = Img()
                    ' Typing 100 and raising the protected OnResizeEnd redraws a picture
                    ' byte-identical to the one made by Generar.
                    f.Controls.Find("cbxPK", True)(0).Text = "100"
                    GetType(Form).GetMethod("OnResizeEnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                    Assert.Equal(bGen, Img())
                    ' Enter in the PK box draws it so too, title and all.
                    GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.Controls.Find("cbxPK", True)(0), {New KeyEventArgs(Keys.Enter)})
                    Assert.Equal(bGen, Img())
                    Assert.True(pb.Parent.ClientRectangle.Contains(pb.Bounds))
                    ' The picture box must stay inside its page after the form grows by 200
                    ' pixels.
                    f.Height += 200
                    Application.DoEvents()
                    Assert.True(pb.Parent.ClientRectangle.Contains(pb.Bounds))
                    ' The pipe layer of a section is as high as the pipe's outer diameter (200 mm).
                    Dim oSeccion = CType(lst.SelectedItem, cPerfilesL).CalculaPerfilTransversal(New cTab_SeccionesTipo().GetListOfSeccionesTipo(True), 50, False, True, 1)
                    ' The layer named "Pipe" is 0.2 m high, from the 200 mm outer diameter of the
                    ' catalogue.
                    Assert.Equal(0.2, oSeccion.oSecTipo.lCamadas.Single(Function(c) c.Nom = "Pipe").H, 6)
                Finally
                    f.Close()
                End Try
                ' The whole run raises no message.
                Assert.Empty(d.Seen)
            End Using
            ' Branch 2 (first by name, 100 m): a section every 25 m, with its points.
            Assert.Equal("0.0;25.0;50.0;75.0;100.0", h.Scalar("SELECT group_concat(pk, ';') FROM (SELECT DISTINCT pk FROM PerfilesTrans WHERE IDRamal=2 ORDER BY pk)"))
            ' No sections are written for any other branch.
            Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM PerfilesTrans WHERE IDRamal<>2"))
            Assert.True(CLng(h.Scalar("SELECT COUNT(*) FROM PerfilesTrans_pt WHERE IDRamal=2")) > 0)
            ' The topsoil layer (highest) lies on the ground across the pipe: its heights span its thickness (0.2 m) plus 5 % of its width.
            Dim sTV = CStr(h.Scalar("SELECT SHAPE || ';' || (ZMax - ZMin) FROM PerfilesTrans WHERE pk=50 ORDER BY ZMax DESC LIMIT 1")).Split(";"c)
            ' lX takes the x of every "x y" pair in the topsoil's shape.
            Dim lX = Text.RegularExpressions.Regex.Matches(sTV(0), "(-?[\d.]+) -?[\d.]+").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)).ToList()
            ' As a worked case, a topsoil 10 m wide would span 0.2 + 0.05 × 10 = 0.7 m.
            Assert.Equal(0.2 + 0.05 * (lX.Max() - lX.Min()), Double.Parse(sTV(1), Globalization.CultureInfo.InvariantCulture), 3)
        Finally
            ' The invariant culture is restored, undoing the comma-decimal culture set by
            ' ConPerfiles.
            Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        End Try
    End Sub

    ''' <summary>Shows the tab page of the button (a hidden button takes no click) and clicks it.</summary>
    Private Shared Sub PulsaEnPagina(f As Form, sBoton As String)
        Dim b = CType(f.Controls.Find(sBoton, True)(0), Button)
        Dim p = CType(b.Parent, TabPage)
        CType(p.Parent, TabControl).SelectedTab = p
        ' DoEvents lets the tab switch take effect before the click.
        Application.DoEvents()
        b.PerformClick()
    End Sub

    <Fact>
    Public Sub J20_singular_cross_section_PKs_are_kept_drawn_and_cleared()
        Dim h = ConPerfiles()
        Try
            Using d As New Dialogs()
                h.Command("VELROLIX.cmdPerfilesTrans").OnClick()
                Dim f = thePerfilesTransForm
                Try
                    Dim lst = CType(f.Controls.Find("lstPerfilesL", True)(0), ListBox)
                    lst.ClearSelected()
                    lst.SetSelected(0, True)
                    ' Button1 stores 60 as a singular PK of branch 2.
                    f.Controls.Find("txtInsertPK", True)(0).Text = "60"
                    PulsaEnPagina(f, "Button1")
                    Assert.Equal("2:60.0", h.Scalar("SELECT group_concat(IDRamal || ':' || PK) FROM TAB_PerfilesTrans_pks"))
                    ' Button2 clears the stored singular PKs again.
                    PulsaEnPagina(f, "Button2")
                    Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM TAB_PerfilesTrans_pks"))
                    f.Controls.Find("txtDeltaPK", True)(0).Text = "25"
                    CType(f.Controls.Find("cmdPerfilesTrans", True)(0), Button).PerformClick()
                    ' Zone 1's area at PK 25 is kept for comparison after later draws.
                    Dim dZona1 = h.Scalar("SELECT SExcavacion FROM PerfilesTrans WHERE pk=25 AND IndexCamada=1")
                    f.Controls.Find("cbxPK", True)(0).Text = "abc"
                    PulsaEnPagina(f, "cmdDibujarPerfilPK")
                    ' Under the comma-decimal culture, "82,5" reads as 82.5. The earlier "abc" is
                    ' not a number.
                    f.Controls.Find("cbxPK", True)(0).Text = "82,5"
                    PulsaEnPagina(f, "cmdDibujarPerfilPK")
                    ' Its section stays in the picture box until "Todos" is chosen.
                    Dim pb = CType(f.Controls.Find("PictureBox1", True)(0), PictureBox)
                    Assert.NotNull(pb.Image)
                    Dim cbx = CType(f.Controls.Find("cbxPK", True)(0), ComboBox)
                    cbx.SelectedIndex = 0
                    GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cbx, {EventArgs.Empty})
                    Assert.Null(pb.Image)
                    ' The sections of the branch keep their zones' own areas (the topsoil has an index of its own).
                    Assert.Equal(dZona1, h.Scalar("SELECT SExcavacion FROM PerfilesTrans WHERE pk=25 AND IndexCamada=1"))
                Finally
                    f.Close()
                End Try
            End Using
            ' With its arc's section type gone, pk 50 is told and keeps its section; with no branch selected or an
            ' empty box nothing is done.
            h.Execute("UPDATE Arcos SET ID_Seccion=NULL")
            Using d As New Dialogs()
                h.Command("VELROLIX.cmdPerfilesTrans").OnClick()
                Dim f = thePerfilesTransForm
                Try
                    Dim cbx = CType(f.Controls.Find("cbxPK", True)(0), ComboBox)
                    Dim Enter = Sub() GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cbx, {New KeyEventArgs(Keys.Enter)})
                    ' PK 50 is drawn once by the button and once by Enter, which gives two
                    ' "sección tipo desconocida" messages, counted at the end.
                    cbx.Text = "50"
                    PulsaEnPagina(f, "cmdDibujarPerfilPK")
                    Enter()
                    GetType(Form).GetMethod("OnResizeEnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                    Dim lst = CType(f.Controls.Find("lstPerfilesL", True)(0), ListBox)
                    ' With no branch selected, drawing and Enter do nothing.
                    lst.ClearSelected()
                    PulsaEnPagina(f, "cmdDibujarPerfilPK")
                    Enter()
                    cbx.SelectedIndex = 1
                    GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cbx, {EventArgs.Empty})
                    CType(f.Controls.Find("cmdPerfilesTrans", True)(0), Button).PerformClick()
                    ' The interval box is emptied and the branch reselected, so the next Generar
                    ' reports "Intervalo no válido".
                    f.Controls.Find("txtDeltaPK", True)(0).Text = ""
                    lst.SetSelected(0, True)
                    Assert.Equal(1, cbx.Items.Count)
                    CType(f.Controls.Find("cmdPerfilesTrans", True)(0), Button).PerformClick()
                    PulsaEnPagina(f, "Button1")
                    ' A layout box it cannot read stops Generar before anything is deleted.
                    f.Controls.Find("txtDeltaPK", True)(0).Text = "25"
                    CType(f.Controls.Find("optLinea", True)(0), RadioButton).Checked = True
                    f.Controls.Find("txtMargenEntrePerfil", True)(0).Text = ""
                    Assert.Throws(Of InvalidCastException)(Sub() CType(f.Controls.Find("cmdPerfilesTrans", True)(0), Button).PerformClick())
                Finally
                    f.Close()
                End Try
                Assert.Equal(2, d.Seen.Where(Function(s) s.Contains("sección tipo desconocida")).Count())
                Assert.Contains(d.Seen, Function(s) s.Contains("Intervalo no válido"))
            End Using
            ' The singular PK 82,5 is kept and its section written in its place: the section after it moves on.
            Assert.Equal("2:82.5", h.Scalar("SELECT group_concat(IDRamal || ':' || PK) FROM TAB_PerfilesTrans_pks"))
            ' Orden follows PK order, so 82.5 takes 5 and 100 moves on to 6.
            Assert.Equal("0.0:1;25.0:2;50.0:3;75.0:4;82.5:5;100.0:6", h.Scalar("SELECT group_concat(pk || ':' || Orden, ';') FROM (SELECT DISTINCT pk, Orden FROM PerfilesTrans ORDER BY pk)"))
            ' Below this, each section row past PK 80 in zones 2 and 3 is paired with the same
            ' zone's row at the previous PK, and its volume must equal length × mean area. For
            ' example, from 75 to 82.5 it is 7.5 × (S75 + S82.5) / 2. Two zones at 82.5 and 100
            ' give 4 rows.
            Assert.InRange(CDbl(h.Scalar("SELECT MIN(ZMin) FROM PerfilesTrans WHERE pk=82.5")), 95.0, 110.0)
            ' Zones 2 and 3 (materials of their own) take their own volumes between 75, 82,5 and 100.
            Assert.Equal(4L, h.Scalar("SELECT COUNT(*) FROM PerfilesTrans b JOIN PerfilesTrans a ON a.IndexCamada = b.IndexCamada AND a.pk = (SELECT MAX(pk) FROM PerfilesTrans WHERE pk < b.pk) " &
                                      "WHERE b.pk > 80 AND b.IndexCamada IN (2, 3) AND abs(b.VolExcavacion - (b.pk - a.pk) * (a.SExcavacion + b.SExcavacion) / 2) < 0.001"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        End Try
    End Sub

    <Fact>
    Public Sub PK_along_a_branch_counts_from_its_start_PK_across_its_arcs()
        ' Branch 1 starts at PK 500.
        Dim h = Host(Muestra & "UPDATE TAB_Ramals SET pkini=500 WHERE IDRamal=1")
        Dim oProj As New cProjecte(g_oGlobals.sConnString, "R1", g_oGlobals)
        ' 500 + 150 m: on A2, 50 m past N2; branch 2 starts at 0 at the fork.
        Dim oV = oProj.GetPointFromRamalPK(1, 650)
        Assert.Equal("A2", oV.IDArc)
        Assert.Equal(150.0, oV.X, 6)
        ' Z follows A2 from 95 at N2 to 90 at N3: 50 m out of 100 gives 92.5.
        Assert.Equal(92.5, oV.Z, 6)
        ' A3 runs up x 100, so branch 2 at PK 20 is at x 100.
        Assert.Equal(100.0, oProj.GetPointFromRamalPK(2, 20).X, 6)
        ' 701 is 1 m past the branch's end at 700 (500 + 200), so no point is returned.
        Assert.Null(oProj.GetPointFromRamalPK(1, 701))
    End Sub

End Class
