' Builds the longitudinal profile of one pipe branch and writes it as line and point features.
' GetTuberiaClaveLAv raises the pipe's vertices by the outer diameter to get a crown line, and
' uses GetIntersectionPoint where the slope changes. PlotGuitarras splits the branch at sheet cut
' pks, works out each box's elevation range and hands it to DibujaGuitarra.
' _DibujarPerfilFeatureClass deletes the branch's earlier features, then inserts the terrain,
' depth limit, pipe, axis and grid lines into Perfiles_lin and the valve, drain and special piece
' points into Perfiles_Pt. Option Compare Text makes string comparisons such as TIPUS = "NOD"
' case-insensitive.
Option Compare Text
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.ArcMap
Imports Microsoft.VisualBasic
Partial Public Class cPerfilesL
    ''' <summary>
    ''' Returns the crown line: one lifted point per input vertex, two extra points at each node
    ''' where the diameter changes, and a final point. With no vertices, indexing Count - 1 throws,
    ''' a message box appears and an empty list comes back. With one vertex the loop is skipped and
    ''' the final point keeps its Z, because DextBuff and alfa are still 0.
    ''' </summary>
    Public Function GetTuberiaClaveLAv(lAVTuberiaSel As List(Of cArcosVertices)) As List(Of cArcosVertices)
        Dim lAVClave As New List(Of cArcosVertices)
        Try
            ' Keeps only "NOD" nodes of this branch and network, sorted by pk, so the per-segment
            ' lists filtered from it below stay in pk order.
            Dim lNewNodes = oProjecte.lNodes.FindAll(Function(s) s.idRamal = Me.RamalID And s.RED = Me.Red And s.TIPUS = "NOD").OrderBy(Function(s) s.pK).ToList


            ' These hold values from one segment to the next. DextBuff keeps the last known outer
            ' diameter, so a vertex with IDArc -1 reuses the previous one (0 before any is found).
            Dim DextBuff As Double
            Dim PendAct As Double 'Pendiente actual
            Dim PendAnt As Double 'Pendiente ANTERIOR
            Dim ZBAct As Double 'Z en el origen del tramo actual
            Dim ZBAnt As Double 'Z en el origen del tramo anterior
            Dim oAVBuff As cArcosVertices
            Dim alfa As Double 'Angulo respecto a la vertical de la tangente mínima 
            ' Each pass handles the segment from vertex i to vertex i+1; the last vertex is added
            ' after the loop.
            For i As Integer = 0 To lAVTuberiaSel.Count - 2
                With lAVTuberiaSel(i)
                    'Obtiene el arco de la Tuberia del PE. Si no está, estará el pk=-1. Solo filtramos por ID. No filtramos por Red y Tipo porque PE no los tiene
                    Dim oArco = Me.oProjecte.GetArco(lAVTuberiaSel(i).IDArc)

                    'Obtiene diámetro del arco
                    If .IDArc <> -1 Then
                        Dim oArcoTub = Me.oProjecte.GetArco2(lAVTuberiaSel(i).IDArc)
                        ' TUB_DExt is divided by 1000 before it is added to Z.
                        DextBuff = oArcoTub.TUB_DExt / 1000
                    End If

                    'obtiene pendiente del tramo actual
                    Dim y As Double
                    If i <= lAVTuberiaSel.Count - 2 Then
                        ' Slope is dZ/dpk. For example, Z 100 to 101 over pk 0 to 50 gives 0.02.
                        ' Double division by zero gives Infinity or NaN instead of an exception,
                        ' so the check below can reset it afterwards.
                        PendAct = (lAVTuberiaSel(i + 1).Z - .Z) / (lAVTuberiaSel(i + 1).pkIn - .pkIn)
                    End If
                    'control para evitar error por división entre 0 en pendientes. Caso típico, en Bocas
                    If lAVTuberiaSel(i + 1).pkIn - .pkIn = 0 Then
                        PendAct = 0
                    End If

                    'Creamos nuevo vértice y mantenemos el diámetro exterior del PE (modelo d'execució en projectes)
                    Dim oAV As New cArcosVertices
                    oAV.pkIn = .pkIn
                    oAV.IDArc = .IDArc
                    ' alfa is computed from the current slope and used below as Dext / cos(alfa).
                    ' With alfa 0 the lift equals the diameter, e.g. 0.2, and it grows as
                    ' cos(alfa) falls.
                    alfa = ModVar.g_oGlobalsArcGis.GetAlphaPolar(1, PendAct)
                    oAV.Z = .Z + (DextBuff) / Math.Cos(alfa)
                    Dim C As Double 'Cálculo de c del tramo actual
                    ' C is the intercept of the lifted line Z = PendAct*pk + C. For example, Z
                    ' 100.25 at pk 50 with slope 0.02 gives C 99.25.
                    C = oAV.Z - PendAct * oAV.pkIn

                    'Añadimos el punto en el prebuffer
                    lAVClave.Add(oAV)

                    'CALCULAMOS LOS PUNTOS DE CORTE DE LA RECTA ANTERIOR Y LA RECTA ACTUAL PARA EL PRECONTACTCENTERLINE
                    If i > 0 And PendAct <> PendAnt Then
                        Dim dif As Double = lAVTuberiaSel(i + 1).oArco.TUB_DExt - lAVTuberiaSel(i).oArco.TUB_DExt
                        Dim lNewPoints As List(Of Double) = GetIntersectionPoint(PendAct, C, PendAnt, ZBAnt)
                        oAV.pkIn = lNewPoints(0)
                        oAV.Z = lNewPoints(1)
                    End If
                    ' The current slope and intercept become the previous line for the next
                    ' segment's intersection.
                    PendAnt = PendAct
                    ZBAnt = C

                    ' Nodes accepted by the current vertex's EsNodoEnTramo, kept in pk order so
                    ' the diameter steps come out in order along the segment.
                    Dim lstArcs As List(Of cNodos) = lNewNodes.FindAll(AddressOf .EsNodoEnTramo)
                    Dim lnodesenEsteTramo = lstArcs.OrderBy(Function(s) s.pK).ToList

                    For Each onode As cNodos In lnodesenEsteTramo
                        ' The diameter after the node comes from the child arc in this branch with
                        ' TIPUS "R", or else the parent arc. If neither exists, reading TUB_DExt
                        ' throws and the outer Catch ends the method.
                        Dim oArcDown = onode.lArcsFills.Find(Function(s) s.iRamalId = RamalID And s.TIPUS = "R")
                        If oArcDown Is Nothing Then
                            oArcDown = onode.oArcPare
                        End If
                        ' At a diameter change, two points at the node's pk form a vertical step.
                        ' For example, crown Z 100, old Dext 0.2, new 0.3 and alfa 0 give 100.2
                        ' then 100.3.
                        If oArcDown.TUB_DExt / 1000 <> DextBuff Then
                            Dim ZCoronaNode As Double = InterpolaZporPK(lAVTuberiaSel, onode.pK)
                            Dim z9 = ZCoronaNode + (DextBuff) / Math.Cos(alfa)
                            Dim caso1 As New cArcosVertices
                            caso1.pkIn = onode.pK
                            caso1.Z = z9
                            lAVClave.Add(caso1)
                            Dim caso2 As New cArcosVertices
                            caso2.pkIn = onode.pK
                            z9 = ZCoronaNode + (oArcDown.TUB_DExt / 1000) / Math.Cos(alfa)
                            caso2.Z = z9
                            lAVClave.Add(caso2)
                            ' From here on the new diameter is used. ZBAnt is recomputed through
                            ' the step's upper point so the next intersection starts from the new
                            ' line.
                            DextBuff = oArcDown.TUB_DExt / 1000
                            ZBAnt = caso2.Z - PendAct * caso2.pkIn

                        End If
                    Next
                End With
            Next
            'Añadimos el último punto
            Dim oAVfinal = New cArcosVertices
            oAVfinal.pkIn = lAVTuberiaSel(lAVTuberiaSel.Count - 1).pkIn
            ' The last vertex uses the diameter and alfa of the final segment.
            oAVfinal.Z = lAVTuberiaSel(lAVTuberiaSel.Count - 1).Z + (DextBuff) / Math.Cos(alfa)
            lAVClave.Add(oAVfinal)

            Return lAVClave
        Catch ex As Exception
            ' After the message box, the points built before the failure are returned.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Return lAVClave
        End Try
    End Function
    ''' <summary>
    ''' Intersects y = m1*x + b1 with y = m2*x + b2 and returns [x, y]. For example, m1 0.02, b1
    ''' 99.25, m2 0 and b2 100 give x = 0.75/0.02 = 37.5 and y = 100. Equal slopes give Infinity or
    ''' NaN, not an exception.
    ''' </summary>
    Private Function GetIntersectionPoint(m1 As Double, b1 As Double, m2 As Double, b2 As Double) As List(Of Double)
        ' Line one: y = m1 * x + b1
        ' Line two: y = m2 * x + b2

        Dim x = (b2 - b1) / (m1 - m2)    ' x-coordinate of intersection point
        Dim y = m2 * ((b2 - b1) / (m1 - m2)) + b2     ' y-coordinate of intersection point
        Dim r As New List(Of Double)
        r.Add(x)
        r.Add(y)
        Return r
    End Function

    ''' <summary>
    ''' Draws one data box per range between consecutive pks in lPksCorteHojasYSubHojas. oAI carries
    ''' the current range in pkIn/pkFi and is moved forward after each box.
    ''' </summary>
    Public Sub PlotGuitarras()
        Try
            Dim oAI As New cArcosVertices
            oAI.IDRamal = RamalID

            'LARGO MARGEN
            Dim oRedGeo As String = Red
            Dim NomRed As String = NomRamal
            Dim lAVTubClave As List(Of cArcosVertices) = lMDTVertices
            Dim lAVTubSel As List(Of cArcosVertices) = lTuberiaAV
            Dim deltaPksBuff As Double = deltaPksBox

            'Borramo las cajas del perfil que hubiera
            Dim SQL As String = "Delete * from Perfiles_Lin Where IDRamal=" & oAI.IDRamal & " And Red='" & Replace(oRedGeo, "'", "''") & "' And Layer like '*Box*'"
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL(SQL)

            Dim OffsetY As Double = OffsetYZFactor
            Dim EscalonTotal As Integer = 0
            Dim XAxisPk As Object = 0
            Dim DistEntrePerfiles As Double
            Dim XBasePaquete As Double = OrigenPerfilX
            Dim IntervaloCajas As Double
            Dim PMaxTubClave As Double
            Dim PMinTubClave As Double
            Dim deltaLargoHojas As Double
            PMaxTubClave = ProfTubMax
            PMinTubClave = ProfTubMin
            deltaLargoHojas = lAVTubSel.Max(Function(oPto) oPto.pkIn)
            oAI.pkIn = pkIniramal
            ' EscalonTotal counts sheets started. It begins at 1 and goes up at each sheet limit
            ' below, and this shifts later boxes to the right.
            EscalonTotal = 1
            Dim i As Integer = 0

            For Each PkLimHoja As Integer In lPksCorteHojasYSubHojas
                Dim FirstHojaBox = False
                Dim LastHojaBox = False

                ' This works out to pkFi = PkLimHoja, so each box runs from the previous cut to
                ' this one.
                oAI.pkFi = oAI.pkIn + (PkLimHoja - oAI.pkIn)

                ' Vertices inside the range according to IsTubBoxMDT. If none match, Min throws
                ' and the Catch skips all remaining boxes.
                Dim lAVBox As List(Of cArcosVertices) = lAVTubClave.FindAll(AddressOf oAI.IsTubBoxMDT)
                ' Lowest vertex Z minus the maximum depth sets the bottom of the box's elevation
                ' range.
                Dim ZmaxTub = lAVBox.Min(Function(oPto) oPto.Z) - PMaxTubClave
                Dim ZMaxPiezometro = lAVBox.Max(Function(oPto) oPto.PiezoEst)

                ' Int rounds down, so 87.3 becomes 80, and -0.35 becomes -10.
                Dim PkEscalonBoxInicial As Integer = Int(ZmaxTub / 10) 'Cota minima envuelta de tuberias y reducida a multiplo de 10
                PkEscalonBoxInicial = PkEscalonBoxInicial * 10
                ' One step above the rounded-down top, so 123.4 gives 130, and an exact 120 also
                ' gives 130.
                Dim PkEscalonBoxFinal As Integer = Int(ZMaxPiezometro / 10) + 1  'Cota máxima de bocas de pozo reducida a múltiplo de 10
                PkEscalonBoxFinal = PkEscalonBoxFinal * 10

                ' Box width is the X base plus the elevation span times OffsetY. For example, 80
                ' to 130 gives XBasePaquete + 50*OffsetY.
                DistEntrePerfiles = XBasePaquete + (PkEscalonBoxFinal - PkEscalonBoxInicial) * OffsetY
                If oAI.pkIn = pkIniramal Then
                    FirstHojaBox = True
                End If

                ' A range that starts on a sheet limit begins a new sheet, which adds one more
                ' margin to the offset.
                If lLimHojasPk.Contains(oAI.pkIn) Then
                    EscalonTotal += 1
                    FirstHojaBox = True
                End If
                If lLimHojasPk.Contains(oAI.pkFi) Then
                    LastHojaBox = True
                End If
                Dim Desplazamiento As Double
                ' Offset of the box from the branch start, plus one MargenHojas per extra sheet.
                ' For example, pkIn 500, start 0, margin 50 and EscalonTotal 3 give 600, and
                ' IntervaloCajas gives 100.
                Desplazamiento = (oAI.pkIn + MargenHojas * (EscalonTotal - 1)) - pkIniramal
                IntervaloCajas = MargenHojas * (EscalonTotal - 1) - pkIniramal
                Dim YBasePaquete As Double = -1 * (-XBasePaquete + OffsetY * (PkEscalonBoxInicial))

                ' XAxisPk is the end of the box on the shifted axis: the offset plus the range
                ' length.
                XAxisPk = Desplazamiento + oAI.pkFi - oAI.pkIn

                Dim Q As Double
                DibujaGuitarra(lAVBox, PkEscalonBoxInicial, EscalonTotal, IntervaloCajas, Desplazamiento, XBasePaquete, DistEntrePerfiles, XAxisPk, oAI.pkIn, oAI.pkFi, deltaPksBuff)
                ' The next box starts where this one ended.
                oAI.pkIn = oAI.pkFi
            Next
        Catch ex As Exception
            ' Any failure stops the remaining boxes after this message box.
            MsgBox(ex.Message + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces every profile feature of the branch: it deletes matching rows in Perfiles_lin,
    ''' inserts the lines, then does the same for Perfiles_Pt and the points. Drawing Y is dOrigenZ
    ''' + (Z - MinZAxis)*FactorEjeY, the same mapping the grid and points use.
    ''' </summary>
    Public Sub _DibujarPerfilFeatureClass(aRed As String, aRamlID As Integer, _
                                        lMDTRamalVertices As List(Of cArcosVertices),
                                        lpoligonalAv As List(Of cArcosVertices),
                                        lVentosas As List(Of cVentosas),
                                        lDesagues As List(Of cDesagues),
                                        lPiezasEspeciales As List(Of cPiezasEspeciales),
                                        dOrigenZ As Double,
                                        Optional ProfMin As Double = 0,
                                        Optional ProfMax As Double = 0,
                                        Optional MinZAxis As Double = 0,
                                        Optional FactorEjeY As Double = 1)
        Dim oAI As New cArcosVertices
        oAI.IDRamal = aRamlID
        Dim pFClass As IFeatureClass
        Dim IQF As IQueryFilter = New QueryFilterClass
        IQF.WhereClause = "IDRamal=" & oAI.IDRamal & " and Red='" & Replace(aRed, "'", "''") & "'"
        pFClass = oGAM.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_lin", True)
        ' Non-recycling update cursor; each matching feature is deleted as the loop reaches it.
        Dim pfcursor As IFeatureCursor = pFClass.Update(IQF, False)
        Dim pfeature As IFeature = pfcursor.NextFeature
        Do Until pfeature Is Nothing
            pfcursor.DeleteFeature()
            pfeature = pfcursor.NextFeature
        Loop
        ' Releases the update cursor before an insert cursor is opened on the same class.
        If Runtime.InteropServices.Marshal.IsComObject(pfcursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(pfcursor)
        Dim pFeatBuff As IFeatureBuffer = pFClass.CreateFeatureBuffer()
        ' Buffered insert cursor; rows are written at the Flush further down. The single buffer is
        ' reused, so Shape, IDRamal, Layer and RED are set again before every InsertFeature.
        pfcursor = pFClass.Insert(True)
        pfeature = pFeatBuff

        Dim pPoliLineMDT As IPolyline = GetPolylinePerfilFromPoints(lMDTRamalVertices.FindAll(AddressOf oAI.IsTubMDT), cPerfilesL.AVProperty.Z, , , dOrigenZ, MinZAxis, FactorEjeY)
        pfeature.Shape = pPoliLineMDT
        pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
        pfeature.set_Value(pfeature.Fields.FindField("Layer"), "MDT")
        pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
        pfcursor.InsertFeature(pfeature)
        ' Same construction as the terrain line, but for vertices accepted by IsTubMinMDT, with
        ' -ProfMin passed as the third argument; the next line does the same for ProfMax.
        Dim pPoliLineMDTMin As IPolyline = GetPolylinePerfilFromPoints(lMDTRamalVertices.FindAll(AddressOf oAI.IsTubMinMDT), cPerfilesL.AVProperty.Z, -ProfMin, , dOrigenZ, MinZAxis, FactorEjeY)
        pfeature.Shape = pPoliLineMDTMin
        pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
        pfeature.set_Value(pfeature.Fields.FindField("Layer"), "MDT_Min")
        pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
        pfcursor.InsertFeature(pfeature)
        Dim pPoliLineMDTMax As IPolyline = GetPolylinePerfilFromPoints(lMDTRamalVertices.FindAll(AddressOf oAI.IsTubMaxMDT), cPerfilesL.AVProperty.Z, -ProfMax, , dOrigenZ, MinZAxis, FactorEjeY)
        pfeature.Shape = pPoliLineMDTMax
        pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
        pfeature.set_Value(pfeature.Fields.FindField("Layer"), "MDT_Max")
        pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
        pfcursor.InsertFeature(pfeature)

        'Tuberias
        Dim pPoliLine As IPolyline = GetPolylinePerfilFromPoints(lpoligonalAv.FindAll(AddressOf oAI.IsInRamal), cPerfilesL.AVProperty.Z, , , dOrigenZ, MinZAxis, FactorEjeY)
        pfeature.Shape = pPoliLine
        pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
        pfeature.set_Value(pfeature.Fields.FindField("Layer"), "Pipe")
        pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
        pfcursor.InsertFeature(pfeature)

        Dim AjusteMinZAxis As Integer
        ' Elevation span from MinZAxis to the highest pipe Z, rounded up to the next 100. For
        ' example, max Z 245 and MinZAxis 100 give Int(1.45)+1 = 2, so 200, which sets the top of
        ' the axes at dOrigenZ + 200*FactorEjeY.
        AjusteMinZAxis = Int((lpoligonalAv.Max(Function(s) s.Z) - MinZAxis) / 100) + 1
        AjusteMinZAxis = AjusteMinZAxis * 100
        Dim pointXAxisMax As Double = lpoligonalAv.Max(Function(s) s.pkIn)
        Dim pointZAxisMin As Double = dOrigenZ
        Dim pointZAxisMax As Double = dOrigenZ + AjusteMinZAxis * FactorEjeY
        ' The X axis is horizontal at dOrigenZ, since pointZAxisMin equals it, and runs from pk 0
        ' to the largest pipe pk.
        pfeature.Shape = g_oGlobalsArcGis.CreateLineFrom2Points(0, dOrigenZ, pointXAxisMax, pointZAxisMin)

        pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
        pfeature.set_Value(pfeature.Fields.FindField("Layer"), "XAxis")
        pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
        pfeature.set_Value(pfeature.Fields.FindField("Z"), MinZAxis)
        pfcursor.InsertFeature(pfeature)

        Dim IntervalAxsisZ As Integer = 10
        Dim aux1 = MinZAxis

        ' Horizontal grid lines every 10 elevation units, scaled by FactorEjeY. aux1 follows the
        ' real elevation, so with MinZAxis 100 the lines are 110 to 300, and 200 and 300 go to
        ' HGridMain.
        For Cota As Double = pointZAxisMin + IntervalAxsisZ * FactorEjeY To pointZAxisMax Step IntervalAxsisZ * FactorEjeY
            aux1 = aux1 + IntervalAxsisZ
            pfeature.Shape = g_oGlobalsArcGis.CreateLineFrom2Points(0, Cota, pointXAxisMax, Cota)
            pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
            If aux1 / 100 = Int(aux1 / 100) Then
                pfeature.set_Value(pfeature.Fields.FindField("Layer"), "HGridMain")
            Else
                pfeature.set_Value(pfeature.Fields.FindField("Layer"), "HGrid")
            End If
            pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
            pfeature.set_Value(pfeature.Fields.FindField("Z"), aux1)
            pfcursor.InsertFeature(pfeature)
        Next
        pfeature.Shape = g_oGlobalsArcGis.CreateLineFrom2Points(0, dOrigenZ, 0, pointZAxisMax)
        pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
        pfeature.set_Value(pfeature.Fields.FindField("Layer"), "YAxis")
        pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
        pfeature.set_Value(pfeature.Fields.FindField("pk"), 0)
        pfcursor.InsertFeature(pfeature)
        ' Vertical grid lines every 10 pk from 10 up to the last pipe pk; multiples of 100 go to
        ' VGridMain.
        For i As Double = 10 To pointXAxisMax Step 10
            pfeature.Shape = g_oGlobalsArcGis.CreateLineFrom2Points(i, dOrigenZ, i, pointZAxisMax)
            pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
            If i / 100 = Int(i / 100) Then
                pfeature.set_Value(pfeature.Fields.FindField("Layer"), "VGridMain")
            Else
                pfeature.set_Value(pfeature.Fields.FindField("Layer"), "VGrid")
            End If
            pfeature.set_Value(pfeature.Fields.FindField("RED"), aRed)
            pfeature.set_Value(pfeature.Fields.FindField("pk"), i)
            pfcursor.InsertFeature(pfeature)
        Next
        ' Writes the buffered line inserts before the buffer is released and the point class is
        ' opened.
        pfcursor.Flush()
        If Runtime.InteropServices.Marshal.IsComObject(pFeatBuff) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatBuff)

        'PUNTOS
        IQF = New QueryFilterClass
        IQF.WhereClause = "IDRamal=" & oAI.IDRamal & " and Red='" & Replace(aRed, "'", "''") & "'"
        pFClass = oGAM.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_Pt", True)
        pfcursor = pFClass.Update(IQF, False)
        pfeature = pfcursor.NextFeature

        ' Same delete-then-insert pattern as for the lines, now on Perfiles_Pt for this branch and
        ' network.
        Do Until pfeature Is Nothing
            pfcursor.DeleteFeature()
            pfeature = pfcursor.NextFeature
        Loop
        If Runtime.InteropServices.Marshal.IsComObject(pfcursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(pfcursor)
        pFeatBuff = pFClass.CreateFeatureBuffer()
        pfcursor = pFClass.Insert(True)
        pfeature = DirectCast(pFeatBuff, IFeature)
        'Ventosas
        For Each oVentL As cVentosas In lVentosas
            Dim m1 As Double = oVentL.m1
            Dim m2 As Double = oVentL.m2

            Dim Punto As IPoint = New PointClass()
            Punto.X = oVentL.pK
            ' Maps the valve elevation to drawing Y. For example, Z 150, MinZAxis 100, factor 2
            ' and origin 0 give 100.
            Punto.Y = dOrigenZ + (oVentL.Z - MinZAxis) * FactorEjeY

            ' The label has three lines: the name, then pk and Z each rounded to one decimal.
            Dim label As String = "Ventosa" & vbCrLf & Math.Round(oVentL.pK, 1) & vbCrLf & Math.Round(oVentL.Z, 1)
            ' A negative m1*m2 means the two values have opposite signs and the point goes to
            ' "Ventosas M". A zero or same-sign product goes to "Ventosas I". Apart from Layer,
            ' both branches write the same fields.
            If m1 * m2 < 0 Then
                pfeature.Shape = Punto
                pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
                pfeature.set_Value(pfeature.Fields.FindField("Layer"), "Ventosas M")
                pfeature.set_Value(pfeature.Fields.FindField("label"), label)
                pfeature.set_Value(pfeature.Fields.FindField("Red"), aRed)
                pfeature.set_Value(pfeature.Fields.FindField("x"), oVentL.X)
                pfeature.set_Value(pfeature.Fields.FindField("y"), oVentL.Y)
                pfeature.set_Value(pfeature.Fields.FindField("z"), oVentL.Z)
                pfeature.set_Value(pfeature.Fields.FindField("pk"), oVentL.pK)
                pfcursor.InsertFeature(pfeature)
            Else

                pfeature.Shape = Punto
                pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
                pfeature.set_Value(pfeature.Fields.FindField("Layer"), "Ventosas I")
                pfeature.set_Value(pfeature.Fields.FindField("label"), label)
                pfeature.set_Value(pfeature.Fields.FindField("Red"), aRed)
                pfeature.set_Value(pfeature.Fields.FindField("x"), oVentL.X)
                pfeature.set_Value(pfeature.Fields.FindField("y"), oVentL.Y)
                pfeature.set_Value(pfeature.Fields.FindField("z"), oVentL.Z)
                pfeature.set_Value(pfeature.Fields.FindField("pk"), oVentL.pK)
                pfcursor.InsertFeature(pfeature)
            End If
        Next

        'Desagues
        For Each oDesg As cDesagues In lDesagues
            Dim Punto As IPoint = New PointClass()
            Punto.X = oDesg.pK
            Punto.Y = dOrigenZ + (oDesg.Z - MinZAxis) * FactorEjeY

            Dim label As String = "Desague" & vbCrLf & Math.Round(oDesg.pK, 1) & vbCrLf & Math.Round(oDesg.Z, 1)
            pfeature.Shape = Punto
            pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
            pfeature.set_Value(pfeature.Fields.FindField("Layer"), "Desagues")
            pfeature.set_Value(pfeature.Fields.FindField("label"), label)
            pfeature.set_Value(pfeature.Fields.FindField("Red"), aRed)
            pfeature.set_Value(pfeature.Fields.FindField("x"), oDesg.X)
            pfeature.set_Value(pfeature.Fields.FindField("y"), oDesg.Y)
            pfeature.set_Value(pfeature.Fields.FindField("z"), oDesg.Z)
            pfeature.set_Value(pfeature.Fields.FindField("pk"), oDesg.pK)
            pfcursor.InsertFeature(pfeature)
        Next

        'Piezas Especiales
        For Each oPiezaP As cPiezasEspeciales In lPiezasEspeciales

            Dim Punto As IPoint = New PointClass()
            Punto.X = oPiezaP.Pk

            ' The Y position and x/y/z fields come from oPuntoAplicacion, while X uses the piece's
            ' own Pk.
            Punto.Y = dOrigenZ + (oPiezaP.oPuntoAplicacion.Z - MinZAxis) * FactorEjeY

            pfeature.Shape = Punto
            pfeature.set_Value(pfeature.Fields.FindField("IDRamal"), oAI.IDRamal)
            pfeature.set_Value(pfeature.Fields.FindField("Layer"), "PE")
            pfeature.set_Value(pfeature.Fields.FindField("label"), oPiezaP.sLabelPerfil)
            pfeature.set_Value(pfeature.Fields.FindField("Red"), aRed)
            pfeature.set_Value(pfeature.Fields.FindField("x"), oPiezaP.oPuntoAplicacion.X)
            pfeature.set_Value(pfeature.Fields.FindField("y"), oPiezaP.oPuntoAplicacion.Y)
            pfeature.set_Value(pfeature.Fields.FindField("z"), oPiezaP.oPuntoAplicacion.Z)
            pfeature.set_Value(pfeature.Fields.FindField("pk"), oPiezaP.Pk)
            pfcursor.InsertFeature(pfeature)
        Next
        ' Writes the buffered point inserts.
        pfcursor.Flush()
        If Runtime.InteropServices.Marshal.IsComObject(pFeatBuff) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatBuff)

    End Sub

    ''' <summary>
    ''' Closes two polylines into one ring: the upper points except its last, then the lower points
    ''' in reverse, then the upper first point again. For example, upper A,B,C and lower D,E,F give
    ''' A,B,F,E,D,A. The upper line needs at least one point because index 0 is read.
    ''' </summary>
    Function _CreateTerrainPoligon(pPolylineZUp As IPolyline, pPolylineZDown As IPolyline) As Polygon
        Dim pPolygon As Polygon = New PolygonClass
        Dim pPointColl As IPointCollection
        pPointColl = pPolylineZUp
        Dim pFirstPoint As IPoint = New PointClass
        pPointColl.QueryPoint(0, pFirstPoint)
        For i As Integer = 0 To pPointColl.PointCount - 2
            Dim pPoint As IPoint = New PointClass
            pPointColl.QueryPoint(i, pPoint)
            CType(pPolygon, IPointCollection).AddPoint(pPoint)
        Next
        pPointColl = pPolylineZDown
        For i As Integer = pPointColl.PointCount - 1 To 0 Step -1
            Dim pPoint As IPoint = New PointClass
            pPointColl.QueryPoint(i, pPoint)
            CType(pPolygon, IPointCollection).AddPoint(pPoint)
        Next
        CType(pPolygon, IPointCollection).AddPoint(pFirstPoint)
        Return pPolygon
    End Function

End Class
