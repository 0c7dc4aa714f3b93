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
        Dim sb As New StringBuilder("ncols 151" & vbLf & "nrows 101" & vbLf & "xllcorner -51" & vbLf & "yllcorner -51" & vbLf & "cellsize 2" & vbLf & "NODATA_value -9999" & vbLf)
        For r = 0 To 100
            Dim y = 150 - r * 2
            sb.AppendLine(String.Join(" ", Enumerable.Range(0, 151).Select(Function(c)
                                                                              Dim x = -50 + c * 2
                                                                              Dim z = 100 + 0.02 * y + 6 * Math.Exp(-((x - 150) ^ 2 + y ^ 2) / 800) - 6 * Math.Exp(-((x - 50) ^ 2 + y ^ 2) / 800)
                                                                              Return z.ToString("0.###", CultureInfo.InvariantCulture)
                                                                          End Function)))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Chooses R1, clicks "Perfiles Longitudinales" and returns its form with both branches selected.</summary>
    Private Shared Function AbreFormulario(h As TestHost) As frmVentosasDesagues
        ' The host window owns the form (TestHost makes none).
        h.App.MainWindow = New Form()
        h.App.MainWindow.CreateControl()
        theRedesListCtrl.RefreshRedes()
        theRedesListCtrl.cbxSimuls.SelectedItem = "R1"
        h.Command("VELROLIX.cmdPerfilesVentosasDesagues").OnClick()
        Dim f = theVentosasDesaguesForm
        Assert.NotNull(f)
        Application.DoEvents()
        For i = 0 To f.lstRamales.Items.Count - 1
            f.lstRamales.SetSelected(i, True)
        Next
        Return f
    End Function

    ''' <summary>Shows the button's tab page (a hidden button takes no click) and clicks it.</summary>
    Private Shared Sub Pulsa(f As frmVentosasDesagues, oPagina As TabPage, oBoton As Button)
        f.TabControl1.SelectedTab = oPagina
        Application.DoEvents()
        oBoton.PerformClick()
    End Sub

    <Fact>
    Public Sub J04_draws_the_profiles_of_both_branches_with_the_pipe_between_the_depth_limits()
        Dim h As New TestHost(Sample, Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                Assert.Equal(2, f.lstRamales.Items.Count)
                Pulsa(f, f.TabPage7, f.cmdOK)
                Assert.Empty(d.Seen)
            Finally
                f.Close()
            End Try
        End Using
        For Each iRamal In {1, 2}
            Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Perfiles_Lin WHERE Layer = 'Pipe' AND IDRamal = " & iRamal))
        Next
        ' Depth of the pipe under the terrain at each PK box: inside ProfTubMin..ProfTubMax (1 m..1.5 m).
        Dim sDepths = CStr(h.Scalar("SELECT group_concat(label, ' ') FROM Perfiles_Lin WHERE Layer = 'Box_Depth'"))
        Dim lDepths = sDepths.Split(" "c).Select(Function(x) Double.Parse(x.Replace(",", "."), CultureInfo.InvariantCulture)).ToList()
        Assert.True(lDepths.Count > 20)
        Assert.All(lDepths, Sub(x) Assert.InRange(x, 1.0, 1.5))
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
                f.Close()
            End Try
        End Using
        ' Branch 1: the hill top (x 150) gets a valve, the hollow (x 50) the only drain; both shown on the profile.
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Ventosas WHERE IDRamal = 1 AND pk BETWEEN 145 AND 155"))
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Desagues"))
        Assert.InRange(CDbl(h.Scalar("SELECT pk FROM Desagues WHERE IDRamal = 1")), 45.0, 55.0)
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
                Pulsa(f, f.TabPage3, f.cmdDimensionaVentosasDesagues)
                IO.File.WriteAllText("/tmp/prof-dbg.txt", String.Join(vbLf, d.Seen) & vbLf & h.GeoPath)
                Assert.Equal({"SIGOPRAM: Dimensionamiento de ventosas concluido"}, d.Seen)
            Finally
                f.Close()
            End Try
        End Using
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas WHERE NOT Qm3h > 0"))
        ' Each valve takes the catalogue size whose air-flow range holds its flow.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas v WHERE NOT EXISTS (SELECT 1 FROM TAB_VENTOSAS t " &
                                  "WHERE t.Tipo = 'V' AND v.Qm3h >= t.QinMin_m3h AND v.Qm3h < t.QinMax_m3h AND t.DVentosa = v.DN)"))
    End Sub

    <Fact>
    Public Sub J07_sizes_the_drains_from_the_pipe_bore()
        Dim h As New TestHost(Sample & "INSERT INTO Tab_Desagues (ID, DN, Tub_DintMin, Tub_DintMax) VALUES (1, 50, 0, 150), (2, 80, 150, 300), (3, 100, 300, 600);", Terreno())
        Using d As New Dialogs()
            Dim f = AbreFormulario(h)
            Try
                DibujaYUbica(f)
                Pulsa(f, f.TabPage3, f.Button2)
                Assert.Equal({"SIGOPRAM: Dimensionamiento de desagües concluido"}, d.Seen)
            Finally
                f.Close()
            End Try
        End Using
        ' The 176 mm bore of PE200 lies in the 150..300 mm row: a DN 80 drain.
        Assert.Equal(80.0, h.Scalar("SELECT DN FROM Desagues"))
    End Sub

End Class
