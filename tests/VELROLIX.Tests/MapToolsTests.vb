Imports System.Globalization
Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geometry
Imports VELROLIX
Imports Xunit

''' <summary>
''' The map tools of the branches toolbar (J22-J32), activated and clicked on the map panel as the host does, on a
''' sample network R1: N1 (RES, 0 0) -A1- N2 (100 0) -A2- N3 (REP, 200 0), N2 -A3- N4 (HID, 100 100) and its service
''' line N4 -A4 (T)- N5 (TOM, 150 100). The main
''' branch 1 (flag N3) holds A1, A2 (A2's end PK not stored yet); A3 has no branch yet.
''' </summary>
Public Class MapToolsTests

    ''' <summary>
    ''' A2's pk_fin is stored as 0 so the flag tool can be seen recounting it to 200. A3, A4, N4 and
    ''' N5 carry -1 in their branch columns, and N3 alone has FlagNode 1 with idRamalGen 1, the flag
    ''' of branch 1.
    ''' </summary>
    Private Const RED As String = "INSERT INTO Meta (nomRed) VALUES ('R1');
INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, TIPUS_RED, X, Y, Z, PMin, IDRamal, idRamalGen, FlagNode) VALUES
 ('POINT ZM (0 0 100 NaN)', 'N1', 'RES', 'R1', 'R1', 0, 0, 100, 30, 1, -1, 0),
 ('POINT ZM (100 0 99 NaN)', 'N2', 'NUS', 'R1', '', 100, 0, 99, 30, 1, -1, 0),
 ('POINT ZM (200 0 98 NaN)', 'N3', 'REP', 'R1', '', 200, 0, 98, 30, 1, 1, 1),
 ('POINT ZM (100 100 97 NaN)', 'N4', 'HID', 'R1', '', 100, 100, 97, 30, -1, -1, 0),
 ('POINT ZM (150 100 97 NaN)', 'N5', 'TOM', 'R1', '', 150, 100, 97, 30, -1, -1, 0);
INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, DN, pk_ini, pk_fin) VALUES
 ('LINESTRING Z (0 0 100, 100 0 99)', 'A1', 'N1', 'N2', 'R', 'R1', 1, 'PE200', 200, 0, 100),
 ('LINESTRING Z (100 0 99, 200 0 98)', 'A2', 'N2', 'N3', 'R', 'R1', 1, 'PE200', 200, 100, 0),
 ('LINESTRING Z (100 0 99, 100 100 97)', 'A3', 'N2', 'N4', 'R', 'R1', -1, 'PE110', 110, 0, 100),
 ('LINESTRING Z (100 100 97, 150 100 97)', 'A4', 'N4', 'N5', 'T', 'R1', -1, 'PE32', 32, 0, 50);
INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 1, 'Principal', 0);"

    ''' <summary>The drawn profile of branch 1 (as J04 draws it) below the plan: x = PK, y = Z - 300; pipe 1 m deep.</summary>
    Private Const PERFIL As String = "
INSERT INTO Perfiles_Lin (SHAPE, Layer, RED, IDRamal, OffSetXPK, OffSetYZ, OffSetYZFactor) VALUES
 ('LINESTRING Z (0 -201 0, 100 -202 0, 200 -203 0)', 'Pipe', 'R1', 1, 0, -300, 1),
 ('LINESTRING Z (0 -200 0, 100 -201 0, 200 -202 0)', 'MDT', 'R1', 1, 0, -300, 1),
 ('LINESTRING Z (-10 -230 0, -10 -170 0)', 'YAxis', 'R1', 1, 0, -300, 1);"

    ''' <summary>An air valve on A2 (PK 150) and a drain on A1 (PK 80), each with its point on the drawn profile.</summary>
    Private Const ELEMENTOS As String = PERFIL & "
INSERT INTO Perfiles_PT (SHAPE, ID, Layer, label, RED, IDRamal, pk) VALUES
 ('POINT (150 -202.5)', 1, 'Ventosas', 'Ventosa', 'R1', 1, 150), ('POINT (80 -201.8)', 2, 'Desagues', 'Desague', 'R1', 1, 80);
INSERT INTO Ventosas (SHAPE, IDArc, RED, IDRamal, pk, ID_PerfilPT, X, Y) VALUES ('POINT (150 0)', 'A2', 'R1', 1, 150, 1, 150, 0);
INSERT INTO Desagues (SHAPE, IDArc, RED, IDRamal, pk, ID_PerfilPT, X, Y) VALUES ('POINT (80 0)', 'A1', 'R1', 1, 80, 2, 80, 0);"

    ''' <summary>A flat terrain grid at Z 95 over the plan.</summary>
    Private Const MDT As String = "ncols 4" & vbLf & "nrows 3" & vbLf & "xllcorner -50" & vbLf & "yllcorner -50" & vbLf & "cellsize 100" & vbLf &
                                  "NODATA_value -9999" & vbLf & "95 95 95 95" & vbLf & "95 95 95 95" & vbLf & "95 95 95 95" & vbLf

    ''' <summary>The sample project, started, with the host window and the map window showing the network.</summary>
    Private Function Muestra(Optional sql As String = "", Optional mdt As String = Nothing) As TestHost
        ' The extent from -50 to 250 in x and from -250 to 150 in y takes in both the plan (y from
        ' 0 to 100) and the drawn profile below it (y around -200), so one window serves clicks on
        ' either.
        Dim h As New TestHost(RED & sql, mdt)
        Dim e As IEnvelope = New Envelope
        e.PutCoords(-50, -250, 250, 150)
        h.App.Display.DisplayTransformation.VisibleBounds = e
        Return h
    End Function

    ''' <summary>The tool made current and given OnClick, as the host does when its button is pressed.</summary>
    Private Function Activa(h As TestHost, sProgId As String) As BaseTool
        Dim t As BaseTool = CType(h.Command(sProgId), BaseTool)
        h.App.CurrentTool = t
        t.OnClick()
        Return t
    End Function

    ''' <summary>The mouse moved to map point x y, pressed and released there, in the pixels the host passes.</summary>
    Private Sub Clic(h As TestHost, t As BaseTool, x As Double, y As Double, Optional iShift As Integer = 0)
        Dim p As IPoint = New Point
        p.PutCoords(x, y)
        Dim px, py As Integer
        ' The map point is turned into the display's pixels, so the tool's own conversion back
        ' lands on the same map point whatever the window size.
        h.App.Display.DisplayTransformation.FromMapPoint(p, px, py)
        ' The move comes before the press, so the tool sees the pointer at the point before the
        ' button goes down, as with a real mouse. In iShift, 1 is Shift and 2 is Ctrl, so 3 is
        ' both.
        t.OnMouseMove(0, iShift, px, py)
        t.OnMouseDown(1, iShift, px, py)
        t.OnMouseUp(1, iShift, px, py)
    End Sub

    ''' <summary>A number as a box shows it (either decimal separator).</summary>
    Private Shared Function Numero(s As String) As Double
        ' A box may show "149,8" or "149.8" depending on the culture, and both parse to 149.8
        ' here.
        Return Double.Parse(s.Replace(",", "."), CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub J22_Tool_Ramal_flags_a_node_and_its_arcs_get_the_branch_Shift_clears_it()
        ' Branch 2 "Norte" already has a row, with start PK 500, but no flag node yet.
        Dim h = Muestra("INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 2, 'Norte', 500);")
        Using d As New Dialogs("2")
            ' With the branch table (J01) open, which lists branch 2 before it has a flag.
            h.Command("VELROLIX.cmdTab_Ramals").OnClick()
            Dim t = Activa(h, "VELROLIX.Tool_Ramal")
            Try
                ' The click lands on N4 at (100,100), the far end of A3. With "2" as the answer
                ' given to Dialogs, N4 becomes the flag of branch 2.
                Clic(h, t, 100, 100)
                ' This click at (50,60) is on no node or arc, and the flag set by the first click
                ' is still expected afterwards.
                Clic(h, t, 50, 60)
                ' A rename in the table keeps the branch and PKs the flag gave; branch 2 keeps one row.
                Dim g = CType(theTab_RamalsForm.Controls.Find("DataGridView1", True)(0), DataGridView)
                ' Row 2 is the row of branch 2, as the later query on IDRamal=2 confirms by
                ' finding its new name there.
                g.CurrentCell = g.Rows(2).Cells("Ramal")
                g.CurrentCell.Value = "Norte 2"
            Finally
                ' The Finally block also runs when an assert inside fails, so the branch form is
                ' never left open.
                theTab_RamalsForm?.Close()
            End Try
            ' COUNT(*) of 1 shows that the rename updated branch 2's existing row instead of
            ' adding a second one.
            Assert.Equal("Norte 2|1", h.Scalar("SELECT Ramal || '|' || COUNT(*) FROM TAB_Ramals WHERE IDRamal=2"))
            ' A3 starts at the branch's start PK of 500 and, being 100 m long, ends at N4 with PK
            ' 600.
            Assert.Equal("Norte 2 500.0 600.0", h.Scalar("SELECT a.Ramal || ' ' || a.pk_ini || ' ' || n.PK FROM Arcos a, Nodos n WHERE a.IDArc='A3' AND n.IDNode='N4'"))
            ' A flag for the branch list of the long profiles (FlagNode) as well.
            Assert.Equal("2|1", h.Scalar("SELECT idRamalGen || '|' || FlagNode FROM Nodos WHERE IDNode='N4'"))
            Assert.Equal(2L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A3'"))
            Assert.Equal(1L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A1'"))
            ' A2's stored pk_fin of 0 is recounted to 200: A1's 100 m plus A2's own 100 m from
            ' branch 1's start PK of 0.
            Assert.Equal(200.0, h.Scalar("SELECT pk_fin FROM Arcos WHERE IDArc='A2'"))
            ' A Shift-click on the same node clears its flag. The asserts that follow run after
            ' the Using block has ended.
            Clic(h, t, 100, 100, 1)
        End Using
        ' Clearing resets N4 to idRamalGen -1 and FlagNode 0 and returns A3 to -1, while A2 keeps
        ' branch 1.
        Assert.Equal("-1|0", h.Scalar("SELECT idRamalGen || '|' || FlagNode FROM Nodos WHERE IDNode='N4'"))
        Assert.Equal(-1L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A3'"))
        Assert.Equal(1L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A2'"))
        ' The nodes of branch 1 keep their branch and PK; N4 of the cleared branch has none.
        Assert.Equal("1 200.0", h.Scalar("SELECT IDRamal || ' ' || pk FROM Nodos WHERE IDNode='N3'"))
        Assert.Equal(-1L, h.Scalar("SELECT IDRamal FROM Nodos WHERE IDNode='N4'"))
    End Sub

    <Fact>
    Public Sub A_tertiary_branch_Ctrl_Shift_stays_on_the_outlet_and_takes_its_service_line()
        Dim h = Muestra()
        Using d As New Dialogs("3")
            Dim t = Activa(h, "VELROLIX.Tool_Ramal")
            ' iShift 3 is Shift with Ctrl. The click is on N5, the TOM outlet at (150,100), and
            ' "3" is the branch number answered.
            Clic(h, t, 150, 100, 3)
            ' The flag stays on N5 itself and is not moved up to N4, the hydrant. A4, the T
            ' service line, takes branch 3.
            Assert.Equal(3L, h.Scalar("SELECT idRamalGen FROM Nodos WHERE IDNode='N5'"))
            Assert.Equal(3L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A4'"))
            Assert.Equal(-1L, h.Scalar("SELECT idRamalGen FROM Nodos WHERE IDNode='N4'"))
            ' Clearing the flag of branch 1 (N3) leaves the branch set with the tool.
            Clic(h, t, 200, 0, 1)
        End Using
        ' Clearing branch 1's flag frees A2, but A4, which was set by the tool, keeps branch 3.
        Assert.Equal(-1L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A2'"))
        Assert.Equal(3L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A4'"))
    End Sub

    <Fact>
    Public Sub J23_ToolBuscaPK_gives_the_PK_of_a_clicked_arc_and_locates_a_typed_one()
        Dim h = Muestra()
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.ToolBuscaPK")
            Try
                ' The form opens when the tool is activated, before any click.
                Assert.NotNull(theBuscarPKForm)
                ' The point (150,2) is 2 m beside A2. The PK read back is its projection onto the
                ' arc, 150 m along branch 1 from its start PK of 0, within half a metre.
                Clic(h, t, 150, 2)
                Assert.Equal("Principal", CType(theBuscarPKForm.cbxRamals.SelectedItem, cTab_Ramals).NomRamal)
                Assert.InRange(Numero(theBuscarPKForm.txtPK.Text), 149.5, 150.5)
                theBuscarPKForm.txtPK.Text = "50"
                ' A typed PK of 50 centres the view on that point of the branch: 50 m along A1
                ' from N1 at (0,0), which is (50,0).
                theBuscarPKForm.cmdBuscar.PerformClick()
                Dim e As IEnvelope = h.App.Display.DisplayTransformation.VisibleBounds
                Assert.Equal(50, (e.XMin + e.XMax) / 2, 3)
                Assert.Equal(0, (e.YMin + e.YMax) / 2, 3)
                ' The point (50,50) is 50 m from A1 and also 50 m from A3. The box is still
                ' expected to read about 50.
                Clic(h, t, 50, 50)
                Assert.InRange(Numero(theBuscarPKForm.txtPK.Text), 49.5, 50.5)
            Finally
                theBuscarPKForm?.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub J23_ToolBuscaPK_search_with_no_PK_typed_searches_nothing()
        Dim h = Muestra()
        Using d As New Dialogs()
            Activa(h, "VELROLIX.ToolBuscaPK")
            Try
                ' The centre is captured before the click. With txtPK left empty, Buscar must
                ' leave it exactly where it was.
                Dim c = Centro(h)
                theBuscarPKForm.cmdBuscar.PerformClick()
                Assert.Equal(c, Centro(h))
            Finally
                theBuscarPKForm?.Close()
            End Try
        End Using
    End Sub

    ''' <summary>The centre of the map window.</summary>
    Private Shared Function Centro(h As TestHost) As Double()
        ' The centre is returned as an {x, y} array so that two calls can be compared whole with
        ' Assert.Equal.
        Dim e As IEnvelope = h.App.Display.DisplayTransformation.VisibleBounds
        Return {(e.XMin + e.XMax) / 2, (e.YMin + e.YMax) / 2}
    End Function

    <Fact>
    Public Sub J24_Tool_Perfil_InsertarNodo_links_plan_and_profile_at_a_PK()
        Dim h = Muestra(PERFIL)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_Perfil_InsertarNodo")
            ' Clicking A2 at PK 150 in plan centres the view on the profile's pipe line there.
            ' Between (100,-202) and (200,-203), the line at x 150 is at y -202.5.
            Clic(h, t, 150, 1)
            Assert.InRange(Centro(h)(0), 149, 151)
            Assert.InRange(Centro(h)(1), -203, -202)
            ' On the profile, x is the PK. A click at (50,-200.5) sits on the terrain line (from
            ' -200 to -201 over x 0 to 100), so the tool finds PK 50 and centres the plan on A1 at
            ' (50,0).
            Clic(h, t, 50, -200.5)
            Assert.InRange(Centro(h)(0), 49, 51)
            Assert.InRange(Centro(h)(1), -1, 1)
            ' Shift: the PK's tick and label are drawn in plan and stay.
            Clic(h, t, 50, -200.5, 1)
            ' The tick and label are kept as graphic elements of the map, which is the collection
            ' the asserts search.
            Dim g = h.App.MxDocument.Map.Elements
            Assert.Contains(g, Function(e) TypeOf e Is ESRI.ArcGIS.Carto.ILineElement)
            Assert.Contains(g, Function(e) TypeOf e Is ESRI.ArcGIS.Carto.ITextElement AndAlso CType(e, ESRI.ArcGIS.Carto.ITextElement).Text.Contains("pk: 50"))
            ' The point (60,-100) lies between the plan and the profile, on no pipe in either, so
            ' the tool reports the message checked next.
            Clic(h, t, 60, -100)
            Assert.Contains("Debe clickar sobre una tuberia de la red!", d.Seen.Last())
        End Using
    End Sub

    <Fact>
    Public Sub J25_Tool_Ventosa_places_an_air_valve_in_plan_and_profile()
        Dim h = Muestra(PERFIL)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_Ventosa")
            ' A click beside A2 at PK 150 places the air valve. The second click is off the
            ' network and must add nothing, which leaves exactly one row.
            Clic(h, t, 150, 1)
            Clic(h, t, 60, -100)
        End Using
        Assert.Equal(1L, h.Scalar("SELECT COUNT(*) FROM Ventosas"))
        Assert.InRange(CDbl(h.Scalar("SELECT pk FROM Ventosas")), 149, 151)
        Assert.Equal("A2", h.Scalar("SELECT IDArc FROM Ventosas"))
        Assert.Equal("Ventosas", h.Scalar("SELECT p.Layer FROM Perfiles_PT p JOIN Ventosas v ON v.ID_PerfilPT = p.ID"))
        ' The profile point's Z is its drawn y plus the 300 offset. The pipe line at PK 150 is at
        ' y -202.5, so Z is 97.5.
        Assert.InRange(CDbl(h.Scalar("SELECT Z FROM Perfiles_PT")), 97.4, 97.6)
    End Sub

    <Fact>
    Public Sub J26_Tool_Desagues_with_Shift_on_the_profile_places_a_drain_at_a_typed_PK()
        Dim h = Muestra(PERFIL)
        ' With Shift held on the profile, the PK comes from the answer "60" rather than from the
        ' clicked x of 50.
        Using d As New Dialogs("60")
            Dim t = Activa(h, "VELROLIX.Tool_Desagues")
            Clic(h, t, 50, -200.5, 1)
        End Using
        Assert.Equal(60.0, CDbl(h.Scalar("SELECT pk FROM Desagues")), 3)
        ' A1 runs along the x axis from (0,0), so PK 60 of branch 1 lands at x 60 in plan.
        Assert.Equal(60.0, CDbl(h.Scalar("SELECT x FROM Desagues")), 3)
        Assert.Equal("Desagues", h.Scalar("SELECT Layer FROM Perfiles_PT"))
    End Sub

    <Fact>
    Public Sub J26_Tool_Desagues_at_a_typed_PK_past_the_end_of_the_branch_places_nothing()
        Dim h = Muestra(PERFIL)
        ' "500" is past the end of branch 1, which is PK 200 (A1 and A2, 100 m each).
        Using d As New Dialogs("500")
            Dim t = Activa(h, "VELROLIX.Tool_Desagues")
            Clic(h, t, 50, -200.5, 1)
            ' Branch 1 ends at PK 200: no error stops the tool.
            Assert.Same(t, h.App.CurrentTool)
        End Using
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Desagues"))
    End Sub

    <Fact>
    Public Sub J27_Tool_ElementPlanta_places_a_generic_element_with_its_two_properties()
        Dim h = Muestra(PERFIL)
        ' The single answer "Valvula|V1" carries both properties, which are stored as PROP1 and
        ' PROP2.
        Using d As New Dialogs("Valvula|V1")
            Dim t = Activa(h, "VELROLIX.Tool_ElementPlanta")
            Clic(h, t, 50, 1)
        End Using
        Assert.Equal("V1", h.Scalar("SELECT PROP2 FROM ElementosGenericos WHERE PROP1 = 'Valvula'"))
        ' The element's profile point takes PROP1 as its TIPO and PROP2 as its label.
        Assert.Equal("V1", h.Scalar("SELECT label FROM Perfiles_PT WHERE TIPO = 'Valvula'"))
    End Sub

    <Fact>
    Public Sub A_generic_element_saved_again_stores_its_edited_TAG_OBRA()
        ' One generic element is already stored with Tag_Obra "123D001".
        Dim h = Muestra("INSERT INTO ElementosGenericos (SHAPE, RED, IDRamal, pk, X, Y, PROP1, PROP2, Tag_Obra) VALUES ('POINT (50 0)', 'R1', 1, 50, 50, 0, 'Valvula', 'V1', '123D001');")
        Dim lEG = New cElementosGenericos().GetListOfElements()
        lEG(0).Tag_Obra = "123D002"
        ' The edited list is saved back. The count of 1 in the next assert shows the stored row
        ' was updated, not duplicated.
        g_oGlobalsArcGis.saveElementosGenericos(lEG, "R1", New cTab_Ramals(g_oGlobals.sConnString).GetListOfRamlas("R1"), True)
        Assert.Equal("123D002|1", h.Scalar("SELECT Tag_Obra || '|' || COUNT(*) FROM ElementosGenericos"))
    End Sub

    <Fact>
    Public Sub J28_Tool_MacizoV_without_a_profile_takes_Z_from_the_terrain()
        Dim h = Muestra("", MDT)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_MacizoV")
            Clic(h, t, 50, 1)
        End Using
        ' With no profile drawn, ID_PerfilPT is -1 and no Perfiles_PT row is written, while Z is
        ' read from the flat grid at 95.
        Assert.Equal(-1L, h.Scalar("SELECT ID_PerfilPT FROM MacizosV"))
        Assert.Equal(95.0, CDbl(h.Scalar("SELECT z FROM MacizosV")), 3)
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Perfiles_PT"))
    End Sub

    <Fact>
    Public Sub J29_Tool_MoverElemento_moves_an_air_valve_onto_another_arc_in_plan_and_profile()
        Dim h = Muestra(ELEMENTOS, MDT)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_MoverElemento")
            ' The first click hits no element, the second picks the air valve at (150,0), and the
            ' Shift-click drops it beside A1 at (50,0.5).
            Clic(h, t, 60, 60)
            Clic(h, t, 150, 0.5)
            Clic(h, t, 50, 0.5, 1)
        End Using
        Assert.Equal("A1", h.Scalar("SELECT IDArc FROM Ventosas"))
        Assert.InRange(CDbl(h.Scalar("SELECT pk FROM Ventosas")), 49, 51)
        ' The new height comes from the terrain grid at the new place, not from the air valve's
        ' old Z.
        Assert.Equal(95.0, CDbl(h.Scalar("SELECT Z FROM Ventosas")), 3)
        Assert.InRange(CDbl(h.Scalar("SELECT pk FROM Perfiles_PT WHERE ID = 1")), 49, 51)
        ' Its profile point moves to PK 50 and to the pipe line's height there: y -201.5, halfway
        ' between (0,-201) and (100,-202), plus 300 gives 98.5.
        Assert.InRange(CDbl(h.Scalar("SELECT Z FROM Perfiles_PT WHERE ID = 1")), 98.4, 98.6)
    End Sub

    <Fact>
    Public Sub J30_Tool_DeleteVentosaDesague_deletes_an_element_with_its_profile_point()
        Dim h = Muestra(ELEMENTOS)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_DeleteVentosaDesague")
            ' The clicks are, in order: nothing at (60,60), the air valve in plan at (150,0.5),
            ' and the drain on the profile at (80,-201.5), which is 0.3 above its profile point.
            Clic(h, t, 60, 60)
            Clic(h, t, 150, 0.5)
            Clic(h, t, 80, -201.5)
            Assert.Equal(2, d.Seen.Count)
        End Using
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Ventosas"))
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Desagues"))
        ' Each deletion also removes the Perfiles_PT row that the element's ID_PerfilPT points to,
        ' so neither profile point remains.
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Perfiles_PT"))
    End Sub

    <Fact>
    Public Sub J31_cmd_TAG_Asigna_gives_the_selected_equipment_a_TAG_OBRA_of_at_most_7_characters()
        ' A second air valve at PK 30 is left out of the selection and must keep a NULL Tag_Obra.
        Dim h = Muestra(ELEMENTOS & "INSERT INTO Ventosas (SHAPE, IDArc, RED, IDRamal, pk) VALUES ('POINT (30 0)', 'A1', 'R1', 1, 30);")
        ' The host's select tool: a box around the air valve at PK 150, then Shift-click on the drain at PK 80.
        h.Selecciona(140, -5, 160, 5)
        ' A zero-size box at (80,0), passed with True, adds the drain to the selection instead of
        ' replacing it.
        h.Selecciona(80, 0, 80, 0, True)
        ' "12345678" has eight characters, one over the limit in the test's name. "123D002" has
        ' seven and is the tag stored. Two messages are counted.
        Using d As New Dialogs("12345678", "123D002")
            h.Command("VELROLIX.cmd_TAG_Asigna").OnClick()
            Assert.Equal(2, d.Seen.Count)
        End Using
        Assert.Equal("123D002", h.Scalar("SELECT Tag_Obra FROM Ventosas WHERE pk = 150"))
        ' A NULL column comes back from the query as DBNull.Value, not Nothing.
        Assert.Equal(DBNull.Value, h.Scalar("SELECT Tag_Obra FROM Ventosas WHERE pk = 30"))
        Assert.Equal("123D002", h.Scalar("SELECT Tag_Obra FROM Desagues"))
    End Sub

    <Fact>
    Public Sub J32_Tool_MoverEstacion_moves_a_station_and_its_equipment_onto_another_arc()
        ' The air valve is tied to station 7 through IDEstacion, but the drain at PK 80 is not.
        Dim h = Muestra(ELEMENTOS & "INSERT INTO Estaciones (SHAPE, ID, RED, IDRamal, pk, X, Y) VALUES ('POINT (150 0)', 7, 'R1', 1, 150, 150, 0);
UPDATE Ventosas SET IDEstacion = 7;", MDT)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_MoverEstacion")
            Clic(h, t, 60, 60)
            Clic(h, t, 150, 0.5)
            Clic(h, t, 50, 0.5, 1)
            ' The whole move raises no message.
            Assert.Empty(d.Seen)
        End Using
        Assert.InRange(CDbl(h.Scalar("SELECT pk FROM Estaciones")), 49, 51)
        Assert.InRange(CDbl(h.Scalar("SELECT X FROM Estaciones")), 49, 51)
        Assert.Equal("A1", h.Scalar("SELECT IDArc FROM Ventosas"))
        Assert.InRange(CDbl(h.Scalar("SELECT pk FROM Ventosas")), 49, 51)
        ' The drain is not tied to the station, so it stays at PK 80.
        Assert.Equal(80.0, CDbl(h.Scalar("SELECT pk FROM Desagues")), 3)
    End Sub

    <Fact>
    Public Sub Tool_MoverEstacion_Shift_release_where_nothing_snaps_keeps_the_station_held()
        Dim h = Muestra(ELEMENTOS & "INSERT INTO Estaciones (SHAPE, ID, RED, IDRamal, pk, X, Y) VALUES ('POINT (150 0)', 7, 'R1', 1, 150, 150, 0);", MDT)
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.Tool_MoverEstacion")
            ' The station is picked at (150,0.5). The Shift release at (60,60) finds no arc to
            ' snap to, so the station stays held until the Shift-click at (50,0.5) places it.
            Clic(h, t, 150, 0.5)
            Clic(h, t, 60, 60, 1)
            Clic(h, t, 50, 0.5, 1)
        End Using
        Assert.InRange(CDbl(h.Scalar("SELECT X FROM Estaciones")), 49, 51)
    End Sub

    <Fact>
    Public Sub PK_of_a_point_beside_an_arc_is_its_projection_along_the_branch()
        Dim h = Muestra()
        Dim oProj As New cProjecte(g_oGlobals.sConnString, "R1", g_oGlobals)
        ' Only A2, of branch "1", is loaded into oProj.
        g_oGlobalsArcGis.GetArcosVerticesSegments(oProj, Nothing, "A2", "1", True)
        ' The point (150,3) projects onto A2 at x 150, which is PK 150 counted from branch 1's
        ' start, 3 m beside the arc.
        Assert.Equal(150.0, oProj.GetArco2("A2").GetPk(150, 3), 3)
    End Sub

    <Fact>
    Public Sub An_element_between_profile_vertices_lands_on_the_profile_pipe_line()
        Dim h = Muestra(PERFIL)
        Dim oProj As New cProjecte(g_oGlobals.sConnString, "R1", g_oGlobals)
        ' PK 50 falls between the pipe line's vertices at x 0 (y -201) and x 100 (y -202), so the
        ' new point is interpolated to y -201.5 rather than snapped to a vertex.
        g_oGlobalsArcGis.AddElementoPerfilPlanta(oProj, oProj.lTab_Ramals(0), 50, cGlobalsArcMap.tipoElementPerfilPlanta.Ventosa)
        Dim sShape As String = CStr(h.Scalar("SELECT CAST(SHAPE AS TEXT) FROM Perfiles_PT"))
        ' The pattern pulls every number out of the shape text in order, so the first two are x
        ' and y.
        Dim lXY = Text.RegularExpressions.Regex.Matches(sShape, "-?[0-9.]+").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) Double.Parse(m.Value, CultureInfo.InvariantCulture)).ToList()
        Assert.Equal(50.0, lXY(0), 3)
        Assert.Equal(-201.5, lXY(1), 3)
    End Sub

    <Fact>
    Public Sub Deleting_an_element_without_a_profile_point_leaves_the_profile_points()
        ' With its ID_PerfilPT set to NULL, the drain has no profile point to delete.
        Dim h = Muestra(ELEMENTOS & "UPDATE Desagues SET ID_PerfilPT = NULL;")
        Using d As New Dialogs()
            Clic(h, Activa(h, "VELROLIX.Tool_DeleteVentosaDesague"), 80, 0.5)
        End Using
        Assert.Equal(0L, h.Scalar("SELECT COUNT(*) FROM Desagues"))
        ' Both profile points, the air valve's and the drain's, are still there.
        Assert.Equal(2L, h.Scalar("SELECT COUNT(*) FROM Perfiles_PT"))
    End Sub

End Class
