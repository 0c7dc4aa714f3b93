Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The hydraulic jobs (J40, J41, J42, J44, J45) through their commands, on a sample project started as the host
''' starts it (TestHost: demo mode, a few nodes), checked against hand calculations.
'''
''' Network R1: N1 (RES, Z 100, PMin 30: head 130) --A1 1000 m, D 200, C 140--> N2 (Z 95)
'''             --A2 500 m, D 150, C 140--> N3 (TOM, Z 90, PMin 20, turn and sector 1, 10 l/s).
''' Network R2: N11 (RES, Z 100, HMax 200) --> N12 (Z 150) --> N13 (Z 110) --> N14 (TOM, Z 80); pipe PE16
'''             (PMaxima 100 m).
''' </summary>
Public Class HydraulicJobsTests

    ''' <summary>SQL of the sample rows (R1 and R2); with bPMin only R1, with its design flows and the plot under N3.</summary>
    Private Function MuestraSql(ByVal bPMin As Boolean) As String
        Dim ci = Globalization.CultureInfo.InvariantCulture
        Dim sb As New Text.StringBuilder
        sb.AppendLine("INSERT INTO TAB_TUBERIAS (Referencia, DN, Dint, Coste, Rugosidad, PMaxima, Utilisar) VALUES ('PE200', 200, 200, 30, 140, 0, 1), ('PE150', 150, 150, 20, 140, 0, 1);")
        Dim Nodo = Sub(id As String, red As String, t As String, x As Double, z As Double, pmin As Double, hmax As Double, turno As Integer, q As Double)
                       sb.AppendLine(String.Format(ci,
                            "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, TIPUS_RED, X, Y, Z, PMin, Hmax, turno, Sector, IDRamal, EN_STATUS, Q_user) VALUES " &
                            "('POINT ZM ({3} 0 {4} NaN)', '{0}', '{2}', '{1}', '{5}', {3}, 0, {4}, {6}, {7}, {8}, {8}, 1, 1, {9});",
                            id, red, t, x, z, If(t = "RES", red, ""), pmin, hmax, turno, q))
                   End Sub
        Dim Arco = Sub(id As String, red As String, ini As String, fin As String, x0 As Double, z0 As Double, x1 As Double, z1 As Double, mat As String, dint As Double, q As Double)
                       sb.AppendLine(String.Format(ci,
                            "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, TUB_DINT, TUB_Rugosidad, Q_User) VALUES " &
                            "('LINESTRING Z ({4} 0 {5}, {6} 0 {7})', '{0}', '{2}', '{3}', 'R', '{1}', 1, '{8}', {9}, 140, {10});",
                            id, red, ini, fin, x0, z0, x1, z1, mat, dint, If(q > 0, q.ToString(ci), "NULL")))
                   End Sub
        ' With bPMin the outlet N3 is node 3, the hydrant that its plot's ID_HID and pattern name.
        Dim sN3 As String = If(bPMin, "3", "N3")
        sb.AppendLine("INSERT INTO Meta (nomRed, Tipo_red) VALUES ('R1', 0);")
        sb.AppendLine("INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 1, 'R1', 0);")
        Nodo("N1", "R1", "RES", 0, 100, 30, 0, -1, 0)
        Nodo("N2", "R1", "NUS", 1000, 95, 0, 0, -1, 0)
        Nodo(sN3, "R1", "TOM", 1500, 90, 20, 0, 1, 10)
        Arco("A1", "R1", "N1", "N2", 0, 100, 1000, 95, "PE200", 200, If(bPMin, 30, 0))
        Arco("A2", "R1", "N2", sN3, 1000, 95, 1500, 90, "PE150", 150, If(bPMin, 30, 0))
        sb.AppendLine("INSERT INTO TAB_Programas_RI (ID, Nom, Turno, Red, S_T) VALUES ('1', 'P1', 1, 'R1', 'S');")
        If bPMin Then
            ' The plot's pattern (with an allocation, irrigation hours and days: the check wants them).
            sb.AppendLine("CREATE TABLE IF NOT EXISTS TAB_Dotaciones (OBJECTID INTEGER PRIMARY KEY, ID_HID INTEGER, M1 DOUBLE, M2 DOUBLE, M3 DOUBLE, M4 DOUBLE, M5 DOUBLE, M6 DOUBLE, M7 DOUBLE, M8 DOUBLE, M9 DOUBLE, M10 DOUBLE, M11 DOUBLE, M12 DOUBLE);")
            sb.AppendLine("INSERT INTO TAB_Dotaciones (ID_HID, M7) VALUES (1, 1000);")
            sb.AppendLine("INSERT INTO Patrones_Reg (ID_REG, ID_HID, ID_DOT, HRiego, DRiego, Mes, RED) VALUES ('3', '3', '1', 10, 30, 7, 'R1');")
            sb.AppendLine("INSERT INTO Parcelas (SHAPE, ID_PAR, AGRUPACIO, ID_HID, ID_ARQUETA, AREA_NETA, RED) VALUES " &
                          "('POLYGON ((1400 -50, 1600 -50, 1600 50, 1400 50, 1400 -50))', '1', 'G1', '3', '3', 20000, 'R1');")
        Else
            sb.AppendLine("INSERT INTO Meta (nomRed, Tipo_red) VALUES ('R2', 0);")
            sb.AppendLine("INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R2', 1, 'R2', 0);")
            sb.AppendLine("INSERT INTO TAB_TUBERIAS (Referencia, DN, Dint, Coste, Rugosidad, PMaxima, Utilisar) VALUES ('PE16', 110, 100, 10, 140, 100, 1);")
            Nodo("N11", "R2", "RES", 0, 100, 0, 200, -1, 0)
            Nodo("N12", "R2", "NUS", 100, 150, 0, 0, -1, 0)
            Nodo("N13", "R2", "NUS", 200, 110, 0, 0, -1, 0)
            Nodo("N14", "R2", "TOM", 300, 80, 0, 0, 1, 0)
            Arco("A11", "R2", "N11", "N12", 0, 100, 100, 150, "PE16", 100, 0)
            Arco("A12", "R2", "N12", "N13", 100, 150, 200, 110, "PE16", 100, 0)
            Arco("A13", "R2", "N13", "N14", 200, 110, 300, 80, "PE16", 100, 0)
        End If
        Return sb.ToString
    End Function

    ''' <summary>Chooses network sRed in the toolbar's network list.</summary>
    Private Sub EligeRed(sRed As String)
        theRedesListCtrl.RefreshRedes()
        theRedesListCtrl.cbxSimuls.SelectedItem = sRed
        Assert.Equal(sRed, ModF.getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, False))
    End Sub

    <Fact>
    Public Sub J45_VRP_study_puts_a_valve_where_the_static_pressure_passes_the_pipes_maximum()
        Dim oHost = New TestHost(MuestraSql(False))
        Using oDlg As New Dialogs(DialogResult.Yes)
            Try
                EligeRed("R2")
                oHost.Command("VELROLIX.cmdVRP_Search").OnClick()
                ' Static head 200 (the source's HMax): N12 50 m, N13 90 m, N14 120 m > 100 (PE16).
                ' The valve goes on N13, the node above N14; the most its nodes bear is
                ' min(110 + 100, 80 + 100) = 180 m, a setting of 180 - 110 = 70 m; N14 is then at 100 m.
                Assert.Equal("VRP", CStr(oHost.Scalar("SELECT TIPUS FROM Nodos WHERE IDNode='N13'")))
                Assert.Equal(70.0, CDbl(oHost.Scalar("SELECT Hmax FROM Nodos WHERE IDNode='N13'")), 6)
                Assert.Equal("NUS", CStr(oHost.Scalar("SELECT TIPUS FROM Nodos WHERE IDNode='N12'")))
                Assert.Equal("VRP", CStr(oHost.Scalar("SELECT NOM FROM TAB_NOD_EQUIPS WHERE Node_ID='N13'")))
                Assert.Contains(oDlg.Seen, Function(s) s.Contains("N13") And s.Contains("70"))
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    ''' <summary>Opens the shift-combination form of R1 through its command.</summary>
    Private Function AbreCombinaTurnos(ByVal oHost As TestHost) As frmRI_CombinaTurnos
        EligeRed("R1")
        oHost.Command("VELROLIX.cmdRI_CombinaTurnos").OnClick()
        Application.DoEvents()
        Assert.NotNull(theRICombinaTurnosForm)
        Return theRICombinaTurnosForm
    End Function

    <Fact>
    Public Sub J41_scenario_pressures_of_the_chosen_program()
        Dim oHost = New TestHost(MuestraSql(False))
        Using oDlg As New Dialogs()
            Try
                Dim oForm = AbreCombinaTurnos(oHost)
                Assert.Equal("P1", CStr(oForm.DataGridView1.Rows(0).Cells("NOM").Value))
                Assert.True(CBool(oForm.DataGridView1.Rows(0).Cells("S1").Value))
                oForm.DataGridView1.Rows(0).Selected = True

                ' J41 (the form opens on sectors): program P1 opens sector 1 (N3, 10 l/s). A1: 10.67 * 1000 * 0.01^1.852 /
                ' (140^1.852 * 0.2^4.871) = 0.5678 m, N2 at 130 - 0.5678 - 95 = 34.432 m;
                ' A2: 1.1528 m, N3 at 130 - 0.5678 - 1.1528 - 90 = 38.279 m.
                TestHost.Pulsa(oForm, "cmdCalcularPresiones")
                Assert.Equal(34.432, CDbl(oHost.Scalar("SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N2'")), 2)
                Assert.Equal(38.279, CDbl(oHost.Scalar("SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N3'")), 2)
                ' 10 l/s stored in m3/s.
                Assert.Equal(0.01, CDbl(oHost.Scalar("SELECT TUB_Q FROM Arcos WHERE IDArc='A2'")), 4)
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J44_stored_scenario_is_written_to_the_nodes_and_its_pressures_recomputed()
        Dim oHost = New TestHost(MuestraSql(False))
        Using oDlg As New Dialogs()
            Try
                Dim oForm = AbreCombinaTurnos(oHost)
                ' With sector 1 unticked every outlet is closed; the stored scenario (EN_Status)
                ' gives the static pressures 130 - 95 = 35 and 130 - 90 = 40.
                oForm.DataGridView1.Rows(0).Cells("S1").Value = False
                oForm.DataGridView1.Rows(0).Selected = True
                TestHost.Pulsa(oForm, "cmdCalcularPresiones")
                oHost.Execute("UPDATE Nodos SET Nod_PDinamica = -1")
                TestHost.Pulsa(oForm, "Button1")
                Assert.Equal(0L, CLng(oHost.Scalar("SELECT EN_Status FROM Nodos WHERE IDNode='N3'")))
                Assert.Equal(35.0, CDbl(oHost.Scalar("SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N2'")), 3)
                Assert.Equal(40.0, CDbl(oHost.Scalar("SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N3'")), 3)
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J43_EPANET_export_asks_the_web_service_and_stops_at_its_licence_refusal()
        Dim oHost = New TestHost(MuestraSql(False))
        Using oServer As New StandInServer("WebServiceStandIn.exe"), oDlg As New Dialogs()
            VELROLIX.My.MySettings.Default.sWebServiceUrl = "http://127.0.0.1:" & oServer.Port & "/SigopramWS/"
            Try
                Dim oForm = AbreCombinaTurnos(oHost)
                oForm.DataGridView1.Rows(0).Selected = True
                TestHost.Pulsa(oForm, "cmdExportEPANET")
                ' The service refuses the licence: its message is shown and the .inp stays empty.
                Assert.Contains(oDlg.Seen, Function(s) s.Contains("Licencia no válida"))
                Assert.Equal(0L, New IO.FileInfo(g_oGlobals.sENNetFile).Length)
            Finally
                VELROLIX.My.MySettings.Default.Reload()
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J42_programs_are_saved_one_row_per_ticked_sector()
        Dim oHost = New TestHost(MuestraSql(False))
        Using oDlg As New Dialogs()
            Try
                Dim oForm = AbreCombinaTurnos(oHost)
                oForm.DataGridView1.Rows(0).Cells("NOM").Value = "Mañana"
                TestHost.Pulsa(oForm, "cmdSave")
                Assert.Equal(1L, CLng(oHost.Scalar("SELECT COUNT(*) FROM TAB_Programas_RI WHERE Red='R1'")))
                Assert.Equal("Mañana", CStr(oHost.Scalar("SELECT Nom FROM TAB_Programas_RI WHERE Red='R1' AND Turno=1 AND S_T='S'")))
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J40_set_point_search_lowers_the_critical_outlet_and_reports_the_LP_saving_and_deficit_area()
        ' Terrain 109.5 m west of x 1450, 90 m east of it; an uncultivable corner 1400..1425 x -50..0 of the plot.
        Dim sMDT = "ncols 4" & vbLf & "nrows 2" & vbLf & "xllcorner 1400" & vbLf & "yllcorner -50" & vbLf & "cellsize 50" & vbLf &
                   "NODATA_value -9999" & vbLf & "109.5 90 90 90" & vbLf & "109.5 90 90 90" & vbLf
        Dim oHost = New TestHost(MuestraSql(True) & "INSERT INTO Incultivables (SHAPE) VALUES ('POLYGON ((1400 -50, 1400 0, 1425 0, 1425 -50, 1400 -50))');", sMDT)
        Using oDlg As New Dialogs()
            Try
                EligeRed("R1")
                oHost.Command("VELROLIX.cmdAjustaPMin").OnClick()
                Application.DoEvents()
                Dim oForm As frmAjustaPMin = theAjustaPminForm
                Assert.NotNull(oForm)
                oForm.txtdPMin.Text = "1"
                oForm.NIter.Text = "1"
                TestHost.Pulsa(oForm, "cmdOK")
                ' Head 100 + 30 = 130; N3 (Z 90, PMin 20) may lose 20 m over the 1.5 km at 30 l/s:
                ' j150 = 17.6369 and j200 = 4.3436 m/km, so x150 = (20 - 1.5 * 4.3436) / 13.2934 =
                ' 1.01439 km and z0 = 20000 * 1.01439 + 30000 * 0.48561 = 34856.1. Lowering N3 to 19 m
                ' gives one more metre: x150 = 1.08961, z1 = 45000 - 10000 * 1.08961 = 34103.9, a
                ' saving of 10000 / 13.2934 = 752.25.
                Assert.Equal(2, oForm.DataGridView1.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                Assert.Equal("Original", CStr(oForm.DataGridView1.Rows(0).Cells(0).Value))
                Assert.Equal(1, CInt(oForm.DataGridView1.Rows(1).Cells(0).Value))
                Assert.Equal(752.0, CDbl(oForm.DataGridView1.Rows(1).Cells(1).Value), 0)
                Assert.Equal("3", CStr(oForm.DataGridView1.Rows(1).Cells(2).Value))
                Assert.Equal(19.0, CDbl(oForm.DataGridView1.Rows(1).Cells(3).Value), 1)
                Assert.Equal(-1.0, CDbl(oForm.DataGridView1.Rows(1).Cells(4).Value), 1)
                ' The plot's 5 m cells (no Temp\IDPar yet: the IDPar grid is made on opening) have head 90 (no loss in the
                ' plot, no fixed head): at 19 m those on 109.5 m terrain fall short, 10 x 20 cells less the 5 x 10
                ' uncultivable ones, 150 x 25 m2 = 0.375 ha; saving per hectare 752.25 / 0.375 = 2006.
                Assert.Empty(oDlg.Seen)
                Assert.Equal(0.375, CDbl(oForm.DataGridView1.Rows(1).Cells(5).Value), 2)
                Assert.Equal(2006.0, CDbl(oForm.DataGridView1.Rows(1).Cells(6).Value), 0)
                ' An emptied step box ends the run quietly.
                oForm.txtdPMin.Text = ""
                TestHost.Pulsa(oForm, "cmdOK")
                Assert.Empty(oDlg.Seen)
            Finally
                TestHost.CerrarFormularios()
            End Try
        End Using
    End Sub

End Class
