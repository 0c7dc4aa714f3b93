' Builds the longitudinal profile drawing of one branch as line features in Perfiles_lin and point
' features in Perfiles_pt. PlotPerfiles first deletes the rows already stored for the branch and
' network. It then splits the pk range into sheets and subsheets and cuts the terrain and pipe
' vertex lists at those pks. Next it walks the cuts in pk order, writing terrain, depth,
' piezometric and pipe lines, axes, grid and title, then point symbols for every object lying
' inside the cut. Each feature stores OffSetXPK, OffSetYZ and OffSetYZFactor so drawing
' coordinates map back to pk and elevation. PlotGuitarras runs only after both buffered cursors
' are flushed. Option Compare Text makes the string = comparisons below case-insensitive,
' including the node TIPUS checks and the Red filter.
Option Compare Text

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices

Partial Public Class cPerfilesL

    ' 06/11/2017:
    ' Programacion polyline hoja dibuixada
    ' Para cada hoja dibujada una sola feature
    Public Sub PlotPerfiles(bPlotPE As Boolean, bPlotNodes As Boolean, bPlotPiezometricas As Boolean)
        Dim pkfinramal As Double
        Dim pkini As Double
        Dim pkfin As Double
        Dim bFinHoja As Boolean
        Dim End_z As Double
        Dim End_z_Piez As Double
        Dim I1 As Integer
        Dim I2 As Integer
        Dim ArcsAIncloure As List(Of cArcosVertices)
        Dim HoritzontalOriginalZ As Double
        Dim VerticalFinalZ As Double
        Dim sLabel_pk As String
        Dim plineDinamica As IPolyline, plinePEstatica As IPolyline
        Dim lseccionametsNo As List(Of cSeccionament)
        Dim NomRamal As String
        Dim MyRed As String
        Dim sIDRamal As String
        Dim FeatBuffer As IFeatureBuffer
        Dim M1Ventosa As Double
        Dim M2Ventosa As Double
        Dim sNumVentosa As String
        Dim oPoint As IPoint
        Dim sNumMacizosV As String
        Dim sNumDesague As String
        Dim FeatCur As IFeatureCursor
        Dim FClass As IFeatureClass
        Dim polylinePerfil As IPolyline
        ' Page counter. It is reset to 1 before the main loop and increases each time a cut starts
        ' on a sheet limit, so the first sheet is page 1.
        Dim iPageXPK As Integer = 0 'PK inicial per la pagina del perfil
        Dim dPkActual As Double
        ' Drawing x where the current cut ends. It equals the cut's start x (dPkActual) plus the
        ' cut length. The right end of the X axis and the last vertical grid line are taken from
        ' it.
        Dim dPkFinCorteActual
        Dim bOK As Boolean
        Dim dProfTubMax As Double
        Dim dProfTubMin As Double
        ' Subsheet pks returned for one sheet by GetPksSubHojasEjeZ. They are collected into
        ' lLimSubHojasPK.
        Dim lPkSubHojas As List(Of Integer)
        ' Pk shown on an axis label, recovered from a drawing x by subtracting the stored
        ' OffSetXPK.
        Dim pkPage As Double

        Try
            ' Branch id and network are copied once. Every feature written below carries them, and
            ' the delete statements filter on them.
            sIDRamal = RamalID
            NomRamal = Me.NomRamal 'Generar el label electronic.
            MyRed = Red 'Afecta els contadors vinculats de seccionaments i fitas
            'Relacio entre pk i sequencia de capa de seccionaments valvules
            lseccionametsNo = lValvulasSeccionament
            ' Clears the earlier profile of this branch and network from both tables, so a rerun
            ' replaces the drawing instead of adding to it. Single quotes in the network name are
            ' doubled to keep the SQL literal intact.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from Perfiles_Lin Where IDRamal=" & sIDRamal & " and Red='" & Replace(MyRed, "'", "''") & "'")
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from Perfiles_PT Where IDRamal=" & sIDRamal & " and Red='" & Replace(MyRed, "'", "''") & "'")

            ' Working references to the terrain (MDT) and pipe vertex lists. The RemoveAll,
            ' DividePoligonalPorHojas and CreateVerticeInPK calls below act on these lists.
            Dim lMDTVert As List(Of cArcosVertices) = lMDTVertices
            Dim lTubAV As List(Of cArcosVertices) = lTuberiaAV

            ' Perfiles_lin receives every line feature (profiles, axes, grid, title). Perfiles_pt,
            ' opened below, receives every point symbol.
            FClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_lin", True)
            ' Insert(True) opens a buffering insert cursor. Rows reach the table only when Flush
            ' runs after the main loop.
            FeatCur = FClass.Insert(True)
            Dim FClass2 As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_pt", True)
            Dim FeatCur2 As IFeatureCursor = FClass2.Insert(True)

            ' Vertical exaggeration: drawing y units per unit of elevation. The same value is
            ' applied to every Z in this method.
            Dim dFactor As Double 'factor per diferencia de les scales verticals y horitzontals
            Dim bFirstPERLIN As Boolean

            dFactor = OffsetYZFactor
            iPageXPK = 0
            dPkFinCorteActual = 0
            ' Drawing y of the horizontal axis. That axis stands for elevation I1 of each cut.
            HoritzontalOriginalZ = OrigenPerfilX
            dProfTubMax = ProfTubMax
            dProfTubMin = ProfTubMin

            Dim cont As Integer
            'Calcular longitud del ramal si es mayor a la longitud de la hoja usual, la estructura se ve disminuida.
            pkfinramal = lMDTVert.Max(Function(w As cArcosVertices) w.pkIn)
            pkini = pkIniramal
            pkfin = 0.0R
            ' When one sheet is longer than the whole branch, the sheet length becomes the branch
            ' end pk rounded up to the next multiple of 10. For example, pkfinramal = 437 gives
            ' Int(43.7) + 1 = 44, so 440. A value that is already a multiple still gains 10: 440
            ' gives 450.
            If LongitudHojaPK > pkfinramal - pkIniramal Then
                LongitudHojaPK = (Int(pkfinramal / 10) + 1) * 10 ' To arreglar els numeros que no acaben en zero final
            End If

            lLimHojasPk = New List(Of Integer)
            lLimSubHojasPK = New List(Of Integer)
            ' Builds the sheet limits, stored relative to pkIniramal. With pkIniramal = 0, a sheet
            ' length of 500 and a branch end of 1230, pkfin takes 500, 1000 and 1500. The loop
            ' then stops, so the last limit lies past the branch end. Each sheet also contributes
            ' its subsheet pks.
            Do While pkfin <= pkfinramal
                pkfin = pkini + LongitudHojaPK
                lLimHojasPk.Add(CInt(pkfin - pkIniramal))
                lPkSubHojas = GetPksSubHojasEjeZ(pkini, pkfin, ZAxisLengthMax)
                lLimSubHojasPK.AddRange(lPkSubHojas)
                pkini = pkfin
            Loop

            'Eliminar vertices de limites de hoja
            lMDTVert.RemoveAll(Function(w As cArcosVertices) w.Tipo = cArcosVertices.TipoVertice.Insert_Limite_Hoja)
            lTubAV.RemoveAll(Function(w As cArcosVertices) w.Tipo = cArcosVertices.TipoVertice.Insert_Limite_Hoja)

            ' Both lists are divided with the sheet length converted to Integer. CInt rounds a
            ' fractional length.
            DividePoligonalPorHojas(lMDTVert, CInt(LongitudHojaPK), CInt(sIDRamal))
            DividePoligonalPorHojas(lTubAV, CInt(LongitudHojaPK), CInt(sIDRamal))

            'Insertar vertices en pks de inicio y final de cada subhoja
            For Each pkLimSubhoja As Integer In lLimSubHojasPK
                CreateVerticeInPK(lMDTVert, pkLimSubhoja, cArcosVertices.TipoVertice.Insert_Limite_Hoja)
                CreateVerticeInPK(lTubAV, pkLimSubhoja, cArcosVertices.TipoVertice.Insert_Limite_Hoja)
            Next

            'creo lista de pk limites de hojas y subhojas
            If lLimHojasPk.Count = 0 Then
                lLimHojasPk.Add(0)
                lLimHojasPk.Add(CInt(pkfin - pkIniramal))
            End If
            ' Merged, sorted list of every cut pk, sheets and subsheets together. Sort keeps
            ' duplicates, so a pk present in both lists gives one cut whose start equals its end.
            lPksCorteHojasYSubHojas.Clear()
            lPksCorteHojasYSubHojas.AddRange(lLimHojasPk)
            lPksCorteHojasYSubHojas.AddRange(lLimSubHojasPK)
            lPksCorteHojasYSubHojas.Sort()

            ' Cuts are walked from the branch start. pkini is advanced to the previous cut end at
            ' the bottom of the loop.
            pkini = pkIniramal
            iPageXPK = 1
            cont = 0

            '*************************** Iteracion principal sobre los pk de separación de hojas y subhojas ************************************
            For Each pkCorte As Integer In lPksCorteHojasYSubHojas
                bFirstPERLIN = False
                bFinHoja = False
                ' The start terms cancel, so pkfin is simply pkCorte.
                pkfin = pkini + (pkCorte - pkini)

                ' Both bounds are inclusive, so the vertex at a shared cut pk is in both
                ' neighbouring windows and consecutive profile lines meet. An empty window makes
                ' Min below throw, and the run jumps to the Catch.
                ArcsAIncloure = lMDTVert.FindAll(Function(w As cArcosVertices) w.pkIn >= pkini And w.pkIn <= pkfin)

                ' Lowest elevation shown in this cut: the lowest terrain Z minus the maximum pipe
                ' depth. The top is the highest static piezometric level when piezometrics are
                ' plotted, otherwise the highest terrain Z.
                End_z = ArcsAIncloure.Min(Function(w As cArcosVertices) w.Z) - dProfTubMax
                If bPlotPiezometricas Then
                    End_z_Piez = ArcsAIncloure.Max(Function(w As cArcosVertices) w.PiezoEst)
                Else
                    End_z_Piez = ArcsAIncloure.Max(Function(w As cArcosVertices) w.Z)
                End If
                ' Rounds the band to multiples of 10. I1 is floored; Int also floors negatives, so
                ' -3.5 gives -4. I2 is the next multiple above. Example: End_z 121.4 and top 148.2
                ' give I1 = 120 and I2 = 150, so the band spans 30 units and is drawn 30 * dFactor
                ' high.
                I1 = Int(End_z / 10)
                I1 = I1 * 10
                I2 = Int(End_z_Piez / 10) + 1
                I2 = I2 * 10
                VerticalFinalZ = HoritzontalOriginalZ + (I2 - I1) * dFactor
                ' The first cut of the branch always gets the main Y axis layer.
                If pkini = pkIniramal Then bFirstPERLIN = True 'En el limite inicial de un ramal lo cambio

                '**************** Actualizar contadores de pagina y pk ***********************************
                If lLimHojasPk.Contains(CInt(pkini)) Then
                    iPageXPK += 1
                    bFirstPERLIN = True
                End If
                ' A cut ending on a sheet limit is the last cut of its page. This changes where
                ' the vertical grid stops.
                If lLimHojasPk.Contains(CInt(pkfin)) Then bFinHoja = True
                ' Drawing x of the cut start: the pk relative to the branch start plus one page
                ' margin per earlier page. With MargenHojas = 50 on page 2, pkini = 500 and
                ' pkIniramal = 0, this gives 550.
                dPkActual = pkini + MargenHojas * (iPageXPK - 1) - pkIniramal

                '*********************** Añadir Perfil lineal Terreno ******************************
                Dim dMargenHojasPerfilLin As Double
                Dim dOffsetY As Double

                ' Stored as OffSetXPK. Subtracting it from dPkActual gives back pkini, which is
                ' how pkPage is obtained below.
                dMargenHojasPerfilLin = MargenHojas * (iPageXPK - 1) - pkIniramal
                ' Equals HoritzontalOriginalZ - dFactor * I1, so drawing y = Z * dFactor +
                ' dOffsetY. With origin 0, dFactor 2 and I1 120, an elevation of 135 is drawn at y
                ' = 30.
                dOffsetY = -1 * (-HoritzontalOriginalZ + dFactor * I1) 'Inserta cada polilinea de perfil longitudinal en la posición adecuada
                'Pk fin es el PK de la siguiente hoja
                dPkFinCorteActual = dPkActual + pkfin - pkini
                ' Terrain line of the cut. It uses the same page shift, origin, base elevation I1
                ' and factor as the grid, so every layer of the cut lines up.
                polylinePerfil = GetPolylinePerfilFromPoints(ArcsAIncloure, AVProperty.Z, 0, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, False)
                FeatBuffer = FClass.CreateFeatureBuffer
                FeatBuffer.Shape = polylinePerfil
                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "MDT"
                FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin 'Me creo un margen para la pk inicial y final de hoja
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                FeatCur.InsertFeature(FeatBuffer)

                '****************************** Añadir Perfil lineal Cota Mínima MDT *************************************
                FeatBuffer = FClass.CreateFeatureBuffer
                Dim polylineMin As IPolyline
                ' Same terrain vertices with the minimum pipe depth passed as a negative offset,
                ' written to layer MDT_Min.
                polylineMin = GetPolylinePerfilFromPoints(ArcsAIncloure, AVProperty.Z, -dProfTubMin, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, False)
                FeatBuffer.Shape = polylineMin
                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "MDT_Min"
                FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                FeatCur.InsertFeature(FeatBuffer)

                '****************************** Añadir Perfil lineal Cota Máxima MDT *************************************
                Dim polylineMax As IPolyline
                FeatBuffer = FClass.CreateFeatureBuffer
                ' Same again with the maximum depth as the offset, written to layer MDT_Max. Its
                ' depth also sets the band bottom End_z.
                polylineMax = GetPolylinePerfilFromPoints(ArcsAIncloure, AVProperty.Z, -dProfTubMax, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, False)
                FeatBuffer.Shape = polylineMax
                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "MDT_Max"
                FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                FeatCur.InsertFeature(FeatBuffer)

                '********************************* Inserta Perfil Lineal Piezométrica Dinámica **************************************
                If bPlotPiezometricas Then
                    FeatBuffer = FClass.CreateFeatureBuffer
                    plineDinamica = GetPolylinePerfilFromPoints(ArcsAIncloure, AVProperty.PiezoDinamica, 0, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, False)
                    FeatBuffer.Shape = plineDinamica
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "PDinamica"
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatCur.InsertFeature(FeatBuffer)

                    '******************************* Inserta Perfil Lineal Piezométrica Estática **************************
                    FeatBuffer = FClass.CreateFeatureBuffer
                    plinePEstatica = GetPolylinePerfilFromPoints(ArcsAIncloure, AVProperty.PiezoEstatica, 0, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, False)
                    FeatBuffer.Shape = plinePEstatica
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "PEstatica"
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatCur.InsertFeature(FeatBuffer)
                    '*****************************Inserta PE de caudal cero
                    If oProjecte.GetMeta(oProjecte.sRED).spAplica = 1 Then
                        FeatBuffer = FClass.CreateFeatureBuffer
                        plinePEstatica = GetPolylinePerfilFromPoints(ArcsAIncloure, AVProperty.PiezoSubEstatica, 0, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, False)
                        FeatBuffer.Shape = plinePEstatica
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "PSubEstatica"
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                        FeatCur.InsertFeature(FeatBuffer)
                    End If
                End If

                '**** Añadir Pipe (Diametro de tuberia diferente por cada arco
                FeatBuffer = FClass.CreateFeatureBuffer
                Dim plineArcAV As IPolyline
                Dim ArcsAIncloureTub As List(Of cArcosVertices)

                'Obtener los vertices que pertenecen a tuberías
                ArcsAIncloureTub = lTubAV.FindAll(Function(w As cArcosVertices) w.pkIn >= pkini And w.pkIn <= pkfin)

                plineArcAV = GetPolylinePerfilFromPoints(ArcsAIncloureTub, AVProperty.Z, 0, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, True)

                FeatBuffer.Shape = plineArcAV
                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "Pipe"
                FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                FeatCur.InsertFeature(FeatBuffer)

                FeatBuffer = FClass.CreateFeatureBuffer
                Dim lstArcsTubLAV As List(Of cArcosVertices)
                ' PipeTop is drawn from a vertex list derived from the cut's pipe vertices by
                ' GetTuberiaClaveLAv.
                lstArcsTubLAV = GetTuberiaClaveLAv(ArcsAIncloureTub)
                Dim plineFLlaveArcAV As IPolyline

                plineFLlaveArcAV = GetPolylinePerfilFromPoints(lstArcsTubLAV, AVProperty.Z, 0, MargenHojas * (iPageXPK - 1), HoritzontalOriginalZ, I1, dFactor, True)

                FeatBuffer.Shape = plineFLlaveArcAV
                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "PipeTop"
                FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                FeatCur.InsertFeature(FeatBuffer)

                FeatBuffer = FClass.CreateFeatureBuffer
                ' X axis across the full cut at the origin y. Its Z attribute records I1, the
                ' elevation that line stands for.
                FeatBuffer.Shape = oGAM.CreateLineFrom2Points(dPkActual, HoritzontalOriginalZ, dPkFinCorteActual, HoritzontalOriginalZ)
                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "XAxis"
                FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Z")) = I1
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                FeatCur.InsertFeature(FeatBuffer)

                'Lineas horizontales de la rejilla
                Dim id As Integer = 10
                Dim dVal As Double = I1
                For i As Double = HoritzontalOriginalZ + id * dFactor To VerticalFinalZ Step (id * dFactor)
                    FeatBuffer = FClass.CreateFeatureBuffer
                    dVal = dVal + id
                    FeatBuffer.Shape = oGAM.CreateLineFrom2Points(dPkActual, i, dPkFinCorteActual, i)
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    ' Elevations that are exact multiples of ZAxisMajorMultiples go to the main
                    ' grid layer. With multiples of 50, only 150 in the example above does.
                    If dVal / ZAxisMajorMultiples = Int(dVal / ZAxisMajorMultiples) Then
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "HGridMain"
                    Else
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "HGrid"
                    End If

                    FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Z")) = dVal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatCur.InsertFeature(FeatBuffer)
                Next
                ' And binds tighter than Or. The first test is true only on the cut starting at
                ' the branch start, because dPkActual minus the page margin equals pkini -
                ' pkIniramal. Since cont becomes 1, the title line is written at most once per
                ' run.
                If cont = 0 And dPkActual - MargenHojas * (iPageXPK - 1) < 1 Or iPageXPK > 1 And cont = 0 Then
                    cont = cont + 1
                    Dim plineTit As IPolyline
                    ' The title is a vertical line set back dDistaciaTitulosBarras to the left of
                    ' the cut start and spanning the full band height. It carries the branch
                    ' label.
                    plineTit = oGAM.CreateLineFrom2Points(dPkActual - dDistaciaTitulosBarras, HoritzontalOriginalZ,
                    dPkActual - dDistaciaTitulosBarras, VerticalFinalZ)
                    FeatBuffer = FClass.CreateFeatureBuffer
                    FeatBuffer.Shape = plineTit
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "Titulo"
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Label")) = "Ramal " & sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatCur.InsertFeature(FeatBuffer)
                End If
                'Insertar eje vertical
                FeatBuffer = FClass.CreateFeatureBuffer
                ' Y axis at the cut start, spanning the band. YAxis marks a branch or page start,
                ' and YAxis2 marks the other cuts.
                FeatBuffer.Shape = oGAM.CreateLineFrom2Points(dPkActual, HoritzontalOriginalZ, dPkActual, VerticalFinalZ)
                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                If bFirstPERLIN Then
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "YAxis" 'Primera pagina del perfil longitudinal del ramal
                Else
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "YAxis2" 'La resta que es reiteren.
                End If

                FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                ' Equals pkini, the absolute pk of the cut start. It is formatted by
                ' ModF.FormatToPK for the axis label.
                pkPage = dPkActual - dMargenHojasPerfilLin
                sLabel_pk = ModF.FormatToPK(pkPage)
                FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = pkPage
                FeatBuffer.Value(FeatBuffer.Fields.FindField("Label")) = sLabel_pk
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                FeatCur.InsertFeature(FeatBuffer)
                ' Integer end of the vertical grid. The Double is rounded on assignment.
                Dim pkFinPage As Integer 'PK final página
                ' Inside a page, the grid stops 10 short of the cut end, because the next cut
                ' draws its own Y axis at that same x. On the last cut of a page, the next page is
                ' shifted by a margin, so the end line is drawn here.
                If bFinHoja Then
                    pkFinPage = dPkFinCorteActual
                Else
                    pkFinPage = dPkFinCorteActual - 10
                End If
                'Insert Intermedias del eje horizontal
                For ip As Double = dPkActual + 10 To pkFinPage Step 10
                    FeatBuffer = FClass.CreateFeatureBuffer
                    FeatBuffer.Shape = oGAM.CreateLineFrom2Points(ip, HoritzontalOriginalZ, ip, VerticalFinalZ)
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    ' The main-layer test uses the drawing x ip, which includes the page margin,
                    ' and not pkPage.
                    If ip / 100 = Int(ip / 100) Then
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "VGridMain"
                    Else
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "VGrid"
                    End If
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("RED")) = MyRed
                    pkPage = ip - dMargenHojasPerfilLin
                    sLabel_pk = ModF.FormatToPK(pkPage)
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = pkPage
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Label")) = sLabel_pk
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatCur.InsertFeature(FeatBuffer)
                Next
                '*************************************** Crear valvulas de ventosa ******************************

                For Each oVentosa As cVentosas In lVentosas.FindAll(Function(w As cVentosas) w.pK > pkini And w.pK < pkfin)
                    FeatBuffer = FClass2.CreateFeatureBuffer
                    oVentosa.Z = InterpolaZporPK2(oVentosa.pK)
                    M1Ventosa = oVentosa.m1
                    M2Ventosa = oVentosa.m2
                    oPoint = New PointClass
                    oPoint.X = oVentosa.pK + MargenHojas * (iPageXPK - 1) + dMargenHojasPerfilLin
                    ' Same vertical mapping as the grid: origin plus (Z - I1) * dFactor. With Z
                    ' 135, I1 120 and dFactor 2 this is origin + 30.
                    oPoint.Y = HoritzontalOriginalZ + ((oVentosa.Z - I1) * dFactor)
                    sNumVentosa = "Ventosa"
                    FeatBuffer.Shape = oPoint
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "Ventosas"
                    ' The label is the fixed text assigned just above. The If(x, "") forms here
                    ' and below turn Nothing into an empty string before the value is written.
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("label")) = If(sNumVentosa, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Red")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("x")) = oVentosa.X
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("y")) = oVentosa.Y
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("z")) = oVentosa.Z
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = oVentosa.pK
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    ' ID_PerfilPT is written to the ID field of the point feature.
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("ID")) = oVentosa.ID_PerfilPT
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("DN")) = If(oVentosa.DN, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("PN")) = If(oVentosa.PN, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Tipo")) = If(oVentosa.tipo, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("TAG")) = If(oVentosa.Tag, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OBS")) = If(oVentosa.Obs, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("idArc")) = If(oVentosa.IDArc, "")
                    FeatCur2.InsertFeature(FeatBuffer)
                Next

                '*************************************** Crear macizos  V ***************************************
                For Each oMacizosV As cMacizosV In lMacizosV.FindAll(Function(w As cMacizosV) w.pK > pkini And w.pK < pkfin)
                    FeatBuffer = FClass2.CreateFeatureBuffer
                    ' Blocks are handled like air valves: interpolated Z, the same x and y
                    ' mapping, and a fixed label.
                    oMacizosV.Z = InterpolaZporPK2(oMacizosV.pK)
                    oPoint = New PointClass
                    oPoint.X = oMacizosV.pK + MargenHojas * (iPageXPK - 1) + dMargenHojasPerfilLin
                    oPoint.Y = HoritzontalOriginalZ + ((oMacizosV.Z - I1) * dFactor)
                    sNumMacizosV = "Macizo V."
                    FeatBuffer.Shape = oPoint
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "MacizosV"
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("label")) = If(sNumMacizosV, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Red")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("x")) = oMacizosV.X
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("y")) = oMacizosV.Y
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("z")) = oMacizosV.Z
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = oMacizosV.pK
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("ID")) = oMacizosV.ID_PerfilPT
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OBS")) = If(oMacizosV.Obs, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("idArc")) = If(oMacizosV.IDArc, "")
                    FeatCur2.InsertFeature(FeatBuffer)
                Next
                '*************************************** Crear los desagues ************************************

                For Each oDesagues As cDesagues In lDesagues.FindAll(Function(w As cDesagues) w.pK > pkini And w.pK < pkfin)
                    ' Drains follow the same pattern and also carry DN, PN, TAG and TIPO.
                    oDesagues.Z = InterpolaZporPK2(oDesagues.pK)
                    FeatBuffer = FClass2.CreateFeatureBuffer
                    oPoint = New PointClass
                    oPoint.X = oDesagues.pK + MargenHojas * (iPageXPK - 1) + dMargenHojasPerfilLin
                    oPoint.Y = HoritzontalOriginalZ + ((oDesagues.Z - I1) * dFactor)
                    sNumDesague = "Desague"
                    FeatBuffer.Shape = oPoint
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "Desagues"
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("label")) = If(sNumDesague, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Red")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("x")) = oDesagues.X
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("y")) = oDesagues.Y
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("z")) = oDesagues.Z
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = oDesagues.pK
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("ID")) = oDesagues.ID_PerfilPT
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("DN")) = If(oDesagues.DN, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("PN")) = If(oDesagues.PN, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("TAG")) = If(oDesagues.Tag, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OBS")) = If(oDesagues.Obs, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("TIPO")) = If(oDesagues.Tipo, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("idArc")) = If(oDesagues.IDArc, "")
                    FeatCur2.InsertFeature(FeatBuffer)
                Next

                '**************************************** Elementos Genericos ************************************
                For Each oElemen As cElementosGenericos In lelementosGenericos.FindAll(Function(w As cElementosGenericos) w.pK > pkini And w.pK < pkfin)
                    ' Generic elements take TIPO from PROP1 and LABEL from PROP2 only when those
                    ' keys exist. Otherwise the fields keep the buffer's default.
                    oElemen.Z = InterpolaZporPK2(oElemen.pK)
                    FeatBuffer = FClass2.CreateFeatureBuffer
                    oPoint = New PointClass
                    oPoint.X = oElemen.pK + MargenHojas * (iPageXPK - 1) + dMargenHojasPerfilLin
                    oPoint.Y = HoritzontalOriginalZ + ((oElemen.Z - I1) * dFactor)
                    FeatBuffer.Shape = oPoint
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "ElementosGenericos"
                    If oElemen.dicProps.ContainsKey("PROP1") Then
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("TIPO")) = oElemen.dicProps("PROP1")
                    End If
                    If oElemen.dicProps.ContainsKey("PROP2") Then
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("LABEL")) = oElemen.dicProps("PROP2")
                    End If
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Red")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("x")) = oElemen.X
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("y")) = oElemen.Y
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("z")) = oElemen.Z
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = oElemen.pK
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("ID")) = oElemen.ID_PerfilPT
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("TAG")) = If(oElemen.Tag, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OBS")) = If(oElemen.Obs, "")
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("idArc")) = If(oElemen.IDArc, "")
                    FeatCur2.InsertFeature(FeatBuffer)
                Next

                '************************************ Crear piezas especiales PE ***************************
                If bPlotPE Then
                    For Each oPE As cPiezasEspeciales In lPiezasEspeciales.FindAll(Function(w As cPiezasEspeciales) w.Pk > pkini And w.Pk < pkfin)
                        FeatBuffer = FClass2.CreateFeatureBuffer
                        oPoint = New PointClass
                        oPoint.X = oPE.Pk + MargenHojas * (iPageXPK - 1) + dMargenHojasPerfilLin
                        oPoint.Y = HoritzontalOriginalZ + ((oPE.oPuntoAplicacion.Z - I1) * dFactor)
                        FeatBuffer.Shape = oPoint
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "PE"
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("TIPO")) = oPE.sTipoPE
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("label")) = oPE.sLabelPerfil
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("Red")) = MyRed
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("x")) = oPE.oPuntoAplicacion.X
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("y")) = oPE.oPuntoAplicacion.Y
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("z")) = oPE.oPuntoAplicacion.Z
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = oPE.Pk
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("IDArc")) = If(oPE.sIDArc Is Nothing, "", oPE.sIDArc)
                        FeatBuffer.Value(FeatBuffer.Fields.FindField("IDNode")) = If(oPE.sIDNode Is Nothing, "", oPE.sIDNode)
                        FeatCur2.InsertFeature(FeatBuffer)
                    Next
                End If
                'seccionaments
                For Each oSecc As cSeccionament In lseccionametsNo.FindAll(Function(w As cSeccionament) w.pk > pkini And w.pk < pkfin)
                    Dim oPointSecc As IPoint
                    oPointSecc = New PointClass
                    oPointSecc.X = oSecc.pk + MargenHojas * (iPageXPK - 1) + dMargenHojasPerfilLin
                    oPointSecc.Y = HoritzontalOriginalZ + ((oSecc.oPuntoAplicacion.Z - I1) * dFactor)
                    FeatBuffer = FClass2.CreateFeatureBuffer
                    FeatBuffer.Shape = oPointSecc
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "Seccionamientos"
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("label")) = oSecc.sLabelPerfil
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Tipo")) = oSecc.Tipo
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("Red")) = MyRed
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("x")) = oSecc.oPuntoAplicacion.X
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("y")) = oSecc.oPuntoAplicacion.Y
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("z")) = oSecc.oPuntoAplicacion.Z
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = oSecc.pk
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDNode")) = If(oSecc.IDNode Is Nothing, "", oSecc.IDNode)
                    FeatBuffer.Value(FeatBuffer.Fields.FindField("ID")) = oSecc.ID_PerfilPT
                    FeatCur2.InsertFeature(FeatBuffer)
                Next

                '************************************  Crear Nodos ************************************
                If bPlotNodes Then

                    ' Nodes are written only when requested. They are filtered by branch, network
                    ' and the strict pk window, and only the listed types are kept.
                    For Each oNode As cNodos In oProjecte.lNodes.FindAll(Function(w As cNodos) w.idRamal = Me.RamalID And w.RED = Me.Red And w.pK > pkini And w.pK < pkfin)
                        If oNode.TIPUS = "RES" Or
                           oNode.TIPUS = "NOD" Or
                           oNode.TIPUS = "EB" Or
                           oNode.TIPUS = "VRP" Or
                           oNode.TIPUS = "VSP" Or
                           oNode.TIPUS = "CRC" Or
                           oNode.TIPUS = "LEQ" Or
                           oNode.TIPUS = "VSC" Then

                            Dim tiposFill As New List(Of String)
                            Dim labelsFill As New List(Of String)

                            'Comprueba si tiene un arco de acometida conectado, si es así, lo pone en el perfil
                            For Each oArcFill As cArcos In oNode.lArcsFills
                                ' An E arc is tagged HID and labelled with the AGRUPACIO of the
                                ' parcel whose ID_Arqueta equals the arc's end node, or
                                ' with an empty label when no parcel has it.
                                If oArcFill.TIPUS = "E" Then
                                    tiposFill.Add("HID")
                                    Dim oParcelasPKArbit As cParcelas = oProjecte.lParceles.Find(Function(w As cParcelas) w.ID_Arqueta = oArcFill.NFIN)
                                    If oParcelasPKArbit IsNot Nothing Then
                                        labelsFill.Add(oParcelasPKArbit.AGRUPACIO)
                                    Else
                                        MsgBox("Incoherencia en la base de datos!" & vbCrLf & "Acometida IDArc = " & oArcFill.IDArc & ". Existe nodo HID con IDNode = " & oArcFill.NFIN & " y no existen parcelas con ID_Arqueta similar", MsgBoxStyle.Exclamation, "SIGOPRAM")
                                        labelsFill.Add("")
                                    End If
                                ElseIf oArcFill.TIPUS = "R" And Not oArcFill.iRamalId = oNode.idRamal Then ' RAMAL QUE EMPIEZA o TERMINA en este ramal
                                    tiposFill.Add("DER")
                                    Dim oTabRamal As cTab_Ramals
                                    oTabRamal = lTabRamales.Find(Function(w As cTab_Ramals) w.IDRamal = oArcFill.iRamalId)
                                    If oTabRamal Is Nothing Then
                                        labelsFill.Add("")
                                    Else
                                        labelsFill.Add(oTabRamal.NomRamal)
                                    End If
                                Else
                                    tiposFill.Add(oNode.TIPUS)
                                    labelsFill.Add(oNode.sLabel)
                                End If
                            Next

                            ' tiposFill and labelsFill are filled in step, so iContador pairs each
                            ' type with its label.
                            Dim iContador As Integer = 0
                            For Each ElTipo As String In tiposFill
                                Dim ElLabel As String = labelsFill(iContador)

                                oPoint = New PointClass
                                oPoint.X = oNode.pK + MargenHojas * (iPageXPK - 1) + dMargenHojasPerfilLin
                                Dim Flag As Boolean = True
                                If Flag Then
                                    ' The node's stored Z is used, with the same mapping as the
                                    ' other points, so all symbols of one node are stacked at the
                                    ' same place.
                                    oPoint.Y = HoritzontalOriginalZ + ((oNode.Z - I1) * dFactor)
                                Else
                                    oPoint.Y = HoritzontalOriginalZ + (-15 * dFactor)
                                End If

                                FeatBuffer = FClass2.CreateFeatureBuffer
                                FeatBuffer.Shape = oPoint

                                ' IDArc is filled only when the node has a parent arc. Otherwise
                                ' the field keeps its default.
                                If Not oNode.oArcPare Is Nothing Then
                                    FeatBuffer.Value(FeatBuffer.Fields.FindField("IDArc")) = oNode.oArcPare.IDArc
                                End If

                                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDNode")) = oNode.IDNode
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("IDRamal")) = sIDRamal
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("Ramal")) = NomRamal
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("Layer")) = "Nodos"
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("TIPO")) = ElTipo
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("label")) = If(ElLabel, "")
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("Red")) = MyRed
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("x")) = oNode.X
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("y")) = oNode.Y
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("z")) = oNode.Z
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("pk")) = oNode.pK
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetXPK")) = dMargenHojasPerfilLin
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZ")) = dOffsetY
                                FeatBuffer.Value(FeatBuffer.Fields.FindField("OffSetYZFactor")) = dFactor
                                FeatCur2.InsertFeature(FeatBuffer)
                                iContador = iContador + 1
                            Next
                        End If
                    Next
                End If
                ' The next cut starts where this one ended.
                pkini = pkfin
            Next
            ' Buffered inserts reach the tables only on Flush. The COM cursors are then released
            ' so they do not keep holding the tables.
            FeatCur.Flush()
            If Marshal.IsComObject(FeatCur) Then Marshal.FinalReleaseComObject(FeatCur)
            FeatCur2.Flush()
            If Marshal.IsComObject(FeatCur2) Then Marshal.FinalReleaseComObject(FeatCur2)

            ' PlotGuitarras runs only once both cursors are flushed. An exception earlier jumps to
            ' the Catch and skips it.
            bOK = True
            If bOK Then
                PlotGuitarras()
            End If

        Catch ex As Exception
            ' Any failure is shown with its stack trace, and the method then returns normally to
            ' its caller. Rows already inserted but not yet flushed are not written by this
            ' method.
            MsgBox(ex.Message & ex.StackTrace)
        End Try

    End Sub

End Class
