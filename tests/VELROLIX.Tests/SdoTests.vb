Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports Mono.Data.Sqlite
Imports Xunit

''' <summary>
''' The jobs of the SDO toolbar (J33-J39), each through its command or tool as the host runs it (created by ProgId,
''' OnCreate with the application, OnClick), on a sample project made from the template geo.mdb.
'''
'''   N1 RES (0,0) --A1--> N2 (100,0) --A2--> N3 H1 (200,0)            branch 1, works key "OB01"
'''                          |
'''                          A3 --> N4 H2 (100,50)                     branch 2, no works key
'''
''' N3 and N4 are the branches' flag nodes (FlagNode 1, idRamalGen the branch); N5 (205,5) is the node of H1's outlet.
'''
''' Stations E01-VEN (TAG_OBRA "OB01-E1", branch 1) and E02-VEN (branch 2); hydrants H1 (Agrupacio "OB01-H1", branch 1)
''' and H2 ("OB02-H2", branch 2); an outlet of each; one enclosure (Recintos) around station E01-VEN.
''' </summary>
Partial Public Class SdoTests

    Private Const Sample As String =
        "INSERT INTO Meta (nomRed, RED, IDNode, IdNodeRES, TIPUS) VALUES ('R1', 'R1', 'N1', 'N1', 'RED');" &
        "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, TIPUS_RED, RED, X, Y, Z, PMin, IDRamal, TAG, turno, FlagNode, idRamalGen, iNodeId, TipusNodeId) VALUES " &
        "('POINT ZM (0 0 100 NaN)', 'N1', 'RES', 'R1', 'R1', 0, 0, 100, 30, 1, NULL, -1, 0, -1, 1, 0)," &
        "('POINT ZM (100 0 100 NaN)', 'N2', 'NUS', NULL, 'R1', 100, 0, 100, 30, 1, NULL, -1, 0, -1, 2, 0)," &
        "('POINT ZM (200 0 100 NaN)', 'N3', 'REP', NULL, 'R1', 200, 0, 100, 30, 1, 'H1', -1, 1, 1, 3, 17)," &
        "('POINT ZM (100 50 100 NaN)', 'N4', 'REP', NULL, 'R1', 100, 50, 100, 30, 2, 'H2', -1, 1, 2, 4, 0)," &
        "('POINT ZM (205 5 100 NaN)', 'N5', 'TOM', NULL, 'R1', 205, 5, 100, 30, 1, NULL, -1, 0, -1, 5, 0);" &
        "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFIN, TIPUS, RED, IDRamal, clave_obra, DN, TUB_MATERIAL) VALUES " &
        "('LINESTRING ZM (0 0 100 0, 100 0 100 100)', 'A1', 'N1', 'N2', 'R', 'R1', 1, 'OB01', 200, '200_PE(PE-10)')," &
        "('LINESTRING ZM (100 0 100 100, 200 0 100 200)', 'A2', 'N2', 'N3', 'R', 'R1', 1, 'OB01', 200, '200_PE(PE-10)')," &
        "('LINESTRING ZM (100 0 100 0, 100 50 100 50)', 'A3', 'N2', 'N4', 'R', 'R1', 2, NULL, 200, '200_PE(PE-10)');" &
        "INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, clave_obra, pkini, contratista, Ramal_Obra, Ramal_Explota, Projecte, Obra, rootNodeId) VALUES " &
        "('R1', 1, 'Ramal 1', 'OB01', 0, 'CONTR1', 'R1-OB', 'R1-EX', 'SI', 'SI', 3)," &
        "('R1', 2, 'Ramal 2', NULL, 0, 'CONTR1', 'R2-OB', 'R2-EX', 'SI', 'SI', 4);" &
        "INSERT INTO Ejes_ZM (SHAPE, IDRamal, clave_obra, RED, contratista, projecte, obra, Ramal, Shape_Length) VALUES " &
        "('LINESTRING ZM (0 0 100 0, 200 0 100 200)', 1, 'OB01', 'R1', 'CONTR1', 'SI', 'SI', 'Ramal 1', 200)," &
        "('LINESTRING ZM (100 0 100 0, 100 50 100 50)', 2, NULL, 'R1', 'CONTR1', 'SI', 'SI', 'Ramal 2', 50);" &
        "INSERT INTO Hidrantes (SHAPE, TAG, AGRUPACIO, EXPLOTACIO, IDNode, RED, TIPUS, IDRamal, pk, Ramal, NTomas, contratista, projecte, obra, executat) VALUES " &
        "('POINT ZM (200 0 100 NaN)', 'H1', 'OB01-H1', 'OB01-H1-01', 'N3', 'R1', 'HID', 1, 100, 'Ramal 1', 1, 'CONTR1', 'SI', 'SI', 'SI')," &
        "('POINT ZM (100 50 100 NaN)', 'H2', 'OB02-H2', 'OB02-H2-01', 'N4', 'R1', 'HID', 2, 150, 'Ramal 2', 1, 'CONTR1', 'SI', 'SI', 'SI');" &
        "INSERT INTO Estaciones (SHAPE, ID, TAG, tag_obra, IDRamal, pk, RED, IDFuncion, NEquips, contratista, projecte, obra, X, Y) VALUES " &
        "('POINT ZM (150 0 100 NaN)', 1, 'E01-VEN', 'OB01-E1', 1, 150, 'R1', 'VEN', 1, 'CONTR1', 'SI', 'SI', 150, 0)," &
        "('POINT ZM (100 25 100 NaN)', 2, 'E02-VEN', 'OB02-E2', 2, 25, 'R1', 'VEN', 1, 'CONTR1', 'SI', 'SI', 100, 25);" &
        "INSERT INTO Tomas_Lin (SHAPE, IDNode, AGRUPACIO, EXPLOTACIO, ID_HID, RED, Q_ls, Q_m3h, Q_Min, Q_Max, DToma, TAG_NExplot) VALUES " &
        "('POINT ZM (205 5 100 NaN)', 'N5', 'OB01-H1', 'OB01-H1-01', 'N3', 'R1', 1, 3.6, 0, 2, '2', '1')," &
        "('POINT ZM (105 55 100 NaN)', 'N4', 'OB02-H2', 'OB02-H2-01', 'N4', 'R1', 1, 3.6, 0, 2, '2', '1');" &
        "INSERT INTO Recintos (SHAPE, RED) VALUES ('POLYGON ((140 -10, 160 -10, 160 10, 140 10, 140 -10))', 'R1');" &
        "INSERT INTO TAB_DensidadPPIs (Material, DNMax, DLPPI) VALUES ('PE', 500, 20);"

    ''' <summary>Rows of a query on the project's SDO.gdb, each row's columns joined by "|".</summary>
    Private Shared Function SdoRows(oHost As TestHost, sql As String) As List(Of String)
        Dim l As New List(Of String)
        Using c As New SqliteConnection("Data Source=" & SdoFile(oHost)), cmd = c.CreateCommand()
            c.Open()
            cmd.CommandText = sql
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim a(r.FieldCount - 1) As String
                    For i As Integer = 0 To r.FieldCount - 1
                        a(i) = If(r.IsDBNull(i), "", Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture))
                    Next
                    l.Add(String.Join("|", a))
                End While
            End Using
        End Using
        Return l
    End Function

    Private Shared Function SdoFile(oHost As TestHost) As String
        Return Path.Combine(Path.GetDirectoryName(oHost.GeoPath), "SDO.gdb", "gdb.sqlite")
    End Function

    ''' <summary>OnClick of the command or tool of that ProgId, answering its boxes; returns the boxes seen.</summary>
    Private Shared Function Click(oHost As TestHost, progId As String, ParamArray answers() As Object) As List(Of String)
        Dim oCmd = oHost.Command(progId)
        Using oDlg As New Dialogs(answers)
            oCmd.OnClick()
            Return oDlg.Seen
        End Using
    End Function

    ''' <summary>
    ''' J33 with no selection: notice OK, all elements Yes, clear the local SDO No, non-executed hydrants Yes, 3D axes
    ''' No, then the enclosure checks and the end notice (OK).
    ''' </summary>
    Private Shared Function CreaBD(oHost As TestHost) As List(Of String)
        Return Click(oHost, "VELROLIX.cmdCreaBD", DialogResult.OK, DialogResult.Yes, DialogResult.No, DialogResult.Yes, DialogResult.No)
    End Function

    ''' <summary>The SDO.gdb classes that publishing reads, added to the map with the host's File > Add Data.</summary>
    Private Shared Sub AddSdoLayers(oHost As TestHost)
        Dim sGdb = Path.Combine(Path.GetDirectoryName(oHost.GeoPath), "SDO.gdb")
        For Each sClase In {"Hidrantes_SDO", "MovTerras_SDO", "Terciarias_SDO", "TramosTuberias_SDO", "Estaciones_SDO", "Parcelas_SDO", "TerciariasPPIs_SDO", "Tomas_Lin_SDO"}
            ArcMap.Program.AddData(CType(oHost.App.Document, ESRI.ArcGIS.ArcMapUI.MxDocument).Map, Path.Combine(sGdb, sClase))
        Next
    End Sub

    <Fact>
    Public Sub J33_cmdCreaBD_builds_the_local_SDO_gdb_from_the_branches_with_a_works_key()
        Dim oHost As New TestHost(Sample)
        ' A plot served by H1's outlet N5 (its contractor informed, as the command's notice asks; the template has no
        ' SIT_ID) and the tertiary arc 4 (N3-N5) of that outlet: the plot with its net area, the tertiary with its outlet.
        oHost.Execute("INSERT INTO Parcelas (SHAPE, ID_PAR, AGRUPACIO, Explotacio, ID_ARQUETA, AREA_NETA, RED, SDO_Contratistas) VALUES " &
                      "('POLYGON ((200 0, 240 0, 240 40, 200 40, 200 0))', 'P1', 'OB01-H1', 'OB01-H1-01', 'N5', 1600, 'R1', 'CONTR1');" &
                      "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFIN, TIPUS, RED, DN, TUB_MATERIAL) VALUES " &
                      "('LINESTRING ZM (200 0 100 200, 205 5 100 207)', '4', 'N3', 'N5', 'T', 'R1', 32, '32_PE(PE-10)');" &
                      "UPDATE Ejes_ZM SET obra = 'si' WHERE IDRamal = 1")
        Dim seen = CreaBD(oHost)
        Dim sSeen = String.Join(vbLf, seen)
        Assert.True(File.Exists(SdoFile(oHost)), sSeen)
        Assert.Equal({"OB01-H1|1600"}, SdoRows(oHost, "SELECT agrupacion, area_neta FROM Parcelas_SDO").ToArray())
        Assert.Equal({"OB01-H1-01"}, SdoRows(oHost, "SELECT explotacio FROM Terciarias_SDO").ToArray())
        Assert.Contains(seen, Function(s) s.Contains("Base de datos creada"))
        ' Only branch 1 has a 4-character works key: its axis (obra "si": executed), its hydrant H1 (with its outlet)
        ' and its station.
        Assert.Equal({"1|OB01|SI|CONTR1|SI"}, SdoRows(oHost, "SELECT idramal, clave_obra, projecte, contratista, executat FROM Ejes_ZM_SDO").ToArray())
        Assert.True({"H1|OB01-H1|1|OB01"}.SequenceEqual(SdoRows(oHost, "SELECT tag_estacio, tag_obra, idramal, clave_obra FROM Hidrantes_SDO")), sSeen)
        ' Every station of the network goes in; one on a branch without a works key gets none.
        Assert.Equal({"E01-VEN|OB01-E1|OB01", "E02-VEN|OB02-E2|"}, SdoRows(oHost, "SELECT tag, tag_obra, clave_obra FROM Estaciones_SDO ORDER BY tag").ToArray())
        ' Outlets of the hydrants taken, drawn from the hydrant to its node (N5).
        Assert.Equal({"OB01-H1-01"}, SdoRows(oHost, "SELECT explotacio FROM Tomas_Lin_SDO").ToArray())
        Assert.Equal(2, CType(ESRI.ArcGIS.Geometry.GeometryWkt.FromWkt(SdoRows(oHost, "SELECT coalesce(SHAPE, NULL) FROM Tomas_Lin_SDO")(0)), ESRI.ArcGIS.Geometry.IPointCollection).PointCount)
        Assert.EndsWith("205 5))", SdoRows(oHost, "SELECT CAST(SHAPE AS TEXT) FROM Tomas_Lin_SDO").Single())
        ' Earthworks and pipe-laying PPIs every 20 m (TAB_DensidadPPIs) along the 200 m of branch 1.
        For Each sClase In {"MovTerras_SDO", "TramosTuberias_SDO"}
            Assert.Equal("10|20|180|200", SdoRows(oHost, "SELECT COUNT(*), MIN(pkf), MAX(pki), MAX(pkf) FROM " & sClase & " WHERE idramal = 1").Single())
        Next
        ' The enclosure takes its station's tag, branch, PK and function.
        Assert.Equal({"E01-VEN|1|150|VEN|OB01"}, SdoRows(oHost, "SELECT tag, idramal, pk, tipo, clave_obra FROM Recintos_SDO").ToArray())
    End Sub

    <Fact>
    Public Sub J33_a_drain_station_takes_the_valve_of_its_drain()
        Dim oHost As New TestHost(Sample)
        ' Drain station E03-DES on branch 1 (pk 120) and its drain, a 4" valve of PN 16.
        oHost.Execute("INSERT INTO Estaciones (SHAPE, ID, TAG, tag_obra, IDRamal, pk, RED, IDFuncion, NEquips, contratista, projecte, obra, X, Y) VALUES " &
                      "('POINT ZM (120 0 100 NaN)', 3, 'E03-DES', 'OB01-E3', 1, 120, 'R1', 'DES', 1, 'CONTR1', 'SI', 'SI', 120, 0);" &
                      "INSERT INTO Desagues (SHAPE, IDEstacion, IDRamal, pk, RED, TAG, Tag_Obra, DN, PN) VALUES ('POINT ZM (120 0 100 NaN)', 3, 1, 120, 'R1', 'E03-DES', 'OB01-E3', 4, 16)")
        CreaBD(oHost)
        Assert.Equal({"E03-DES|100|16"}, SdoRows(oHost, "SELECT tag, vc_dn, vc_pn FROM Desagues_SDO").ToArray())
    End Sub

    <Fact>
    Public Sub J33_with_a_selection_takes_only_the_selected_works_tags()
        Dim oHost As New TestHost(Sample)
        ' The user clicks station E01-VEN (TAG_OBRA OB01-E1) and Shift-clicks hydrant H1 (Agrupacio OB01-H1) with the
        ' host's select tool.
        oHost.Selecciona(150, 0, 150, 0)
        oHost.Selecciona(200, 0, 200, 0, True)
        Dim seen = CreaBD(oHost)
        Assert.Contains(seen, Function(s) s.Contains("Se migrarán los 2"))
        Assert.Equal({"E01-VEN"}, SdoRows(oHost, "SELECT tag FROM Estaciones_SDO").ToArray())
        Assert.Equal({"H1"}, SdoRows(oHost, "SELECT tag_estacio FROM Hidrantes_SDO").ToArray())
    End Sub

    <Fact>
    Public Sub J34_cmd_ActualizaBD_moves_the_SDO_stations_and_hydrants_to_the_project_and_reloads_the_pipe_sections()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        ' The station E01-VEN and hydrant H1 are moved in the project after the SDO was built.
        oHost.Execute("UPDATE Estaciones SET SHAPE = 'POINT ZM (160 0 100 NaN)', X = 160, pk = 160 WHERE TAG = 'E01-VEN';" &
                      "UPDATE Hidrantes SET pk = 99 WHERE TAG = 'H1'")
        Dim seen = Click(oHost, "VELROLIX.cmd_ActualizaBD")
        Dim sSeen = String.Join(vbLf, seen)
        Assert.True(seen.Last().Contains("Proceso Concluido"), sSeen)
        Assert.Equal({"E01-VEN|160|R1-EX", "E02-VEN|25|R2-EX"}, SdoRows(oHost, "SELECT tag, pk, ramal_explotacio FROM Estaciones_SDO ORDER BY tag").ToArray())
        Assert.StartsWith("POINT ZM (160 0 ", SdoRows(oHost, "SELECT CAST(SHAPE AS TEXT) FROM Estaciones_SDO WHERE tag = 'E01-VEN'").Single())
        Assert.Equal({"H1|99|R1-EX"}, SdoRows(oHost, "SELECT tag_estacio, pk, ramal_explotacio FROM Hidrantes_SDO").ToArray())
        Assert.NotEmpty(SdoRows(oHost, "SELECT OBJECTID FROM TramosTuberiasLin_SDO WHERE red = 'R1'"))
    End Sub

    <Fact>
    Public Sub J34_an_SDO_outlet_the_network_does_not_list_is_reported_and_the_update_goes_on()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        ' An outlet of another network in the same SDO.gdb, and H1's outlet removed from the project.
        Using c As New SqliteConnection("Data Source=" & SdoFile(oHost)), cmd = c.CreateCommand()
            c.Open()
            cmd.CommandText = "INSERT INTO Tomas_Lin_SDO (SHAPE, agrupacio, explotacio, red, sor_tag) VALUES ('POINT (500 500)', 'OB09-H9', 'OB09-H9-01', 'R2', 'H9T001')"
            cmd.ExecuteNonQuery()
        End Using
        oHost.Execute("DELETE FROM Tomas_Lin WHERE EXPLOTACIO = 'OB01-H1-01'; UPDATE Hidrantes SET pk = 99 WHERE TAG = 'H1'")
        Dim seen = Click(oHost, "VELROLIX.cmd_ActualizaBD")
        Dim sSeen = String.Join(vbLf, seen)
        Assert.True(seen.Last().Contains("Proceso Concluido"), sSeen)
        Assert.Contains(seen, Function(s) s.Contains("Tag_obra=OB09-H9/H9T001  no encontrada"))
        Assert.Contains(seen, Function(s) s.Contains("Tag_obra=OB01-H1/") AndAlso s.Contains("no encontrada"))
        Assert.Equal({"H1|99"}, SdoRows(oHost, "SELECT tag_estacio, pk FROM Hidrantes_SDO").ToArray())
        Assert.NotEmpty(SdoRows(oHost, "SELECT OBJECTID FROM TramosTuberiasLin_SDO WHERE red = 'R1'"))
    End Sub

    <Fact>
    Public Sub J34_a_station_without_works_tag_is_updated_too()
        Dim oHost As New TestHost(Sample)
        ' Station E02-VEN has no TAG_OBRA yet.
        oHost.Execute("UPDATE Estaciones SET tag_obra = NULL WHERE TAG = 'E02-VEN'")
        CreaBD(oHost)
        oHost.Execute("UPDATE Estaciones SET pk = 30 WHERE TAG = 'E02-VEN'")
        Dim seen = Click(oHost, "VELROLIX.cmd_ActualizaBD")
        Assert.True(seen.Last().Contains("Proceso Concluido"), String.Join(vbLf, seen))
        Assert.Equal({"E01-VEN|150", "E02-VEN|30"}, SdoRows(oHost, "SELECT tag, pk FROM Estaciones_SDO ORDER BY tag").ToArray())
    End Sub

    <Fact>
    Public Sub J35_cmdGridPublica_wizard_marks_a_branch_for_publishing_within_its_PK_range()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        Click(oHost, "VELROLIX.cmdGridPublica")
        Dim oForm = theSDOPublicarForm
        Assert.NotNull(oForm)
        Try
            ' The wizard lists the branches with a 4-character works key whose root node (TAB_Ramals.rootNodeId) is a
            ' flag node (TipusNodeId 17): branch 1 only, PK range 0 to the ceiling of its highest node PK.
            Assert.Equal(1, oForm.dgridSDOPublicar.Rows.Count)
            Dim oSDO As cSDO = GetType(frmSDOPublicar).GetField("m_oSDO", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm)
            Dim oPub = oSDO.lSDO_publica.Single(Function(p) p.hasFlagNode)
            Assert.Equal({1.0, 0.0, 200.0}, {CDbl(oPub.idRamal), oPub.minPK, oPub.maxPK})
            ' The user ticks "publicar", unticks "Hidrantes", ticks "Arquetas" and clicks the pk fin cell: each change
            ' reaches the branch's classes at once, as the grid shows it.
            Dim g = oForm.dgridSDOPublicar
            Dim ClickCell = Sub(sCol As String, iRow As Integer)
                                Dim r = g.GetCellDisplayRectangle(g.Columns(sCol).Index, iRow, False)
                                Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
                                For Each sOn In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                                    GetType(Control).GetMethod(sOn, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {e})
                                Next
                            End Sub
            Using oDlg As New Dialogs()
                For Each sCol In {"publicar", "Hidrantes", "arquetas", "pkf"}
                    ClickCell(sCol, 0)
                Next
                Assert.Equal({True, False, True}, {"publicar", "Hidrantes", "arquetas"}.Select(Function(c) CBool(g.Rows(0).Cells(c).EditedFormattedValue)).ToArray())
                Assert.Equal({"H1|NO"}, SdoRows(oHost, "SELECT tag_estacio, publicar FROM Hidrantes_SDO").ToArray())
                Assert.Equal({"1|SI"}, SdoRows(oHost, "SELECT idramal, publicar FROM Ejes_ZM_SDO").ToArray())
                Assert.Equal({"E01-VEN|SI"}, SdoRows(oHost, "SELECT tag, publicar FROM Estaciones_SDO WHERE idramal = 1").ToArray())
                ' Typed in pk fin (the current cell), then in pk inicial with the user's decimal comma.
                For Each a In {({"pkf", "120"}), ({"pki", "100,5"})}
                    g.CurrentCell = g.Rows(0).Cells(a(0))
                    g.BeginEdit(True)
                    g.EditingControl.Text = a(1)
                    g.EndEdit()
                Next
                Assert.Empty(oDlg.Seen)
            End Using
            ' Station E01-VEN (pk 150) is now past the range.
            Assert.Equal({100.5, 120.0}, {oPub.pki, oPub.pkf})
            Assert.Equal({"E01-VEN|NO"}, SdoRows(oHost, "SELECT tag, publicar FROM Estaciones_SDO WHERE idramal = 1").ToArray())
            Assert.Equal({"1|SI"}, SdoRows(oHost, "SELECT idramal, publicar FROM Ejes_ZM_SDO").ToArray())
            ' "abc" in pk fin: the grid does not let the cell go; corrected to "160", it is applied when the cell is left.
            g.CurrentCell = g.Rows(0).Cells("pkf")
            For Each s In {"abc", "160"}
                g.EditingControl.Text = s
                g.CurrentCell = g.Rows(0).Cells("pki")
            Next
            Assert.Equal({"E01-VEN|SI"}, SdoRows(oHost, "SELECT tag, publicar FROM Estaciones_SDO WHERE idramal = 1").ToArray())
            ' Branch 2 with works key OB02 and flag root N4: the wizard opened again lists both. Row 1's "publicar" ticked,
            ' both rows selected, pk fin of row 1 clicked: one value for all (Yes, "20,5"), the clicked row too, which keeps
            ' it when its "Hidrantes" box syncs it: branch 1's earthworks PPIs published to pk 20,5 only (pk 10).
            oForm.Close()
            oHost.Execute("UPDATE TAB_Ramals SET clave_obra = 'OB02' WHERE IDRamal = 2; UPDATE Nodos SET TipusNodeId = 17 WHERE IDNode = 'N4'")
            Click(oHost, "VELROLIX.cmdGridPublica")
            oForm = theSDOPublicarForm
            g = oForm.dgridSDOPublicar
            ClickCell("publicar", 0)
            g.Rows(0).Selected = True
            g.Rows(1).Selected = True
            Using New Dialogs(DialogResult.Yes, "20,5")
                ClickCell("pkf", 0)
            End Using
            ClickCell("Hidrantes", 0)
            Assert.Equal({"20,5", "20,5"}, {CStr(g.Rows(0).Cells("pkf").Value), CStr(g.Rows(1).Cells("pkf").Value)})
            Assert.Equal({"10"}, SdoRows(oHost, "SELECT pk FROM MovTerras_SDO WHERE idramal = 1 AND publicar = 'SI'").ToArray())
        Finally
            oForm.Hide()
        End Try
    End Sub

    <Fact>
    Public Sub J36_toolSDO_PublicaSI_and_NO_mark_the_selection_and_spread_to_the_outlets_of_the_same_works()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        AddSdoLayers(oHost)
        oHost.Selecciona(200, 0, 200, 0)
        Click(oHost, "VELROLIX.toolSDO_PublicaSI")
        Assert.Equal({"H1|SI"}, SdoRows(oHost, "SELECT tag_estacio, publicar FROM Hidrantes_SDO").ToArray())
        ' The outlets whose explotacio starts with the hydrant's works tag (7 characters) follow it.
        Assert.Equal({"OB01-H1-01|SI"}, SdoRows(oHost, "SELECT explotacio, publicar FROM Tomas_Lin_SDO").ToArray())
        Click(oHost, "VELROLIX.ToolSDO_PublicaNO")
        Assert.Equal({"H1|NO"}, SdoRows(oHost, "SELECT tag_estacio, publicar FROM Hidrantes_SDO").ToArray())
        Assert.Equal({"OB01-H1-01|NO"}, SdoRows(oHost, "SELECT explotacio, publicar FROM Tomas_Lin_SDO").ToArray())
    End Sub

    ''' <summary>
    ''' Runs a publishing command; the job ends opening the folder of the .bat with Windows Explorer, which is not on
    ''' this machine (Win32Exception). Returns the lines of the .bat written.
    ''' </summary>
    Private Shared Function Publica(oHost As TestHost, progId As String, sBat As String, ParamArray answers() As Object) As String()
        Dim oCmd = oHost.Command(progId)
        Using New Dialogs(answers)
            Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() oCmd.OnClick())
        End Using
        Return File.ReadAllLines(Path.Combine(Path.GetDirectoryName(oHost.GeoPath), "py", sBat))
    End Function

    <Fact>
    Public Sub J37_cmdPublicaSDO_writes_the_PPI_publishing_bat_for_the_contractor_SDO()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        ' Branch 2 (its row and axis) gets the works key OB02.
        oHost.Execute("UPDATE Ejes_ZM SET clave_obra = 'OB02' WHERE IDRamal = 2; UPDATE TAB_Ramals SET clave_obra = 'OB02' WHERE IDRamal = 2")
        ' Continue OK; works key 1; delete the context layers No; SDO version "1"; delete the web PPIs No.
        Dim lines = Publica(oHost, "VELROLIX.cmdPublicaSDO", Path.Combine("Publicar_SDO", "PublicarSDO.bat"), DialogResult.OK, "1", DialogResult.No, "1", DialogResult.No)
        Dim sAll = String.Join(vbLf, lines)
        Assert.Contains("SDO_GeneralLogicDelete.py"" ""1=2"" False False False False", sAll)
        Assert.Contains("ActualizarAgrupacionesExplotaciones.py"" ""Clave_obra='OB01' OR Clave_obra='OB02'""", sAll)
        Assert.Contains("SDO_UpLoad_PPI.py"" """, sAll)
        ' Only what is published, of either works.
        Assert.Contains("""Publicar='SI' and (Clave_obra='OB01' OR Clave_obra='OB02')""", sAll)
        Assert.DoesNotContain("SDO_Upload_AsBuiltV2.py", sAll)
        Assert.Contains("pause 9999", lines)
    End Sub

    <Fact>
    Public Sub J37_Cancel_or_text_in_the_works_key_or_version_prompt_does_not_crash()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        oHost.Execute("UPDATE Ejes_ZM SET clave_obra = 'OB02' WHERE IDRamal = 2; UPDATE TAB_Ramals SET clave_obra = 'OB02' WHERE IDRamal = 2")
        Dim sBat = Path.Combine(Path.GetDirectoryName(oHost.GeoPath), "py", "Publicar_SDO", "PublicarSDO.bat")
        ' Continue OK, then Cancel (or a text) in the works key prompt: the choice is refused and nothing is written.
        For Each oAnswer As Object In {DialogResult.Cancel, "dos"}
            Dim seen = Click(oHost, "VELROLIX.cmdPublicaSDO", DialogResult.OK, oAnswer)
            Assert.Contains(seen, Function(s) s.Contains("Selección incorrecta"))
            Assert.False(File.Exists(sBat))
        Next
        ' Works key 1, context layers No, Cancel in the version prompt: the job goes on to the next question (delete the
        ' web PPIs No) and writes the .bat.
        Dim sAll = String.Join(vbLf, Publica(oHost, "VELROLIX.cmdPublicaSDO", Path.Combine("Publicar_SDO", "PublicarSDO.bat"), DialogResult.OK, "1", DialogResult.No, DialogResult.Cancel, DialogResult.No))
        Assert.Contains("SDO_UpLoad_PPI", sAll)
    End Sub

    <Fact>
    Public Sub J38_cmdPublicaSDOAsBuilt_writes_the_as_built_publishing_bat()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        ' Continue OK; delete the context layers Yes; logical delete of the as-built layers Yes.
        Dim lines = Publica(oHost, "VELROLIX.cmdPublicaSDOAsBuilt", Path.Combine("Publicar_SDO", "PublicarSDO.bat"), DialogResult.OK, DialogResult.Yes, DialogResult.Yes)
        Dim sAll = String.Join(vbLf, lines)
        Assert.Contains("SDO_GeneralLogicDelete.py"" """, sAll)
        Assert.Contains(""" True False False True", sAll)
        Assert.Contains("Contexto_Upload.py"" """, sAll)
        Assert.Contains("SDO_Upload_AsBuiltV2.py"" """, sAll)
        Assert.Contains("""Clave_obra='OB01'""", sAll)
        Assert.DoesNotContain("SDO_UpLoad_PPI", sAll)
    End Sub

    <Fact>
    Public Sub J39_cmdCheckSDOAsBuild_writes_the_compare_bat()
        Dim oHost As New TestHost(Sample)
        CreaBD(oHost)
        ' Continue OK; move the web stations Yes with a safety distance of 35.
        Dim lines = Publica(oHost, "VELROLIX.cmdCheckSDOAsBuild", Path.Combine("Actualizar_SDO", "CompararSDO.bat"), DialogResult.OK, DialogResult.Yes, "35")
        Dim sAll = String.Join(vbLf, lines)
        Assert.Contains("SDO_ComparaSDOLocal.py"" """, sAll)
        Assert.Contains("""Clave_obra='OB01'"" ""True""  ""35""", sAll)
        Assert.Contains("ActualizarAgrupacionesExplotaciones.py"" ""Clave_obra='OB01'""", sAll)
        Assert.Contains("pause 9999", lines)
    End Sub

End Class
