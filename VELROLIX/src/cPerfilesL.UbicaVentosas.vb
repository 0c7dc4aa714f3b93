Option Compare Text

Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Drawing
Partial Public Class cPerfilesL

    Public Sub New(ByVal oProjecte As cProjecte)
        MargenHojas = 300
        OrigenPerfilX = 0
        OrigenPerfilY = 0
        BoxTuberiasH = 25
        BoxCaualesH = 25
        BoxPendientesH = 25
        BoxTerrenoH = 50
        BoxBaseRasaH = 50
        BoxEscavacionH = 50
        BoxRecobrimentoH = 50
        lAcuerdos = New List(Of cAcuerdos)
        dMaxPK = 0
        IsEmpty = True
        lPksCorteHojasYSubHojas = New List(Of Integer)
        lLimHojasPk = New List(Of Integer)
        lLimSubHojasPK = New List(Of Integer)

        Me.oProjecte = oProjecte

        Dim oTabConfig As New cTab_PerfilesConfig(g_oGlobals.sGeoPath)
        Dim lConfig As List(Of cTab_PerfilesConfig) = oTabConfig.GetListOfElements()
        ' Only the first configuration for this project is used. With none, this constructor
        ' leaves oMDT unchanged.
        Dim oConfig As cTab_PerfilesConfig = lConfig.Find(Function(w) w.Red = oProjecte.sRED)
        If oConfig IsNot Nothing Then
            Select Case oConfig.sMDT
                ' A Nothing sMDT also equals "" in VB string comparison, so it selects the global
                ' MDT too.
                Case ""
                    oMDT = g_oGlobalsArcGis.oMDT
                Case Else
                    Try
                        oMDT = g_oGlobalsArcGis.GetRasterDataset(oConfig.sMDT).CreateDefaultRaster()
                    Catch ex As Exception
                        ' Any failure to open or read the named raster falls back to the global
                        ' MDT.
                        oMDT = g_oGlobalsArcGis.oMDT
                    End Try
            End Select
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return "(" & RamalID & ")  " & NomRamal
    End Function

    ''' <summary>
    ''' The vertex lists are filtered to aRamlID, but every valve and drain passed in is drawn.
    ''' lpoligonalAv must hold at least one vertex to set the axis and grid extents.
    ''' </summary>
    Public Sub _DibujarPerfilGraphicsMap(ByVal aRamlID As Integer, _
                                        ByVal lMDTRamalVertices As List(Of cArcosVertices), _
                                        ByVal lpoligonalAv As List(Of cArcosVertices), _
                                        ByVal lVentosas As List(Of cVentosas), _
                                        ByVal lDesagues As List(Of cDesagues), _
                                        ByVal dOrigenZ As Double, _
                                        Optional ByVal ProfMin As Double = 0, _
                                        Optional ByVal ProfMax As Double = 0, _
                                        Optional ByVal MinZAxis As Double = 0, _
                                        Optional ByVal FactorEjeY As Double = 1)

        Dim nDiametroBolas As Double = 6

        Dim oRedPerfilPoly As IPolyline
        Dim oTerrenoPerfilPoly As IPolyline
        Dim oMinProfPerfilPoly As IPolyline
        Dim oMaxProfPerfilPoly As IPolyline

        oTerrenoPerfilPoly = GetPolylinePerfilFromPoints(lMDTRamalVertices.FindAll(Function(w) w.iRamal = aRamlID), cPerfilesL.AVProperty.Z, 0, 0, dOrigenZ, MinZAxis, FactorEjeY, False)
        ' Uses the same terrain vertices as the line above, with -ProfMin in place of 0 as the
        ' third argument. The default depth of 0 gives exactly the terrain line's arguments.
        oMinProfPerfilPoly = GetPolylinePerfilFromPoints(lMDTRamalVertices.FindAll(Function(w) w.iRamal = aRamlID), cPerfilesL.AVProperty.Z, -ProfMin, 0, dOrigenZ, MinZAxis, FactorEjeY, False)
        oMaxProfPerfilPoly = GetPolylinePerfilFromPoints(lMDTRamalVertices.FindAll(Function(w) w.iRamal = aRamlID), cPerfilesL.AVProperty.Z, -ProfMax, 0, dOrigenZ, MinZAxis, FactorEjeY, False)

        oRedPerfilPoly = GetPolylinePerfilFromPoints(lpoligonalAv.FindAll(Function(w) w.iRamal = aRamlID), cPerfilesL.AVProperty.Z, 0, 0, dOrigenZ, MinZAxis, FactorEjeY, False)


        '****************************************************************************************************
        '*Pintamos elementos del perfil

        Dim nAlturaPunteroMax As Integer = Int((lpoligonalAv.Max(Function(w) w.Z) - MinZAxis) / 100) + 1
        ' Rounds the highest pipe Z above MinZAxis up to the next whole 100, always at least one
        ' step above. Example: max Z 437 and MinZAxis 300 give Int(1.37) + 1 = 2, so 200; a
        ' difference of exactly 100 also gives 200. An empty lpoligonalAv makes Max throw.
        nAlturaPunteroMax = nAlturaPunteroMax * 100
        Dim dPerfilOrigenY As Double = dOrigenZ
        Dim dPerfilFinY As Double = dOrigenZ + (nAlturaPunteroMax * FactorEjeY)
        'Eje X
        oGAM.Draw2PointsLine(0, dOrigenZ, lpoligonalAv.Max(Function(w) w.pkIn), dOrigenZ, Color.Black, 1)
        'eje Y
        For i = dOrigenZ + 10 To dPerfilFinY Step (10 * FactorEjeY)
            ' Draws grid lines every 10 Z units, scaled by FactorEjeY, from 10 above the X axis up
            ' to dPerfilFinY. FactorEjeY must be non-zero, or the Step never advances.
            oGAM.Draw2PointsLine(0, i, lpoligonalAv.Max(Function(w) w.pkIn), i, Color.LightGray, 1)
        Next
        oGAM.Draw2PointsLine(0, dOrigenZ, 0, dPerfilFinY, Color.Black, 1)
        '****************************************************************************************************

        'Pintamos el nombre del ramal
        Dim punto As IPoint = New PointClass
        ' The branch label sits 300 units left of the Y axis and is centred vertically on the
        ' drawn axis.
        punto.X = -300
        punto.Y = (dPerfilOrigenY + dPerfilFinY) / 2
        AddTextToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, punto, 12, Color.Black, Color.White, "RAMAL Nº" & aRamlID)


        oGAM.AddLineGraphicToMap(oRedPerfilPoly, Color.RoyalBlue, 1, 0, 0, "")
        oGAM.AddLineGraphicToMap(oTerrenoPerfilPoly, Color.Black, 1, 0, 0, "")
        oGAM.AddLineGraphicToMap(oMinProfPerfilPoly, Color.Gray, 1, 0, 0, "")
        oGAM.AddLineGraphicToMap(oMaxProfPerfilPoly, Color.Gray, 1, 0, 0, "")


        Dim pVentosaPoint As IPoint
        Dim sTextVentosa As String
        For Each Ventosa As cVentosas In lVentosas
            Dim m1 As Double = Ventosa.m1
            Dim m2 As Double = Ventosa.m2

            pVentosaPoint = New PointClass()
            pVentosaPoint.X = Ventosa.pK
            ' Maps elevation to plot Y as origin + (Z - MinZAxis) * FactorEjeY. Example: Z 350,
            ' MinZAxis 300 and FactorEjeY 2 put the point 100 above dOrigenZ.
            pVentosaPoint.Y = dPerfilOrigenY + ((Ventosa.Z - MinZAxis) * FactorEjeY)

            sTextVentosa = "Ventosa" & vbNewLine & Math.Round(Ventosa.pK, 1) & vbNewLine & Math.Round(Ventosa.Z, 1)
            AddTextToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pVentosaPoint, 8, Color.Black, Color.White, sTextVentosa)

            ' Opposite slopes on each side mark a crest, drawn dark green. A valve from a slope
            ' change within one direction is drawn light green.
            If m1 * m2 < 0 Then
                '*Punto mínimo,Ventosa
                AddPointGraphicToMap(pVentosaPoint, Color.Green, nDiametroBolas, 0, 0, "")
            Else
                '*Punto cambio pendiente, Ventosa
                AddPointGraphicToMap(pVentosaPoint, Color.LightGreen, nDiametroBolas, 0, 0, "")
            End If

        Next

        For Each Desague As cDesagues In lDesagues
            Dim pDesaguePoint As IPoint = New PointClass()
            pDesaguePoint.X = Desague.pK
            pDesaguePoint.Y = dPerfilOrigenY + ((Desague.Z - MinZAxis) * FactorEjeY)

            AddPointGraphicToMap(pDesaguePoint, Color.Red, nDiametroBolas, 0, 0, "")

            Dim sTextPunto As String = "Desague" & vbNewLine & Math.Round(Desague.pK, 1) & vbNewLine & Math.Round(Desague.Z, 1)
            AddTextToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pDesaguePoint, 8, Color.Black, Color.White, sTextPunto)

        Next


    End Sub


    ''' <summary>
    ''' Results are only appended to the ByRef lists and the return value is always Nothing. StartID
    ''' is ByVal here, so the caller does not see the advanced counter, unlike in
    ''' UbicaDesaguesVentosas2.
    ''' </summary>
    Public Function UbicaDesaguesVentosas(ByVal lPoligonalAV As List(Of cArcosVertices), ByVal toleranciaAngularVentosa As Double, ByVal StartID As Long, ByRef LVentosas As List(Of cVentosas), ByRef lDesagues As List(Of cDesagues))
        '/******************************************************************************************************************
        'NOTA: Al no estar normalizada la poligonal, DISTORSIONA la distribución de puntos a lo largo de las curvas!!!
        '/******************************************************************************************************************


        'construye una lista de pendientes  x;y inicio-final de cada segmento
        Dim lpendientes As New List(Of Double)
        For vertice As Integer = 1 To lPoligonalAV.Count - 1

            Dim oPri As cArcosVertices = lPoligonalAV(vertice - 1)
            Dim oSeg As cArcosVertices = lPoligonalAV(vertice)

            Dim pendienteInicial As Double

            'lo correcto tendria que ser con los pk de los vertices sin considerar el origen ni la normalizacion
            pendienteInicial = (oSeg.Z - oPri.Z) / (oSeg.pkIn - oPri.pkIn) 'es la de cArcoSegmento, que contiene lista de arcosvertices

            ' Two vertices with the same pkIn give an infinite slope (Atan gives ±90°), or NaN
            ' when Z is also equal. NaN fails every comparison below, so neither neighbouring
            ' vertex gets a point.
            lpendientes.Add(pendienteInicial)

        Next

        'compara las inclinaciones X,Y inicio.final de cada segmento, si se produce un cambio sigano con sus vertices

        '/***************************
        '/* comprobacion angular en verticeY
        '/* atan = arcTangente(pendiente) = Inclinacion angular  (m - º)
        '/********************************
        Dim pVertice As cArcosVertices
        For pendiente As Integer = 1 To lpendientes.Count - 1

            Dim anguloVertice, anguloVertice2 As Double

            ' Slopes pendiente-1 and pendiente belong to the two segments that meet at vertex
            ' pendiente. A flat segment makes the angle product zero, so this version places
            ' nothing at either end of it.
            Dim m1 As Double = lpendientes(pendiente - 1)
            Dim m2 As Double = lpendientes(pendiente)
            ' Atan keeps the sign and stays within -90..90 degrees, so the sign of the angle
            ' product equals the sign of the slope product.
            anguloVertice = Math.Atan(m1) * 180 / Math.PI 'primer segmento
            anguloVertice2 = Math.Atan(m2) * 180 / Math.PI 'segundo segmento
            Dim nPk As Double = lPoligonalAV(pendiente).pkIn
            Dim nPkY As Double = lPoligonalAV(pendiente).Y
            Dim nPkX As Double = lPoligonalAV(pendiente).X
            Dim nY As Double = lPoligonalAV(pendiente).Z

            pVertice = New cArcosVertices
            pVertice.X = nPkX
            pVertice.Y = nY
            '*traza vertice crítico para ventosa o desagüe
            If anguloVertice * anguloVertice2 < 0 Then
                '*hay cambio de pendiente
                '*comprobamos que ángulos son positivos o negativos
                If anguloVertice > 0 Then
                    '**************************************************************************
                    '*hay cambio de pendiente
                    '*primer ángulo positivo y segundo negativo
                    '**************************************************************************
                    '*ventosa en el relativo Max de la cota
                    Dim vVentosa As New cVentosas(lPoligonalAV(pendiente).iRamal.ToString, nPk, nPkX, nPkY, nY, lPoligonalAV(pendiente).IDArc)
                    ' Valves and drains take IDs from the same counter, so IDs are unique across
                    ' both lists within one call.
                    vVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                    StartID += 1
                    LVentosas.Add(vVentosa)
                Else
                    '**********************************************************************
                    '*hay cambio de pendiente
                    '*primer ángulo negativo y segundo positivo
                    '**********************************************************************
                    '* desague en el relativo Min de la cota
                    Dim vDesague As New cDesagues
                    vDesague.IDRamal = lPoligonalAV(pendiente).iRamal
                    vDesague.pK = lPoligonalAV(pendiente).pkIn
                    vDesague.X = lPoligonalAV(pendiente).X
                    vDesague.Y = lPoligonalAV(pendiente).Y
                    vDesague.Z = lPoligonalAV(pendiente).Z
                    vDesague.ID_PerfilPT = StartID 'Data.DbType.Int64
                    StartID += 1
                    lDesagues.Add(vDesague)
                End If
                '*******************************************************
                '*no hay cambio de pendiente
                '*********************************************************
            ElseIf anguloVertice * anguloVertice2 > 0 Then
                '*comprobamos que ángulos son positivos o negativos
                If anguloVertice > 0 Then
                    '*********************************************************
                    '*pte positiva en ambos casos
                    '*Evaluamos el cambio de pendiente
                    '*********************************************************
                    If anguloVertice > anguloVertice2 And Math.Abs(anguloVertice - anguloVertice2) > toleranciaAngularVentosa Then
                        ' Both rising: a valve goes only where the profile flattens by more than
                        ' the tolerance, in degrees. Example: 10° then 4° with tolerance 5 gives 6
                        ' > 5, so a valve; 4° then 10° never gives one.
                        Dim vVentosa As New cVentosas(lPoligonalAV(pendiente).iRamal.ToString, nPk, nPkX, nPkY, nY, lPoligonalAV(pendiente).IDArc)
                        vVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                        StartID += 1
                        LVentosas.Add(vVentosa)
                    End If
                Else
                    '*************************************************************
                    '*pte negativa en ambos casos
                    '*Evaluamos el cambio de pendiente 
                    '*********************************************************************
                    If anguloVertice2 < anguloVertice And Math.Abs(anguloVertice - anguloVertice2) > toleranciaAngularVentosa Then
                        ' Both falling: a valve goes only where the descent steepens, e.g. -3°
                        ' then -10°. As in the rising case, only downward bends count, and upward
                        ' bends within one slope direction place nothing.
                        Dim vVentosa As New cVentosas(lPoligonalAV(pendiente).iRamal.ToString, nPk, nPkX, nPkY, nY, lPoligonalAV(pendiente).IDArc)
                        vVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                        StartID += 1
                        LVentosas.Add(vVentosa)
                    End If
                End If
            End If

        Next

    End Function

    ''' <summary>
    ''' Works on the fields lTuberiaAV and oBaseTuberiaPolylineNormalizada and assumes segment i of
    ''' the polyline runs between vertices i and i+1. The polyline therefore needs at least
    ''' lTuberiaAV.Count - 1 segments. StartID is ByRef so numbering continues across calls, and
    ''' output is only appended to the lists.
    ''' </summary>
    Public Function UbicaDesaguesVentosas2(ByRef StartID As Long, ByRef LVentosas As List(Of cVentosas), ByRef lDesagues As List(Of cDesagues))
        '/******************************************************************************************************************
        'NOTA: Al estar normalizada la poligonal, NO distorsiona la distribución de puntos a lo largo de las curvas!!!
        '/******************************************************************************************************************

        'construye una lista de pendientes  x;y inicio-final de cada segmento
        Dim lpendientes As New List(Of Double)
        For vertice As Integer = 1 To lTuberiaAV.Count - 1

            Dim oPri As cArcosVertices = lTuberiaAV(vertice - 1)
            Dim oSeg As cArcosVertices = lTuberiaAV(vertice)

            Dim pendienteInicial As Double

            'lo correcto tendria que ser con los pk de los vertices sin considerar el origen ni la normalizacion
            pendienteInicial = (oSeg.Z - oPri.Z) / (oSeg.pkIn - oPri.pkIn) 'es la de cArcoSegmento, que contiene lista de arcosvertices

            lpendientes.Add(pendienteInicial)

        Next

        'compara las inclinaciones X,Y inicio.final de cada segmento, si se produce un cambio sigano con sus vertices

        '/***************************
        '/* comprobacion angular en verticeY
        '/* atan = arcTangente(pendiente) = Inclinacion angular  (m - º)
        '/********************************
        Dim pVentosa As cVentosas
        '******************************************************
        '* Lógica nueva v2 (colocación ventosas y desagües
        '* basada en la mínima distancia aceptable entre ventosas
        '*******************************************************
        For p As Integer = 1 To lpendientes.Count - 1

            'con objeto d etestar para arco Tipo1 (recta) o Tipo2 (Circular), sin variar la geometria 
            'de oBaseTuberiaPolylineNormalizada, controlamos la recta con 'lpendientes'
            Dim pSegment1 As ISegment
            Dim pSegment2 As ISegment
            With CType(oBaseTuberiaPolylineNormalizada, ISegmentCollection)
                pSegment1 = CType(.Segment(p - 1), ISegment)
                pSegment2 = CType(.Segment(p), ISegment)
                ' Both segments straight: the same sign tests as UbicaDesaguesVentosas, but with
                ' dAngVentosas as the tolerance and an extra case for a flat segment.
                If pSegment1.GeometryType = esriGeometryType.esriGeometryLine And _
                                        pSegment2.GeometryType = esriGeometryType.esriGeometryLine Then
                    Dim anguloVertice, anguloVertice2 As Double
                    Dim m1 As Double = lpendientes(p - 1)
                    Dim m2 As Double = lpendientes(p)
                    anguloVertice = Math.Atan(m1) * 180 / Math.PI
                    anguloVertice2 = Math.Atan(m2) * 180 / Math.PI
                    Dim nPk As Double = lTuberiaAV(p).pkIn
                    Dim nPkY As Double = lTuberiaAV(p).Y
                    Dim nPkX As Double = lTuberiaAV(p).X
                    Dim nY As Double = lTuberiaAV(p).Z

                    If anguloVertice * anguloVertice2 < 0 Then
                        '*hay cambio de pendiente
                        '*comprobamos que ángulos son positivos o negativos
                        If anguloVertice > 0 Then
                            '*************************************
                            '************************************* 
                            '*************************************
                            '*primer ángulo positivo y segundo negativo
                            'ventosa en el relativo Max de la cota
                            pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, nPk, nPkX, nPkY, nY, lTuberiaAV(p).IDArc)
                            pVentosa.oAV = lTuberiaAV(p)
                            pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                            StartID += 1
                            LVentosas.Add(pVentosa)
                        Else
                            '**********************************************************************
                            '*hay cambio de pendiente
                            '*primer ángulo negativo y segundo positivo
                            '**********************************************************************
                            'desague en el relativo Min de la cota
                            Dim vDesague As New cDesagues
                            vDesague.IDRamal = lTuberiaAV(p).iRamal
                            vDesague.pK = lTuberiaAV(p).pkIn
                            vDesague.X = lTuberiaAV(p).X
                            vDesague.Y = lTuberiaAV(p).Y
                            vDesague.Z = lTuberiaAV(p).Z
                            vDesague.oAV = lTuberiaAV(p)
                            vDesague.ID_PerfilPT = StartID  ' DataType Int64;
                            vDesague.IDArc = lTuberiaAV(p).IDArc
                            StartID += 1
                            lDesagues.Add(vDesague)
                        End If
                        '*******************************************************
                    ElseIf anguloVertice * anguloVertice2 > 0 Then

                        '*no hay cambio de pendiente
                        '*comprobamos que ángulos son positivos o negativos
                        If anguloVertice >= 0 Then
                            '****************************
                            '****************************
                            '* ángulos positivos
                            '****************************
                            '*primer ángulo positivo y segundo positivo
                            '****************************
                            If anguloVertice > anguloVertice2 And Math.Abs(anguloVertice - anguloVertice2) > dAngVentosas Then
                                '*pte positiva en ambos casos
                                '*Evaluamos el cambio de pendiente 
                                '* - Hay cambio de pendiente
                                '* - Segundo ángulo menor que Primero
                                pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, nPk, nPkX, nPkY, nY, lTuberiaAV(p).IDArc)
                                pVentosa.oAV = lTuberiaAV(p)
                                pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                                StartID += 1
                                LVentosas.Add(pVentosa)
                            End If
                        Else
                            '*************************************
                            '* ángulos negativos
                            '*************************************
                            '*primer ángulo negativo y segundo negativo
                            '*************************************
                            If anguloVertice2 < anguloVertice And Math.Abs(anguloVertice - anguloVertice2) > dAngVentosas Then
                                '*pte negativa en ambos casos
                                '*evaluamos el cambio de pendiente
                                '* -un segundo ángulo menor que primero  (inv. negativa),
                                pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, nPk, nPkX, nPkY, nY, lTuberiaAV(p).IDArc)
                                pVentosa.oAV = lTuberiaAV(p)
                                pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                                StartID += 1
                                LVentosas.Add(pVentosa)
                            End If
                        End If

                    ElseIf anguloVertice * anguloVertice2 = 0 Then
                        ' One slope is exactly zero. Rising-to-flat places a valve with no
                        ' tolerance check and flat-to-falling needs the tolerance. Falling-to-flat
                        ' and flat-to-flat place nothing.
                        If anguloVertice > 0 Then
                            '*************************************
                            '*primer ángulo positivo y segundo negativo
                            '*************************************
                            If anguloVertice > anguloVertice2 Then
                                'ventosa en el relativo Max de la cota
                                pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, nPk, nPkX, nPkY, nY, lTuberiaAV(p).IDArc)
                                pVentosa.oAV = lTuberiaAV(p)
                                pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                                StartID += 1
                                LVentosas.Add(pVentosa)
                            End If
                        Else
                            '**********************************************************************
                            '*hay cambio de pendiente
                            '*primer ángulo negativo y segundo positivo
                            '**********************************************************************
                            If anguloVertice2 < anguloVertice And Math.Abs(anguloVertice - anguloVertice2) > dAngVentosas Then
                                pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, nPk, nPkX, nPkY, nY, lTuberiaAV(p).IDArc)
                                pVentosa.oAV = lTuberiaAV(p)
                                pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                                StartID += 1
                                LVentosas.Add(pVentosa)
                            End If
                        End If
                    End If
                Else
                    ' Only a curved second segment is handled here, and the bend is judged between
                    ' the segment before the arc and the one after it.
                    If Not pSegment2.GeometryType = esriGeometryType.esriGeometryLine Then
                        Dim anguloVertice, anguloVertice2 As Double
                        Dim m1 As Double = lpendientes(p - 1)
                        ' The arc's own chord slope is skipped: the slope before the arc is
                        ' compared with the slope of the segment after it. An arc as the last
                        ' segment is compared with its own chord slope instead.
                        Dim m2 As Double = If(p + 1 < lpendientes.Count, lpendientes(p + 1), lpendientes(p))
                        anguloVertice = Math.Atan(m1) * 180 / Math.PI
                        anguloVertice2 = Math.Atan(m2) * 180 / Math.PI

                        Dim pkV, pkVX, pkVY, pkVZ As Double
                        Dim pCircular As ICircularArc = pSegment2
                        ' The arc apex is used only when its centre X lies strictly between the
                        ' pkIn of vertices p and p+1. Otherwise vertex p stands in.
                        If pCircular.CenterPoint.X > lTuberiaAV(p).pkIn And pCircular.CenterPoint.X < lTuberiaAV(p + 1).pkIn Then
                            '*no lo hacemos como en la anterior,
                            '*buscamos mediante el método de normalización la poisición del punto plot que corresponde
                            Dim nPerfilY As Double
                            ' Falling then rising takes the lowest point of the circle; any other
                            ' combination takes the highest.
                            If anguloVertice * anguloVertice2 < 0 And anguloVertice < 0 Then
                                nPerfilY = pCircular.CenterPoint.Y - pCircular.Radius
                            Else
                                nPerfilY = pCircular.CenterPoint.Y + pCircular.Radius
                            End If
                            ' Inverts plot Y = Z * OffsetYZFactor + OffSetYZ. Example: with
                            ' OffSetYZ 1000 and OffsetYZFactor 2, a plot Y of 1700 gives Z 350.
                            pkVZ = (nPerfilY - OffSetYZ) / OffsetYZFactor

                            ' The apex's horizontal distance from vertex p, in plot units, is
                            ' added straight to pkIn, so plot X and pk share a 1:1 scale. Example:
                            ' centre X 520 and XPerfilPlot 500 put the valve 20 past vertex p.
                            Dim nOffPerfilX As Double = pCircular.CenterPoint.X - lTuberiaAV(p).XPerfilPlot

                            pkV = lTuberiaAV(p).pkIn + nOffPerfilX
                            pkVX = GetMapPointFromPerfilPK(lTuberiaAV, pkV).X
                            pkVY = GetMapPointFromPerfilPK(lTuberiaAV, pkV).Y

                        Else
                            'Utilizamos los pkIn, Z, etc..(coinciden con el punto tangente a la recta porque es del trozo lineal)
                            pkV = lTuberiaAV(p).pkIn
                            pkVX = lTuberiaAV(p).X
                            pkVY = lTuberiaAV(p).Y
                            pkVZ = lTuberiaAV(p).Z
                        End If
                        If anguloVertice * anguloVertice2 < 0 Then
                            '*hay cambio de pendiente
                            '*comprobamos que ángulos son positivos o negativos
                            If anguloVertice > 0 Then
                                '*hay cambio de pendiente
                                '*primer ángulo positivo y segundo negativo
                                'ventosa en el relativo Max de la cota
                                pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, pkV, pkVX, pkVY, pkVZ, lTuberiaAV(p).IDArc)
                                ' oAV is vertex p even when the valve sits at the arc apex.
                                pVentosa.oAV = lTuberiaAV(p)
                                pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                                StartID += 1
                                LVentosas.Add(pVentosa)
                            Else
                                '**********************************************************************
                                '*hay cambio de pendiente
                                '*primer ángulo negativo y segundo positivo
                                '**********************************************************************
                                'desague en el relativo Min de la cota
                                Dim vDesague As New cDesagues
                                ' A drain at an arc takes pk, X, Y and Z from vertex p, not from
                                ' the arc's lowest point.
                                vDesague.IDRamal = lTuberiaAV(p).iRamal
                                vDesague.pK = lTuberiaAV(p).pkIn
                                vDesague.X = lTuberiaAV(p).X
                                vDesague.Y = lTuberiaAV(p).Y
                                vDesague.Z = lTuberiaAV(p).Z
                                vDesague.ID_PerfilPT = StartID ' DataType Int64;
                                vDesague.IDArc = lTuberiaAV(p).IDArc
                                StartID += 1
                                lDesagues.Add(vDesague)
                            End If
                        ElseIf anguloVertice * anguloVertice2 >= 0 Then
                            ' A zero product also reaches this branch. Unlike the straight-line
                            ' case, rising-to-flat must therefore exceed dAngVentosas, and
                            ' flat-to-falling is judged by the falling test.
                            If anguloVertice > 0 Then
                                '****************************
                                '****************************
                                '* ángulos positivos
                                '****************************
                                '*primer ángulo positivo y segundo positivo
                                '****************************
                                If anguloVertice > anguloVertice2 And Math.Abs(anguloVertice - anguloVertice2) > dAngVentosas Then
                                    '*pte positiva en ambos casos
                                    '*Evaluamos el cambio de pendiente 
                                    '* - Hay cambio de pendiente
                                    '* - Segundo ángulo menor que Primero
                                    pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, pkV, pkVX, pkVY, pkVZ, lTuberiaAV(p).IDArc)
                                    pVentosa.oAV = lTuberiaAV(p)
                                    pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                                    StartID += 1
                                    LVentosas.Add(pVentosa)
                                End If
                            Else
                                '*************************************
                                '* ángulos negativos
                                '*************************************
                                '*primer ángulo negativo y segundo negativo
                                '*************************************
                                If anguloVertice2 < anguloVertice And Math.Abs(anguloVertice - anguloVertice2) > dAngVentosas Then
                                    '*pte negativa en ambos casos
                                    '*evaluamos el cambio de pendiente
                                    '* -un segundo ángulo menor que primero  (inv. negativa),
                                    pVentosa = New cVentosas(lTuberiaAV(p).iRamal.ToString, pkV, pkVX, pkVY, pkVZ, lTuberiaAV(p).IDArc)
                                    pVentosa.oAV = lTuberiaAV(p)
                                    pVentosa.ID_PerfilPT = StartID ' Data.DbType.Int64
                                    StartID += 1
                                    LVentosas.Add(pVentosa)
                                End If
                            End If
                        End If
                    Else
                        MsgBox("UbicaDesaguesVentosas2: Identificado elemento circular. Falta implementar ubicación de ventosa/aductor desagües")
                    End If
                End If
            End With
        Next

    End Function

    ''' <summary>
    ''' Returns the crossing point of the two polylines nearest to ptOrigen, or Nothing when they do
    ''' not cross. Both inputs are the caller's objects, so their spatial reference is set to
    ''' oSRVector in place.
    ''' </summary>
    Public Function _GetClosestIntersectionPoint(ByVal pPolyLine1 As IPolyline, _
                                                 ByVal pPolyline2 As IPolyline, _
                                                 ByVal ptOrigen As IPoint) As IPoint
        Try


            Dim pIntersectGeometry As IGeometry = pPolyLine1
            pIntersectGeometry.SpatialReference = g_oGlobalsArcGis.oSRVector

            Dim pPolyline2Geo As IGeometry = pPolyline2
            pPolyline2Geo.SpatialReference = g_oGlobalsArcGis.oSRVector

            Dim pIntersectGEometry2 As ITopologicalOperator5 = pIntersectGeometry
            Dim intersectGeometry As IGeometry = pIntersectGEometry2.Intersect(pPolyline2Geo, esriGeometryDimension.esriGeometry0Dimension)

            Dim pPointCollection As IPointCollection4 = intersectGeometry

            Dim nDist As Double
            Dim result As IPoint
            ' Points at or beyond this distance are never chosen, which leaves result Nothing. The
            ' strict < keeps the first of equally near points.
            Dim menorDist As Double = 99999999999
            If pPointCollection.PointCount > 0 Then
                For i As Integer = 0 To pPointCollection.PointCount - 1
                    Dim pPoint As IPoint = New PointClass()
                    pPointCollection.QueryPoint(i, pPoint)
                    nDist = oGAM.GetPointsDistance(pPoint, ptOrigen)
                    If nDist < menorDist Then
                        '*menor que anterior
                        '*nos quedamos con éste
                        menorDist = nDist
                        result = pPoint
                    End If
                Next
            Else
                Return Nothing
            End If
            Return result
        Catch ex As Exception
            ' After the message the function falls through and returns Nothing.
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the far end of the piece of pPolyLine1 inside pPolygon whose first vertex is nearest
    ''' ptOrigen. Like _GetClosestIntersectionPoint, it sets oSRVector on both input geometries in
    ''' place and returns Nothing after showing any exception in a message box.
    ''' </summary>
    Public Function _GetClosestIntersectionPoint2(ByVal pPolyLine1 As IPolyline, _
                                                 ByVal pPolygon As IPolygon, _
                                                 ByVal ptOrigen As IPoint) As IPoint
        Try


            Dim pIntersectGeometry As IGeometry = pPolyLine1
            pIntersectGeometry.SpatialReference = g_oGlobalsArcGis.oSRVector

            Dim pPolygonGeo As IGeometry = pPolygon
            pPolygonGeo.SpatialReference = g_oGlobalsArcGis.oSRVector


            Dim pIntersectGEometry2 As ITopologicalOperator5 = pIntersectGeometry
            ' Dimension 1 keeps the stretches of the polyline inside the polygon, one path each,
            ' and drops points where the two only touch.
            Dim intersectGeometry As IGeometry = pIntersectGEometry2.Intersect(pPolygonGeo, esriGeometryDimension.esriGeometry1Dimension)

            Dim pColGeo As IGeometryCollection = intersectGeometry
            Dim nDist As Double
            Dim result As IGeometry

            Dim menorDist As Double = 9999999999999

            For i As Integer = 0 To pColGeo.GeometryCount - 1
                Dim pNewGeo As IGeometry = pColGeo.Geometry(i)
                Dim pPointCollection As IPointCollection4 = pNewGeo

                Dim pPoint As IPoint = New PointClass()
                ' Only the first vertex of each piece is measured, and ties keep the earlier
                ' piece.
                pPointCollection.QueryPoint(0, pPoint)

                nDist = g_oGlobalsArcGis.GetPointsDistance(pPoint, ptOrigen)

                If nDist < menorDist Then
                    '*menor que anterior
                    '*nos quedamos con éste
                    menorDist = nDist
                    result = pColGeo.Geometry(i)
                End If

            Next

            ' With no overlap, result is still Nothing and the QueryPoint below throws. The Catch
            ' then shows a message box and the function returns Nothing.
            Dim pPointCollection2 As IPointCollection4 = result

            Dim pPointFin As IPoint = New PointClass
            Dim pPointIni As IPoint = New PointClass
            Dim pPointDeter As IPoint = New PointClass
            pPointCollection2.QueryPoint(0, pPointIni)
            pPointCollection2.QueryPoint(pPointCollection2.PointCount - 1, pPointFin)
            Dim nDistIni As Double = g_oGlobalsArcGis.GetPointsDistance(pPointIni, ptOrigen)
            Dim nDistFin As Double = g_oGlobalsArcGis.GetPointsDistance(pPointFin, ptOrigen)

            ' When both distances are equal, the start point is returned.
            If nDistFin > nDistIni Then
                'entonces el más lejano es el de la dereche
                Return pPointFin
            Else
                'entonces el más lejano es el de la izquierda
                Return pPointIni
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Builds one cArcosSegmentos per arc ID except "-1", holding only the vertices with the lowest
    ''' and highest pkIn. dLongitud2D is their pk span, e.g. 120 to 185 gives 65. The list is
    ''' returned typed as Object.
    ''' </summary>
    Private Function DividePoligonalesPor_IDArco(ByVal lRamalAv As List(Of cArcosVertices))
        '/**********************************************************************
        '/*función auxiliar de GeneraPolylinePerfil (De momento NO la utilizamos)
        '/**********************************************************************
        Dim lArcosSegmentos As New List(Of cArcosSegmentos)

        ' Distinct compares IDs exactly, while the = in the lambdas below follows Option Compare
        ' Text and ignores case. IDs that differ only in case therefore give separate entries,
        ' each built from the vertices of both.
        For Each nombreArco As String In (From i As cArcosVertices In lRamalAv Select i.IDArc).Distinct.ToList
            If Not nombreArco = "-1" Then
                Dim vMinPk As Double = lRamalAv.FindAll(Function(w) w.IDArc = nombreArco).Min(Function(x) x.pkIn)
                Dim vMaxPk As Double = lRamalAv.FindAll(Function(w) w.IDArc = nombreArco).Max(Function(x) x.pkIn)

                ' With repeated pkIn values, the first matching vertex is taken.
                Dim vertIni As cArcosVertices = lRamalAv.Find(Function(w) w.IDArc = nombreArco And w.pkIn = vMinPk)
                Dim vertFin As cArcosVertices = lRamalAv.Find(Function(w) w.IDArc = nombreArco And w.pkIn = vMaxPk)

                Dim oArco As New cArcosSegmentos
                oArco.IDArc = nombreArco
                oArco.lArcoVertices.Add(vertIni)
                oArco.lArcoVertices.Add(vertFin)

                oArco.dLongitud2D = vertFin.pkIn - vertIni.pkIn
                oArco.dLongitud3D = oArco.getLongitud3D

                lArcosSegmentos.Add(oArco)
            End If
        Next

        Return lArcosSegmentos

    End Function
End Class
