' Computes, for irrigation plots, the pressure left at ground level once the hydrant's fixed
' losses and a distance-based loss are taken away, either for one plot on a sampled grid or for a
' whole network through a text grid. GetPminAuto reads a plot and its hydrant node, sums the
' losses of the plot's irrigation pattern, walks a 5-unit grid over the plot's extent reading the
' terrain raster, and keeps the cell with the lowest margin. It can also store that cell as a
' point, fill outPtZ and show the grid as a layer. CreaatePDispRasterV3 has CreateIDParGrid2
' produce an ASCII grid of plot ids, rewrites it cell by cell into PIEZO.txt using a fresh
' cProjecte, and passes that file to ZREGOutputs. Both depend on shared state that must be loaded
' before they are called: oMDT, the vector and raster spatial references, the feature classes, and
' the g_oGlobals paths.
Option Compare Text

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Windows.Forms
Imports System.IO
Imports ESRI.ArcGIS.Framework

Partial Public Class cGlobalsArcMap
    ''' <summary>
    ''' Sets the layer's definition query to aFieldName = aValue, and does nothing if the field is
    ''' not found. An empty aValue resets the query to "1=1" and ignores bAppend. Date and string
    ''' values are quoted with single quotes doubled. Other field types are written bare, so aValue
    ''' must already be a valid numeric literal. With bAppend the clause is joined to the current
    ''' expression, so "RED = 'A'" becomes "RED = 'A' And ID_PAR = '12'".
    ''' </summary>
    Private Sub FiltraLayer(ByVal pFlyr As ESRI.ArcGIS.Carto.IFeatureLayer, ByVal aFieldName As String, ByVal aValue As String, ByVal bAppend As Boolean)
        Dim pFlyrDef As IFeatureLayerDefinition
        pFlyrDef = pFlyr
        Dim pFlds As IFields
        Dim iFldIndex As Integer
        iFldIndex = pFlyr.FeatureClass.Fields.FindField(aFieldName)
        If iFldIndex = -1 Then Exit Sub
        pFlds = pFlyr.FeatureClass.Fields
        Dim pFld As ESRI.ArcGIS.Geodatabase.IField2
        pFld = pFlds.Field(iFldIndex)

        If aValue = "" Then
            pFlyrDef.DefinitionExpression = "1=1"
            Exit Sub
        End If
        Dim ptextodef As String
        ' Dates are quoted the same way as strings, so the data source must accept a quoted text
        ' literal in a date comparison.
        If pFld.Type = esriFieldType.esriFieldTypeDate Then
            ptextodef = aFieldName & " = '" & Replace(aValue, "'", "''") & "'"
        ElseIf pFld.Type = esriFieldType.esriFieldTypeString Then
            ptextodef = aFieldName & " = '" & Replace(aValue, "'", "''") & "'"
        Else
            ptextodef = aFieldName & " = " & aValue
        End If
        If bAppend = True Then
            pFlyrDef.DefinitionExpression = pFlyrDef.DefinitionExpression & " And " & ptextodef
        Else
            pFlyrDef.DefinitionExpression = ptextodef
        End If
    End Sub
    ''' <summary>
    ''' Returns the pressure the hydrant node would need so that the plot's worst cell has exactly
    ''' zero margin: PMIN minus the lowest margin found. It returns -99 when the plot has no ID_REG,
    ''' or when nothing is left of the plot after the incultivable areas are removed. It returns 0
    ''' in four cases: no grid cell falls inside the plot, the terrain raster is not loaded, the
    ''' extent is smaller than one cell in either direction, or an exception is shown.
    ''' </summary>
    Public Function GetPminAuto(ByVal theIDPar As String, _
                                ByVal AddRasterLayer As Boolean, ByVal AddPuntoK As Boolean, _
                                ByVal booEraseIncult As Boolean, _
                                ByVal PHid As Double, _
                                Optional ByRef outPtZ As cPuntosZ = Nothing, _
                                Optional ByVal bShowProgressBar As Boolean = True, _
                                Optional ByVal bRefresh As Boolean = True) As Double
        Try
            ' Exit Function here returns the Double default, 0.
            If oMDT Is Nothing Then Exit Function
            Dim czm As String

            Dim QFilter As IQueryFilter = New QueryFilterClass
            ' Single quotes are doubled so the id stays one SQL text literal.
            QFilter.WhereClause = "ID_PAR='" & Replace(theIDPar, "'", "''") & "'"

            Dim oCursor As IFeatureCursor
            Dim oFeat As IFeature
            oCursor = oParFClass.Search(QFilter, False)
            ' Only the first matching plot is used. If none matches, oFeat is Nothing and the
            ' reads below throw into the Catch.
            oFeat = oCursor.NextFeature()
            Dim IDNodo As String, Red As String
            Dim oEnvelope As IEnvelope
            ' ID_HID on the plot is matched against IDNode on the node feature class to find the
            ' plot's hydrant.
            IDNodo = CStr(oFeat.Value(oFeat.Fields.FindField("ID_HID")))
            ' Appending "" turns a database null into an empty string, so the check below catches
            ' both null and blank.
            czm = oFeat.Value(oFeat.Fields.FindField("ID_REG")) & ""
            If czm = "" Then
                MsgBox("Parcela sin patrón de riego [ID_REG] definido!", MsgBoxStyle.Critical)
                Return -99
            End If
            Red = CStr(oFeat.Value(oFeat.Fields.FindField("Red")))
            oEnvelope = oFeat.Extent
            QFilter.WhereClause = "IDNode='" & Replace(IDNodo, "'", "''") & "'"
            Dim oNodeCursor As IFeatureCursor
            Dim oNodeFeat As IFeature
            Dim PMIN As Double, X As Double, Y As Double, Z As Double
            oNodeCursor = g_oGlobalsArcGis.oNodFClass.Search(QFilter, False)
            oNodeFeat = oNodeCursor.NextFeature()
            ' A PHid of 0 means "use the node's stored PMIN"; any other value replaces it.
            If PHid = 0 Then
                PMIN = CDbl(oNodeFeat.Value(oNodeFeat.Fields.FindField("PMIN")))
            Else
                PMIN = PHid
            End If
            X = CDbl(oNodeFeat.Value(oNodeFeat.Fields.FindField("X")))
            Y = CDbl(oNodeFeat.Value(oNodeFeat.Fields.FindField("Y")))
            Z = CDbl(oNodeFeat.Value(oNodeFeat.Fields.FindField("Z")))

            Dim pPatronReg As cPatronesReg
            ' Find returns Nothing when no pattern has this ID_REG; the member reads below would
            ' then throw into the Catch.
            pPatronReg = g_oProjecte.lPatronsReg.Find(Function(oPatron) oPatron.ID_REG = czm)
            Dim PEmisor As Double, HEmisor As Double, PerdFiltroCP As Double, PerdVHV As Double, HReserva As Double, PerdFiltro As Double, ErrTopo As Double
            Dim PERD_HID As Double, PercPerdPar As Double
            PEmisor = pPatronReg.PEmisor
            HEmisor = pPatronReg.HEmisor
            PerdFiltroCP = pPatronReg.PerdFiltroCP
            PerdVHV = pPatronReg.PerdVHV
            HReserva = pPatronReg.HReserva
            PerdFiltro = pPatronReg.PerdFiltro
            ErrTopo = pPatronReg.ErrTopo

            ' All fixed losses add to one head deduction. Example: PEmisor 10, HEmisor 0,
            ' PerdFiltroCP 1, PerdVHV 2, HReserva 1, PerdFiltro 1 and ErrTopo 0.5 give 15.5.
            PERD_HID = PEmisor + HEmisor + PerdFiltroCP + PerdVHV + HReserva + PerdFiltro + ErrTopo
            PercPerdPar = pPatronReg.PercPerdPar

            Dim pPtNode As IPoint
            pPtNode = New PointClass
            pPtNode.X = X
            pPtNode.Y = Y
            Dim pPtNodeRaster As IPoint
            pPtNodeRaster = New PointClass
            ' The node is projected into the raster's spatial reference so the per-cell distances
            ' below are measured in raster coordinates.
            pPtNodeRaster = MODGIS_F.ProjectPoint(pPtNode, g_oGlobalsArcGis.oSRVector, g_oGlobalsArcGis.oSRRaster)

            pPtNode = New PointClass
            pPtNode.X = oEnvelope.XMin
            pPtNode.Y = oEnvelope.YMin
            Dim pPtParcelaRaster As IPoint
            ' The plot extent's lower-left corner, in raster coordinates, anchors the sampling
            ' grid.
            pPtParcelaRaster = MODGIS_F.ProjectPoint(pPtNode, g_oGlobalsArcGis.oSRVector, g_oGlobalsArcGis.oSRRaster)

            Dim nPixelSize As Integer
            Dim ncols As Long, nrows As Long
            Dim nPixelRi As Double, nPixelRj As Double
            Dim nPixelCenterI As Double, nPixelCenterJ As Double
            Dim pPntM As IPnt
            Dim PixelC_X As Double, PixelC_Y As Double, PixelC_Value As Double
            Dim PixelC_Col As Long, PixelC_Row As Long

            Dim pRT As IRasterProps
            pRT = g_oGlobalsArcGis.oMDT
            pPntM = pRT.MeanCellSize
            ' The sampling step is fixed at 5 raster units, whatever the terrain's own cell size.
            nPixelSize = 5

            ' Samples start one step in from the lower-left corner. A corner at (1000, 2000) gives
            ' a first sample column at X 1005.
            nPixelRi = pPtParcelaRaster.X + (nPixelSize / 1)
            nPixelRj = pPtParcelaRaster.Y + (nPixelSize / 1)
            ' Int truncates, so an extent 23 wide and 12 high gives ncols 4 and nrows 2.
            nrows = Int(oEnvelope.Height / nPixelSize)
            ncols = Int(oEnvelope.Width / nPixelSize)

            If nrows = 0 Or ncols = 0 Then
                Exit Function
            End If

            Dim oRaster As ESRI.ArcGIS.Geodatabase.IRasterDataset
            ' The in-memory raster, named by the plot id, receives the margin grid that can later
            ' be shown as a layer.
            oRaster = MODGIS_F.CreateInMemoryRasterDS(theIDPar, nPixelRi, nPixelRj, ncols, nrows, nPixelSize, g_oGlobalsArcGis.oSRRaster)

            Dim pRaster As IRaster
            Dim pRasterEdit As IRasterEdit
            Dim pPix As IPixelBlock3
            Dim pPixels As Object
            Dim c As Long, r As Long
            Dim PixelI As Double, PixelJ As Double, MDTPixelValue As Double

            Dim PixC As Long, PixR As Long

            Dim pPIN As IPoint

            Dim PAux As Double

            Dim pRelOp As IRelationalOperator2
            Dim oTopoOper As ITopologicalOperator
            Dim theGeom As IGeometry
            Dim CursorIncultTemp As IFeatureCursor = Nothing
            ' The plot is shrunk by 0.1 and then has every intersecting incultivable polygon
            ' subtracted. Cells in those areas, or within 0.1 of the edge, then fail the
            ' containment test.
            If booEraseIncult = True Then
                oTopoOper = oFeat.Shape
                theGeom = oTopoOper.Buffer(-0.1) '10cms (15cms minimo ancho seto)
                Dim qfLayerFilterTemp As ISpatialFilter
                qfLayerFilterTemp = New SpatialFilterClass
                qfLayerFilterTemp.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                qfLayerFilterTemp.Geometry = oFeat.Shape
                CursorIncultTemp = g_oGlobalsArcGis.oIncFClass.Search(qfLayerFilterTemp, False)
                Dim oFeatIncult As IFeature
                oFeatIncult = CursorIncultTemp.NextFeature()
                Do Until oFeatIncult Is Nothing
                    oTopoOper = theGeom
                    theGeom = oTopoOper.Difference(oFeatIncult.Shape)
                    oFeatIncult = CursorIncultTemp.NextFeature()
                Loop
                ' pRelOp is the geometry every sample point is tested against.
                pRelOp = theGeom
            Else
                theGeom = oFeat.Shape
                pRelOp = theGeom
            End If
            Dim PMinTemp As Double
            Dim pPt As IPoint, pPtLZ As IPoint
            Dim pPidispLZ As Double, PmxLZ As Double, PmnLZ As Double
            Dim bPmnLZFound As Boolean
            Dim geometry As IGeometry
            ' An empty geometry, such as a plot fully covered by incultivable areas, skips the
            ' grid and returns -99.
            If theGeom.IsEmpty = False Then
                Dim pRndPnt As IPnt
                pRndPnt = New PntClass
                Dim pPointRaster As IPoint
                pPointRaster = New PointClass
                Dim pPtLZRaster As IPoint
                pRaster = oRaster.CreateDefaultRaster
                pRT = pRaster
                ' 9999 is declared as NoData, and the loop writes it into cells outside the plot
                ' so they show as empty.
                pRT.NoDataValue = 9999
                pRndPnt.SetCoords(ncols, nrows)
                pPix = pRaster.CreatePixelBlock(pRndPnt)
                pPixels = pPix.PixelData(0)
                ' The start value is far above any real margin, so the first cell inside the plot
                ' replaces it.
                PMinTemp = 9999999

                If bShowProgressBar Then
                    g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Buscando Punto Critico en Parcela", 0, ncols * nrows, 1, True)
                    g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
                    g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)
                End If
                Dim sMsgProgress As String
                sMsgProgress = g_oRegional.GetRegionalText("spmsg67", "", "", "", "")
                bPmnLZFound = False
                Dim DistFromNode As Double, pPcrit As Double, nPidisp As Double, PptCalc As Double
                ' Row 0 is the top of the grid. PixelJ is nRj + nrows*5 - r*5, so with nRj 2005
                ' and nrows 2, rows 0 and 1 sample Y 2015 and 2010, matching the top-down layout
                ' of the pixel block.
                For r = 0 To nrows - 1 'porque empieza en 0
                    For c = 0 To ncols - 1
                        If bShowProgressBar Then
                            g_oGlobalsArcGis.oStatusBar.StepProgressBar()
                            g_oGlobalsArcGis.oStatusBar.Message(0) = sMsgProgress
                        End If
                        PixelI = nPixelRi + (c * nPixelSize)
                        PixelJ = nPixelRj + (nrows * nPixelSize) - (r * nPixelSize)

                        ' The terrain is read at the raster cell holding the sample point, not
                        ' interpolated.
                        PixC = g_oGlobalsArcGis.oMDT.ToPixelColumn(PixelI)
                        PixR = g_oGlobalsArcGis.oMDT.ToPixelRow(PixelJ)

                        MDTPixelValue = g_oGlobalsArcGis.oMDT.GetPixelValue(0, PixC, PixR)

                        DistFromNode = Math.Sqrt((((PixelI - pPtNodeRaster.X) ^ 2) + ((PixelJ - pPtNodeRaster.Y) ^ 2)))
                        ' Available head is node height plus node pressure, minus fixed losses,
                        ' minus 1.5 × PercPerdPar per unit of distance. With Z 100, PMIN 30,
                        ' PERD_HID 15.5, distance 200 and PercPerdPar 0.01, this is 100 + 14.5 - 3
                        ' = 111.5; ground at 105 leaves a margin of 6.5.
                        nPidisp = Z + (PMIN - PERD_HID) - (DistFromNode * PercPerdPar * 1.5)

                        PptCalc = nPidisp - MDTPixelValue

                        pPointRaster.X = PixelI
                        pPointRaster.Y = PixelJ
                        ' The sample point is projected back to the vector reference so it can be
                        ' tested against the plot geometry in that geometry's own coordinates.
                        pPtLZ = MODGIS_F.ProjectPoint(pPointRaster, g_oGlobalsArcGis.oSRRaster, g_oGlobalsArcGis.oSRVector)
                        geometry = pPtLZ
                        If pRelOp.Contains(geometry) = True Then
                            pPixels(c, r) = PptCalc
                            ' The strict < keeps the first cell found when several share the
                            ' lowest margin.
                            If PptCalc < PMinTemp Then
                                PMinTemp = PptCalc
                                ' PmnLZ and PmxLZ hold the critical cell's X and Y in vector
                                ' coordinates; pPidispLZ holds its ground height, not its margin.
                                PmnLZ = pPtLZ.X
                                PmxLZ = pPtLZ.Y
                                pPidispLZ = MDTPixelValue
                                bPmnLZFound = True
                            End If
                        Else
                            pPixels(c, r) = 9999
                        End If
                    Next
                Next
                If bShowProgressBar Then
                    g_oGlobalsArcGis.oStatusBar.HideProgressBar()
                    g_oGlobalsArcGis.oStatusBar.Message(0) = ""
                    g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
                End If

                If bPmnLZFound = True Then
                    If AddPuntoK = True Then
                        pPtNode = New PointClass
                        pPtNode.X = PmnLZ
                        pPtNode.Y = PmxLZ
                        ' The critical point goes to EditPuntosLZ together with the opZFClass
                        ' feature class; bRefresh is passed through.
                        EditPuntosLZ(pPtNode, g_oGlobalsArcGis.opZFClass, False, bRefresh)
                    End If
                    ' outPtZ is filled only when the caller passes an object. Its Z is the terrain
                    ' height at the critical cell.
                    If Not outPtZ Is Nothing Then
                        outPtZ.ID_PAR = theIDPar
                        outPtZ.RED = Red
                        outPtZ.X = PmnLZ
                        outPtZ.Y = PmxLZ
                        outPtZ.Z = pPidispLZ
                    End If
                    ' The distance is recomputed in vector coordinates from the node's stored X
                    ' and Y. In the example, PAux = 3 + 15.5 + (105 - 100) = 23.5, which equals
                    ' PMIN 30 minus the margin 6.5.
                    DistFromNode = Math.Sqrt((((PmnLZ - X) ^ 2) + ((PmxLZ - Y) ^ 2)))
                    PAux = (DistFromNode * PercPerdPar * 1.5) + PERD_HID + (pPidispLZ - Z)
                Else
                    PAux = 0
                End If

                ' The edited array has to be assigned back to the block before the block is
                ' written at the raster's origin (0,0).
                pPix.PixelData(0) = pPixels

                pRasterEdit = pRaster
                pRndPnt.SetCoords(0, 0)
                pRasterEdit.Write(pRndPnt, pPix)

                ' The new layer takes its symbology from GRID_PDISPPDIN.LYR in the add-in's layer
                ' folder.
                If AddRasterLayer Then
                    Dim pRasterLayer As IRasterLayer
                    pRasterLayer = New RasterLayer
                    pRasterLayer.CreateFromRaster(pRaster)
                    g_oGlobalsArcGis.oMxDoc.FocusMap.AddLayer(pRasterLayer)
                    ApplySymbology(pRasterLayer.Name, g_oGlobals.sLyrsPath & "\GRID_PDISPPDIN.LYR")
                    g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                End If
            Else
                PAux = -99
            End If
            ' The COM cursors are released explicitly so the geodatabase does not keep them open
            ' until garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(oCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)
            If Not CursorIncultTemp Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(CursorIncultTemp) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(CursorIncultTemp)
            If System.Runtime.InteropServices.Marshal.IsComObject(oNodeCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oNodeCursor)
            Return PAux
        Catch ex As Exception
            ' After the message the function falls through and returns 0.
            MsgBox(Err.Description & vbCrLf & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Unions the shapes of every plot whose Red equals aRed and returns the extent of the result.
    ''' With no matching plot, oPolygon stays Nothing; the message is shown and Nothing is returned.
    ''' </summary>
    Public Function GetRedEnvelope(ByVal aRed As String) As ESRI.ArcGIS.Geometry.Envelope
        Try

            Dim QFilter As IQueryFilter = New QueryFilterClass
            QFilter.WhereClause = "Red='" & Replace(aRed, "'", "''") & "'"

            Dim oCursor As IFeatureCursor
            Dim oFeat As IFeature
            oCursor = oParFClass.Search(QFilter, False)
            oFeat = oCursor.NextFeature()
            Dim IDNodo As String, Red As String
            Dim oPolygon As IGeometry = Nothing
            Dim oTopoOper As ITopologicalOperator

            Dim oEnvelope As IEnvelope
            While Not oFeat Is Nothing
                If oPolygon Is Nothing Then
                    oPolygon = oFeat.Shape
                Else
                    ' oTopoOper is reset to the growing union after each step, so each plot is
                    ' added to everything merged so far.
                    oPolygon = oTopoOper.Union(oFeat.Shape)
                End If
                oTopoOper = oPolygon
                oFeat = oCursor.NextFeature()
            End While
            oEnvelope = oPolygon.Envelope
            Return oEnvelope
        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Function
    ''' <summary>
    ''' Fills oNewGrid with the plot-id grid Temp\IDPar and returns True, or returns False after
    ''' showing the geoprocessor messages. If Temp\IDPar.txt already exists, the existing grid is
    ''' loaded and the user is asked whether to reuse it. Yes returns at once; No regenerates both
    ''' outputs.
    ''' </summary>
    Private Function CreateIDParGrid2(ByVal aRed As String, ByRef oNewGrid As ESRI.ArcGIS.DataSourcesRaster.IRaster2, ByVal pixelSize As Integer) As Boolean
        Try
            If File.Exists(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\IDPar.txt") Then
                Dim res As MsgBoxResult
                res = MsgBox("Ya existe creado el de ""parcelas netas"" en " & g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\IDPar" & vbCrLf & "Quiere aprovechas este raster para reducir el tiempo de ejecución del calculo?", MsgBoxStyle.YesNo, "SIGOPRAM")
                oNewGrid = GetGRIDRaster(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp", "IDPar")
                If res = MsgBoxResult.Yes Then
                    Return True
                End If
            End If
            Dim pVarArr As IVariantArray
            pVarArr = New VarArray
            pVarArr.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Geo.mdb\Parcelas")
            pVarArr.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Geo.mdb\Incultivables")
            pVarArr.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\idpar.txt")
            pVarArr.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\IDPar")
            ' The tool receives its inputs in the order built above: the plots and incultivables
            ' feature classes of Geo.mdb, then the text output path, then the grid output path.
            g_GP.Execute("6CreateIDParGrid2", pVarArr, Nothing)
            oNewGrid = GetGRIDRaster(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp", "IDPar")
            ' The IDPAR layer the tool may add to the map is removed, both here and in the Catch.
            RemoveLayer("IDPAR")

            Return True
        Catch ex As Exception
            RemoveLayer("IDPAR")
            MsgBox(ex.StackTrace & vbCrLf & Err.Description, MsgBoxStyle.Critical, "SIGOPRAM")
            MsgBox(g_GP.GetMessages(0))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes, under Temp\aRed, a PIEZO.txt grid of available pressure minus ground height for
    ''' every plot cell of network aRed, then has ZREGOutputs build the Piezo and PDisp grids,
    ''' suffixed with optionPMinPDin. Cells with no plot, or whose plot or node is not found, get
    ''' NODATA_value.
    ''' </summary>
    Public Function CreaatePDispRasterV3(ByVal aRed As String, ByVal optionPMinPDin As String)
        Dim PAux As Double
        Try


            ' A separate project object is loaded for aRed, so that GetParcela and DicNodos
            ' resolve the plot ids and hydrant nodes of this network.
            Dim g_oProjecte1 As New cProjecte(g_oGlobals.sConnString, aRed, g_oGlobals, 1, True, True, False, True, False, Nothing, False, False)
            ' NHID is overwritten with ID_PAR in every row of PARCELAS, since the statement has no
            ' WHERE.
            oWorkspace.ExecuteSQL("UPDATE PARCELAS SET NHID=ID_PAR")

            Dim oNewGrid_PDISP As ESRI.ArcGIS.DataSourcesRaster.IRaster2

            Dim sIdParTxTFileName As String
            sIdParTxTFileName = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\IDPAR.txt"

            Dim sPiezoTxTFileName As String
            sPiezoTxTFileName = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\" & aRed & "\PIEZO.txt"

            Dim sPiezoGridFileName As String
            ' optionPMinPDin becomes part of the output names, so "PMIN" gives PiezoPMIN and
            ' PDispPMIN.
            sPiezoGridFileName = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\" & aRed & "\Piezo" & optionPMinPDin
            Dim sPDispGridFileName As String
            sPDispGridFileName = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\" & aRed & "\PDisp" & optionPMinPDin

            Dim sMDTFileName As String

            sMDTFileName = Replace(g_oGlobals.sMDTPath, ".rrd", "")

            If Not FileFolderExists(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\Temp\" & aRed) Then
                Directory.CreateDirectory(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\TEMP\" & aRed)
            End If
            ' The layer files are copied next to the output grids only when absent, so earlier
            ' copies are kept.
            If Not File.Exists(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\TEMP\" & aRed & "\GRID_PDISPPDIN.lyr") Then
                File.Copy(g_oGlobals.sLyrsPath & "\GRID_PDISPPDIN.lyr", g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\TEMP\" & aRed & "\GRID_PDISPPDIN.lyr")
            End If
            If Not File.Exists(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\TEMP\" & aRed & "\GRID_PDISPPMIN.lyr") Then
                File.Copy(g_oGlobals.sLyrsPath & "\GRID_PDISPPMIN.lyr", g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\TEMP\" & aRed & "\GRID_PDISPPMIN.lyr")
            End If
            If Not g_oGlobalsArcGis.oMDT Is Nothing Then
                ' When this returns False, the Else branch below only reports spmsg112 and no file
                ' is written.
                If CreateIDParGrid2(aRed, oNewGrid_PDISP, 5) Then

                    Dim PIEZOFile As StreamReader = New StreamReader(sIdParTxTFileName)
                    Dim fIDPAR_PDISP As FileStream

                    fIDPAR_PDISP = New FileStream(sPiezoTxTFileName, FileMode.Create, FileAccess.Write)

                    Dim f_PIEZO As StreamWriter = New StreamWriter(fIDPAR_PDISP)

                    Dim pTextOK As String = ""
                    Dim PIEZOText As String
                    Dim PiezoTextTemp As String
                    Dim alPIEZOText As ArrayList = New ArrayList
                    Dim ncols As Long, nrows As Long, namepar As String, xcoord As Double, codigo As Long
                    Dim i As Long, j As Long
                    Dim xllcorner As Double, yllcorner As Double, cellsize As Double, yMDTCell As Double, xMDTCell As Double, yllcorner2 As Double, NODATA_value As Long
                    Dim Px As Double, Py As Double, ProfW As Double, PDispTOP As Double, Pcri As Double, TextToAdd As Double, pPor As Long
                    Dim PiezoCell(9999) As String
                    Dim zm As Long, pN As Long, zn As Long, MDTpN As Double, MDTpNText As String
                    Dim MDTCol As Long, MDTRow As Long
                    Dim zPDin As Long, PDispPDin As Double, PDispPDinText As String, PNod_Area As Double, xPinDegree As Double

                    Dim PorcPerdPar As Double

                    Dim PEmisor As Double, HEmisor As Double, PerdFiltroCP As Double
                    Dim PerdVHV As Double, HReserva As Double, PerdFiltro As Double, ErrTopo As Double
                    Dim PerdAdicionales As Double, FactorPerd As Double
                    ' The six header lines of the ASCII grid are read in a fixed order: ncols,
                    ' nrows, xllcorner, yllcorner, cellsize and NODATA_value. Each is copied
                    ' unchanged, so PIEZO.txt keeps the id grid's georeference and size. The
                    ' keyword is replaced by a space and trimmed to leave the number.
                    PIEZOText = PIEZOFile.ReadLine() 'ncols         60
                    ncols = CLng(Trim(Replace(PIEZOText, "ncols", " ")))
                    f_PIEZO.WriteLine(PIEZOText)
                    PIEZOText = PIEZOFile.ReadLine() 'nrows         150
                    nrows = CLng(Trim(Replace(PIEZOText, "nrows", " ")))
                    f_PIEZO.WriteLine(PIEZOText)
                    PIEZOText = PIEZOFile.ReadLine() 'xllcorner     496965
                    xllcorner = CDbl(Trim(Replace(PIEZOText, "xllcorner", " ")))
                    f_PIEZO.WriteLine(PIEZOText)
                    PIEZOText = PIEZOFile.ReadLine() 'yllcorner     4258715
                    yllcorner = CDbl(Trim(Replace(PIEZOText, "yllcorner", " ")))
                    f_PIEZO.WriteLine(PIEZOText)
                    PIEZOText = PIEZOFile.ReadLine() 'cellsize      5
                    cellsize = CDbl(Trim(Replace(PIEZOText, "cellsize", " ")))
                    f_PIEZO.WriteLine(PIEZOText)
                    PIEZOText = PIEZOFile.ReadLine() 'NODATA_value  -9999
                    NODATA_value = CLng(Trim(Replace(PIEZOText, "NODATA_value", " ")))
                    f_PIEZO.WriteLine(PIEZOText)
                    ' Rows run top-down, so Y starts at the centre of the top row. With yllcorner
                    ' 4258715, nrows 150 and cellsize 5, this is 4258715 + 745 + 2.5 = 4259462.5.
                    yMDTCell = yllcorner + cellsize * (nrows - 1) + cellsize / 2
                    g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Calculando valores piezométricos para " & nrows * ncols & " pixels (red " & aRed & ")", 0, (nrows * ncols), 1, True)
                    Do
                        ' X goes back to the first column's centre for every row, for example
                        ' 496965 + 2.5 = 496967.5.
                        xMDTCell = xllcorner + cellsize / 2
                        PIEZOText = PIEZOFile.ReadLine
                        If PIEZOText Is Nothing Then
                            Exit Do
                        End If
                        ' The row is expected to hold ncols values separated by single spaces,
                        ' starting at index 0.
                        PiezoCell = PIEZOText.Split(" ")
                        PiezoTextTemp = ""
                        For j = 0 To ncols - 1
                            g_oGlobalsArcGis.oStatusBar.StepProgressBar()
                            ' The cell value is converted to Long and compared with NODATA_value
                            ' before being used as a plot id.
                            pPor = PiezoCell(j)
                            If pPor = NODATA_value Then
                                PDispPDin = NODATA_value
                            Else
                                Dim oParcela As cParcelas
                                ' The plot is looked up by its id as text; Nothing means the plot
                                ' is not part of this network's project.
                                oParcela = g_oProjecte1.GetParcela(CStr(pPor))
                                If Not oParcela Is Nothing Then
                                    Dim oNodo As cNodos
                                    g_oProjecte1.DicNodos.TryGetValue(oParcela.ID_HID, oNodo)
                                    If Not oNodo Is Nothing Then
                                        Dim oPatronReg As cPatronesReg

                                        oPatronReg = oNodo.oPatroReg

                                        ' For a node pattern of tipo 2, the plot's own pattern
                                        ' supplies the losses instead.
                                        If oPatronReg.tipo = 2 Then
                                            oPatronReg = oParcela.oPatroReg
                                        End If

                                        Px = oNodo.X
                                        Py = oNodo.Y
                                        PNod_Area = oNodo.Z
                                        ' Only the exact text "PMIN" selects the node's PMin; any
                                        ' other option uses NOD_PDinamica.
                                        If optionPMinPDin = "PMIN" Then
                                            xPinDegree = oNodo.PMin
                                        Else
                                            xPinDegree = oNodo.NOD_PDinamica

                                        End If

                                        PEmisor = oPatronReg.PEmisor
                                        HEmisor = oPatronReg.HEmisor
                                        PerdAdicionales = oPatronReg.PerdVHV + oPatronReg.PerdFiltroCP + oPatronReg.HReserva
                                        PerdFiltro = oPatronReg.PerdFiltro
                                        PorcPerdPar = oPatronReg.PercPerdPar
                                        ErrTopo = oPatronReg.ErrTopo
                                        FactorPerd = 1.5

                                        ProfW = Math.Sqrt(((xMDTCell - Px) ^ 2) + ((yMDTCell - Py) ^ 2))
                                        ' This is the same head balance as in GetPminAuto. With
                                        ' pressure 30, node height 100, distance 200, PorcPerdPar
                                        ' 0.01 and losses of 15.5, PDispTOP is 130 - 3 - 15.5 =
                                        ' 111.5; ground at 105 then gives 6.5.
                                        PDispTOP = xPinDegree + PNod_Area - ProfW * PorcPerdPar * FactorPerd - PEmisor - HEmisor - PerdAdicionales - PerdFiltro - ErrTopo

                                        MDTCol = g_oGlobalsArcGis.oMDT.ToPixelColumn(xMDTCell)
                                        MDTRow = g_oGlobalsArcGis.oMDT.ToPixelRow(yMDTCell)
                                        ' The terrain is sampled at the raster cell under the grid
                                        ' cell's centre.
                                        MDTpN = CDbl(g_oGlobalsArcGis.oMDT.GetPixelValue(0, CInt(MDTCol), CInt(MDTRow)))
                                        PDispPDin = PDispTOP - MDTpN
                                    Else
                                        PDispPDin = NODATA_value
                                    End If
                                Else
                                    PDispPDin = NODATA_value
                                End If
                            End If
                            ' Each value is appended after a space. Str writes "." as the decimal
                            ' separator whatever the locale, and puts a leading space before
                            ' non-negative numbers.
                            PiezoTextTemp = PiezoTextTemp & " " & Str(PDispPDin)
                            xMDTCell = xMDTCell + cellsize
                        Next
                        ' Y steps down one cell per line, in step with the file's top-to-bottom
                        ' row order.
                        yMDTCell = yMDTCell - cellsize
                        f_PIEZO.WriteLine(PiezoTextTemp)
                    Loop While Not PIEZOText Is Nothing
                    PIEZOFile.Close()
                    f_PIEZO.Close()

                    g_oGlobalsArcGis.oStatusBar.Message(0) = g_oRegional.GetRegionalText("spmsg110", "", "", "", "")
                    ' ZREGOutputs receives the piezometric text file, the terrain dataset's full
                    ' name, and the two output grid paths.
                    ZREGOutputs(sPiezoTxTFileName, g_oGlobalsArcGis.oMDT.RasterDataset.CompleteName, sPiezoGridFileName, sPDispGridFileName)

                    g_oGlobalsArcGis.oStatusBar.Message(0) = g_oRegional.GetRegionalText("spmsg111", "", "", "", "")
                    g_oGlobalsArcGis.oStatusBar.HideProgressBar()
                    g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
                Else
                    g_oGlobalsArcGis.oStatusBar.Message(0) = g_oRegional.GetRegionalText("spmsg112", "", "", "", "")
                    g_oGlobalsArcGis.oStatusBar.HideProgressBar()
                    g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
                End If
            Else
                ' Without a loaded terrain raster nothing is computed; the message is built with
                ' the add-in's data folder.
                MsgBox(g_oRegional.GetRegionalText("spmsg16", g_oGlobals.sDatosPath, "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                g_oGlobalsArcGis.oStatusBar.Message(0) = "Error al crear capa de presiones disponibles en parcela"
                g_oGlobalsArcGis.oStatusBar.HideProgressBar()
                g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
            End If
        Catch ex As Exception
            ' Any failure while reading, computing or writing ends here with the message and stack
            ' trace.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try


    End Function
End Class
