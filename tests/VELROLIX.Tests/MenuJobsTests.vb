Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The jobs of the menu "Perfiles y Ramales" (issue 15), each through its command or form as the host starts them,
''' on a sample network R1:
'''   N1 RES (0,0) --A1 (branch 1)--> N2 (100,0) --A2 (branch 1)--> N3 HID (200,0)
'''                                    N2 --A3 (branch 2)--> N4 HID (100,50);  A4 N3 --> N5 (250,0) has no branch.
''' TAB_Ramals: branch 1 "Principal", branch 2 without a name.
''' </summary>
Public Class MenuJobsTests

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

    ''' <summary>The sample project opened as the host does, with its window (the owner of the add-in's forms).</summary>
    Friend Shared Function Host(Optional sql As String = Muestra, Optional mdt As String = Nothing) As TestHost
        Dim h As New TestHost(sql, mdt)
        h.App.MainWindow = New Form
        Return h
    End Function

    ''' <summary>The grid of the branch table form opened by its command.</summary>
    Private Function AbreTablaRamales(h As TestHost) As DataGridView
        h.Command("VELROLIX.cmdTab_Ramals").OnClick()
        Return CType(theTab_RamalsForm.Controls.Find("DataGridView1", True)(0), DataGridView)
    End Function

    ''' <summary>Types a value into a cell as the user does: the cell becomes current, then its value changes.</summary>
    Private Sub Escribe(g As DataGridView, fila As Integer, col As String, v As Object)
        g.CurrentCell = g.Rows(fila).Cells(col)
        g.Rows(fila).Cells(col).Value = v
    End Sub

    Private Sub Cierra()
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
                Escribe(g, 2, "Ramal", "Ramal Norte")
            Finally
                Cierra()
            End Try
        End Using
        Assert.Equal("Ramal Norte", h.Scalar("SELECT Ramal FROM TAB_Ramals WHERE IDRamal=2"))
        Assert.Equal("Ramal Norte", h.Scalar("SELECT Ramal FROM Arcos WHERE IDArc='A3'"))
        Assert.Equal("Principal", h.Scalar("SELECT Ramal FROM Nodos WHERE IDNode='N3'"))
    End Sub

    Private Sub Pulsa(nombre As String)
        CType(theTab_RamalsForm.Controls.Find(nombre, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub J02_a_new_start_PK_recounts_the_branch_and_redoes_its_PK_ticks()
        Dim h = Host()
        Using d As New Dialogs()
            Dim g = AbreTablaRamales(h)
            Try
                Escribe(g, 1, "pkini", 1000.0)
                Pulsa("cmdGuardar")
            Finally
                Cierra()
            End Try
        End Using
        Assert.Equal(1000.0, h.Scalar("SELECT pkini FROM TAB_Ramals WHERE IDRamal=1"))
        Assert.Equal(1100.0, h.Scalar("SELECT pk_ini FROM Arcos WHERE IDArc='A2'"))
        Assert.Equal(1200.0, h.Scalar("SELECT PK FROM Nodos WHERE IDNode='N3'"))
        ' Branch 1 is 200 m long: a tick every 10 m from 1+000 to 1+200, major every 100 m.
        Assert.Equal(21L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=1"))
        Assert.Equal(3L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=1 AND Tipus='MajorTick'"))
        Assert.Equal("1+150", h.Scalar("SELECT label FROM pk WHERE IDRamal=1 AND pk=1150"))
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM pk WHERE IDRamal=2"))
    End Sub

    <Fact>
    Public Sub J03_full_resync_takes_the_chosen_names_redoes_every_branch_and_warns_of_the_arc_without_branch()
        Dim h = Host()
        h.Execute("UPDATE TAB_Ramals SET Ramal_Obra='Obra ' || IDRamal")
        Using d As New Dialogs("1")
            Dim g = AbreTablaRamales(h)
            Try
                Pulsa("cmdRefrescarPKs")
            Finally
                Cierra()
            End Try
            Assert.Contains(d.Seen, Function(s) s.Contains("A4") AndAlso s.Contains("sin ramal"))
        End Using
        Assert.Equal("Obra 2", h.Scalar("SELECT Ramal FROM Arcos WHERE IDArc='A3'"))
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
                f.Controls.Find("txtIntervalo", True)(0).Text = "0"
                CType(f.Controls.Find("cmdCrear", True)(0), Button).PerformClick()
                Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM pk"))
                f.Controls.Find("txtIntervalo", True)(0).Text = "25"
                CType(f.Controls.Find("cmdCrear", True)(0), Button).PerformClick()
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
        h.Execute("UPDATE Nodos SET idRamalGen = 7 WHERE IDNode='N2'")
        Using d As New Dialogs()
            Dim oCmd = h.Command("VELROLIX.cmdFlagNodeBuscar")
            Assert.Contains("IDRamalGen", oCmd.Message)
            oCmd.OnClick()
            Assert.Contains(d.Seen, Function(s) s.Contains("Topología guardada"))
        End Using
        Assert.Equal("N3=1;N4=2", h.Scalar("SELECT group_concat(IDNode || '=' || idRamalGen, ';') FROM (SELECT * FROM Nodos WHERE idRamalGen <> -1 ORDER BY IDNode)"))
    End Sub

    <Fact>
    Public Sub J12_stations_cluster_the_equipment_within_the_distance()
        Dim h = Host()
        h.Execute("INSERT INTO Ventosas (SHAPE, ID, RED, IDRamal, pk, X, Y, Tag_Obra) VALUES ('POINT ZM (50 0 0 0)', 1, 'R1', 1, 50, 50, 0, ''), ('POINT ZM (100 45 0 0)', 2, 'R1', 2, 45, 100, 45, NULL);" &
                  "INSERT INTO Desagues (SHAPE, ID, RED, IDRamal, pk, X, Y) VALUES ('POINT ZM (60 0 0 0)', 1, 'R1', 1, 60, 60, 0)")
        Using d As New Dialogs(DialogResult.Yes, DialogResult.Yes, "20", DialogResult.No)
            h.Command("VELROLIX.cmdEstacionesCrear").OnClick()
        End Using
        ' The air valve and the drain 10 m apart make one station at their mean PK; the other air valve its own.
        Assert.Equal("1:2:55.0:55.0;2:1:45.0:100.0", h.Scalar("SELECT group_concat(IDRamal || ':' || NEquips || ':' || pk || ':' || X, ';') FROM (SELECT * FROM Estaciones ORDER BY IDRamal)"))
        Assert.Equal(h.Scalar("SELECT tag_obra FROM Estaciones WHERE IDRamal=1"), h.Scalar("SELECT Tag_Obra FROM Desagues"))
    End Sub

End Class
