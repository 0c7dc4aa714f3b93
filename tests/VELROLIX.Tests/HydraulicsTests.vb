Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports Mono.Data.Sqlite
Imports Xunit

' The add-in's globals (ModVar...) are shared by every test that starts the add-in: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Head losses, the LP sizing model and the pressures of a branched network, each checked
''' against a hand calculation (the numbers in the comments).
''' </summary>
Public Class HydraulicsTests

    ' ---- Head loss rule (ModOptimizacion.GetdH) ----

    <Fact>
    Public Sub Hazen_Williams_head_loss_of_a_pipe()
        ' h = 10.67 L Q^1.852 / (C^1.852 D^4.871): Q 0.05 m3/s, D 0.2 m, L 500 m, C 130 gives 6.4163 m.
        Assert.Equal(6.4163, ModOptimizacion.GetdH(0.05, 200, 500, 1, 130, "H-W"), 3)
        ' Q 0.03, D 0.2, L 1000, C 140 (the default C): 4.3436 m.
        Assert.Equal(4.3436, ModOptimizacion.GetdH(0.03, 200, 1000, 1, -1, "H-W"), 3)
        ' Two equal pipes in parallel carry half the flow each: Q 0.015 gives 1.2032 m.
        Assert.Equal(1.2032, ModOptimizacion.GetdH(0.03, 200, 1000, 2, 140, "H-W"), 3)
        ' No flow, no loss.
        Assert.Equal(0.0, ModOptimizacion.GetdH(0, 200, 1000, 1, 140, "H-W"))
    End Sub

    <Fact>
    Public Sub Darcy_Weisbach_head_loss_uses_the_Swamee_Jain_friction_factor()
        ' Q 0.03 m3/s in D 0.2 m: v = 0.95493 m/s, Re = v D / 1.003e-6 = 190415;
        ' f = 0.25 / log10(0.1e-3 / 0.2 / 3.7 + 5.74 / Re^0.9)^2 = 0.019019;
        ' h = f L / D v^2 / 2g = 0.019019 * 1000 / 0.2 * 0.95493^2 / 19.62 = 4.4197 m.
        Assert.Equal(4.4197, ModOptimizacion.GetdH(0.03, 200, 1000, 1, 0.1, "D-W"), 3)
    End Sub

    <Fact>
    Public Sub Head_loss_follows_the_projects_formula_when_none_is_given()
        Dim sAntes = ModOptimizacion.g_sHeadLossFormula
        Try
            ModOptimizacion.g_sHeadLossFormula = "D-W"
            Assert.Equal(4.4197, ModOptimizacion.GetdH(0.03, 200, 1000, 1), 3)
            ModOptimizacion.g_sHeadLossFormula = "H-W"
            Assert.Equal(4.3436, ModOptimizacion.GetdH(0.03, 200, 1000, 1), 3)
        Finally
            ModOptimizacion.g_sHeadLossFormula = sAntes
        End Try
    End Sub

    ' ---- LP sizing model (cPLDimensionamiento over lp_solve) ----

    ''' <summary>
    ''' Source N0 (Z 100, source head 30: 130 m) feeding outlet N1 (Z 100, PMin 20) through arc A1
    ''' of 1000 m carrying 30 l/s; candidates P150 (D 150 mm, 20 per m) and P200 (D 200 mm, 30 per m), C 140.
    ''' </summary>
    Private Function RedMinima(ByRef oN1 As cNodos) As cNodos
        Dim oN0 As New cNodos With {.IDNode = "N0", .TIPUS = "RES", .Z = 100, .PMin = 30, .PL_SourceHead = 30}
        oN1 = New cNodos With {.IDNode = "N1", .TIPUS = "TOM", .Z = 100, .PMin = 20, .PL_PMin = 20}
        Dim oA1 As New cArcos With {.IDArc = "A1", .dLongitud = 1000, .dCaudalDisseny = 30}
        oA1.lNodesArc = New List(Of cNodos) From {oN0, oN1}
        oA1.PL_lTuberiasCandidatas = New List(Of cTuberias) From {
            New cTuberias With {.Referencia = "P150", .DInt = 150, .Coste = 20, .Rugosidad = 140},
            New cTuberias With {.Referencia = "P200", .DInt = 200, .Coste = 30, .Rugosidad = 140}}
        oN1.oArcPare = oA1
        oN0.lArcsFills.Add(oA1)
        oN0.lNodosAvall.Add(oN1)
        Return oN0
    End Function

    ''' <summary>The model object without a project (its constructor wants one; the model does not).</summary>
    Private Function NuevoModelo() As cPLDimensionamiento
        Return CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(cPLDimensionamiento)), cPLDimensionamiento)
    End Function

    <Fact>
    Public Sub LP_model_mixes_two_pipes_so_the_outlet_keeps_its_set_point_at_least_cost()
        Dim oN1 As cNodos = Nothing
        Dim oRes = RedMinima(oN1)
        Dim sAntes = ModOptimizacion.g_sHeadLossFormula
        ModOptimizacion.g_sHeadLossFormula = "H-W"
        Dim oPL = NuevoModelo()
        Try
            ' Per km: j150 = 17.6369 m, j200 = 4.3436 m. Available loss 130 - 100 - 20 = 10 m, so
            ' x150 + x200 = 1 km and 17.6369 x150 + 4.3436 x200 = 10 give x150 = 0.42551 km:
            ' cost 20000 * 0.42551 + 30000 * 0.57449 = 25744.92.
            oPL.creaLPMat(oRes, 1, False, 0, False, False)
            Assert.Equal(0, oPL.SolveLP(oRes, False))
            Assert.Equal(25744.92, oPL.dObjectiveValue, 1)
            Dim x(1) As Double
            lpsolve55.get_variables(oPL.ilpHandler, x)
            Assert.Equal(0.42551, x(0), 4)
            Assert.Equal(0.57449, x(1), 4)
            ' The outlet ends exactly at its set-point.
            Assert.Equal(0.0, oN1.PL_MargePresioPmin, 4)

            ' Lowering the set-point by 1 m moves its row's right-hand side by +1 (as the PMin
            ' adjustment does): x150 = (11 - 4.3436) / 13.2934 = 0.50073, cost 24992.70.
            Dim iRow As Integer = oPL.DicIDNodeRow("N1")
            lpsolve55.set_rh(oPL.ilpHandler, iRow, lpsolve55.get_rh(oPL.ilpHandler, iRow) + 1)
            Assert.Equal(0, oPL.SolveLP(oRes, False))
            Assert.Equal(24992.70, oPL.dObjectiveValue, 1)
        Finally
            If oPL.ilpHandler <> IntPtr.Zero Then lpsolve55.delete_lp(oPL.ilpHandler)
            ModOptimizacion.g_sHeadLossFormula = sAntes
        End Try
    End Sub

    <Fact>
    Public Sub Available_head_with_the_widest_pipe_bounds_the_set_point()
        Dim oN1 As cNodos = Nothing
        Dim oRes = RedMinima(oN1)
        Dim oPL = NuevoModelo()
        ' With P200 all along: 130 - 100 - 4.3436 = 25.656 m at most; margin over 20: 5.656.
        oPL.VerificaCargaDisponible(oRes, False)
        Assert.Equal(25.656, oN1.PL_MaxAllowedPmin, 3)
        Assert.Equal(5.656, oN1.PL_MargePresioPmin, 3)
        ' A set-point above what the source can give makes the model infeasible (lp_solve 2).
        oN1.PL_PMin = 26
        oPL.creaLPMat(oRes, 1, False, 0, False, False)
        Try
            Assert.Equal(lpsolve55.INFEASIBLE, oPL.SolveLP(oRes, False))
        Finally
            lpsolve55.delete_lp(oPL.ilpHandler)
        End Try
    End Sub

    ' ---- Pressures of a branched network from the project geodatabase (ModClement) ----

    ''' <summary>
    ''' A project Demo/geo.mdb made from the template schema, with network R1:
    ''' N0 (RES, Z 100, HMax 30) --A1 1000 m, 30 l/s, PE200--> N1 (Z 95) --A2 500 m, 10 l/s, PE150--> N2 (TOM, Z 90).
    ''' </summary>
    Friend Shared Function NuevoProyecto() As String
        Dim sProj = Path.Combine(Path.GetTempPath(), "hyd_" & Guid.NewGuid().ToString("N"), "Demo")
        Directory.CreateDirectory(sProj)
        Dim sGeo = Path.Combine(sProj, "geo.mdb")
        Dim sSql = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datos", "DefSimul", "geo.sql"))
        Using c As New SqliteConnection("Data Source=" & sGeo)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = sSql
                cmd.ExecuteNonQuery()
                cmd.CommandText =
                    "INSERT INTO Meta (nomRed) VALUES ('R1');" &
                    "INSERT INTO TAB_TUBERIAS (Referencia, DN, Dint, Coste, Rugosidad, Utilisar) VALUES ('PE200', 200, 200, 30, 140, 1), ('PE150', 150, 150, 20, 140, 1);" &
                    "INSERT INTO Nodos (SHAPE, IDNode, RED, TIPUS, Z, Hmax, PMin) VALUES " &
                    "('POINT ZM (0 0 100 0)', 'N0', 'R1', 'RES', 100, 30, 0)," &
                    "('POINT ZM (1000 0 95 0)', 'N1', 'R1', 'NUS', 95, 0, 0)," &
                    "('POINT ZM (1500 0 90 0)', 'N2', 'R1', 'TOM', 90, 0, 20);" &
                    "INSERT INTO Arcos (SHAPE, IDArc, RED, NINI, NFIN, TUB_MATERIAL, TUB_Q, Length_3D) VALUES " &
                    "('MULTILINESTRING ZM ((0 0 100 0, 1000 0 95 1000))', 'A1', 'R1', 'N0', 'N1', 'PE200', 0.03, 1000)," &
                    "('MULTILINESTRING ZM ((1000 0 95 0, 1500 0 90 500))', 'A2', 'R1', 'N1', 'N2', 'PE150', 0.01, 500);"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return sGeo
    End Function

    ''' <summary>Starts the add-in on the project sGeo the way the host does.</summary>
    Friend Shared Function Arranca(sGeo As String) As cSigoExtension
        Dim oDoc As New MxDocument("Demo")
        Dim oApp As New MxApplication(oDoc)
        Dim oWS As IFeatureWorkspace = New AccessWorkspaceFactoryClass().OpenFromFile(sGeo, 0)
        oDoc.FocusMap.AddLayer(New FeatureLayer With {.Name = "Nodos", .FeatureClass = oWS.OpenFeatureClass("Nodos")})
        oDoc.FocusMap.AddLayer(New FeatureLayer With {.Name = "Arcos", .FeatureClass = oWS.OpenFeatureClass("Arcos")})
        Dim oExt As New cSigoExtension
        oExt.Startup(oApp)
        g_NodFClass = Nothing
        g_ArcFClass = Nothing
        ModVar_NetWorkAnalysis.ClearNetMemory()
        Return oExt
    End Function

    Private Function Valor(sGeo As String, sSql As String) As Double
        Using c As New SqliteConnection("Data Source=" & sGeo)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = sSql
                Return CDbl(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    <Fact>
    Public Sub Pressures_go_down_the_branches_losing_each_arcs_head_loss()
        Dim sGeo = NuevoProyecto()
        Dim oExt = Arranca(sGeo)
        Try
            ModVar.NetToMemory("R1", True, Nothing)
            ModVar_NetWorkAnalysis.NetArcsToMemory("R1")
            ModVar_NetWorkAnalysis.NetDominioNodosSingularestoMemory("R1")
            ' The source is the singular node above N2.
            Assert.Equal({"N0"}, CType(ModVar_NetWorkAnalysis.g_dicNodeUSSingularNodes("N2"), List(Of String)).ToArray())
            Assert.Equal(1000.0, CDbl(NetGetArcInfo("A1", ArcInfo.Length)), 6)

            ModClement.CalcularPresiones("R1")
            ' Head 100 + 30 = 130. A1: 4.3436 m lost, N1 at 130 - 4.3436 - 95 = 30.656 m.
            ' A2: 10.67 * 500 * 0.01^1.852 / (140^1.852 * 0.15^4.871) = 1.1528 m, N2 at 34.504 m.
            Assert.Equal(30.656, Valor(sGeo, "SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N1'"), 3)
            Assert.Equal(34.504, Valor(sGeo, "SELECT Nod_PDinamica FROM Nodos WHERE IDNode='N2'"), 3)
            Assert.Equal(1.1528, Valor(sGeo, "SELECT TUB_Pertotales FROM Arcos WHERE IDArc='A2'"), 3)
            ' 10 l/s in 150 mm: 0.01 / (pi 0.15^2 / 4) = 0.5659 m/s.
            Assert.Equal(0.5659, Valor(sGeo, "SELECT TUB_Velocidad FROM Arcos WHERE IDArc='A2'"), 3)
        Finally
            oExt.Shutdown()
        End Try
    End Sub

End Class
