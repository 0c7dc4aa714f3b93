Imports System.IO
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports Xunit

#If PROJECTE_COMPILA Then
''' <summary>
''' The hydraulic jobs through their commands, on a sample project started as the host starts it
''' (demo mode, a few nodes). Needs cProjecte in the build (define PROJECTE_COMPILA).
'''
''' Network R1: N1 (RES, Z 100, PMin 30: head 130) --A1 1000 m, D 200, C 140--> N2 (Z 95)
'''             --A2 500 m, D 150, C 140--> N3 (TOM, Z 90, turn 1, 10 l/s).
''' Network R2: N11 (RES, Z 100, HMax 200) --> N12 (Z 150) --> N13 (Z 110) --> N14 (TOM, Z 80); pipes PE16
'''             (PMaxima 100 m).
''' </summary>
Public Class HydraulicJobsTests

    ''' <summary>Answers every message box with Yes (or OK) and keeps their texts.</summary>
    Private Class Respondedor
        Implements IDisposable
        Public ReadOnly Textos As New List(Of String)
        Private ReadOnly m_Timer As New Timer With {.Interval = 100}
        Public Sub New()
            AddHandler m_Timer.Tick, AddressOf Responde
            m_Timer.Start()
        End Sub
        Private Sub Responde(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms
                If Not f.GetType.Name.Contains("MessageBox") Then Continue For
                Dim fi = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Textos.Add(If(fi Is Nothing, f.Text, CStr(fi.GetValue(f))))
                Dim lPend As New Stack(Of Control)(f.Controls.Cast(Of Control))
                Do While lPend.Count > 0
                    Dim c As Control = lPend.Pop
                    If TypeOf c Is Button AndAlso (c.Text.Contains("Yes") Or c.Text.Contains("OK")) Then
                        CType(c, Button).PerformClick()
                        Exit Sub
                    End If
                    For Each cc As Control In c.Controls
                        lPend.Push(cc)
                    Next
                Loop
                f.Close()
                Exit Sub
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            m_Timer.Stop()
            m_Timer.Dispose()
        End Sub
    End Class

    ''' <summary>The sample project (R1 and R2) made from the template schema; returns the geo.mdb path.</summary>
    Private Function NuevoProyecto() As String
        Dim sProj = Path.Combine(Path.GetTempPath(), "hydj_" & Guid.NewGuid().ToString("N"), "Demo")
        Directory.CreateDirectory(sProj)
        Dim sGeo = Path.Combine(sProj, "geo.mdb")
        Dim sSql = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datos", "DefSimul", "geo.sql"))
        Using c As New SqliteConnection("Data Source=" & sGeo)
            c.Open()
            Dim Exec = Sub(sql As String)
                           Using cmd = c.CreateCommand()
                               cmd.CommandText = sql
                               cmd.ExecuteNonQuery()
                           End Using
                       End Sub
            Exec(sSql)
            For Each sCol In {"Nodos ADD COLUMN TIPUS_RED TEXT", "Nodos ADD COLUMN Q_user DOUBLE", "Arcos ADD COLUMN TUB_DINT DOUBLE", "Arcos ADD COLUMN TUB_Rugosidad DOUBLE"}
                Try
                    Exec("ALTER TABLE " & sCol)
                Catch ex As SqliteException
                End Try
            Next
            Exec("INSERT INTO Meta (nomRed) VALUES ('R1'), ('R2')")
            Exec("INSERT INTO TAB_TUBERIAS (Referencia, DN, Dint, Coste, Rugosidad, PMaxima, Utilisar) VALUES " &
                 "('PE200', 200, 200, 30, 140, 0, 1), ('PE150', 150, 150, 20, 140, 0, 1), ('PE16', 110, 100, 10, 140, 100, 1)")
            Dim Nodo = Sub(id As String, red As String, t As String, x As Double, z As Double, pmin As Double, hmax As Double, turno As Integer, q As Double)
                           Exec(String.Format(Globalization.CultureInfo.InvariantCulture,
                                "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, TIPUS_RED, X, Y, Z, PMin, Hmax, turno, IDRamal, EN_STATUS, Q_user) VALUES " &
                                "('POINT ZM ({3} 0 {4} NaN)', '{0}', '{2}', '{1}', '{5}', {3}, 0, {4}, {6}, {7}, {8}, 1, 1, {9})",
                                id, red, t, x, z, If(t = "RES", red, ""), pmin, hmax, turno, q))
                       End Sub
            Dim Arco = Sub(id As String, red As String, ini As String, fin As String, x0 As Double, z0 As Double, x1 As Double, z1 As Double, mat As String, dint As Double)
                           Exec(String.Format(Globalization.CultureInfo.InvariantCulture,
                                "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, TUB_DINT, TUB_Rugosidad) VALUES " &
                                "('LINESTRING Z ({4} 0 {5}, {6} 0 {7})', '{0}', '{2}', '{3}', 'R', '{1}', 1, '{8}', {9}, 140)",
                                id, red, ini, fin, x0, z0, x1, z1, mat, dint))
                       End Sub
            Nodo("N1", "R1", "RES", 0, 100, 30, 0, -1, 0)
            Nodo("N2", "R1", "NUS", 1000, 95, 0, 0, -1, 0)
            Nodo("N3", "R1", "TOM", 1500, 90, 20, 0, 1, 10)
            Arco("A1", "R1", "N1", "N2", 0, 100, 1000, 95, "PE200", 200)
            Arco("A2", "R1", "N2", "N3", 1000, 95, 1500, 90, "PE150", 150)
            Nodo("N11", "R2", "RES", 0, 100, 0, 200, -1, 0)
            Nodo("N12", "R2", "NUS", 100, 150, 0, 0, -1, 0)
            Nodo("N13", "R2", "NUS", 200, 110, 0, 0, -1, 0)
            Nodo("N14", "R2", "TOM", 300, 80, 0, 0, 1, 0)
            Arco("A11", "R2", "N11", "N12", 0, 100, 100, 150, "PE16", 100)
            Arco("A12", "R2", "N12", "N13", 100, 150, 200, 110, "PE16", 100)
            Arco("A13", "R2", "N13", "N14", 200, 110, 300, 80, "PE16", 100)
            Exec("INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 1, 'R1', 0), ('R2', 1, 'R2', 0)")
            Exec("INSERT INTO TAB_Programas_RI (ID, Nom, Turno, Red, S_T) VALUES ('1', 'P1', 1, 'R1', 'T')")
        End Using
        Return sGeo
    End Function

    Private Function Valor(sGeo As String, sSql As String) As Object
        Using c As New SqliteConnection("Data Source=" & sGeo)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = sSql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Chooses network sRed in the toolbar's network list.</summary>
    Private Sub EligeRed(sRed As String)
        theRedesListCtrl.RefreshRedes()
        theRedesListCtrl.cbxSimuls.SelectedItem = sRed
        Assert.Equal(sRed, ModF.getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, False))
    End Sub

    ''' <summary>Clicks a button of a form by its field name.</summary>
    Private Sub Pulsa(oForm As Form, sBoton As String)
        Dim oBtn As Button = CType(oForm.GetType.GetProperty(sBoton, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(oForm), Button)
        oBtn.PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub J45_VRP_study_puts_a_valve_where_the_static_pressure_passes_the_pipes_maximum()
        Dim sGeo = NuevoProyecto()
        Dim oExt = HydraulicsTests.Arranca(sGeo)
        Using oResp As New Respondedor
            Try
                EligeRed("R2")
                Dim oCmd As New cmdVRP_Search
                oCmd.OnCreate(g_App)
                oCmd.OnClick()
                ' Static head 200 (the source's HMax): N12 50 m, N13 90 m, N14 120 m > 100 (PE16).
                ' The valve goes on N13, the node above N14; the most its nodes bear is
                ' min(110 + 100, 80 + 100) = 180 m, a setting of 180 - 110 = 70 m; N14 is then at 100 m.
                Assert.Equal("VRP", CStr(Valor(sGeo, "SELECT TIPUS FROM Nodos WHERE IDNode='N13'")))
                Assert.Equal(70.0, CDbl(Valor(sGeo, "SELECT Hmax FROM Nodos WHERE IDNode='N13'")), 6)
                Assert.Equal("NUS", CStr(Valor(sGeo, "SELECT TIPUS FROM Nodos WHERE IDNode='N12'")))
                Assert.Equal("VRP", CStr(Valor(sGeo, "SELECT NOM FROM TAB_NOD_EQUIPS WHERE Node_ID='N13'")))
                Assert.Contains(oResp.Textos, Function(s) s.Contains("N13") And s.Contains("70"))
            Finally
                oExt.Shutdown()
            End Try
        End Using
    End Sub

    ''' <summary>Opens the shift-combination form of R1 through its command.</summary>
    Private Function AbreCombinaTurnos() As frmRI_CombinaTurnos
        EligeRed("R1")
        Dim oCmd As New cmdRI_CombinaTurnos
        oCmd.OnCreate(g_App)
        oCmd.OnClick()
        Application.DoEvents()
        Assert.NotNull(theRICombinaTurnosForm)
        Return theRICombinaTurnosForm
    End Function

    <Fact>
    Public Sub J41_J44_scenario_pressures_of_the_chosen_program_and_of_the_stored_scenario()
        Dim sGeo = NuevoProyecto()
        Dim oExt = HydraulicsTests.Arranca(sGeo)
        Using oResp As New Respondedor
            Try
                Dim oForm = AbreCombinaTurnos()
                Assert.Equal("P1", CStr(oForm.DataGridView1.Rows(0).Cells("NOM").Value))
                Assert.True(CBool(oForm.DataGridView1.Rows(0).Cells("T1").Value))
                oForm.DataGridView1.Rows(0).Selected = True

                ' J41: program P1 opens turn 1 (N3, 10 l/s). A1: 10.67 * 1000 * 0.01^1.852 /
                ' (140^1.852 * 0.2^4.871) = 0.5678 m, N2 at 130 - 0.5678 - 95 = 34.432 m;
                ' A2: 1.1528 m, N3 at 130 - 0.5678 - 1.1528 - 90 = 38.279 m.
                Pulsa(oForm, "cmdCalcularPresiones")
                Assert.Equal(34.432, CDbl(Valor(sGeo, "SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N2'")), 2)
                Assert.Equal(38.279, CDbl(Valor(sGeo, "SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N3'")), 2)
                ' 10 l/s stored in m3/s.
                Assert.Equal(0.01, CDbl(Valor(sGeo, "SELECT TUB_Q FROM Arcos WHERE IDArc='A2'")), 4)

                ' J44: with turn 1 unticked every outlet is closed; the stored scenario (EN_Status)
                ' gives the static pressures 130 - 95 = 35 and 130 - 90 = 40.
                oForm.DataGridView1.Rows(0).Cells("T1").Value = False
                oForm.DataGridView1.Rows(0).Selected = True
                Pulsa(oForm, "cmdCalcularPresiones")
                Pulsa(oForm, "Button1")
                Assert.Equal(0L, CLng(Valor(sGeo, "SELECT EN_Status FROM Nodos WHERE IDNode='N3'")))
                Assert.Equal(35.0, CDbl(Valor(sGeo, "SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N2'")), 3)
                Assert.Equal(40.0, CDbl(Valor(sGeo, "SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N3'")), 3)
                oForm.Close()
            Finally
                oExt.Shutdown()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J42_programs_are_saved_one_row_per_ticked_turn()
        Dim sGeo = NuevoProyecto()
        Dim oExt = HydraulicsTests.Arranca(sGeo)
        Using oResp As New Respondedor
            Try
                Dim oForm = AbreCombinaTurnos()
                oForm.DataGridView1.Rows(0).Cells("NOM").Value = "Mañana"
                Pulsa(oForm, "cmdSave")
                Assert.Equal(1L, CLng(Valor(sGeo, "SELECT COUNT(*) FROM TAB_Programas_RI WHERE Red='R1'")))
                Assert.Equal("Mañana", CStr(Valor(sGeo, "SELECT Nom FROM TAB_Programas_RI WHERE Red='R1' AND Turno=1 AND S_T='T'")))
                oForm.Close()
            Finally
                oExt.Shutdown()
            End Try
        End Using
    End Sub

End Class
#End If
