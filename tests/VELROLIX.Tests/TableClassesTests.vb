Imports System.Linq
Imports Xunit

''' <summary>
''' Table classes no job test reaches, through their own load/save methods on the connection the host start gives
''' (g_oGlobals.sConnString). cTab_Goteros and cTab_ventosas: CatalogueJobsTests; cTab_Programas_RI: HydraulicJobsTests (J41, J42).
''' </summary>
Public Class TableClassesTests

    <Fact>
    Public Sub TabRamals_saves_one_network_after_its_rows_and_reads_them_back()
        ' TestHost starts the add-in, which sets g_oGlobals.sConnString for the table class. The
        ' largest OBJECTID is 9, so the new rows are expected to get 10 and 11.
        Dim oHost As New TestHost("INSERT INTO TAB_Ramals (OBJECTID, Red, IDRamal, Ramal, pkini) VALUES (4, 'R1', 1, 'Old', 0), (9, 'R2', 1, 'Other', 0);")
        Dim oTab As New cTab_Ramals(g_oGlobals.sConnString)
        ' Only R1 rows are deleted; the R2 row with OBJECTID 9 must still be there when the test
        ' ends.
        Assert.True(oTab.DeleteSAllRecords("R1"))
        ' The new rows carry no OBJECTID, yet Sur is expected at 11, which is one past Norte at
        ' 10.
        Assert.True(oTab.SaveAll(New List(Of cTab_Ramals) From {New cTab_Ramals With {.Red = "R1", .IDRamal = 1, .NomRamal = "Norte"},
                                                                 New cTab_Ramals With {.Red = "R1", .IDRamal = 2, .NomRamal = "Sur"}}))
        ' New ids follow the table's largest (9); R2 is untouched.
        Assert.Equal("Sur", CStr(oHost.Scalar("SELECT Ramal FROM TAB_Ramals WHERE OBJECTID=11 AND Red='R1' AND IDRamal=2")))
        Dim l = oTab.GetListOfRamlas("R1")
        ' The list is still read after Dispose, so its rows do not depend on the open table.
        oTab.Dispose()
        Assert.Equal({"Norte", "Sur"}, l.Select(Function(r) r.NomRamal).ToArray())
        ' Projecte was never set on the saved rows, but it is read back as "NO".
        Assert.Equal("NO", l(0).Projecte)
        Assert.Equal(1L, CLng(oHost.Scalar("SELECT COUNT(*) FROM TAB_Ramals WHERE Red='R2'")))
    End Sub

    <Fact>
    Public Sub TurnosBalsas_saves_one_network_after_its_rows_and_reads_them_back()
        Dim oHost As New TestHost("INSERT INTO TAB_Turnos_Balsas (Red, Turno, PMin, HMax) VALUES ('R1', 1, 10, 100), ('R2', 1, 20, 200);")
        Dim oTab As New cTAB_Turnos_Balsas(g_oGlobals.sConnString)
        Assert.True(oTab.DeleteSAllRecords("R1"))
        Assert.True(oTab.SaveAll(New List(Of cTAB_Turnos_Balsas) From {New cTAB_Turnos_Balsas With {.Red = "R1", .Turno = 2, .PMin = 30, .HMax = 130}}))
        Dim l = oTab.GetListOfElements()
        oTab.Dispose()
        ' GetListOfElements takes no network, and the untouched R2 row comes back before the newly
        ' saved R1 row.
        Assert.Equal({"R2 1 20 200", "R1 2 30 130"}, l.Select(Function(t) t.Red & " " & t.Turno & " " & t.PMin & " " & t.HMax).ToArray())
        ' Two rows remain: the old R1 row was deleted, one R1 row was added and the R2 row was
        ' kept.
        Assert.Equal(2L, CLng(oHost.Scalar("SELECT COUNT(*) FROM TAB_Turnos_Balsas")))
    End Sub

    <Fact>
    Public Sub Tematicos_are_read_in_order_with_their_layers_and_removed_layers()
        ' Orden runs against ID, so Caudales (ID 2, Orden 1) must come before Presiones. Tematico
        ' 1 has a bare layer name with a relative folder, and a .lyr name with no folder.
        Dim oHost As New TestHost("INSERT INTO Tab_Tematicos (ID, Orden, Nombre) VALUES (1, 2, 'Presiones'), (2, 1, 'Caudales');" &
                                  "INSERT INTO Tab_Tematicos_Lyrs (ID_Tematico, LyrFile, LyrFolder, Orden, FiltraRed) VALUES (1, 'Nodos', 'Lyr', 2, 1), (1, 'Arcos.lyr', NULL, 1, 0);" &
                                  "INSERT INTO Tab_Tematicos_RemoveLayer (ID_Tematico, RemoveTOCLayer, Concatena_red) VALUES (2, 'Parcelas', 1);")
        Dim oTab As New cTab_Tematicos(g_oGlobals.sConnString)
        ' The folder given here is the base that a relative LyrFolder such as 'Lyr' is joined to.
        Dim l = oTab.GetTematicos("C:\Sim")
        oTab.Dispose()
        Assert.Equal({"Caudales", "Presiones"}, l.Select(Function(t) t.ToString).ToArray())
        ' l(1) is Presiones. Its layers come back sorted by Orden, and the bare name 'Nodos' gains
        ' the .lyr extension while 'Arcos.lyr' is kept as it is.
        Assert.Equal({"Arcos.lyr", "Nodos.lyr"}, l(1).lTematicoLyrs.Select(Function(y) y.slyrFile).ToArray())
        Assert.Equal("C:\Sim\Lyr", l(1).lTematicoLyrs(1).slyrFolder)
        ' FiltraRed stored as 1 reads back as True.
        Assert.True(l(1).lTematicoLyrs(1).bfiltraRed)
        ' l(0) is Caudales, whose single removed layer has Concatena_red 1.
        Assert.True(l(0).lTocRemoveLayers.Single().RemoveTOCLayerNameWithRed)
    End Sub

End Class
