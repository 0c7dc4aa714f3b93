Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit

''' <summary>
''' The network model on a small sample network: a source N1, a fork at N2 with branch 1 going on
''' to N3 and N5 and branch 2 leaving to N4.
'''
'''   N1 (0,0) --A1--> N2 (100,0) --A2--> N3 (200,0) --A4--> N5 (300,0)
'''                      |
'''                      A3 (branch 2)
'''                      v
'''                    N4 (100,50)
''' </summary>
Public Class NetworkModelTests

    ''' <summary>
    ''' Network code used by every query in these tests; every sample row carries RED 'R1', so
    ''' loaders asked for this code see the whole sample.
    ''' </summary>
    Private Const Red As String = "R1"

    ''' <summary>A new geo.mdb (a SQLite file) with the sample network; returns its path.</summary>
    Private Function NewSampleGeo() As String
        ' A fresh GUID-named folder per call keeps tests from sharing or locking one another's
        ' database file.
        Dim sDir = Path.Combine(Path.GetTempPath(), "net_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sPath = Path.Combine(sDir, "geo.mdb")
        ' SQLite creates geo.mdb when the connection opens, so the .mdb name holds a SQLite file
        ' here; the Using block closes it before the path is returned for the loaders to reopen.
        Using c As New SqliteConnection("Data Source=" & sPath)
            c.Open()
            ' Runs one SQL statement on the open connection c; the Nodo and Arco helpers below
            ' build their INSERTs on it.
            Dim Exec = Sub(sql As String)
                           Using cmd = c.CreateCommand()
                               cmd.CommandText = sql
                               cmd.ExecuteNonQuery()
                           End Using
                       End Sub
            ' SQLite accepts any declared type name, so SHAPE holds the WKT text written by the
            ' helpers below under the POINT and POLYLINE labels.
            Exec("CREATE TABLE Nodos (OBJECTID INTEGER PRIMARY KEY, SHAPE POINT, IDNode TEXT, TIPUS TEXT, RED TEXT, TIPUS_RED TEXT, X DOUBLE, Y DOUBLE, Z DOUBLE, PMin DOUBLE, TURNO INTEGER)")
            Exec("CREATE TABLE Arcos (OBJECTID INTEGER PRIMARY KEY, SHAPE POLYLINE, IDArc TEXT, NINI TEXT, NFIN TEXT, TIPUS TEXT, RED TEXT, IDRamal INTEGER, TUB_DINT DOUBLE, TUB_Q DOUBLE, pki DOUBLE)")
            Dim Nodo = Sub(id As String, t As String, x As Double, y As Double, z As Double)
                           ' Formats with the invariant culture so coordinates and heights keep a
                           ' '.' decimal point in the SQL; the same x, y, z go both into the WKT
                           ' POINT ZM (M left NaN) and into the X, Y, Z columns. Only RES nodes
                           ' get TIPUS_RED set to the network code, and every node gets PMin 30
                           ' and TURNO -1.
                           Exec(String.Format(Globalization.CultureInfo.InvariantCulture,
                                "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, TIPUS_RED, X, Y, Z, PMin, TURNO) VALUES ('POINT ZM ({1} {2} {3} NaN)', '{0}', '{4}', 'R1', '{5}', {1}, {2}, {3}, 30, -1)",
                                id, x, y, z, t, If(t = "RES", Red, "")))
                       End Sub
            ' N1 is the single RES node and the highest at 100 m; heights fall toward N5 at 85 m,
            ' and N4 and N5 are the two TOM nodes.
            Nodo("N1", "RES", 0, 0, 100)
            Nodo("N2", "NUS", 100, 0, 95)
            Nodo("N3", "NUS", 200, 0, 90)
            Nodo("N4", "TOM", 100, 50, 92)
            Nodo("N5", "TOM", 300, 0, 85)
            Dim Arco = Sub(id As String, ini As String, fin As String, ram As Integer, dint As Double, q As Double, wkt As String)
                           ' Each arc goes in with TIPUS 'R', network R1 and pki 0; ram is the
                           ' stored IDRamal, dint and q fill TUB_DINT and TUB_Q.
                           Exec(String.Format(Globalization.CultureInfo.InvariantCulture,
                                "INSERT INTO Arcos (SHAPE, IDArc, NINI, NFIN, TIPUS, RED, IDRamal, TUB_DINT, TUB_Q, pki) VALUES ('{6}', '{0}', '{1}', '{2}', 'R', 'R1', {3}, {4}, {5}, 0)",
                                id, ini, fin, ram, dint, q, wkt))
                       End Sub
            ' A1 has an inner vertex at x 60 (z 97), giving three vertices whose PKs the first
            ' test checks as 0, 60 and 100.
            Arco("A1", "N1", "N2", 1, 300, 30, "LINESTRING Z (0 0 100, 60 0 97, 100 0 95)")
            Arco("A2", "N2", "N3", 1, 250, 20, "LINESTRING Z (100 0 95, 200 0 90)")
            ' A3 bends at (100,30) with segments of 30 and 20 m, so its vertex PKs are 0, 30, 50;
            ' its bore of 110 against A2's 250 decides the fork in the branch test.
            Arco("A3", "N2", "N4", 2, 110, 10, "LINESTRING Z (100 0 95, 100 30 93, 100 50 92)")
            ' A4's line is stored from N5 (300,0) back to N3 (200,0), against its NINI/NFIN order,
            ' so the loader has to put its vertices in the arc's direction.
            Arco("A4", "N3", "N5", 1, 200, 20, "LINESTRING Z (300 0 85, 250 0 87, 200 0 90)")
        End Using
        Return sPath
    End Function

    ''' <summary>
    ''' Only the Data Source part names the file; cNodos takes this string, while cArcos is given
    ''' the bare path.
    ''' </summary>
    Private Function ConnString(sPath As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath
    End Function

    ''' <summary>Loads nodes and arcs of the sample and links child and parent arcs of each node.</summary>
    Private Function Carga(ByRef lNodos As List(Of cNodos), ByRef dicNodos As Dictionary(Of String, cNodos)) As List(Of cArcos)
        Dim sPath = NewSampleGeo()
        Dim oNod As New cNodos(ConnString(sPath))
        dicNodos = New Dictionary(Of String, cNodos)
        ' Fills dicNodos by IDNode while building the list; the arc loader is handed that
        ' dictionary to find each arc's end nodes, so nodes must load first.
        lNodos = oNod.GetListOfNodes(Red, True, dicNodos)
        ' Disposed once the node list is built; the arc loader works from the path alone.
        oNod.Dispose()
        Dim bErr As Boolean
        Dim dicArcos As New Dictionary(Of String, cArcos)
        ' bErr comes back through a ByRef argument and must stay False for the sample to count as
        ' loaded.
        Dim lArcos = New cArcos(sPath).GetListOfArcs(dicNodos, Red, True, dicArcos, bErr, False, "")
        Assert.False(bErr)
        ' Child and parent arcs are linked only once every arc exists, since each call is given
        ' the full arc list.
        For Each n In lNodos
            n.SetListArcsFillsOfNode(n, lArcos)
            n.SetArcPareOfNode(n, lArcos)
        Next
        Return lArcos
    End Function

    <Fact>
    Public Sub Sample_network_loads_arcs_with_their_nodes_and_ordered_vertices()
        Dim lNodos As List(Of cNodos) = Nothing, dic As Dictionary(Of String, cNodos) = Nothing
        Dim lArcos = Carga(lNodos, dic)
        Assert.Equal(5, lNodos.Count)
        Assert.Equal(4, lArcos.Count)
        Dim a1 = lArcos.Find(Function(w) w.IDArc = "A1")
        ' Index 0 is the start node and 1 the end node, and Assert.Same shows they are the very
        ' objects held in dicNodos.
        Assert.Same(dic("N1"), a1.lNodesArc(0))
        Assert.Same(dic("N2"), a1.lNodesArc(1))
        Assert.Equal(1, a1.iRamalId)
        Assert.Equal(3, a1.lVertices.Count)
        ' pkIn is the distance from the arc's start along its vertices: 0, then 60 to the inner
        ' vertex, then 40 more to N2, giving 100.
        Assert.Equal(New Double() {0, 60, 100}, a1.lVertices.Select(Function(v) v.pkIn).ToArray())
        Assert.Equal(97.0, a1.lVertices(1).Z)
        ' Plan length to 6 decimals: 60 + 40 = 100; counting the 5 m height drop would give about
        ' 100.125 and fail.
        Assert.Equal(100.0, a1.dLongitud, 6)
        ' The fork: N2 has A2 and A3 as child arcs and A1 as parent arc.
        Assert.Equal({"A2", "A3"}, dic("N2").lArcsFills.Select(Function(w) w.IDArc).OrderBy(Function(s) s).ToArray())
        Assert.Same(a1, dic("N2").oArcPare)
        ' No arc ends at the source N1, so it has no parent arc.
        Assert.Null(dic("N1").oArcPare)
        ' A4 is drawn from N5 to N3: its vertices come in the arc's direction, N3 first.
        Dim a4 = lArcos.Find(Function(w) w.IDArc = "A4")
        Assert.Equal(New Double() {200, 250, 300}, a4.lVertices.Select(Function(v) v.X).ToArray())
        Assert.Equal(New Double() {0, 50, 100}, a4.lVertices.Select(Function(v) v.pkIn).ToArray())
    End Sub

    <Fact>
    Public Sub PK_of_a_point_is_measured_along_the_arc_from_its_start()
        Dim lNodos As List(Of cNodos) = Nothing, dic As Dictionary(Of String, cNodos) = Nothing
        Dim lArcos = Carga(lNodos, dic)
        ' A3 runs north from (100,0), so the 3 m sideways offset of (103,40) does not change its
        ' PK; only its projection at y 40 counts.
        Dim a3 = lArcos.Find(Function(w) w.IDArc = "A3")
        ' A point beside the second segment, 10 m past the bend at (100,30): PK 30 + 10.
        Assert.Equal(40.0, a3.GetPk(103, 40), 6)
        ' Beyond the end it stays at the end.
        Assert.Equal(50.0, a3.GetPk(100, 80), 6)
    End Sub

    <Fact>
    Public Sub Downstream_nodes_are_those_inside_the_node_LR_range()
        ' L and R are set by hand as nested-set bounds: N1 spans 1..10, N2 2..7 holds N3 (3..4)
        ' and N4 (5..6), and N5 (8..9) lies outside N2.
        Dim n1 As New cNodos With {.IDNode = "N1", .L = 1, .R = 10}
        Dim n2 As New cNodos With {.IDNode = "N2", .L = 2, .R = 7}
        Dim n3 As New cNodos With {.IDNode = "N3", .L = 3, .R = 4}
        Dim n4 As New cNodos With {.IDNode = "N4", .L = 5, .R = 6}
        Dim n5 As New cNodos With {.IDNode = "N5", .L = 8, .R = 9}
        ' The list is reversed, yet the expected results come out in ascending L, so the result
        ' does not follow the input order.
        Dim lAll As New List(Of cNodos) From {n5, n4, n3, n2, n1}
        ' The node is passed as the call's target and as its argument; the result lands in its
        ' lNodosAvall.
        n2.GetNodesDownStream(n2, lAll)
        Assert.Equal({"N3", "N4"}, n2.lNodosAvall.Select(Function(w) w.IDNode).ToArray())
        n1.GetNodesDownStream(n1, lAll)
        Assert.Equal({"N2", "N3", "N4", "N5"}, n1.lNodosAvall.Select(Function(w) w.IDNode).ToArray())
    End Sub

    <Fact>
    Public Sub Branches_follow_the_widest_pipe_at_a_fork_and_flag_their_first_node()
        Dim lNodos As List(Of cNodos) = Nothing, dic As Dictionary(Of String, cNodos) = Nothing
        Dim lArcos = Carga(lNodos, dic)
        Dim oRamals As New cRamals(dic("N1"))
        ' Numbering starts at 10. At the fork N2, A2 (bore 250) is wider than A3 (110), so branch
        ' 10 carries on through A2 and A4 and A3 opens branch 11, replacing the IDRamal 1 and 2
        ' read from the file.
        oRamals.ClasificaRamals(dic("N1"), 10, Enumerations.enumOptimitzationMode.HazenDN)
        Dim Ram = Function(id As String) lArcos.Find(Function(w) w.IDArc = id).iRamalId
        Assert.Equal(10, Ram("A1"))
        Assert.Equal(10, Ram("A2"))
        Assert.Equal(10, Ram("A4"))
        Assert.Equal(11, Ram("A3"))
        ' Run after ClasificaRamals: N2, where branch 11 starts, gets FlagNode 1 and idRamalGen
        ' 11, while N3, inside branch 10, keeps FlagNode 0.
        oRamals.FindFlagNodes(Red)
        Assert.Equal(10, dic("N1").idRamalGen)
        Assert.Equal(11, dic("N2").idRamalGen)
        Assert.Equal(1, dic("N2").FlagNode)
        Assert.Equal(0, dic("N3").FlagNode)
    End Sub

    <Fact>
    Public Sub Opening_probability_is_the_month_volume_over_the_outlet_capacity()
        ' Only M7 is set, the July allocation that iMes 7 below selects.
        Dim oDot As New cDotaciones With {.M7 = 1080}
        Dim oPat As New cPatronesReg With {.HRiego = 10, .DRiego = 30, .QCoberturaTotal = 10, .oDotacio = oDot}
        ' 10000 m² is 1 ha, so QCoberturaTotal 10 l/s/ha gives a nominal flow of 10 l/s.
        Dim oTom As New cNodos With {.TIPUS = "TOM", .oPatroReg = oPat, .dSuperficieMaj = 10000, .dSuperficieDominada = 10000, .iMes = 7}
        ' Must run before CalcularProbabilidadAbertura, whose denominator is built on Qn.
        oTom.CalcularCaudalNominal(oTom)
        Assert.Equal(10.0, oTom.Qn, 6)
        oTom.CalcularProbabilidadAbertura(oTom)
        ' 1080 m3 over 10 l/s * 3.6 * 10 h * 30 days = 10800 m3.
        Assert.Equal(0.1, oTom.dProbAbertura, 6)
    End Sub

    <Fact>
    Public Sub Design_flow_is_Clements_mean_plus_U_standard_deviations()
        Dim lTomas As New List(Of cNodos)
        For i As Integer = 1 To 4
            ' Four outlets of 10 l/s, each open with p 0.25, two in turn 1 and two in turn 2, 0.5
            ' ha each.
            lTomas.Add(New cNodos With {.IDNode = "T" & i, .TIPUS = "TOM", .Qn = 10, .dProbAbertura = 0.25, .TURNO = If(i <= 2, 1, 2), .dSuperficieDominada = 5000})
        Next
        ' One guarantee level: 95 % with U 1.645.
        Dim oHC As New cHydraulicCalculations(New List(Of cGarantiaSuministro) From {New cGarantiaSuministro(95, 1.645)}, lTomas, Nothing)
        ' Turn -1 means no turn, so Clement's formula runs over all four outlets in month 7.
        oHC.CalcularCaudalAcumulado(7, -1)
        ' Mean 4 * 0.25 * 10 = 10; variance 4 * 0.25 * 0.75 * 100 = 75.
        Assert.Equal(10.0, oHC.dCaudalMedio, 6)
        Assert.Equal(75.0, oHC.dVariancia, 6)
        ' 10 + 1.645 × 8.660 ≈ 24.25 l/s.
        Assert.Equal(10 + 1.645 * Math.Sqrt(75), oHC.dCaudalAcumulado, 6)
        Assert.Equal(4, oHC.Ntomas)
        ' 4 × 5000 m².
        Assert.Equal(20000.0, oHC.dSupAcumulada, 6)
        ' In turns, the outlets of the turn all open.
        oHC.CalcularCaudalAcumulado(7, 2)
        ' Turn 2 holds T3 and T4: 2 × 10 l/s, with no probability applied.
        Assert.Equal(20.0, oHC.dCaudalAcumulado, 6)
    End Sub


    ' ---- cProjecte on the sample ----

    ''' <summary>The project geodatabase template (geo.sql), found above the test folder.</summary>
    Private Function SchemaSql() As String
        ' Starts at the test binary folder and climbs one parent at a time; GetDirectoryName
        ' returns Nothing at the drive root, which ends the loop and throws.
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        While d IsNot Nothing
            Dim f As String = Path.Combine(d, "VELROLIX", "Datos", "DefSimul", "geo.sql")
            If File.Exists(f) Then Return File.ReadAllText(f)
            d = Path.GetDirectoryName(d)
        End While
        Throw New FileNotFoundException("geo.sql")
    End Function

    ''' <summary>
    ''' A project folder whose geo.mdb is built from the template and holds the sample network; the
    ''' globals point at it.
    ''' </summary>
    Private Function NewSampleProject() As cGlobals
        ' Project root folder; the project itself is its subfolder P1, where geo.mdb is written.
        Dim sSimulPath = Path.Combine(Path.GetTempPath(), "netp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(sSimulPath, "P1"))
        Dim sPath = Path.Combine(sSimulPath, "P1", "geo.mdb")
        Using c As New SqliteConnection("Data Source=" & sPath)
            c.Open()
            Dim Exec = Sub(sql As String)
                           Using cmd = c.CreateCommand()
                               cmd.CommandText = sql
                               cmd.ExecuteNonQuery()
                           End Using
                       End Sub
            ' Builds every table of the template before any row is inserted.
            Exec(SchemaSql())
            Dim Nodo = Sub(id As String, t As String, x As Double, y As Double, z As Double)
                           ' Unlike the first sample, nodes carry no TIPUS_RED and IDRamal -1, and
                           ' arcs no bore or flow, so each node's branch and PK must come from the
                           ' project's own loading, as the next tests check.
                           Exec(String.Format(Globalization.CultureInfo.InvariantCulture,
                                "INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, X, Y, Z, PMin, turno, IDRamal) VALUES ('POINT ZM ({1} {2} {3} NaN)', '{0}', '{4}', 'R1', {1}, {2}, {3}, 30, -1, -1)",
                                id, x, y, z, t))
                       End Sub
            Nodo("N1", "RES", 0, 0, 100)
            Nodo("N2", "NUS", 100, 0, 95)
            Nodo("N3", "NUS", 200, 0, 90)
            Nodo("N4", "TOM", 100, 50, 92)
            Nodo("N5", "TOM", 300, 0, 85)
            Dim Arco = Sub(id As String, ini As String, fin As String, ram As Integer, wkt As String)
                           ' Only strings and an integer are formatted here, so no culture is
                           ' passed.
                           Exec(String.Format("INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal) VALUES ('{4}', '{0}', '{1}', '{2}', 'R', 'R1', {3})", id, ini, fin, ram, wkt))
                       End Sub
            Arco("A1", "N1", "N2", 1, "LINESTRING Z (0 0 100, 60 0 97, 100 0 95)")
            Arco("A2", "N2", "N3", 1, "LINESTRING Z (100 0 95, 200 0 90)")
            Arco("A3", "N2", "N4", 2, "LINESTRING Z (100 0 95, 100 30 93, 100 50 92)")
            ' Here A4 runs forward from N3 to N5.
            Arco("A4", "N3", "N5", 1, "LINESTRING Z (200 0 90, 300 0 85)")
            Exec("INSERT INTO Meta (nomRed, RED, Clementtoma) VALUES ('R1', 'R1', 1)")
            Exec("INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 1, 'Principal', 0)")
            ' Branch 2 starts at PK 1000, so its PKs are offset by 1000 rather than counted from
            ' the fork at 0.
            Exec("INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 2, 'Secundario', 1000)")
        End Using
        ' Root folder and subfolder name match the layout built above; sConnString and sGeoPath
        ' are read from this object.
        Dim oGlobals As New cGlobals("", sSimulPath, "P1", "")
        ' Also set as the shared global, replacing whatever an earlier test left there.
        ModVar.g_oGlobals = oGlobals
        Return oGlobals
    End Function

    Private Function NuevoProjecte() As cProjecte
        Dim oGlobals = NewSampleProject()
        Return New cProjecte(oGlobals.sConnString, Red, oGlobals)
    End Function

    <Fact>
    Public Sub Project_loads_the_topology_of_the_fork()
        Dim oP = NuevoProjecte()
        Assert.True(oP.bHasTopologia)
        Assert.Equal(5, oP.lNodes.Count)
        Assert.Equal(4, oP.lArcos.Count)
        Dim N = Function(id As String) oP.GetNodo(id)
        Assert.Same(oP.GetArco("A1"), N("N2").oArcPare)
        Assert.Null(N("N1").oArcPare)
        Assert.Equal({"N2", "N3", "N4", "N5"}, N("N1").lNodosAvall.Select(Function(w) w.IDNode).OrderBy(Function(s) s).ToArray())
        Assert.Equal({"N3", "N4", "N5"}, N("N2").lNodosAvall.Select(Function(w) w.IDNode).OrderBy(Function(s) s).ToArray())
        ' Upstream lists run from the nearest node up to the source.
        Assert.Equal({"N3", "N2", "N1"}, N("N5").lNodosAmunt.Select(Function(w) w.IDNode).ToArray())
        Assert.Equal({"A4", "A2", "A1"}, N("N5").lArcsAmunt.Select(Function(w) w.IDArc).ToArray())
        ' An arc's downstream nodes start at its end node: A3 ends at the leaf N4.
        Assert.Equal({"N4"}, oP.GetArco("A3").lNodosAvall.Select(Function(w) w.IDNode).ToArray())
        ' Nested sets: the nodes below N2 lie inside its L/R range, N5 is not below N4.
        Assert.True(N("N4").L > N("N2").L And N("N4").R < N("N2").R)
        Assert.False(N("N5").L > N("N4").L And N("N5").R < N("N4").R)
    End Sub

    <Fact>
    Public Sub Project_gives_PKs_along_each_branch_from_its_start()
        Dim oP = NuevoProjecte()
        Dim A = Function(id As String) oP.GetArco(id)
        ' Branch 1: A1 0-100, A2 100-200, A4 200-300.
        Assert.Equal(0.0, A("A1").pki, 6)
        Assert.Equal(100.0, A("A1").pkf, 6)
        Assert.Equal(100.0, A("A2").pki, 6)
        Assert.Equal(300.0, A("A4").pkf, 6)
        Assert.Equal(New Double() {0, 60, 100}, A("A1").lVertices.Select(Function(v) v.pkIn).ToArray())
        ' Branch 2 starts at the fork at its pkini (1000).
        Assert.Equal(1000.0, A("A3").pki, 6)
        ' The 30 and 20 m segment lengths added on top of 1000.
        Assert.Equal(New Double() {1000, 1030, 1050}, A("A3").lVertices.Select(Function(v) v.pkIn).ToArray())
        ' Nodes take the branch and PK of the arc that ends at them; the source that of its branch start.
        Assert.Equal(300.0, oP.GetNodo("N5").pK, 6)
        Assert.Equal(1, oP.GetNodo("N5").idRamal)
        ' N4 takes A3's end PK, 1000 + 50.
        Assert.Equal(1050.0, oP.GetNodo("N4").pK, 6)
        Assert.Equal(2, oP.GetNodo("N4").idRamal)
        Assert.Equal(0.0, oP.GetNodo("N1").pK, 6)
        ' A point of a branch found by its PK, between two vertices.
        Dim oV = oP.GetPointFromRamalPK(2, 1040)
        Assert.Equal("A3", oV.IDArc)
        Assert.Equal(100.0, oV.X, 6)
        Assert.Equal(40.0, oV.Y, 6)
        ' Branch 2 ends at 1050, so 2000 finds no point and returns Nothing.
        Assert.Null(oP.GetPointFromRamalPK(2, 2000))
    End Sub

    <Fact>
    Public Sub Static_pressure_is_the_source_head_less_the_node_height()
        Dim oP = NuevoProjecte()
        ' The head is N1's height of 100 m: N5 at 85 m gives 15 m, and N1 itself 0.
        oP.CalcularPresionEstaticaNodos()
        Assert.Equal(0.0, oP.GetNodo("N1").NOD_PEstatica, 6)
        Assert.Equal(15.0, oP.GetNodo("N5").NOD_PEstatica, 6)
    End Sub
    ''' <summary>
    ''' Adds to the sample project one irrigation pattern (10 l/s/ha, 10 h a day, 30 days), its
    ''' allocation (1080 m3/ha in July) and a 1 ha plot on each outlet (N4, N5).
    ''' </summary>
    Private Sub AddDemanda(oGlobals As cGlobals)
        ' Must run before cProjecte is built, since the tests read Qn straight after construction.
        Using c As New SqliteConnection("Data Source=" & oGlobals.sGeoPath)
            c.Open()
            Dim Exec = Sub(sql As String)
                           Using cmd = c.CreateCommand()
                               cmd.CommandText = sql
                               cmd.ExecuteNonQuery()
                           End Using
                       End Sub
            ' ID_HID '1' ties the pattern to the allocation row and to each plot below.
            Exec("INSERT INTO Patrones_Reg (ID_REG, ID_HID, ID_DOT, QCoberturaTotal, HRiego, DRiego, Mes, IncArea) VALUES ('1', '1', '1', 10, 10, 30, 7, 0)")
            Exec("INSERT INTO TAB_Dotaciones (ID_HID, M1, M2, M3, M4, M5, M6, M7, M8, M9, M10, M11, M12) VALUES (1, 0, 0, 0, 0, 0, 0, 1080, 0, 0, 0, 0, 0)")
            For Each sNod In {"N4", "N5"}
                ' A 100 m square, the 10000 m² that Shape_Area states; plot and grouping IDs are
                ' built from the node ID, such as PN4 and AN4.
                Exec("INSERT INTO Parcelas (SHAPE, ID_PAR, AGRUPACIO, IDNode, ID_HID, RED, Shape_Area) VALUES ('POLYGON ((0 0, 100 0, 100 100, 0 100, 0 0))', 'P" & sNod & "', 'A" & sNod & "', '" & sNod & "', '1', 'R1', 10000)")
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Design_flow_of_each_arc_is_Clements_flow_of_the_outlets_below_it()
        Dim oGlobals = NewSampleProject()
        AddDemanda(oGlobals)
        Dim oP As New cProjecte(oGlobals.sConnString, Red, oGlobals, cProjecte.Tabla.completa, True, True, True, True, False, Nothing, True, False)
        ' Nominal flow of each outlet: 10 l/s/ha on its 1 ha plot.
        Assert.Equal(10.0, oP.GetNodo("N4").Qn, 6)
        ' Turn -1 for no turn, as in CalcularCaudalAcumulado, and 7 for July.
        oP.CalcularCaudalesDiseno(oP.iTipoProj, -1, Nothing, 7)
        ' July: p = 1080 m3 / (10 l/s * 3.6 * 10 h * 30 days) = 0.1 for each outlet.
        Assert.Equal(0.1, oP.GetNodo("N5").dProbAbertura, 6)
        ' One outlet below A3: 1 + 1.645 * sqrt(0.1 * 0.9 * 100).
        Assert.Equal(1 + 1.645 * 3, oP.GetArco("A3").dCaudalDisseny, 6)
        ' Both outlets below A1: 2 + 1.645 * sqrt(2 * 9).
        Assert.Equal(2 + 1.645 * Math.Sqrt(18), oP.GetArco("A1").dCaudalDisseny, 6)
        ' N4 and N5 both lie below A1, with 10000 m² each.
        Assert.Equal(2, oP.GetArco("A1").inNodesTom)
        Assert.Equal(20000.0, oP.GetArco("A1").Sup_Ac, 6)
    End Sub

    <Fact>
    Public Sub Annual_irrigation_volume_counts_only_the_plots_of_the_network_asked()
        Dim oGlobals = NewSampleProject()
        AddDemanda(oGlobals)
        ' A 1 ha plot of another network, with the same allocation.
        Using c As New SqliteConnection("Data Source=" & oGlobals.sGeoPath)
            c.Open()
            Using cmd = c.CreateCommand()
                ' IDNode M1 is no node of R1; RED 'R2' keeps this plot out of R1's total.
                cmd.CommandText = "INSERT INTO Parcelas (SHAPE, ID_PAR, AGRUPACIO, IDNode, ID_HID, RED, Shape_Area) VALUES ('POLYGON ((0 0, 100 0, 100 100, 0 100, 0 0))', 'PR2', 'AR2', 'M1', '1', 'R2', 10000)"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim oP As New cProjecte(oGlobals.sConnString, Red, oGlobals, cProjecte.Tabla.completa, True, True, True, True, False, Nothing, True, False)
        ' The two 1 ha plots of R1 at 1080 m3/ha a year.
        Assert.Equal(2160.0, oP.CalcularVolumenRiegoAnual(Red), 6)
    End Sub

End Class
