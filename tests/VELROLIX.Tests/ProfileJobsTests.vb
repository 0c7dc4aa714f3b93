Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The long-profile jobs (J04-J09) through the toolbar button "Perfiles Longitudinales" and its form, on a
''' sample project: network R1, branch 1 N1 (0,0) - N2 (100,0) - N3 (200,0), branch 2 N2 - N4 (100,100), PE
''' pipes of 200 mm; the terrain rises to a hill at x 150 and falls to a hollow at x 50 along branch 1.
''' </summary>
Public Class ProfileJobsTests

    ''' <summary>
    ''' Network R1 as SQL: node 1 is the RES source, nodes 3 and 4 the TOM ends of branches 1 and 2
    ''' with FlagNode 1, and every node sits at Z 100. Each arc's ZM line carries its own PK (0 to
    ''' 100) as M. All arcs use pipe PE200 (bore 176 mm, C 140), and one Tab_PerfilesConfig row sets
    ''' the depth limits 1..1.5 m and the 5° valve angle.
    ''' </summary>
    Friend Shared ReadOnly Sample As String =
        "INSERT INTO Meta (nomRed) VALUES ('R1');" &
        "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, IDRamal, FlagNode, idRamalGen, pk, TIPUS_RED) VALUES " &
        "('POINT ZM (0 0 100 NaN)', '1', 'RES', 'R1', 0, 0, 100, 1, 0, -1, 0, 'R1')," &
        "('POINT ZM (100 0 100 NaN)', '2', 'NUS', 'R1', 100, 0, 100, 1, 0, -1, 100, '')," &
        "('POINT ZM (200 0 100 NaN)', '3', 'TOM', 'R1', 200, 0, 100, 1, 1, 1, 200, '')," &
        "('POINT ZM (100 100 100 NaN)', '4', 'TOM', 'R1', 100, 100, 100, 2, 1, 2, 100, '');" &
        "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, DN) VALUES " &
        "('MULTILINESTRING ZM ((0 0 100 0, 100 0 100 100))', '1', '1', '2', 'R', 'R1', 1, 'PE200', 200)," &
        "('MULTILINESTRING ZM ((100 0 100 0, 200 0 100 100))', '2', '2', '3', 'R', 'R1', 1, 'PE200', 200)," &
        "('MULTILINESTRING ZM ((100 0 100 0, 100 100 100 100))', '3', '2', '4', 'R', 'R1', 2, 'PE200', 200);" &
        "INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 1, 'Principal', 0), ('R1', 2, 'Norte', 0);" &
        "INSERT INTO TAB_TUBERIAS (Referencia, Material, DN, Dint, PN, Coste, Rugosidad, Utilisar) VALUES ('PE200', 'PE', 200, 176, 10, 30, 140, 1);" &
        "INSERT INTO Tab_PerfilesConfig (red, ProfTubMin, ProfTubMax, dAngVentosas, dLRadioVentosa, FactorY, ZAxisLengthMax, " &
        "BoxTuberiasH, BoxCaualesH, BoxPendientesH, BoxTerrenoH, BoxBaseRasaH, BoxEscavacionH, BoxRecobrimentoH, dGapGuitarraEjeX, " &
        "dDistaciaTitulosBarras, SeparaVPerfils, SeparaHHojas, LongitudHojaPK, PlotOrigenTotsPerfilsX, PlotOrigenTotsPerfilsY, " &
        "DIntReduccionQ, FReduccionCaudal, DistMinDesagues, DistMinVentosas, deltaPksBox) VALUES " &
        "('R1', 1, 1.5, 5, 100, 10, 100, 10, 10, 10, 10, 10, 10, 10, 5, 20, 500, 500, 1000, 0, -1000, 0.8, 1, 20, 20, 10);"

    ''' <summary>Terrain grid (2 m cells over -50..250 x -50..150): 100 m rising 2 m in 100 m northwards, a 6 m hill at (150,0), a 6 m hollow at (50,0).</summary>
    Friend Shared Function Terreno() As String
        ' ASCII grid header: 151 × 101 cells of 2 m whose lower-left corner at -51 puts cell
        ' centres on -50, -48 … 250 in x and -50 … 150 in y; rows run north to south, so row 0 is
        ' y 150.
        Dim sb As New StringBuilder("ncols 151" & vbLf & "nrows 101" & vbLf & "xllcorner -51" & vbLf & "yllcorner -51" & vbLf & "cellsize 2" & vbLf & "NODATA_value -9999" & vbLf)
        For r = 0 To 100
            Dim y = 150 - r * 2
            sb.AppendLine(String.Join(" ", Enumerable.Range(0, 151).Select(Function(c)
                                                                              Dim x = -50 + c * 2
                                                                              ' Each Gaussian falls to 1/e at about 28 m from its
                                                                              ' centre (d² = 800). On branch 1 (y 0) this gives
                                                                              ' about 106 at x 150, about 94 at x 50, and at x 100
                                                                              ' the two cancel to 100.
                                                                              Dim z = 100 + 0.02 * y + 6 * Math.Exp(-((x - 150) ^ 2 + y ^ 2) / 800) - 6 * Math.Exp(-((x - 50) ^ 2 + y ^ 2) / 800)
                                                                              ' Three decimals in the invariant culture, so the
                                                                              ' grid text is the same whatever culture is on the
                                                                              ' thread.
                                                                              Return z.ToString("0.###", CultureInfo.InvariantCulture)
                                                                          End Function)))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Chooses R1, clicks "Perfiles Longitudinales" and returns its form with both branches selected.</summary>
    Private Shared Function AbreFormulario(h As TestHost) As frmVentosasDesagues
        ' Refreshes the network list so R1 is there to pick before the command runs.
        theRedesListCtrl.RefreshRedes()
        theRedesListCtrl.cbxSimuls.SelectedItem = "R1"
        ' The command opens the form without blocking, so the test keeps driving it through
        ' theVentosasDesaguesForm.
        h.Command("VELROLIX.cmdPerfilesVentosasDesagues").OnClick()
        Dim f = theVentosasDesaguesForm
        Assert.NotNull(f)
        ' Lets queued window messages run so the form has loaded its branch list before the list
        ' is read.
        Application.DoEvents()
        ' Selects every listed branch; tests that want fewer deselect afterwards.
        For i = 0 To f.lstRamales.Items.Count - 1
            f.lstRamales.SetSelected(i, True)
        Next
        Return f
    End Function

    ''' <summary>Closes the form and gives the thread back the culture the form changed (comma decimals).</summary>
    Private Shared Sub Cierra(f As frmVentosasDesagues)
        ' Each test calls this from a Finally block, so a failed assertion still closes the form
        ' and restores the culture for the next test.
        f.Close()
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
    End Sub

    ''' <summary>Shows the button's tab page (a hidden button takes no click) and clicks it.</summary>
    Private Shared Sub Pulsa(f As frmVentosasDesagues, oPagina As TabPage, oBoton As Button)
        f.TabControl1.SelectedTab = oPagina
        ' Button.PerformClick raises Click only when the button can be selected, hence the tab
        ' switch and the message pump first.
        Application.DoEvents()
        oBoton.PerformClick()
    End Sub

    <Fact>
    Public Sub J04_draws_the_profiles_of_both_branches_with_the_pipe_between_the_depth_limits()
        ' Node 2 of branch 1 (pk 1100, 100 m from its start at 1000) is a model node, within the PKs of branch 2 as well.
        Dim h As New TestHost(Sample & "UPDATE Nodos SET TIPUS = 'NOD' WHERE IDNode = '2'; UPDATE TAB_Ramals SET pkini = 1000 WHERE IDRamal = 1; UPDATE Nodos SET pk = pk + 1000 WHERE IDRamal = 1;", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                Assert.Equal(2, f.lstRamales.Items.Count)
                f.chkUbicaPE.Checked = True
                f.chkUbicaNodos.Checked = True
                f.chkRepresentaPiezometricas.Checked = True
                Pulsa(f, f.TabPage7, f.cmdOK)
                ' Dialogs records each message box shown while it is alive; an empty Seen means
                ' the drawing ran without a prompt.
                Assert.Empty(d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        For Each iRamal In {1, 2}
            ' Exactly one pipe line per branch.
            Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Perfiles_Lin WHERE Layer = 'Pipe' AND IDRamal = " & iRamal))
        Next
        ' Node 2 is also where branch 2's arc 3 starts, yet a single distinct Nodos point exists,
        ' on branch 1.
        Assert.Equal("1 POINT (100 100)", h.Scalar("SELECT group_concat(DISTINCT IDRamal || ' ' || SHAPE) FROM Perfiles_PT WHERE Layer = 'Nodos'"))
        ' Depth of the pipe under the terrain at each PK box: inside ProfTubMin..ProfTubMax (1 m..1.5 m).
        Dim sDepths = CStr(h.Scalar("SELECT group_concat(label, ' ') FROM Perfiles_Lin WHERE Layer = 'Box_Depth'"))
        ' Labels may carry the comma decimals of the form's culture, so commas become points
        ' before parsing.
        Dim lDepths = sDepths.Split(" "c).Select(Function(x) Double.Parse(x.Replace(",", "."), CultureInfo.InvariantCulture)).ToList()
        Assert.True(lDepths.Count > 20)
        Assert.All(lDepths, Sub(x) Assert.InRange(x, 1.0, 1.5))
    End Sub

    <Fact>
    Public Sub J04_cancelling_the_crown_tolerance_prompt_stops_the_drawing()
        Dim h As New TestHost(Sample, Terreno())
        ' "Encaje SI": the warning (OK), trace option 2, then Cancel on its tolerance.
        Using d As New Dialogs(DialogResult.OK, "2", DialogResult.Cancel)
            Dim f = AbreFormulario(h)
            Try
                f.optEncajaSI.Checked = True
                Pulsa(f, f.TabPage7, f.cmdOK)
                ' All three prompts were reached, the last being the one cancelled.
                Assert.Equal(3, d.Seen.Count)
            Finally
                Cierra(f)
            End Try
        End Using
        ' Cancelling leaves no profile line at all, for either branch.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Perfiles_Lin"))
    End Sub

    <Fact>
    Public Sub J04_a_sheet_whose_pipe_has_no_height_keeps_its_data_strip()
        ' The pipe line holds only the no-data height -9999: no cover value, the other bands are still stored.
        Dim h As New TestHost(Sample)
        ' Three vertices at PK 0, 50 and 100, each with the no-data height -9999.
        Dim lAV = Enumerable.Range(0, 3).Select(Function(i) New cArcosVertices With {.pkIn = i * 50, .Z = -9999, .IDArc = "1", .iRamal = 1}).ToList()
        ' No terrain is given to this host; the project is built on the globals the TestHost just
        ' set.
        Dim oPerfil As New cPerfilesL(New cProjecte(g_oGlobals.sConnString, "R1", g_oGlobals)) With {.oGAM = g_oGlobalsArcGis, .RamalID = 1, .Red = "R1", .lTuberiaAV = lAV}
        Using d As New Dialogs()
            ' DibujaGuitarra is private, so it is reached through reflection with its eleven
            ' arguments in order.
            GetType(cPerfilesL).GetMethod("DibujaGuitarra", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(oPerfil, New Object() {lAV, 0.0, 1, 0, 0.0, 0.0, 0.0, 100.0, 0.0, 100.0, 20})
            Assert.Empty(d.Seen)
        End Using
        ' Terrain and cover ticks every 20 m over 0..100 m, and one more at the end.
        Assert.Equal("7 7", h.Scalar("SELECT SUM(Layer = 'Box_MDT') || ' ' || SUM(Layer = 'Box_PipeCover') FROM Perfiles_Lin"))
    End Sub

    <Fact>
    Public Sub J04_a_model_node_whose_service_connection_reaches_no_plot_is_drawn_with_its_other_connections()
        ' Node 2 also feeds hydrant 5 by a service connection (arc E) that no plot has as its outlet.
        Dim h As New TestHost(Sample & "UPDATE Nodos SET TIPUS = 'NOD' WHERE IDNode = '2';" &
            "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z) VALUES ('POINT ZM (100 -20 100 NaN)', '5', 'HID', 'R1', 100, -20, 100);" &
            "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, TUB_MATERIAL, DN) VALUES ('MULTILINESTRING ZM ((100 0 100 0, 100 -20 100 20))', '4', '2', '5', 'E', 'R1', 'PE200', 200);", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                ' Only the first listed branch stays selected.
                f.lstRamales.ClearSelected()
                f.lstRamales.SetSelected(0, True)
                f.chkUbicaNodos.Checked = True
                Pulsa(f, f.TabPage7, f.cmdOK)
                ' The one prompt is the missing-plot warning for hydrant 5; drawing goes on after
                ' it.
                Assert.Single(d.Seen)
                Assert.Contains("no existen parcelas", d.Seen(0))
            Finally
                Cierra(f)
            End Try
        End Using
        ' The node, the branch leaving it and the hydrant (without a plot name) are drawn, and so is the data strip.
        Assert.Equal("DER:Norte;HID:;NOD:", h.Scalar("SELECT group_concat(TIPO || ':' || label, ';') FROM (SELECT TIPO, label FROM Perfiles_PT WHERE Layer = 'Nodos' ORDER BY TIPO)"))
        Assert.True(CLng(h.Scalar("SELECT COUNT(*) FROM Perfiles_Lin WHERE Layer = 'Box_Depth'")) > 0)
    End Sub

    <Fact>
    Public Sub J05_puts_air_valves_at_the_high_points_and_drains_at_the_low_points()
        Dim h As New TestHost(Sample, Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                f.TabControl1.SelectedTab = f.TabPage7
                f.optUbicaVDSi.Checked = True
                Pulsa(f, f.TabPage7, f.cmdOK)
                Assert.Empty(d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        ' Branch 1: the hill top (x 150) gets a valve, the hollow (x 50) the only drain; both shown on the profile.
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Ventosas WHERE IDRamal = 1 AND pk BETWEEN 145 AND 155"))
        ' Branch 2 climbs northwards with the terrain, so the hollow at x 50 gives the only sag.
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Desagues"))
        Assert.InRange(CDbl(h.Scalar("SELECT pk FROM Desagues WHERE IDRamal = 1")), 45.0, 55.0)
        ' Profile points are the valves plus the single drain; no node points were asked for.
        Assert.Equal(h.Scalar("SELECT COUNT(*) FROM Ventosas") + 1L, h.Scalar("SELECT COUNT(*) FROM Perfiles_PT"))
    End Sub

    ''' <summary>Air-valve catalogue (m³/h ranges, type V).</summary>
    Friend Const Catalogo As String =
        "INSERT INTO TAB_VENTOSAS (DVentosa, QinMin_m3h, QinMax_m3h, Tipo) VALUES ('DN50', 0, 100, 'V'), ('DN80', 100, 300, 'V'), ('DN100', 300, 1000, 'V'), ('DN150', 1000, 100000, 'V');"

    ''' <summary>J05 on the sample: both branches drawn with the valves and drains placed.</summary>
    Private Shared Sub DibujaYUbica(f As frmVentosasDesagues)
        f.TabControl1.SelectedTab = f.TabPage7
        f.optUbicaVDSi.Checked = True
        Pulsa(f, f.TabPage7, f.cmdOK)
    End Sub

    <Fact>
    Public Sub J06_sizes_the_air_valves_from_the_catalogue()
        Dim h As New TestHost(Sample & Catalogo, Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                DibujaYUbica(f)
                ' Sizing runs on the valves the drawing just placed, from the other tab.
                Pulsa(f, f.TabPage3, f.cmdDimensionaVentosasDesagues)
                Assert.Equal({"SIGOPRAM: Dimensionamiento de ventosas concluido"}, d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        ' Every valve got a positive air flow.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas WHERE NOT Qm3h > 0"))
        ' The flow takes the pipe's C from the catalogue (TAB_TUBERIAS.Rugosidad 140).
        Assert.Equal(140.0, h.Scalar("SELECT DISTINCT TUB_HW FROM Ventosas"))
        ' Each valve takes the catalogue size whose air-flow range holds its flow.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas v WHERE NOT EXISTS (SELECT 1 FROM TAB_VENTOSAS t " &
                                  "WHERE t.Tipo = 'V' AND v.Qm3h >= t.QinMin_m3h AND v.Qm3h < t.QinMax_m3h AND t.DVentosa = v.DN)"))
    End Sub

    <Fact>
    Public Sub J05_with_sizing_on_sizes_the_valves_it_places()
        ' An older valve on branch 1 is replaced by the placed ones.
        Dim h As New TestHost(Sample & Catalogo & "INSERT INTO Ventosas (SHAPE, IDRamal, pk, IDArc, X, Y, Z, RED) VALUES ('POINT (80 0)', 1, 80, '1', 80, 0, 97, 'R1');", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                ' With this box checked, placing also sizes, so no separate sizing click is
                ' needed.
                f.chkDimensionaVentDes.Checked = True
                DibujaYUbica(f)
                Assert.Empty(d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        ' The old pk 80 valve is gone, since placing replaces the branch's stored valves.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas WHERE pk = 80"))
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas WHERE NOT Qm3h > 0"))
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas v WHERE NOT EXISTS (SELECT 1 FROM TAB_VENTOSAS t " &
                                  "WHERE t.Tipo = 'V' AND v.Qm3h >= t.QinMin_m3h AND v.Qm3h < t.QinMax_m3h AND t.DVentosa = v.DN)"))
    End Sub

    <Fact>
    Public Sub J04_keeps_each_sectioning_valve_and_generic_element_on_its_own_branch_and_network()
        ' Two sectioning valves of R1, one per branch, and one generic element of network R2 whose
        ' IDArc 11 is no arc of R1.
        Dim h As New TestHost(Sample & "INSERT INTO Seccionamientos (SHAPE, IDRamal, pk, IDArc, X, Y, Z, RED) VALUES " &
                              "('POINT (60 0)', 1, 60, '1', 60, 0, 97, 'R1'), ('POINT (100 50)', 2, 50, '3', 100, 50, 99, 'R1');" &
                              "INSERT INTO ElementosGenericos (SHAPE, IDRamal, pk, IDArc, RED) VALUES ('POINT (30 -40)', 1, 30, '11', 'R2');", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                Pulsa(f, f.TabPage7, f.cmdOK)
                Assert.Empty(d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        ' In OBJECTID order, each row keeps its branch and PK after drawing, neither moved nor
        ' duplicated.
        Assert.Equal("1 60.0|2 50.0", h.Scalar("SELECT group_concat(IDRamal || ' ' || pk, '|') FROM (SELECT IDRamal, pk FROM Seccionamientos ORDER BY OBJECTID)"))
        ' A generic element of another network on a branch 1 stays that network's, once.
        Assert.Equal("R2", h.Scalar("SELECT group_concat(RED) FROM ElementosGenericos"))
    End Sub

    <Fact>
    Public Sub J07_sizes_the_drains_from_the_pipe_bore()
        ' Every arc gets PN 10, which the drain takes; its DN row is chosen by bore.
        Dim h As New TestHost(Sample & "UPDATE Arcos SET PN = 10; INSERT INTO Tab_Desagues (ID, DN, Tub_DintMin, Tub_DintMax) VALUES (1, 50, 0, 150), (2, 80, 150, 300), (3, 100, 300, 600);", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                DibujaYUbica(f)
                Pulsa(f, f.TabPage3, f.Button2)
                Assert.Equal({"SIGOPRAM: Dimensionamiento de desagües concluido"}, d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        ' The 176 mm bore of PE200 lies in the 150..300 mm row: a DN 80 drain, of its pipe's PN.
        Assert.Equal("80.0|10.0", h.Scalar("SELECT DN || '|' || PN FROM Desagues"))
    End Sub

    <Fact>
    Public Sub J07_sizes_only_the_drains_of_the_chosen_network_and_selected_branches()
        ' A second network R2 with a branch 1 and a drain of its own; a drain on R1's branch 2, left unselected.
        Dim h As New TestHost(Sample & "UPDATE Arcos SET PN = 10; INSERT INTO Tab_Desagues (ID, DN, Tub_DintMin, Tub_DintMax) VALUES (1, 50, 0, 150), (2, 80, 150, 300);" &
            "INSERT INTO Meta (nomRed) VALUES ('R2');" &
            "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, IDRamal, FlagNode, idRamalGen, pk, TIPUS_RED) VALUES " &
            "('POINT ZM (0 -40 100 NaN)', '11', 'RES', 'R2', 0, -40, 100, 1, 0, -1, 0, 'R2'), ('POINT ZM (100 -40 100 NaN)', '12', 'TOM', 'R2', 100, -40, 100, 1, 1, 1, 100, '');" &
            "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, DN, PN) VALUES ('MULTILINESTRING ZM ((0 -40 100 0, 100 -40 100 100))', '11', '11', '12', 'R', 'R2', 1, 'PE200', 200, 10);" &
            "INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R2', 1, 'Sur', 0);" &
            "INSERT INTO Desagues (SHAPE, IDRamal, pk, IDArc, X, Y, Z, RED) VALUES ('POINT (50 0)', 1, 50, '1', 50, 0, 93, 'R1'), ('POINT (30 -40)', 1, 30, '11', 30, -40, 98, 'R2'), ('POINT (100 50)', 2, 50, '3', 100, 50, 101, 'R1');", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                ' Branch 2 is found by its IDRamal rather than by its place in the list, then
                ' deselected.
                f.lstRamales.SetSelected(f.lstRamales.Items.Cast(Of cTab_Ramals)().ToList().FindIndex(Function(r) r.IDRamal = 2), False)
                Pulsa(f, f.TabPage3, f.Button2)
                Assert.Equal({"SIGOPRAM: Dimensionamiento de desagües concluido"}, d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        ' Only R1's branch 1 drain gets DN 80; R2's drain and the drain on deselected branch 2
        ' keep a null DN.
        Assert.Equal("R1 50.0 80.0|R2 30.0 -|R1 50.0 -", h.Scalar("SELECT group_concat(RED || ' ' || pk || ' ' || ifnull(DN, '-'), '|') FROM (SELECT * FROM Desagues ORDER BY OBJECTID)"))
    End Sub

    <Fact>
    Public Sub J08_sizes_the_vertical_thrust_block_from_the_thrust_at_the_bend()
        ' Every arc gets a static pressure of 60 m; the block sits at the hill top on arc 2.
        Dim h As New TestHost(Sample & "UPDATE Arcos SET TUB_PEstatica = 60;" &
            "INSERT INTO MacizosV (SHAPE, IDRamal, pk, IDArc, X, Y, Z, RED) VALUES ('POINT (150 0)', 1, 150, '2', 150, 0, 104.5, 'R1');" &
            "INSERT INTO Tab_Macizos (Tipo, VolMin, VolMax) VALUES ('M1', 0, 0.1), ('M2', 0.1, 1), ('M3', 1, 100);", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                Pulsa(f, f.TabPage7, f.cmdOK)
                ' Drawing first, then the vertical-block sizing.
                Pulsa(f, f.TabPage3, f.Button3)
                Assert.Equal({"SIGOPRAM: Dimensionamiento de macizos verticales concluido"}, d.Seen)
            Finally
                Cierra(f)
            End Try
        End Using
        ' Volume = thrust 2·P·A·sin(θ/2) (θ the steeper grade's angle, P the static 60 m plus the 40 m margin) times the
        ' safety coefficient 1.5 over the density, and the type of its catalogue row.
        Dim dVol = CDbl(h.Scalar("SELECT Vol FROM MacizosV"))
        Dim dMax = CDbl(h.Scalar("SELECT mMax FROM MacizosV"))
        Assert.True(dMax > 0.01)
        ' 60 m static plus the 40 m margin.
        Assert.Equal(100.0, CDbl(h.Scalar("SELECT P FROM MacizosV")))
        ' A bore of 176 mm gives A ≈ 0.02433 m², so the factor before the sine is 2 × 100 ×
        ' 0.02433 × 1.5 / 2.3 ≈ 3.17; only mMax is read back from the table.
        Assert.Equal(2 * 100 * Math.PI * 0.176 ^ 2 / 4 * Math.Sin(Math.Atan(dMax) / 2) * 1.5 / 2.3, dVol, 6)
        ' The type is the catalogue row whose VolMin..VolMax holds the volume, both ends included.
        Assert.Equal(h.Scalar("SELECT Tipo FROM Tab_Macizos WHERE VolMin <= " & dVol.ToString(CultureInfo.InvariantCulture) & " AND VolMax >= " & dVol.ToString(CultureInfo.InvariantCulture)),
                     h.Scalar("SELECT TipoMacizo FROM MacizosV"))
    End Sub

    <Fact>
    Public Sub J08_leaves_a_block_on_an_unknown_arc_unsized_and_sizes_only_the_selected_branches()
        ' Branch 1: a block on arc 2 and one on an arc that does not exist; branch 2: a block sized before.
        Dim h As New TestHost(Sample & "UPDATE Arcos SET TUB_PEstatica = 60;" &
            "INSERT INTO MacizosV (SHAPE, IDRamal, pk, IDArc, X, Y, Z, RED) VALUES ('POINT (150 0)', 1, 150, '2', 150, 0, 104.5, 'R1'), ('POINT (60 0)', 1, 60, '99', 60, 0, 95, 'R1');" &
            "INSERT INTO MacizosV (SHAPE, IDRamal, pk, IDArc, X, Y, Z, RED, TipoMacizo, Vol) VALUES ('POINT (100 50)', 2, 50, '3', 100, 50, 101, 'R1', 'M3', 5);" &
            "INSERT INTO Tab_Macizos (Tipo, VolMin, VolMax) VALUES ('M1', 0, 0.1), ('M2', 0.1, 1), ('M3', 1, 100);", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                Pulsa(f, f.TabPage7, f.cmdOK)
                ' After drawing, branch 2 is deselected before sizing.
                f.lstRamales.SetSelected(f.lstRamales.Items.Cast(Of cTab_Ramals)().ToList().FindIndex(Function(r) r.IDRamal = 2), False)
                Pulsa(f, f.TabPage3, f.Button3)
                Assert.Equal(2, d.Seen.Count)
                ' The block on arc 99 is reported and skipped, ahead of the completion message.
                Assert.EndsWith("IDArc (99) no existente", d.Seen(0))
                Assert.Equal("SIGOPRAM: Dimensionamiento de macizos verticales concluido", d.Seen(1))
            Finally
                Cierra(f)
            End Try
        End Using
        ' The arc 2 block's volume falls in 0.1..1, hence M2.
        Assert.Equal("M2", h.Scalar("SELECT TipoMacizo FROM MacizosV WHERE IDArc = '2'"))
        ' The block of the branch left unselected keeps its stored sizing.
        Assert.Equal("M3|5.0", h.Scalar("SELECT TipoMacizo || '|' || Vol FROM MacizosV WHERE IDRamal = 2"))
    End Sub

    ''' <summary>Chooses a file in the host's catalog dialog (its folder and name boxes), then OK.</summary>
    Private Class EligeEnCatalogo
        Implements IDisposable
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread, so it runs inside the message loop of the
        ''' modal dialog that the click opens and can fill that dialog in.
        ''' </summary>
        Private WithEvents m_timer As New Timer With {.Interval = 50}
        Private ReadOnly m_sCarpeta As String, m_sNombre As String
        Public Sub New(sCarpeta As String, sNombre As String)
            m_sCarpeta = sCarpeta
            m_sNombre = sNombre
            ' Started at construction, before the click that opens the dialog, and ticking until
            ' disposed.
            m_timer.Start()
        End Sub
        Private Sub Responde(sender As Object, e As EventArgs) Handles m_timer.Tick
            ' OpenForms is copied first because clicking OK closes the dialog and changes the
            ' collection being walked.
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                ' The catalog dialog is told apart as a modal form holding a ListBox; other forms
                ' are left alone.
                If Not f.Modal OrElse Not f.Controls.OfType(Of ListBox)().Any() Then Continue For
                Dim lBoxes = f.Controls.OfType(Of TextBox)().ToList()
                ' The folder goes into the first TextBox in Controls order, the name into the
                ' second.
                lBoxes(0).Text = m_sCarpeta
                lBoxes(1).Text = m_sNombre
                f.Controls.OfType(Of Button)().First(Function(b) b.DialogResult = DialogResult.OK).PerformClick()
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stops the timer; the Using blocks dispose it once the click returns, after the
            ' dialog has closed.
            m_timer.Dispose()
        End Sub
    End Class

    <Fact>
    Public Sub J09_chooses_and_drops_the_profile_terrain_adds_the_profile_layer_file_and_shows_the_import_format()
        Dim h As New TestHost(Sample, Terreno())
        ' The folder of the host's geo.mdb, where MDT.asc is looked for.
        Dim sCarpeta = IO.Path.GetDirectoryName(h.GeoPath)
        Dim f = AbreFormulario(h)
        Try
            Using New EligeEnCatalogo(sCarpeta, "MDT.asc")
                Pulsa(f, f.TabPage2, f.cmdMDT)
            End Using
            Dim oMapa = h.App.MxDocument.FocusMap
            Dim lNombres = Enumerable.Range(0, oMapa.LayerCount).Select(Function(i) oMapa.Layer(i).Name).ToList()
            ' Choosing the terrain adds it to the map as layer MDT_Perfiles.
            Assert.Contains("MDT_Perfiles", lNombres)
            Using d As New Dialogs()
                Pulsa(f, f.TabPage7, f.cmdOK)
                ' OK saves the chosen terrain path in the profile settings.
                Assert.Equal(IO.Path.Combine(sCarpeta, "MDT.asc"), h.Scalar("SELECT MDT FROM Tab_PerfilesConfig"))
                Pulsa(f, f.TabPage2, f.cmdEliminaMDT)
                ' Dropping the terrain only clears the text box; the stored path changes on the
                ' next OK.
                Assert.Equal("", f.txtMDT.Text)
                Pulsa(f, f.TabPage7, f.cmdOK)
                ' ifnull treats a NULL and an empty path alike.
                Assert.Equal("", h.Scalar("SELECT ifnull(MDT, '') FROM Tab_PerfilesConfig"))
                ' "Ver Lyr": the layer file Perfiles.lyr, its layers on the project's Perfiles_Lin and Perfiles_PT.
                Pulsa(f, f.TabPage7, f.cmdVerLyr)
                Dim oGrupo = CType(Enumerable.Range(0, oMapa.LayerCount).Select(Function(i) oMapa.Layer(i)).Single(Function(l) l.Name = "Perfiles Longitudinales"), ESRI.ArcGIS.Carto.ICompositeLayer)
                Assert.Equal(2, oGrupo.Count)
                ' The first layer has features because the earlier OK drew the profiles.
                Assert.True(CType(oGrupo.Layer(0), ESRI.ArcGIS.Carto.IFeatureLayer).FeatureClass.FeatureCount(Nothing) > 0)
                Pulsa(f, f.TabPage7, f.Button1)
                ' Button1 shows the import format as a single message.
                Assert.Single(d.Seen)
                Assert.StartsWith("SIGOPRAM: Estructura de campos del fichero de importación", d.Seen(0))
            End Using
        Finally
            Cierra(f)
        End Try
    End Sub

    ' ---- The rules the jobs rest on ----

    <Fact>
    Public Sub Slope_breaks_give_a_valve_at_a_summit_and_where_a_climb_flattens_past_the_angle_and_a_drain_at_a_sag()
        Dim h As New TestHost(Sample)
        ' dAngVentosas is the break angle in degrees: at pk 10 the grade turns from 16.7° to 2.9°,
        ' a 13.8° change, above 5.
        Dim oPerfil As New cPerfilesL(New cProjecte(g_oGlobals.sConnString, "R1", g_oGlobals)) With {.dAngVentosas = 5}
        ' Grades 0.3, 0.05, 0.05, -0.1, -0.05, 0.05: 16.7° to 2.9° at pk 10 (a break), equal at 20, summit at 30,
        ' steeper to gentler fall at 40 (none), sag at 50.
        Dim aZ() As Double = {100, 103, 103.5, 104, 103, 102.5, 103}
        oPerfil.lTuberiaAV = Enumerable.Range(0, aZ.Length).Select(Function(i) New cArcosVertices With {.pkIn = i * 10, .Z = aZ(i), .iRamal = 1, .IDArc = "1"}).ToList()
        ' The normalised pipe polyline is built from the vertex heights before placing runs.
        oPerfil.oBaseTuberiaPolylineNormalizada = oPerfil.GetPolylinePerfilFromPoints(oPerfil.lTuberiaAV, cPerfilesL.AVProperty.Z)
        Dim lVentosas As New List(Of cVentosas), lDesagues As New List(Of cDesagues)
        oPerfil.UbicaDesaguesVentosas2(1, lVentosas, lDesagues)
        Assert.Equal({10.0, 30.0}, lVentosas.Select(Function(v) v.pK))
        Assert.Equal({50.0}, lDesagues.Select(Function(v) v.pK))
    End Sub

    <Fact>
    Public Sub Profile_vertices_read_back_are_classified_local_maximum_and_minimum()
        Dim h As New TestHost(Sample, Terreno())
        Dim f = AbreFormulario(h)
        Try
            Using New Dialogs()
                Pulsa(f, f.TabPage7, f.cmdOK)
            End Using
            ' A new profile on the form's project, reading back the pipe line that OK just stored.
            Dim oPerfil As New cPerfilesL(f.m_oProjecte)
            oPerfil.GetPerfilTuberiaFromFeature("1", "R1", True)
            Dim lAV = oPerfil.lTuberiaAV
            ' The highest vertex is a local maximum and the lowest a local minimum, while the
            ' first vertex stays unclassified.
            Assert.Equal(cArcosVertices.TipoVertice.Máximo_Local, lAV.OrderByDescending(Function(a) a.Z).First().Tipo)
            Assert.Equal(cArcosVertices.TipoVertice.Minimo_Local, lAV.OrderBy(Function(a) a.Z).First().Tipo)
            Assert.Equal(cArcosVertices.TipoVertice.SinClasificar, lAV(0).Tipo)
        Finally
            Cierra(f)
        End Try
    End Sub

    <Fact>
    Public Sub A_valve_past_two_drains_takes_its_slopes_from_the_nearer_drain_on()
        Dim h As New TestHost(Sample)
        Dim oPerfil As New cPerfilesL(New cProjecte(g_oGlobals.sConnString, "R1", g_oGlobals))
        ' Grade 0.5 from pk 20 to 30, 0.01 elsewhere; drains at pk 10 and 60, the valve at 150, radius 200.
        oPerfil.lTuberiaAV = Enumerable.Range(0, 21).Select(Function(i) New cArcosVertices With {.pkIn = i * 10, .Z = 100 + 0.1 * i + If(i >= 3, 5, 0), .iRamal = 1, .IDArc = "1"}).ToList()
        Dim oVentosa As New cVentosas With {.pK = 150, .IDRamal = 1}
        ' 200 is the search radius: without the drain at 60, the window behind would reach from
        ' 150 back past pk 20 into the steep step.
        oVentosa.CalculaPendientes(oPerfil, New List(Of cVentosas) From {oVentosa},
                                   New List(Of cDesagues) From {New cDesagues With {.pK = 10}, New cDesagues With {.pK = 60}}, 200)
        ' The window behind starts at the drain at 60, so the steep stretch before it does not count.
        Assert.Equal(0.01, oVentosa.m1, 6)
        Assert.Equal(0.01, oVentosa.m2, 6)
    End Sub

    <Fact>
    Public Sub A_valve_flow_no_catalogue_valve_holds_takes_an_air_valve_plus_the_first_valve_that_covers_the_rest()
        Dim oArco As New cArcos With {.IDArc = "1", .TUB_Material = "PE200", .TUB_DInt = 176}
        ' The steeper of the two grades, 0.2 by magnitude, drives the flow; the sign is dropped.
        Dim oVentosa As New cVentosas With {.IDArc = "1", .m1 = 0.1, .m2 = -0.2}
        Dim lCatalogo As New List(Of cTab_ventosas) From {
            New cTab_ventosas With {.DVentosa = "V50", .Qmin = 0, .QMax = 100, .Tipo = "V"},
            New cTab_ventosas With {.DVentosa = "V80", .Qmin = 100, .QMax = 200, .Tipo = "V"},
            New cTab_ventosas With {.DVentosa = "A1", .Qmin = 0, .QMax = 500, .Tipo = "A"}}
        oVentosa.CalculaQAduccion(New List(Of cArcos) From {oArco}, New List(Of cTuberias) From {New cTuberias With {.Referencia = "PE200", .C_HW = 140}},
                                  lCatalogo, 200, 0.5)
        ' Steeper grade 0.2, bore 176 mm (6.93"), C 140: 0.133576·√(0.2·6.93⁵)·1.4·60 = 634 m³/h (bore under 200 mm: no reduction);
        ' no V valve holds it, A1 (500) + V50 (100) falls short, A1 + V80 (200) covers it.
        Assert.Equal(0.133576 * Math.Sqrt(0.2 * (176 / 25.4) ^ 5) * 1.4 * 60, oVentosa.Qm3h, 6)
        ' The V valve comes first, the type A valve after it.
        Assert.Equal({"V80", "A1"}, oVentosa.lSelVentosas.Select(Function(v) v.DVentosa))
    End Sub

    ''' <summary>A workbook (Office Open XML) with one sheet Hoja1 of the import format and these rows.</summary>
    Private Shared Sub EscribeLibro(sPath As String, ParamArray aFilas()() As Object)
        ' Default header of the import format, with IDRamal first.
        EscribeLibro(sPath, {"IDRamal", "Ramal", "Red", "pk", "Tipo", "Obs", "DN", "PN", "PROP2", "PROP3", "PROP4"}, aFilas)
    End Sub

    ''' <summary>The same with these column names in the first row.</summary>
    Private Shared Sub EscribeLibro(sPath As String, aColumnas() As String, aFilas()() As Object)
        ' Strings become inline-string cells and anything else a numeric cell written in the
        ' invariant culture; cells carry no reference, so they fill the row from column A in
        ' order.
        Dim Celda = Function(v As Object) If(TypeOf v Is String, "<c t=""inlineStr""><is><t>" & CStr(v) & "</t></is></c>",
                                               "<c><v>" & Convert.ToString(v, CultureInfo.InvariantCulture) & "</v></c>")
        ' The header row goes first; it is cast to Object() so it joins the data rows as one
        ' sequence.
        Dim sFilas = String.Concat({CType(aColumnas, Object())}.Concat(aFilas).
            Select(Function(r) "<row>" & String.Concat(r.Select(Celda)) & "</row>"))
        Const M = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        ' ZipArchiveMode.Create makes a new archive, and ZipFile.Open throws if the file already
        ' exists.
        Using z = IO.Compression.ZipFile.Open(sPath, IO.Compression.ZipArchiveMode.Create)
            Dim Parte = Sub(sNombre As String, sXml As String)
                            Using w As New IO.StreamWriter(z.CreateEntry(sNombre).Open())
                                w.Write(sXml)
                            End Using
                        End Sub
            ' Three parts: the workbook naming sheet Hoja1, its relationship to the sheet part,
            ' and the sheet holding the rows.
            Parte("xl/workbook.xml", "<workbook xmlns=""" & M & """ xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Hoja1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
            Parte("xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Target=""worksheets/sheet1.xml""/></Relationships>")
            Parte("xl/worksheets/sheet1.xml", "<worksheet xmlns=""" & M & """><sheetData>" & sFilas & "</sheetData></worksheet>")
        End Using
    End Sub

    <Fact>
    Public Sub J04_with_the_Excel_import_places_the_listed_valve_and_drain_on_the_branch()
        Dim h As New TestHost(Sample, Terreno())
        Dim sLibro = IO.Path.Combine(IO.Path.GetDirectoryName(h.GeoPath), "Elementos.xlsx")
        ' A valve DN80 at pk 120 and a drain at pk 50, both on branch 1 of R1.
        EscribeLibro(sLibro, New Object() {1, "Principal", "R1", 120, "V", "", "DN80", "10", "", "", ""},
                             New Object() {1, "Principal", "R1", 50, "D", "Junto al camino", "100", "10", "", "", ""})
        Dim f = AbreFormulario(h)
        Try
            f.TabControl1.SelectedTab = f.TabPage7
            f.optUbicaVDSi.Checked = True
            f.chkImportarExcel.Checked = True
            ' The workbook path goes in the folder box and the sheet name in the name box.
            Using New EligeEnCatalogo(sLibro, "Hoja1")
                f.cmdSelectXls.PerformClick()
            End Using
            Using d As New Dialogs(DialogResult.OK)
                ' One prompt is expected and answered OK.
                f.cmdOK.PerformClick()
                Assert.Single(d.Seen)
            End Using
        Finally
            Cierra(f)
        End Try
        ' Each element on the branch at its PK: plan position from the axis, height from the pipe.
        Assert.Equal(120.0, h.Scalar("SELECT X FROM Ventosas WHERE pk = 120 AND IDRamal = 1 AND DN = 'DN80'"))
        Assert.Equal(50.0, h.Scalar("SELECT X FROM Desagues WHERE pk = 50 AND IDRamal = 1"))
        ' The terrain at (50,0) is about 94 m; the pipe 1 to 1.5 m below it gives 92.5 to 93.
        Assert.InRange(CDbl(h.Scalar("SELECT Z FROM Desagues")), 92.0, 94.0)
        Assert.Equal("Junto al camino", h.Scalar("SELECT obs FROM Desagues"))
    End Sub

    <Fact>
    Public Sub J04_with_the_Excel_import_by_branch_name_places_each_element_on_its_named_branch()
        Dim h As New TestHost(Sample, Terreno())
        Dim sLibro = IO.Path.Combine(IO.Path.GetDirectoryName(h.GeoPath), "Elementos.xlsx")
        ' No IDRamal column: each row names its branch.
        EscribeLibro(sLibro, {"Ramal", "Red", "pk", "Tipo", "Obs", "DN", "PN", "PROP2", "PROP3", "PROP4"},
                     {New Object() {"Principal", "R1", 120, "V", "", "DN80", "10", "", "", ""},
                      New Object() {"Norte", "R1", 50, "D", "", "100", "10", "", "", ""}})
        Dim f = AbreFormulario(h)
        Try
            f.TabControl1.SelectedTab = f.TabPage7
            f.optUbicaVDSi.Checked = True
            f.chkImportarExcel.Checked = True
            Using New EligeEnCatalogo(sLibro, "Hoja1")
                f.cmdSelectXls.PerformClick()
            End Using
            Using d As New Dialogs(DialogResult.OK)
                f.cmdOK.PerformClick()
                Assert.Single(d.Seen)
            End Using
        Finally
            Cierra(f)
        End Try
        ' Principal is branch 1, so pk 120 lands at (120,0).
        Assert.Equal("1 120.0 0.0", h.Scalar("SELECT IDRamal || ' ' || X || ' ' || Y FROM Ventosas WHERE pk = 120"))
        ' Norte is branch 2, running north from (100,0), so pk 50 lands at (100,50).
        Assert.Equal("2 100.0 50.0", h.Scalar("SELECT IDRamal || ' ' || X || ' ' || Y FROM Desagues WHERE pk = 50"))
    End Sub

End Class
