Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geometry
Imports VELROLIX
Imports Xunit

''' <summary>
''' The commands and tools no toolbar holds (J46-J62), taken from the host's list of registered commands and
''' run on a sample network R1: N1 (RES, 0 0) -A1- N2 (100 0) -A2- N3 (200 0), with plots P1 (0..100 x 10..60,
''' grouping G1) and P2 (100..200 x 10..60, grouping G2, hydrant H2).
''' </summary>
Public Class RegisteredJobsTests

    Private Const RED As String = "INSERT INTO Meta (nomRed, Tipo_red, IdNodeRES, VMin, Vmax, PMinH, PMinN, DeltaH, DeltaN, CFC, HRiego, NHidrantesIryda, Clementtoma, TurnosInNodes, LMinZanja) VALUES ('R1', 0, '1', 0.5, 1.5, 25, 5, 0, 0, -1, -1, -1, 1, 1, 6);
INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, PMin, IDRamal) VALUES
 ('POINT ZM (0 0 100 NaN)', '1', 'RES', 'R1', 0, 0, 100, 30, 1),
 ('POINT ZM (100 0 99 NaN)', '2', 'NOD', 'R1', 100, 0, 99, 30, 1),
 ('POINT ZM (200 0 98 NaN)', '3', 'NUS', 'R1', 200, 0, 98, 30, 1);
INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, DN) VALUES
 ('LINESTRING Z (0 0 100, 100 0 99)', '1', '1', '2', 'R', 'R1', 1, 'PE200', 200),
 ('LINESTRING Z (100 0 99, 200 0 98)', '2', '2', '3', 'R', 'R1', 1, 'PE200', 200);
INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 1, 'Principal', 0);
INSERT INTO Parcelas (SHAPE, ID_PAR, AGRUPACIO, RED, Explotacio) VALUES
 ('POLYGON ((0 10, 0 60, 100 60, 100 10, 0 10))', 'P1', 'G1', 'R1', 'E1'),
 ('POLYGON ((100 10, 100 60, 200 60, 200 10, 100 10))', 'P2', 'G2', 'R1', 'E2');
INSERT INTO Puntos_Z (SHAPE, ID_PAR) VALUES ('POINT (150 30)', 'P2'), ('POINT (50 30)', 'P1');
INSERT INTO Hidrantes (SHAPE, AGRUPACIO, IDNode, EXPLOTACIO, NTomas) VALUES ('POINT (150 5)', 'G2', '3', 'E2', 1);"

    ''' <summary>The sample project, started, with the host window and the map window showing it.</summary>
    Private Function Muestra(Optional sql As String = "") As TestHost
        Dim h As New TestHost(RED & sql)
        Dim e As IEnvelope = New Envelope
        e.PutCoords(-50, -100, 250, 150)
        h.App.Display.DisplayTransformation.VisibleBounds = e
        Return h
    End Function

    ''' <summary>The command as the host gives it from its list of registered commands (Customize).</summary>
    Private Function Registrado(h As TestHost, sProgId As String) As BaseCommand
        Assert.Contains(sProgId, h.AddIn.RegisteredCommands(), StringComparer.OrdinalIgnoreCase)
        Return h.Command(sProgId)
    End Function

    ''' <summary>The tool made current and given OnClick, as the host does when it is picked.</summary>
    Private Function Activa(h As TestHost, sProgId As String) As BaseTool
        Dim t As BaseTool = CType(Registrado(h, sProgId), BaseTool)
        h.App.CurrentTool = t
        t.OnClick()
        Return t
    End Function

    ''' <summary>The mouse moved to map point x y (the host keeps it as the document's current location), pressed and released there, in the pixels the host passes.</summary>
    Private Sub Clic(h As TestHost, t As BaseTool, x As Double, y As Double, Optional iShift As Integer = 0)
        Dim p As IPoint = New Point
        p.PutCoords(x, y)
        Dim px, py As Integer
        h.App.Display.DisplayTransformation.FromMapPoint(p, px, py)
        CType(h.App.Document, ESRI.ArcGIS.ArcMapUI.MxDocument).SetCurrentLocation(p)
        t.OnMouseMove(0, iShift, px, py)
        t.OnMouseDown(1, iShift, px, py)
        t.OnMouseUp(1, iShift, px, py)
    End Sub

    <Fact>
    Public Sub J62_cmdCopyRight_shows_the_copyright_and_licences()
        Dim h = Muestra()
        Using d As New Dialogs()
            Registrado(h, "VELROLIX.cmdCopyRight").OnClick()
            Assert.Contains("LPSolve", String.Join(" ", d.Seen))
        End Using
    End Sub

    <Fact>
    Public Sub J59_Tool_ParcelaBorrra_deletes_the_clicked_plot_its_points_and_updates_its_hydrant()
        Dim h = Muestra()
        Using d As New Dialogs(DialogResult.No, DialogResult.Yes)
            Dim t = Activa(h, "VELROLIX.Tool_ParcelaBorrra")
            Clic(h, t, 150, 30)
            Assert.Equal(2L, h.Scalar("SELECT COUNT(*) FROM Parcelas"))
            Clic(h, t, 150, 30)
        End Using
        Assert.Equal("P1", h.Scalar("SELECT group_concat(ID_PAR) FROM Parcelas"))
        Assert.Equal("P1", h.Scalar("SELECT group_concat(ID_PAR) FROM Puntos_Z"))
        Assert.Equal(0L, h.Scalar("SELECT NTomas FROM Hidrantes WHERE AGRUPACIO = 'G2' AND EXPLOTACIO = ''"))
    End Sub

    <Fact>
    Public Sub J59_Tool_ParcelaBorrra_picked_deletes_the_plots_selected_on_the_map()
        Dim h = Muestra()
        ' A box inside P2 with the host's select tool, then the tool is picked (OnClick) and the user says Yes.
        h.Selecciona(120, 20, 180, 50)
        Using d As New Dialogs(DialogResult.Yes)
            Activa(h, "VELROLIX.Tool_ParcelaBorrra")
            Assert.Single(d.Seen)
        End Using
        Assert.Equal("P1", h.Scalar("SELECT group_concat(ID_PAR) FROM Parcelas"))
    End Sub

    <Fact>
    Public Sub J60_Tool_ParcelasCortar_cuts_a_plot_in_two_with_a_drawn_line()
        Dim h = Muestra()
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_ParcelasCortar")
            Clic(h, t, 30, 0)
            Clic(h, t, 30, 70, 1)
        End Using
        Assert.Equal(3L, h.Scalar("SELECT COUNT(*) FROM Parcelas"))
        ' P1 (100 x 50) cut at x = 30: 30 x 50 and 70 x 50, the new piece with P1's data and the next ID_PAR.
        Dim lAreas As New List(Of Double)
        For Each sId In {"1", "3"}
            lAreas.Add(CType(GeometryWkt.FromWkt(CStr(h.Scalar("SELECT SHAPE FROM Parcelas WHERE AGRUPACIO = 'G1' AND OBJECTID = " & sId))), IArea).Area)
        Next
        lAreas.Sort()
        Assert.Equal(1500, lAreas(0), 0)
        Assert.Equal(3500, lAreas(1), 0)
    End Sub

    <Fact>
    Public Sub J57_ToolVSP_puts_a_sustaining_valve_node_on_an_arc_and_not_on_a_junction()
        Dim h = Muestra()
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.ToolVSP")
            Clic(h, t, 50, 0)
            Clic(h, t, 100, 0)
            Assert.Contains("ya es un nodo", String.Join(" ", d.Seen))
        End Using
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Nodos WHERE TIPUS = 'VSP' AND X = 50"))
        Assert.Equal(3L, h.Scalar("SELECT COUNT(*) FROM Arcos"))
    End Sub

    <Fact>
    Public Sub J58_ToolVSector_makes_a_closed_sector_valve_on_an_arc()
        Dim h = Muestra()
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.ToolVSector")
            Clic(h, t, 150, 0)
        End Using
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Nodos WHERE TIPUS = 'VSC' AND EN_STATUS = 1 AND X = 150"))
        Assert.Equal(3L, h.Scalar("SELECT COUNT(*) FROM Arcos"))
    End Sub

    <Fact>
    Public Sub J56_ToolEditPmin_shows_the_clicked_nodes_and_arcs_information()
        Dim h = Muestra()
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.ToolEditPmin")
            Clic(h, t, 100, 0)
            Clic(h, t, 150, 0)
        End Using
        Dim lForms = Application.OpenForms.Cast(Of Form)().ToList()
        Dim fNodo = lForms.Single(Function(f) f.Name = "frmNodeInfo2")
        Assert.Contains("NOD 2", String.Join(" ", fNodo.Controls.Find("lblID", True).Select(Function(c) c.Text)))
        Assert.Contains(lForms, Function(f) f.Name = "frmTuberiasInfo")
        For Each f In lForms.Where(Function(x) x.Name.StartsWith("frmNodeInfo") OrElse x.Name = "frmTuberiasInfo")
            f.Close()
        Next
    End Sub

    ''' <summary>The PVGIS stand-in (stubs/PVGIS) on a free port, the add-in's setting sPVGISUrl pointed at it.</summary>
    Private Function PVGIS() As StandInServer
        Dim oSrv As New StandInServer("PVGISStandIn.exe")
        Dim oSettings = CType(GetType(cmdCopyRight).Assembly.GetType("VELROLIX.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        oSettings("sPVGISUrl") = "http://127.0.0.1:" & oSrv.Port & "/api/v5_2/"
        Return oSrv
    End Function

    ''' <summary>Lets the form's work go on (the PVGIS answer comes back asynchronously) until bHecho or 20 s.</summary>
    Private Sub Espera(bHecho As Func(Of Boolean))
        Dim t = Date.Now
        Do Until bHecho() OrElse (Date.Now - t).TotalSeconds > 20
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub J55_ToolParqueSolar_sizes_a_solar_park_with_PVGIS_and_consolidates_it()
        ' An on-farm network whose outlet (node 3, plot P2 of 1 ha) has a pattern of 10 l/s/ha and 1080 m3/ha in July.
        Dim h = Muestra("UPDATE Meta SET Tipo_red = 2; UPDATE Nodos SET TIPUS = 'TOM' WHERE IDNode = '3';
UPDATE Parcelas SET IDNode = '3', ID_HID = '1', Shape_Area = 10000 WHERE ID_PAR = 'P2';
INSERT INTO Patrones_Reg (ID_REG, ID_HID, ID_DOT, QCoberturaTotal, HRiego, DRiego, Mes, IncArea) VALUES ('1', '1', '1', 10, 10, 30, 7, 0);
INSERT INTO TAB_Dotaciones (ID_HID, M1, M2, M3, M4, M5, M6, M7, M8, M9, M10, M11, M12) VALUES (1, 0, 0, 0, 0, 0, 0, 1080, 0, 0, 0, 0, 0);")
        Dim pSrv = PVGIS()
        Try
            Using d As New Dialogs()
                Dim t = Activa(h, "VELROLIX.ToolParqueSolar")
                Dim p As IPoint = New Point
                p.PutCoords(50, 80)
                CType(h.App.Document, ESRI.ArcGIS.ArcMapUI.MxDocument).SetCurrentLocation(p)
                t.OnMouseUp(1, 0, 0, 0)
                Dim f = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "frmParqueSolar")
                Dim txt = f.Controls.Find("TextBox1", True).Single()
                Espera(Function() txt.Text <> "")
                Assert.NotEqual("", txt.Text)
                Dim cbx = CType(f.Controls.Find("cbxNode", True).Single(), ComboBox)
                Assert.Equal(1, cbx.Items.Count)
                ' The source: its pumping flow is the monthly design flow of its arcs (10 l/s), July's volume is pumped in 30 h.
                cbx.SelectedIndex = 0
                Assert.Equal("10", f.Controls.Find("txtQMax", True).Single().Text)
                Dim g = CType(f.Controls.Find("dgvMensual", True).Single(), DataGridView)
                Espera(Function() CStr(g.Rows(5).Cells(7).Value) <> "0,0")
                Assert.Equal({10.0, 30.0}, {CDbl(g.Rows(4).Cells(7).Value), CDbl(g.Rows(5).Cells(7).Value)})
                Dim sRatio = f.Controls.Find("lblRatio", True).Single().Text
                CType(f.Controls.Find("Button2", True).Single(), Button).PerformClick()
                ' A box emptied or holding a lone minus sign, typed with the live recalculation on (the form opened
                ' alone) or off (opened by the tool) and then "Calcular": no error, the calculation waits for a number.
                Dim txtH = f.Controls.Find("txtH", True).Single()
                For Each bVivo In {True, False}
                    CType(f, frmParqueSolar).bForHasCompletelyLoaded = bVivo
                    txtH.Text = ""
                    txtH.Text = "-"
                    CType(f.Controls.Find("Button1", True).Single(), Button).PerformClick()
                Next
                f.Close()
                ' The ratio the form shows is stored.
                Assert.Equal(CDbl(sRatio), CDbl(h.Scalar("SELECT ratio FROM ParqueSolar")), 6)
                ' Sizing: 3 matrices x 3 strings x 20 panels of 450 W = 180 panels, 81 kWp.
                Assert.Equal(180L, h.Scalar("SELECT NumPlacas FROM ParqueSolar"))
                Assert.Equal(81.0, CDbl(h.Scalar("SELECT peakpowerTotal FROM ParqueSolar")), 6)
            End Using
        Finally
            pSrv.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub J55_frmParqueSolar_keeps_the_answer_of_the_latest_calculation_when_an_older_one_comes_later()
        Dim h = Muestra()
        Dim pSrv = PVGIS()
        ' A PVGIS service that answers the request for one matrix (27 kWp) 2 s late: it asks the stand-in.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim iPort As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim oLento As New Net.HttpListener
        oLento.Prefixes.Add("http://127.0.0.1:" & iPort & "/")
        oLento.Start()
        Dim iRespuestas As Integer = 0
        Threading.Tasks.Task.Run(Sub()
                                     Do
                                         Dim ctx As Net.HttpListenerContext
                                         Try
                                             ctx = oLento.GetContext()
                                         Catch
                                             Exit Do
                                         End Try
                                         Threading.Tasks.Task.Run(Sub()
                                                                      If ctx.Request.QueryString("peakpower") = "27" Then Threading.Thread.Sleep(2000)
                                                                      Dim b = New Net.WebClient().DownloadData("http://127.0.0.1:" & pSrv.Port & ctx.Request.Url.PathAndQuery)
                                                                      ctx.Response.OutputStream.Write(b, 0, b.Length)
                                                                      ctx.Response.Close()
                                                                      Threading.Interlocked.Increment(iRespuestas)
                                                                  End Sub)
                                     Loop
                                 End Sub)
        Dim oSettings = CType(GetType(cmdCopyRight).Assembly.GetType("VELROLIX.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        oSettings("sPVGISUrl") = "http://127.0.0.1:" & iPort & "/api/v5_2/"
        Try
            Using d As New Dialogs()
                Dim t = Activa(h, "VELROLIX.ToolParqueSolar")
                Dim p As IPoint = New Point
                p.PutCoords(50, 80)
                CType(h.App.Document, ESRI.ArcGIS.ArcMapUI.MxDocument).SetCurrentLocation(p)
                t.OnMouseUp(1, 0, 0, 0)
                Dim f = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "frmParqueSolar")
                Dim g = CType(f.Controls.Find("dgvMensual", True).Single(), DataGridView)
                Dim txt = f.Controls.Find("TextBox1", True).Single()
                Espera(Function() txt.Text <> "")
                ' 3 matrices (81 kWp); the user types 1 and Calcular, then 12 and Calcular before the first answer.
                Dim dTotal3 As Double = CDbl(g.Rows(0).Cells(13).Value)
                f.Controls.Find("txtNumMatriz", True).Single().Text = "1"
                TestHost.Pulsa(f, "Button1")
                f.Controls.Find("txtNumMatriz", True).Single().Text = "12"
                TestHost.Pulsa(f, "Button1")
                Espera(Function() iRespuestas = 3)
                Dim tFin = Date.Now.AddSeconds(1)
                Espera(Function() Date.Now > tFin)
                ' The form shows 12 matrices (324 kWp, four times the production of 3), not the late answer for 1.
                Assert.Equal("324,0", f.Controls.Find("txtPotParque", True).Single().Text)
                Assert.InRange(CDbl(g.Rows(0).Cells(13).Value), 4 * dTotal3 - 1, 4 * dTotal3 + 1)
            End Using
        Finally
            TestHost.CerrarFormularios()
            oLento.Stop()
            pSrv.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub J47_cmdReport_quits_Access_when_an_export_fails()
        ' A project whose arcs lack Length_3D: the general report cannot read its view and the export fails.
        Dim h = Muestra("ALTER TABLE Arcos DROP COLUMN Length_3D;")
        Using d As New Dialogs(DialogResult.OK, DialogResult.Yes)
            Registrado(h, "VELROLIX.cmdReport").OnClick()
            Assert.Contains("Length_3D", String.Join(" ", d.Seen))
        End Using
        ' Access was quit: this process holds the report database open no more.
        Dim sReports As String = IO.Path.Combine(IO.Path.GetDirectoryName(h.GeoPath), "Reports.mdb")
        Dim lAbiertos As New List(Of String)
        For Each sFd In IO.Directory.GetFileSystemEntries("/proc/self/fd")
            Try
                lAbiertos.Add(New Mono.Unix.UnixSymbolicLinkInfo(sFd).ContentsPath)
            Catch
            End Try
        Next
        Assert.DoesNotContain(sReports, lAbiertos)
    End Sub

    <Fact>
    Public Sub J47_cmdReport_builds_the_report_database_and_its_PDFs()
        Dim h = Muestra()
        Using d As New Dialogs(DialogResult.OK, DialogResult.Yes)
            Registrado(h, "VELROLIX.cmdReport").OnClick()
            Assert.Contains("Informe creada", String.Join(" ", d.Seen))
            Assert.Contains("PDF en la carpeta", String.Join(" ", d.Seen))
        End Using
        Dim sSimul As String = IO.Path.GetDirectoryName(h.GeoPath)
        Assert.True(IO.File.Exists(IO.Path.Combine(sSimul, "Reports.mdb")))
        Assert.NotEmpty(IO.Directory.GetFiles(IO.Path.Combine(sSimul, "Report"), "*.pdf"))
    End Sub

    <Fact>
    Public Sub J46_cmdExportKMZ_writes_the_filtered_network_as_a_KMZ_in_longitude_latitude()
        ' The template's classes are in ETRS89 / UTM zone 30N (EPSG 25830); node 8 of R1 lies in Madrid.
        Dim h = Muestra("INSERT INTO Meta (nomRed) VALUES ('R2');
INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z) VALUES ('POINT ZM (300 300 90 NaN)', '9', 'NOD', 'R2', 300, 300, 90),
 ('POINT ZM (440000 4474000 650 NaN)', '8', 'NOD', 'R1', 440000, 4474000, 650);")
        Using d As New Dialogs()
            Registrado(h, "VELROLIX.cmdExportKMZ").OnClick()
        End Using
        Dim sKMZ As String = IO.Path.Combine(IO.Path.GetDirectoryName(h.GeoPath), "SIGOPRAM.kmz")
        Using z = IO.Compression.ZipFile.OpenRead(sKMZ), r As New IO.StreamReader(z.GetEntry("doc.kml").Open())
            Dim kml = Xml.Linq.XDocument.Load(r)
            Dim ci = Globalization.CultureInfo.InvariantCulture
            Dim lPts = kml.Descendants().Where(Function(e) e.Name.LocalName = "coordinates").SelectMany(Function(e) e.Value.Split(" "c)).
                Select(Function(s) s.Split(","c).Select(Function(v) Double.Parse(v, ci)).ToArray()).ToList()
            ' Longitude, latitude by the EPSG transformation 25830 -> 4326: (440000, 4474000), the ends (0, 0) and
            ' (100, 0) of arc 1; R2's node (300, 300) is filtered out.
            Dim Hay = Function(lon As Double, lat As Double) lPts.Any(Function(p) Math.Abs(p(0) - lon) < 0.000001 AndAlso Math.Abs(p(1) - lat) < 0.000001)
            Assert.True(Hay(-3.707199123, 40.414460494))
            Assert.True(Hay(-7.488743884, 0))
            Assert.True(Hay(-7.487847984, 0))
            Assert.False(Hay(-7.486056185, 0.002705823))
        End Using
    End Sub

    ''' <summary>A bent branch 2 of network R3: N11 (0 -200) -A11- N12 (100 -200) -A12- N13 (150 -150) -A13- N14 (250 -150).</summary>
    Private Const QUEBRADO As String = "INSERT INTO Meta (nomRed) VALUES ('R3');
INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, PMin, IDRamal) VALUES
 ('POINT ZM (0 -200 100 NaN)', '11', 'RES', 'R3', 0, -200, 100, 30, 2), ('POINT ZM (100 -200 99 NaN)', '12', 'NOD', 'R3', 100, -200, 99, 30, 2),
 ('POINT ZM (150 -150 98 NaN)', '13', 'NOD', 'R3', 150, -150, 98, 30, 2), ('POINT ZM (250 -150 97 NaN)', '14', 'NOD', 'R3', 250, -150, 97, 30, 2);
INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, DN) VALUES
 ('LINESTRING Z (0 -200 100, 100 -200 99)', '11', '11', '12', 'R', 'R3', 2, 'PE200', 200),
 ('LINESTRING Z (100 -200 99, 150 -150 98)', '12', '12', '13', 'R', 'R3', 2, 'PE200', 200),
 ('LINESTRING Z (150 -150 98, 250 -150 97)', '13', '13', '14', 'R', 'R3', 2, 'PE200', 200);
INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R3', 2, 'Quebrado', 0);"

    <Fact>
    Public Sub J54_ToolRectifyArc_joins_two_points_of_a_branch_in_a_straight_line()
        ' As after a J61 mesh: a lateral of R3 from N14 ends at a '?' node.
        Dim h = Muestra(QUEBRADO & "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z) VALUES ('POINT ZM (250 -100 97 NaN)', '21', 'NOD', '?', 250, -100, 97);
INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, CONECT) VALUES ('LINESTRING Z (250 -150 97, 250 -100 97)', '21', '14', '21', 'R', 'R3', 'SI');")
        Using d As New Dialogs(DialogResult.OK)
            Dim t = Activa(h, "VELROLIX.ToolRectifyArc")
            Clic(h, t, 50, -200)
            Clic(h, t, 200, -150, 1)
            Assert.Contains("Rectificar trazado?", String.Join(" ", d.Seen))
        End Using
        ' The nodes between the two points move onto the straight line y = -200 + (x - 50) / 3; the ends stay.
        For Each sNodo In {"12", "13"}
            Dim x = CDbl(h.Scalar("SELECT X FROM Nodos WHERE IDNode = '" & sNodo & "'"))
            Assert.Equal(-200 + (x - 50) / 3, CDbl(h.Scalar("SELECT Y FROM Nodos WHERE IDNode = '" & sNodo & "'")), 6)
        Next
        Assert.Equal(95.0, CDbl(h.Scalar("SELECT X FROM Nodos WHERE IDNode = '12'")), 6)
        Assert.Equal(-150.0, CDbl(h.Scalar("SELECT Y FROM Nodos WHERE IDNode = '14'")), 6)
    End Sub

    <Fact>
    Public Sub J53_ToolFilletArc_fits_a_curve_of_a_radius_within_range_between_two_axes()
        Dim h = Muestra(QUEBRADO)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.ToolFilletArc")
            Clic(h, t, 50, -200)
            Clic(h, t, 125, -175)
            Dim f = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "frmSetRadioCurvatura")
            Dim txt = CType(f.Controls.Find("TextBox1", True).Single(), TextBox)
            Dim Intro = Sub(s As String)
                            txt.Text = s
                            GetType(TextBox).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(txt, {New KeyEventArgs(Keys.Enter)})
                        End Sub
            ' Range: tangents from the axes' meeting point (100 -200) up to 70.7 m (A12's end), 45 degrees of turn.
            Assert.Equal("RMax = " & CStr(170.7), f.Controls.Find("lblRMax", True).Single().Text)
            Intro("100000")
            Assert.Equal(170.71, CDbl(txt.Text), 2)
            CType(f.Controls.Find("cmdOK", True).Single(), Button).PerformClick()
            Assert.Contains("no es tangente en punto 2", String.Join(" ", d.Seen))
            Intro("50")
            CType(f.Controls.Find("cmdOK", True).Single(), Button).PerformClick()
            f.Close()
        End Using
        ' The curve of radius 50 (centre 79.29 -150) starts 20.71 m before the meeting point; N12 lies on it.
        Assert.StartsWith("MULTILINESTRING Z ((0 -200 100, 79.289321", CStr(h.Scalar("SELECT SHAPE FROM Arcos WHERE IDArc = '11'")))
        Dim xN = CDbl(h.Scalar("SELECT X FROM Nodos WHERE IDNode = '12'")), yN = CDbl(h.Scalar("SELECT Y FROM Nodos WHERE IDNode = '12'"))
        Assert.Equal(50, Math.Sqrt((xN - 79.2893) ^ 2 + (yN + 150) ^ 2), 0)
    End Sub

    <Fact>
    Public Sub J52_ToolDesaguesDirigidos_draws_a_drain_pipe_ending_in_a_drain_node()
        Dim h = Muestra("UPDATE Nodos SET CONECT = 'SI', SUB_RED = 'R1', pk = X; UPDATE Arcos SET CONECT = 'SI', SUB_RED = 'R1', pk_ini = IDArc * 100 - 100, pk_fin = IDArc * 100;")
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.ToolDesaguesDirigidos")
            Clic(h, t, 150, 0)
            Clic(h, t, 150, -60, 1)
            Clic(h, t, 50, 0)
            Clic(h, t, 100, 0, 1)
            Assert.Contains("Use InsertArc Tool instead", String.Join(" ", d.Seen))
        End Using
        ' The drain pipe (type D) goes from the new node on A2 to the new drain node; ending on node 2 made nothing.
        Assert.Equal("4", h.Scalar("SELECT NINI FROM Arcos WHERE TIPUS = 'D' AND NFIN = (SELECT IDNode FROM Nodos WHERE TIPUS = 'DES' AND X = 150 AND Y = -60)"))
        Assert.Equal(4L, h.Scalar("SELECT COUNT(*) FROM Arcos"))
    End Sub

    <Fact>
    Public Sub J61_Tool_RI_MallaPuntoSlope_draws_laterals_in_a_plot_and_inserts_them()
        Dim h = Muestra("UPDATE Meta SET Tipo_red = 2;
 INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, PMin, IDRamal, CONECT) VALUES ('POINT ZM (0 70 98 NaN)', '4', 'NOD', 'R1', 0, 70, 98, 30, 1, 'SI');
INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, DN, CONECT) VALUES ('LINESTRING Z (0 0 100, 0 70 98)', '3', '1', '4', 'R', 'R1', 1, 'PE200', 200, 'SI'),
 ('LINESTRING Z (50 5 99, 50 65 99)', '5', '11', '12', 'R', '?', 1, 'PE63', 63, 'NO'),
 ('LINESTRING Z (80 5 99, 80 25.42 99)', '6', '13', '15', 'R', '?', 1, 'PE63', 63, 'NO'), ('LINESTRING Z (80 25.42 99, 80 65 99)', '4', '15', '14', 'R', '?', 1, 'PE63', 63, 'NO');
INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, CONECT) VALUES ('POINT ZM (50 5 99 NaN)', '11', 'NOD', '?', 50, 5, 99, 'NO'),
 ('POINT ZM (50 65 99 NaN)', '12', 'NOD', '?', 50, 65, 99, 'NO'), ('POINT ZM (80 5 99 NaN)', '13', 'NOD', '?', 80, 5, 99, 'NO'),
 ('POINT ZM (80 65 99 NaN)', '14', 'NOD', '?', 80, 65, 99, 'NO'), ('POINT ZM (80 25.42 99 NaN)', '15', 'NOD', '?', 80, 25.42, 99, 'NO');
INSERT INTO Parcelas (SHAPE, ID_PAR, RED) VALUES ('POLYGON ((10 65, 10 100, 100 100, 100 65, 10 65))', 'P3', 'R1');")
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_RI_MallaPuntoSlope")
            Dim f = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "frmRI_Malla")
            f.Controls.Find("txtSeparacion", True).Single().Text = "20"
            Clic(h, t, 50, 30)
            ' The default margin shrinks the plot's outline by 0.5 m; a Shift click starts again with no margin.
            Assert.Equal(0.5, theRI_MallaForm.m_theParcelBuffer.Geometry.Envelope.XMin, 6)
            ' With the angle box emptied a Shift click is ignored.
            f.Controls.Find("txtslope", True).Single().Text = ""
            Clic(h, t, 50, 30, 1)
            f.Controls.Find("txtslope", True).Single().Text = "0"
            Clic(h, t, 50, 30, 1)
            f.Controls.Find("txtMargen", True).Single().Text = "0"
            Clic(h, t, 50, 30)
            Clic(h, t, 50, 25)
            Clic(h, t, 65, 25)
            Assert.Equal("Parcela P1 (R1)", f.Controls.Find("lblParcela", True).Single().Text)
            t.OnKeyDown(Keys.Enter, 0)
            Assert.Equal("2 laterales insertados", f.Controls.Find("lblParcela", True).Single().Text)
            ' In P2 laterals at 45 degrees: the one from the end node (100 25) of the lateral at y 25 meets no pipe, the others touch nothing.
            Clic(h, t, 150, 30)
            Clic(h, t, 100, 25)
            Clic(h, t, 110, 35)
            t.OnKeyDown(Keys.Enter, 0)
            Assert.Equal("1 laterales insertados", f.Controls.Find("lblParcela", True).Single().Text)
            ' In P3 laterals at 90 degrees, 30 m apart, from the '?' nodes 12 and 14 (x 50, 80) on its edge; the one at x 20 touches nothing.
            f.Controls.Find("txtSeparacion", True).Single().Text = "30"
            Clic(h, t, 50, 80)
            Clic(h, t, 50, 65)
            Clic(h, t, 50, 90)
            t.OnKeyDown(Keys.Enter, 0)
            Assert.Equal("2 laterales insertados", f.Controls.Find("lblParcela", True).Single().Text)
            f.Close()
            ' J53 on the bend of the network at that node.
            t = Activa(h, "VELROLIX.ToolFilletArc")
            Clic(h, t, 90, 25)
            Clic(h, t, 110, 35)
            Assert.Empty(d.Seen)
            Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "frmSetRadioCurvatura").Close()
        End Using
        ' Laterals at y 25 and 45 (20 m apart, along 0 degrees) from the pipe at x 0 to the plot's edge at x 100 in open
        ' ground, cut where they cross the '?' pipes (x 50, 80; at y 25 the node 15 0.42 m off): three pipes each, their
        ' whole length; in P2 one pipe of 35·√2 m from (100 25), its end node the only node more; in P3 two R1 pipes of
        ' 35 m from nodes 12 and 14, with their end nodes.
        Assert.Equal(9L, h.Scalar("SELECT COUNT(*) FROM Arcos WHERE CAST(IDArc AS INTEGER) > 6"))
        Assert.Equal(270 + 35 * Math.Sqrt(2), CDbl(h.Scalar("SELECT SUM(Length_3D) FROM Arcos WHERE CAST(IDArc AS INTEGER) > 6")), 3)
        Assert.Equal(2L, h.Scalar("SELECT COUNT(*) FROM Arcos WHERE '15' IN (NINI, NFIN) AND RED = 'R1'"))
        Assert.Equal(2L, h.Scalar("SELECT COUNT(*) FROM Arcos WHERE NINI IN ('12', '14') AND RED = 'R1'"))
        Assert.Equal(19L, h.Scalar("SELECT COUNT(*) FROM Nodos"))
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Nodos WHERE IDNode NOT IN (SELECT NINI FROM Arcos UNION SELECT NFIN FROM Arcos)"))
        Assert.Equal(2L, h.Scalar("SELECT COUNT(*) FROM Arcos WHERE (SELECT IDNode FROM Nodos WHERE X = 100 AND Y = 25) IN (NINI, NFIN)"))
    End Sub

End Class
