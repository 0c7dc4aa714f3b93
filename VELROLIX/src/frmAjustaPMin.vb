' Lets the user lower the minimum pressures (PMin) of network nodes step by step and see how the
' optimised cost of an lp_solve model changes. On load the form makes sure the IDPar parcel raster
' exists. calcular then loads the project, builds per-intake lists of piezometric points from the
' idpar.txt grid, and runs a loop. Each pass solves the LP, records the saving against the first
' solve, lowers one node's PL_PMin by the step and edits that node's LP row. Selecting a result
' row rebuilds the per-node PMin reached up to that iteration, and double-clicking writes those
' values into NODOS through TAB_TEMP, using the PMin values captured on the first run for
' untouched nodes and for restoring. Option Compare Text makes every string comparison here, such
' as the TIPUS tests, case-insensitive.
Option Compare Text
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
''' <summary>
''' Module-level state is shared between calcular, the grid handlers and SetPMinTOGeo, so a new run
''' of calcular replaces the project, LP model and iteration list that the grids read from.
''' </summary>
Public Class frmAjustaPMin

#Region "Variables"
    ''' <summary>
    ''' One row of the iteration log: the node whose PL_PMin was lowered before that solve, its
    ''' rounded PMin and PL_PMin, their difference and the cost saving against the first solve.
    ''' GetIterationAcumulada reads these back by NIter and IDNode.
    ''' </summary>
    Private Class cIteration
        Public Property NIter As Integer
        Public ImporteTotal As Double
        Public Property ImporteAhorro As Double
        Public Property IDNode As String
        Public Pmin As Double
        Public Property PL_Pmin As Double
        Public Property Dif As Double
        Public Property SupdDficit As Double
    End Class
    ''' <summary>
    ''' LP model built from the reservoir node. Its ilpHandler is a native lp_solve handle, freed
    ''' with delete_lp before the object is replaced and when the form closes.
    ''' </summary>
    Private m_oPL As cPLDimensionamiento

    ''' <summary>
    ''' Filled by calcular in iteration order and cleared at the start of each run. The grid
    ''' handlers derive node pressures from it.
    ''' </summary>
    Private IterNodList As New List(Of cIteration)

    Private m_oResNode As cNodos
    ''' <summary>
    ''' Built only on the first run, while it is still Nothing, from every TOM and RED node, so
    ''' later runs keep the first-seen values. SetPMinTOGeo falls back to it for any node missing
    ''' from its input.
    ''' </summary>
    Private m_dicPMinOriginal As Dictionary(Of String, Double)

    ''' <summary>
    ''' Maps an intake node ID to the grid-cell points served by that intake. CreaConosPiezometricos
    ''' rebuilds it.
    ''' </summary>
    Private m_DicTomaPiezoPts As New Dictionary(Of String, List(Of cPiezoPT))
    ''' <summary>
    ''' Set when lowered pressures are written to NODOS and cleared when the originals are written
    ''' back. FormClosed offers a restore while it is set.
    ''' </summary>
    Private bAlertaRecuperarPMIN As Boolean = False
    Private m_oIDPArRaster As IRasterDataset
    ''' <summary>
    ''' Intakes whose points have already had their ground height read from the MDT in the current
    ''' run, so each list is sampled only once.
    ''' </summary>
    Private m_lTomasCriticas As List(Of String)

#End Region

#Region "Properties"
    Private Property m_oProjecte As cProjecte


    Public Property m_aRed As String


#End Region
    ''' <summary>
    ''' Loads the IDPar raster from the simulation Temp folder. When it is absent, CreateIDParGrid
    ''' runs and the load is tried again, so m_oIDPArRaster can still be Nothing if that tool
    ''' produced nothing.
    ''' </summary>
    Private Sub frmAjustaPMin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        g_oRegional.UpdateControlText("", Me)
        m_oIDPArRaster = g_oGlobalsArcGis.GetRasterDataset(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp", "IDPar")
        If m_oIDPArRaster Is Nothing Then
            CreateIDParGrid()
            m_oIDPArRaster = g_oGlobalsArcGis.GetRasterDataset(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp", "IDPar")
        End If

    End Sub

    ''' <summary>
    ''' Reads the parcel-ID grid. For every cell whose parcel is served by a node (ID_HID not -1),
    ''' it stores a point with the head left after friction loss from that node. The raster
    ''' attribute table maps cell values to parcel IDs, and idpar.txt supplies the cell values row
    ''' by row. bReadPixelZ chooses between reading ground height per cell from the MDT and leaving
    ''' Z at 0.
    ''' </summary>
    Private Sub CreaConosPiezometricos(ByVal bReadPixelZ As Boolean)
        Dim ff As System.IO.StreamReader = Nothing
        Try
            m_DicTomaPiezoPts.Clear()
            Dim iniT As Date = Now

            Dim theIDPArRaster As IRaster2
            Dim theIDParTable As ITable


            theIDPArRaster = m_oIDPArRaster.CreateDefaultRaster
            theIDParTable = theIDPArRaster.AttributeTable
            ' Maps raster value to parcel ID. Field 1 holds the value; with four fields the parcel
            ' ID comes from field 3, otherwise field 1 is used again. A repeated value makes Add
            ' throw, which ends in the Catch below.
            Dim oCursor As ICursor = theIDParTable.Search(Nothing, False)
            Dim oRow As IRow = oCursor.NextRow
            Dim dicIDTram As New Dictionary(Of Integer, String)
            Do Until oRow Is Nothing
                Dim idTram As Integer = oRow.Value(1)
                Dim sIDPar As String
                If oRow.Fields.FieldCount = 4 Then
                    sIDPar = oRow.Value(3)
                Else
                    sIDPar = oRow.Value(1)
                End If
                dicIDTram.Add(idTram, sIDPar)
                oRow = oCursor.NextRow
            Loop

            ff = System.IO.File.OpenText(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\idpar.Txt")
            Dim sStr As String = Nothing
            Dim cont As New List(Of Object)
            Dim i As Integer = 0

            ' Header of the ESRI ASCII grid. Each number is taken from the line split before the
            ' latest ReadLine, so six reads consume the six header lines while ncols, nrows, xMin,
            ' ymin and nodataval get lines one to five. nodataval therefore holds the fifth line,
            ' which the code below uses as the cell size.
            sStr = ff.ReadLine
            Dim arr = sStr.Split(" ")
            Dim ncols As Long = arr(UBound(arr))
            sStr = ff.ReadLine
            arr = sStr.Split(" ")
            sStr = ff.ReadLine
            Dim nrows As Long = arr(UBound(arr))
            arr = sStr.Split(" ")
            sStr = ff.ReadLine
            Dim xMin As Double = arr(UBound(arr))
            arr = sStr.Split(" ")
            sStr = ff.ReadLine
            Dim ymin As Double = arr(UBound(arr))
            arr = sStr.Split(" ")
            sStr = ff.ReadLine
            Dim nodataval As Integer = arr(UBound(arr))
            arr = sStr.Split(" ")

            ' Each remaining line is kept as one grid row, split on single spaces, in file order
            ' from the top row down.
            While Not ff.Peek = -1
                sStr = ff.ReadLine
                Dim scoums(ncols) As String
                scoums = sStr.Split(" ")
                i = i + 1
                cont.Add(scoums)
            End While

            ff.Close()

            Dim lfc_Tramos As IFeatureClass = g_oGlobalsArcGis.oIRUFClass
            Dim nRow As Integer = 0
            ' Starts at the centre of the top-left cell: the top edge is ymin + nrows × cell,
            ' minus half a cell. For example, ymin 1000, nrows 3 and cell 5 give 1015 − 2.5 =
            ' 1012.5, and the first column centre is xMin + 2.5.
            Dim yCoord As Double = ymin + (nrows * nodataval)
            Dim icount As Integer = 0
            yCoord -= nodataval / 2
            xMin = xMin + nodataval / 2

            For Each col As Object In cont
                nRow = nRow + 1

                Dim xcolum As Double = xMin

                For iCol As Integer = 0 To CInt(ncols - 1)
                    icount = icount + 1
                    ' The cell value is looked up in the raster table, and cells whose parcel ID
                    ' is not positive are skipped.
                    Dim id As Long = col(iCol)
                    Dim IDPar As String
                    dicIDTram.TryGetValue(id, IDPar)
                    If CDbl(IDPar) > 0 Then
                        Dim pAR As cParcelas = Nothing
                        m_oProjecte.dicParcelas.TryGetValue(IDPar, pAR)
                        If pAR IsNot Nothing Then
                            If pAR.ID_HID <> -1 Then
                                ' The indexer throws if the parcel's node is not in DicNodos.
                                Dim oNode As cNodos = m_oProjecte.DicNodos(pAR.ID_HID)
                                ' Straight-line distance from the node to the cell centre,
                                ' lengthened by a factor of 1.5. For example, offsets of 30 and 40
                                ' give 50, so dist is 75.
                                Dim dist As Double = ((oNode.Y - yCoord) ^ 2 + (oNode.X - xcolum) ^ 2) ^ 0.5 * 1.5
                                Dim zsup As Double
                                If bReadPixelZ Then
                                    zsup = g_oGlobalsArcGis.oMDT.GetPixelValue(0, iCol, nRow)
                                Else
                                    zsup = 0
                                End If

                                Dim oPieToma = New cPiezoPT
                                With oPieToma
                                    .X = xcolum
                                    .Y = yCoord
                                    .Z = zsup
                                    .ZTomaPiezo = oNode.Z
                                    ' Head at the cell is the node height minus the loss rate
                                    ' times the lengthened distance, and PDisp then subtracts the
                                    ' ground height and the fixed head of the node's pattern. For
                                    ' example, Z 120, rate 0.01 and dist 75 give 119.25.
                                    .ZPiezo = oNode.Z - oNode.oPatroReg.PercPerdPar * dist
                                    .PDisp = .ZPiezo - .Z - oNode.oPatroReg.GetPatronHFija
                                    ' Cell area in squared grid units, taken after rounding the
                                    ' cell size to an integer.
                                    .PixelSup = CInt(nodataval) * CInt(nodataval)
                                    .J = oNode.oPatroReg.PercPerdPar
                                    .ID_PAR = IDPar
                                    .idToma = oNode.IDNode
                                End With
                                Dim lPiezoPT As List(Of cPiezoPT)
                                m_DicTomaPiezoPts.TryGetValue(oNode.IDNode, lPiezoPT)
                                If lPiezoPT Is Nothing Then
                                    lPiezoPT = New List(Of cPiezoPT)
                                    lPiezoPT.Add(oPieToma)
                                    m_DicTomaPiezoPts.Add(oNode.IDNode, lPiezoPT)
                                Else
                                    lPiezoPT.Add(oPieToma)
                                End If
                            End If
                        End If
                    End If

                    ' Moves one cell to the right per column; the row step below moves one cell
                    ' down, matching the file's top-to-bottom order.
                    xcolum = xcolum + nodataval

                Next

                yCoord = yCoord - nodataval

            Next

            Dim fnTime As Date = Now
        Catch ex As Exception
            ' On any failure the file is closed and the message shown. m_DicTomaPiezoPts keeps
            ' whatever points were added before the error.
            If ff IsNot Nothing Then ff.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub
    ''' <summary>
    ''' Copies ID_PAR into NHID in PARCELAS, then runs the geoprocessing tool with the parcel and
    ''' non-cultivable layers as inputs. Its outputs are the idpar.txt and IDPar paths that Load and
    ''' CreaConosPiezometricos read back.
    ''' </summary>
    Private Function CreateIDParGrid() As Boolean
        Try
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE PARCELAS SET NHID=ID_PAR")
            Dim inputs As IVariantArray = New VarArrayClass
            inputs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Geo.mdb\Parcelas")
            inputs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Geo.mdb\Incultivables")
            inputs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\idpar.txt")
            inputs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\IDPar")
            g_GP.Execute("6CreateIDParGrid2", inputs, Nothing)

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "SIGOPRAM")
            MsgBox(g_GP.GetMessages(0))
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Main run: validates and loads the selected network, prepares the LP model, then loops from 0
    ''' to the iteration count. Each successful solve records the saving since the first solve, then
    ''' takes the node from GetCriticNode, lowers its PL_PMin by the step and raises that node's LP
    ''' right-hand side by the same step for the next solve.
    ''' </summary>
    Private Sub calcular()
        g_oGlobalsArcGis.GetProjectFClasses(False)
        Dim oTramosFClass As IFeatureClass = g_oGlobalsArcGis.oIRUFClass
        Dim sRed As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)

        m_lTomasCriticas = New List(Of String)

        ' Each piezometric point counts as a square of this side, 25 square units, when deficit
        ' area is summed.
        Dim searchDistacneDeficit As Double = 5


        ''1. Validacion Red
        Dim bValidar As Boolean
        ' In demo mode CheckMododemo must accept the network; otherwise the run jumps to
        ' FINAL_PRO.
        If g_oLicense.bDemoMode Then
            bValidar = CheckMododemo(sRed)
        Else
            bValidar = True
        End If
        If Not bValidar Then
            MsgBox(g_oRegional.GetRegionalText("spmsg37", CStr(g_oLicense.nMaxNodes), "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
            GoTo FINAL_PRO
        End If


        ''Cargar Projecto y Red
        m_aRed = sRed
        m_oProjecte = New cProjecte(g_oGlobals.sConnString, m_aRed, g_oGlobals, 1, True, True, True, True, False, Nothing, True, False)
        ' Design flows are computed before the points and the LP model are built from the
        ' project's nodes.
        m_oProjecte.CalcularCaudalesDiseno(m_oProjecte.iTipoProj, -1, Nothing, 0)

        ' False leaves Z at 0. Heights are read from the MDT later, and only for intakes that
        ' become critical.
        CreaConosPiezometricos(False)

        ''Variables Globales
        IterNodList.Clear()

        If m_dicPMinOriginal Is Nothing Then
            m_dicPMinOriginal = New Dictionary(Of String, Double)
            Dim theLNodos As List(Of cNodos) = m_oProjecte.lNodes.FindAll(Function(w As cNodos) (w.TIPUS = "TOM") Or (w.TIPUS = "RED"))
            For Each node As cNodos In theLNodos
                m_dicPMinOriginal.Add(node.IDNode, node.PMin)
            Next
        End If

        ''Calculo PMin
        If m_oProjecte.oValidador.bValidat Then

            Dim oCriticNode As cNodos = Nothing

            DataGridView1.Rows.Clear()
            DataGridView2.Rows.Clear()

            ' Both boxes must hold numbers, parsed in the current culture. Any other text ends
            ' the run here.
            Dim dPMin As Double
            Dim dIter As Double
            If Not Double.TryParse(txtdPMin.Text, dPMin) OrElse Not Double.TryParse(NIter.Text, dIter) Then GoTo FINAL_PRO
            ' The loop runs NIterationMax + 1 solves: iteration 0 is the baseline and each later
            ' one follows one pressure step. For example, 10 gives 11 solves and 10 logged steps.
            Dim NIterationMax As Integer = CInt(dIter)

            Chart.Series(0).Points.Clear()
            Chart.Series(1).Points.Clear()
            Chart.Series(2).Points.Clear()
            Chart.Series(3).Points.Clear()
            Chart.Series(4).Points.Clear()
            Chart.Series(5).Points.Clear()


            ' Reservoir of the selected network. Find returns Nothing when none matches, and the
            ' code below needs it to exist.
            m_oResNode = m_oProjecte.lNodes.Find(Function(w As cNodos) w.TIPUS = "RES" And w.RED = sRed)

            Dim tipusRed As String = m_oResNode.TIPUS
            Dim tipusProj As TipoProj = CType(m_oProjecte.iTipoProj, TipoProj)

            ' modoQ keeps its default value when the project type is none of these three.
            Dim modoQ As EnumModoQ
            If tipusProj = TipoProj.Reg_Demanda Then
                modoQ = EnumModoQ.Qclem
            ElseIf tipusProj = TipoProj.Reg_Turnos Or tipusProj = TipoProj.Reg_Interior Then
                modoQ = EnumModoQ.QTurnos
            End If

            Dim iTurn As Integer = -1

            Dim ires As Integer

            m_oProjecte.CalcularPresionEstaticaNodos()

            ' The reservoir's PMin is used as the source head of the LP.
            m_oResNode.PL_SourceHead = m_oResNode.PMin
            ' Frees the lp_solve handle of an earlier run before a new model is built.
            If m_oPL IsNot Nothing Then lpsolve55.delete_lp(m_oPL.ilpHandler) : m_oPL = Nothing
            m_oPL = New cPLDimensionamiento(m_oProjecte, m_oResNode, True, iTurn, False)
            m_oPL.booShowMsgAlertas = False
            m_oPL.SETUPPLFromResNode(m_oResNode)

            m_oPL.VerificaCargaDisponible(m_oResNode, False)

            ' Nodes with a negative pressure margin after VerificaCargaDisponible get their target
            ' set to the largest allowed value, and static pressures are recomputed afterwards.
            For Each n As cNodos In m_oResNode.lNodosAvall
                If n.PL_MargePresioPmin < 0 Then
                    n.PL_PMin = n.PL_MaxAllowedPmin
                End If
            Next

            m_oProjecte.CalcularPresionEstaticaNodos()

            ' Any arc warning shows the report and ends the run; if the validator is no longer
            ' valid, the user may select the arcs on the map. Exit Sub skips FINAL_PRO, so
            ' bValidat stays as the validator left it.
            If m_oPL.oProjecte.oValidador.lArcosWarnings.Count > 0 Then
                Dim frmSheet = New frmSplashReport
                m_oPL.oProjecte.oValidador.ShowWarnings(frmSheet)

                If Not m_oPL.oProjecte.oValidador.bValidat Then
                    Dim mResp As MsgBoxResult = MsgBox("Se han detactado " & m_oPL.oProjecte.oValidador.lArcosWarnings.Count & " alertas en arcos" & vbCrLf &
                               "Desea seleccionarlos en pantalla?", MsgBoxStyle.YesNo, "SIGOPRAM")
                    If mResp = MsgBoxResult.Yes Then
                        g_oGlobalsArcGis.oMxDoc.FocusMap.ClearSelection()
                        g_oGlobalsArcGis.SelectArcos(m_oPL.oProjecte.oValidador.lArcosWarnings, False)
                        g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, g_oGlobalsArcGis.oMxDoc.ActiveView.Extent)
                    End If
                End If


                frmSheet.Visible = False
                frmSheet.Show(New Win32HWNDWrapper(CType(g_App.hWnd, System.IntPtr)))


                Exit Sub
            End If


            ''Hace Bucle por cada una de las P de solicitadas
            Dim dicResult As New Dictionary(Of String, Double)
            Dim lCostAvall_N As New List(Of Double)
            Dim z_0 As Double = 0
            Dim dicNodIterList As New Dictionary(Of Integer, List(Of cIteration))
            Dim mRespAnterior As MsgBoxResult
            Dim bAnterior As Boolean = True
            If mRespAnterior = MsgBoxResult.No Then bAnterior = False
            Dim SupAcum As Double = 0
            ' bAnterior picks the solve path. When True, the matrix is built once at iteration 0
            ' and re-solved after right-hand-side edits; when False, LPSoveExecuteCabeceraConocida
            ' is called with the iteration number each time.
            For iIter As Integer = 0 To NIterationMax

                If bAnterior Then

                    If iIter = 0 Then
                        m_oPL.creaLPMat(m_oResNode, 1, False, 0, False, False)
                    End If
                    ires = m_oPL.SolveLP(m_oResNode, False)
                Else
                    ires = m_oPL.LPSoveExecuteCabeceraConocida(m_oResNode, iIter, False, 0, False, False)

                End If



                ' z_0 holds the first objective, so difImporte is the cumulative saving, not the
                ' saving of one step. For example, z_0 = 500000 and z = 487000 give 13000.
                Dim z As Double = m_oPL.dObjectiveValue

                If iIter = 0 Then
                    z_0 = z
                End If

                ' ires 0 is success. Any value above 1 stops the loop, and only 2 shows the
                ' infeasible message. -1 stops with an error. 1 matches no case, so that iteration
                ' logs nothing and changes no pressure.
                Select Case ires

                    Case 0

                        Dim difImporte As Double = z_0 - z

                        If iIter > 0 Then

                            ' Saving per unit of accumulated deficit area, rounded to 2 decimals.
                            ' A zero area gives Infinity or NaN in Double division, and the next
                            ' line replaces it with 0.
                            Dim relAhorroSup As Double = Math.Round(difImporte / SupAcum, 2)

                            If SupAcum = 0 Then relAhorroSup = 0

                            Application.DoEvents()

                            ' oCriticNode here is the node lowered at the end of the previous
                            ' iteration, so each row pairs a saving with the step that produced
                            ' it.
                            Dim iterObj As New cIteration
                            iterObj.NIter = iIter
                            iterObj.IDNode = oCriticNode.IDNode
                            iterObj.Pmin = Math.Round(oCriticNode.PMin, 1)
                            iterObj.PL_Pmin = Math.Round(oCriticNode.PL_PMin, 1)
                            iterObj.Dif = Math.Round(oCriticNode.PL_PMin - oCriticNode.PMin, 1)
                            iterObj.ImporteAhorro = Math.Round(difImporte, 0)
                            IterNodList.Add(iterObj)
                            DataGridView1.Rows.Add(iterObj.NIter, iterObj.ImporteAhorro, iterObj.IDNode, iterObj.PL_Pmin, iterObj.Dif,
                                                Math.Round(SupAcum, 2), relAhorroSup)

                            Chart.Series(0).Points.AddXY(iIter, difImporte)
                            Chart.Series(1).Points.AddXY(iIter, relAhorroSup)
                            Chart.Series(2).Points.AddXY(iIter, SupAcum)

                        Else
                            DataGridView1.Rows.Add("Original", 0, "-", "-", "-", 0, 0)

                        End If


                        ' The node returned by GetCriticNode has its PL_PMin lowered by dPMin now,
                        ' and its LP row is updated further down.
                        oCriticNode = m_oProjecte.GetCriticNode(sRed, True)

                        oCriticNode.PL_PMin -= dPMin
                        Dim phFija As Double = oCriticNode.oPatroReg.GetPatronHFija
                        If oCriticNode.TIPUS = "TOM" Then
                            Dim LpiezoPT As List(Of cPiezoPT)
                            m_DicTomaPiezoPts.TryGetValue(oCriticNode.IDNode, LpiezoPT)
                            ' The first time an intake becomes critical, its points get their
                            ' ground height from the MDT and PDisp is recomputed as ZPiezo − Z.
                            ' Later visits reuse those values.
                            If Not m_lTomasCriticas.Contains(oCriticNode.IDNode) Then
                                m_lTomasCriticas.Add(oCriticNode.IDNode)
                                If LpiezoPT IsNot Nothing And g_oGlobalsArcGis.oMDT IsNot Nothing Then
                                    For Each c As cPiezoPT In LpiezoPT
                                        Dim ptFeature As IPoint = New ESRI.ArcGIS.Geometry.Point
                                        ptFeature.PutCoords(c.X, c.Y)
                                        c.Z = MODGIS_F.GetPixelValue(g_oGlobalsArcGis.oMDT, ptFeature, g_oGlobalsArcGis.oSRVector)
                                        c.PDisp = c.ZPiezo - c.Z
                                    Next

                                End If
                            End If

                            If LpiezoPT IsNot Nothing And g_oGlobalsArcGis.oMDT IsNot Nothing Then
                                ' Counts the points short of the fixed head before this step,
                                ' since PL_PMin + dPMin is the value before lowering, and again
                                ' after it.
                                Dim llpiezoPT As List(Of cPiezoPT) = LpiezoPT.FindAll(Function(w As cPiezoPT) w.PDisp + oCriticNode.PL_PMin + dPMin < phFija)

                                Dim supDficitActual As Double = llpiezoPT.Count * searchDistacneDeficit ^ 2
                                llpiezoPT = LpiezoPT.FindAll(Function(w As cPiezoPT) w.PDisp + oCriticNode.PL_PMin < phFija)

                                Dim supDficit As Double = llpiezoPT.Count * searchDistacneDeficit ^ 2

                                ' The change in count times 25, divided by 10000, is added to
                                ' SupAcum. For example, 40 points before and 52 after give (52 −
                                ' 40) × 25 / 10000 = 0.03.
                                SupAcum += supDficit / 10000 - supDficitActual / 10000
                            Else
                                ' Without points or an MDT the accumulated area is reset to 0,
                                ' which also makes relAhorroSup 0 on the next row.
                                SupAcum = 0
                            End If
                        End If


                        ' Raises the node's constraint right-hand side in the existing LP by
                        ' dPMin, matching the drop in PL_PMin, so the model need not be rebuilt.
                        ' Nodes without an entry in DicIDNodeRow are left unchanged. For example,
                        ' rh 25 with a step of 0.5 becomes 25.5.
                        If bAnterior Then
                            Dim iLpRow As Integer
                            If m_oPL.DicIDNodeRow.TryGetValue(oCriticNode.IDNode, iLpRow) Then
                                Dim rh1 As Double = lpsolve55.get_rh(m_oPL.ilpHandler, iLpRow)
                                Dim rh As Double = rh1 + dPMin
                                lpsolve55.set_rh(m_oPL.ilpHandler, iLpRow, rh)
                            End If
                        End If

                    Case Is > 1

                        If ires = 2 Then MsgBox("The model Is infeasible")

                        Exit For


                    Case -1

                        MsgBox("LP Error!", MsgBoxStyle.Critical)
                        Exit For


                End Select

            Next
        End If

FINAL_PRO:
        ' Reached on a normal end, a demo rejection or bad input, and resets the validator flag
        ' for the next run.
        m_oProjecte.oValidador.bValidat = True

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        calcular()

    End Sub

    ''' <summary>
    ''' Frees the native LP handle and offers to write the original PMin values back when changed
    ''' values were written. It then disposes the global form reference, shows the main window and
    ''' closes the OLE DB connection.
    ''' </summary>
    Private Sub frmAjustaPMin_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If m_oPL IsNot Nothing Then lpsolve55.delete_lp(m_oPL.ilpHandler)
        If bAlertaRecuperarPMIN Then
            Dim mSg As DialogResult = MessageBox.Show("Atención! Riesgo de perder las PMin de las tomas. Desea restablecer las PMin originales?", "SIGOPRAM", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            If mSg = Windows.Forms.DialogResult.Yes Then SetPMinTOGeo()

        End If
        theAjustaPminForm.Dispose()
        g_App.Visible = True
        theAjustaPminForm = Nothing
        CloseOLEDBGeoCon()

    End Sub

    Private Sub NIter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NIter.TextChanged

    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub txtdPMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdPMin.TextChanged

    End Sub

    Private Sub DataGridView1_Cellcontep(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseUp

    End Sub
    ''' <summary>
    ''' For each node lowered in iterations up to theIter, returns its lowest logged PL_Pmin. For
    ''' example, N5 at 28.0 in iteration 2 and 27.0 in iteration 4 gives 28.0 for theIter 3 and 27.0
    ''' for theIter 5.
    ''' </summary>
    Private Function GetIterationAcumulada(ByVal theIter As Integer) As Dictionary(Of String, Double)
        Dim lIterItem As List(Of cIteration) = IterNodList.FindAll(Function(w As cIteration) w.NIter <= theIter)
        Dim dicIterNodePmin As New Dictionary(Of String, Double)
        For Each item As cIteration In lIterItem
            If dicIterNodePmin.ContainsKey(item.IDNode) Then
                Dim Iitem As Double = dicIterNodePmin.Item(item.IDNode)
                If Iitem > item.PL_Pmin Then
                    dicIterNodePmin(item.IDNode) = item.PL_Pmin
                End If

            Else
                dicIterNodePmin.Add(item.IDNode, item.PL_Pmin)

            End If

        Next
        Return dicIterNodePmin
    End Function

    Private Sub DataGridView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseUp
        If DataGridView1.SelectedRows.Count = 0 Then Exit Sub
        Dim selectedrowindex As Integer = DataGridView1.SelectedRows(0).Index
        ' Row 0 is the "Original" row, which has no node changes, so the detail grid is only
        ' cleared.
        If selectedrowindex = 0 Then
            DataGridView2.Rows.Clear()
            Exit Sub
        End If
        ' Column 0 holds the iteration number. dr(3) compares the accumulated value with the
        ' node's PMin as currently loaded in the project.
        Dim theIter As Integer = CInt(Trim(DataGridView1.Rows(selectedrowindex).Cells(0).Value))
        Dim dicIDNodPMin As Dictionary(Of String, Double) = GetIterationAcumulada(theIter)

        DataGridView2.Rows.Clear()
        Dim dr(3) As Object
        For Each iterItem As KeyValuePair(Of String, Double) In dicIDNodPMin
            dr(0) = theIter
            dr(1) = iterItem.Key
            dr(2) = Math.Round(iterItem.Value, 1)
            Dim n As cNodos = m_oProjecte.GetNodo(iterItem.Key)
            dr(3) = Math.Round(iterItem.Value - n.PMin, 1)
            DataGridView2.Rows.Add(dr)
        Next

    End Sub

    Private Sub DataGridView1_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter

    End Sub


    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    Private Sub DataGridView2_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView2.SelectionChanged

    End Sub

    ''' <summary>
    ''' Selects on the map, by OBJECTID, the nodes of the rows chosen in DataGridView2, then
    ''' refreshes the selection and zooms to it. The IDNode column must match a loaded node.
    ''' </summary>
    Private Sub DataGridView2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView2.MouseUp
        Dim oLFTomas As IFeatureLayer = GetFlayer(g_oGlobalsArcGis.oMxDoc, "Nodos", g_oGlobals.sSimulName, "")
        Dim oFSTomas As IFeatureSelection = CType(oLFTomas, IFeatureSelection)
        oFSTomas.Clear()
        For Each row As DataGridViewRow In DataGridView2.SelectedRows
            Dim TheIDNode As String = row.Cells("IDNode").Value
            Dim nodo As cNodos = m_oProjecte.lNodes.Find(Function(w As cNodos) w.IDNode = TheIDNode)
            oFSTomas.SelectionSet.Add(nodo.OBJECTID)

        Next
        g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
        ZoomSelectFeatures()
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Row 0 writes back all original PMin values. Any other row, after confirmation, writes the
    ''' accumulated values of that iteration, and untouched nodes receive their originals.
    ''' </summary>
    Private Sub DataGridView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDoubleClick
        If DataGridView1.SelectedRows.Count = 0 Then Exit Sub
        Dim selectedrowindex As Integer = DataGridView1.SelectedRows(0).Index
        If selectedrowindex = 0 Then
            SetPMinTOGeo()
            bAlertaRecuperarPMIN = False
            Exit Sub
        End If
        Dim theIter As Integer = CInt(Trim(DataGridView1.Rows(selectedrowindex).Cells(0).Value))
        Dim dicNodosPminNew As Dictionary(Of String, Double) = GetIterationAcumulada(theIter)
        Dim aa As DialogResult = MessageBox.Show("Atención. Se cambiarán las actuales presiones de consigna. Está seguro?", "SIGOPRAM", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If aa = Windows.Forms.DialogResult.No Then Exit Sub

        bAlertaRecuperarPMIN = True
        SetPMinTOGeo(dicNodosPminNew)
    End Sub

    ''' <summary>
    ''' Rewrites PMIN in NODOS for every TOM and RED node of m_aRed. Each value comes from d, or
    ''' else from m_dicPMinOriginal, which must then hold the node or Item throws. Rows go into a
    ''' cleared TAB_TEMP through a buffered insert cursor, and one joined UPDATE copies them across.
    ''' </summary>
    Private Sub SetPMinTOGeo(Optional ByVal d As Dictionary(Of String, Double) = Nothing)
        If d Is Nothing Then d = New Dictionary(Of String, Double)
        Dim oTabTemp As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobals.sGeoPath, "TAB_TEMP")


        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE FROM TAB_TEMP")


        Dim oRowBufer As IRowBuffer
        Dim oCursor As ICursor = oTabTemp.Insert(True)

        Dim iPMINField As Integer = oTabTemp.Fields.FindField("PMin")
        Dim iNodeField As Integer = oTabTemp.Fields.FindField("IDNode")
        Dim msg As Object = "Cambiando Presiones de consigna"

        Dim i As Integer
        Dim j As Integer = 0
        Dim l As List(Of cNodos) = m_oProjecte.lNodes.FindAll(Function(w As cNodos) ((w.TIPUS = "TOM") Or (w.TIPUS = "RED")) And w.RED = m_aRed)
        i = l.Count
        g_oGlobalsArcGis.oStatusBar.ShowProgressBar(msg, 0, i, 1, True)
        g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
        g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)
        For Each Iitem As cNodos In l
            j += 1
            Application.DoEvents()
            g_oGlobalsArcGis.oStatusBar.Message(0) = msg & " (" & j & "/" & i & ")"
            g_oGlobalsArcGis.oStatusBar.StepProgressBar()
            Dim derror As Double
            If Not d.TryGetValue(Iitem.IDNode, derror) Then derror = m_dicPMinOriginal.Item(Iitem.IDNode)
            oRowBufer = oTabTemp.CreateRowBuffer
            oRowBufer.Value(iPMINField) = derror
            oRowBufer.Value(iNodeField) = Iitem.IDNode
            oCursor.InsertRow(oRowBufer)

        Next
        ' Flush runs before the UPDATE so the buffered rows are in TAB_TEMP, and the cursor's COM
        ' object is then released.
        oCursor.Flush()
        If Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)
        ' Two UPDATE syntaxes are used: the LOCAL workspace takes the UPDATE … INNER JOIN … SET
        ' form, and other workspaces take the UPDATE … FROM form.
        If g_oGlobalsArcGis.sWorkSpaceType <> "LOCAL" Then
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE NODOS SET PMIN = TAB_TEMP.PMIN FROM TAB_TEMP INNER JOIN NODOS ON TAB_TEMP.IDNODE = NODOS.IDNode")
        Else
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE NODOS INNER JOIN TAB_TEMP ON TAB_TEMP.IDNode = NODOS.IDNode SET NODOS.PMIN = TAB_TEMP.PMIN")

        End If

        g_oGlobalsArcGis.oStatusBar.HideProgressBar()
        g_oGlobalsArcGis.oStatusBar.Message(0) = "Cambio de presiones de consigna realizado correctamente"
        g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
    End Sub

    Private Sub NIter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NIter.KeyPress

    End Sub

    ''' <summary>
    ''' TrapKey decides whether the key is marked handled, and Enter starts a run just like the OK
    ''' button.
    ''' </summary>
    Private Sub NIter_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NIter.KeyUp
        e.Handled = TrapKey(e.KeyCode, True)
        If e.KeyCode = Keys.Enter Then
            calcular()
        End If

    End Sub
End Class
