' Finishes a line the user has drawn in the network editor by turning it into a new arc with an
' end node. The geometry comes from the interactive feedback or from the caller. Its start point
' is checked, then matched in order against an existing node, an existing arc, or nothing; in the
' last case the user is asked for a new network name. The start is reused, or a start node is
' created and the arc under it is split. Next an end node and the new arc are stored, taking
' attributes from the start feature and the network's Meta values. New IDs all come from one read
' of the maximum node and arc IDs, and several module-level globals (feedback, mouse flag, editing
' network and sub-network, display filters) are updated along the way.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display


Partial Module modGIS_Editor

    ''' <summary>
    ''' Returns True when the new arc has been stored, and False when the user cancels, a check
    ''' fails or an exception is caught. theArcfeature receives the stored arc. OutAgrupHid,
    ''' OutAgrupTom and sNewExplot are only filled in the TOM branch when the end point falls in a
    ''' parcel of a different AGRUPACIO than AgrupIni. bUse3D only affects how the cost of a split
    ''' arc is spread across its pieces.
    ''' </summary>
    Public Function TerminarTramo_(ByVal Tipus_Node As String, ByVal UseRasaComun As Boolean, Optional ByVal oMeta As cMeta = Nothing, Optional ByRef OutAgrupHid As String = "", Optional ByRef OutAgrupTom As String = "", Optional ByRef theArcfeature As IFeature = Nothing, Optional ByVal pArcGeometry As IGeometry = Nothing, Optional ByRef sNewExplot As String = "", Optional ByRef AgrupIni As String = "", Optional ByVal bUse3D As Boolean = False) As Boolean

        ' Result flag. Every early exit jumps to isnull, which returns whatever this holds at that
        ' moment.
        Dim bres As Boolean

        Try
            Dim sNomRed As String

            Dim pFeatureCursor As IFeatureCursor
            Dim NodFeature As IFeature
            Dim NewLineGeometry As IGeometry
            Dim pResGeometry As IGeometry
            Dim pRasaGeometry As IGeometry
            Dim pTomGeom As IGeometry

            Dim NodPointCollection As IPointCollection
            Dim Nod1Point As IPoint
            Dim Nod3Point As IPoint

            ' Default trench flag for split pieces; it is only recomputed inside the split loop,
            ' per piece.
            Dim Zanjear As String = "SI"
            Dim NumNumNod As Long
            Dim TipusArc As String
            Dim DeltaN As Double
            Dim DeltaH As Double
            Dim PMinH As Double
            Dim PMinN As Double
            Dim Z_N1 As Double
            Dim Z_N2 As Double
            Dim Z_N3 As Double
            Dim Z_N1f As Double
            Dim Vmin As Double
            Dim Vmax As Double
            Dim LMinZanja As Double

            Dim TurnoNumero As String
            Dim ID_NumNumNODN2 As String
            Dim ID_NumNumNODN3 As Long

            Dim ID_PAR As String
            Dim sAgrupacio As String
            Dim sExplotacio As String

            Dim TipusNode As Short
            Dim CONECT As String
            Dim PosicioN2 As String
            Dim lNumRamal As Integer
            Dim sRamal As String
            Dim sContratista As String
            ' -1 marks that no pk was read. It only changes when the start point lands on an
            ' existing node, and then it becomes PkHidrante.
            Dim dPkNodo As Double = -1
            Dim PkHidrante As Double

            Dim pGeometry As IGeometry = Nothing
            Dim geoTopIsSimple As ITopologicalOperator = Nothing
            Dim numGETopPts As IPointCollection4 = Nothing

            'CARGAMOS LAS FEATURECLASS 
            g_oGlobalsArcGis.GetProjectFClasses(False)
            ' When the caller supplies a geometry, the feedback is not stopped; otherwise Stop
            ' ends the sketch and returns the drawn polyline.
            If pArcGeometry Is Nothing Then
                NewLineGeometry = g_pNewlinefeedback.Stop
            Else
                NewLineGeometry = pArcGeometry
            End If

            ' Simplify only runs on lines not already known to be simple and with more than two
            ' vertices, so a plain two-point segment is left as drawn. The AndAlso keeps
            ' IsKnownSimple from being read on a Nothing geometry.
            geoTopIsSimple = CType(NewLineGeometry, ITopologicalOperator)
            If Not NewLineGeometry Is Nothing AndAlso Not geoTopIsSimple.IsKnownSimple Then
                numGETopPts = CType(NewLineGeometry, IPointCollection4)
                If numGETopPts.PointCount > 2 Then
                    geoTopIsSimple.Simplify()
                End If
            End If

            bres = True
            ' With no geometry, the Else branch at the end clears the feedback and returns False
            ' without touching any feature class.
            If Not NewLineGeometry Is Nothing Then
                ''Miramos cual es el último valor de los nods
                Dim nodmax As Long
                ' Both maxima are read once, before anything is inserted, and every new ID is an
                ' offset from them. For example, with nodmax 40 and ArcoMax 55, starting on an arc
                ' gives start node 41, end node 42, downstream piece 56 and new arc 57.
                nodmax = GetMaxValue(g_oGlobalsArcGis.oNodFClass, "IDNode", "")
                'Miramos cual es el último valor de los arcos
                Dim ArcoMax As Long
                ArcoMax = GetMaxValue(g_oGlobalsArcGis.oArcFClass, "IDarc", "")

                'Buscamos el primer vértice(Nod) de la línea
                NodPointCollection = CType(NewLineGeometry, IPointCollection)
                Nod1Point = New ESRI.ArcGIS.Geometry.Point
                NodPointCollection.QueryPoint(0, Nod1Point)
                'cojemos el 1º nodo, para ver si es interior
                pResGeometry = Nod1Point
                ' The overlap check on the start point gets True only for TOM drawn without the
                ' shared trench; a True result aborts the call.
                If Tipus_Node = "TOM" And Not UseRasaComun Then
                    If ChequeaSiPuntoSobreVariosArcos(Nod1Point, True) Then
                        bres = False
                        GoTo isnull
                    End If
                Else
                    If ChequeaSiPuntoSobreVariosArcos(Nod1Point, False) Then
                        bres = False
                        GoTo isnull
                    End If
                End If
                'Get RasaComun PKs
                If UseRasaComun Then
                    ' GetRasacomunGeo may hand back a replacement line. The start point is then
                    ' re-read from it so that node and arc creation use the replaced geometry. If
                    ' no replacement comes back, UseRasaComun is switched off for the rest of the
                    ' call.
                    Call GetRasacomunGeo(Nod1Point, NewLineGeometry, pRasaGeometry, pTomGeom)
                    If Not pRasaGeometry Is Nothing Then
                        NewLineGeometry = pRasaGeometry
                        NodPointCollection = CType(NewLineGeometry, IPointCollection)
                        NodPointCollection.QueryPoint(0, Nod1Point)
                        pResGeometry = Nod1Point
                    Else
                        UseRasaComun = False
                    End If
                End If

                'cojemos el segundo para ver si no estan en la misma xy
                Nod3Point = New ESRI.ArcGIS.Geometry.Point
                ' The end point is the last vertex of the possibly replaced line; pGeometry keeps
                ' it as the shape of the end node created later.
                NodPointCollection.QueryPoint(NodPointCollection.PointCount - 1, Nod3Point)
                pGeometry = Nod3Point

                ' Start and end are compared after rounding to two decimals. For example,
                ' (100.004, 20) and (100.001, 20) both become (100.00, 20.00), so the line is
                ' rejected as having no length and the feedback is cleared.
                If Math.Round(Nod1Point.X, 2) = Math.Round(Nod3Point.X, 2) And Math.Round(Nod1Point.Y, 2) = Math.Round(Nod3Point.Y, 2) Then
                    bres = False
                    MsgBox(g_oRegional.GetRegionalText("spmsg128", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                    g_pNewlinefeedback = Nothing
                    g_hasMouseMoved = False
                    bres = False
                    GoTo isnull
                End If

                Dim NodIniFeature As IFeature
                Dim resAgr As MsgBoxResult
                Dim lsAgrGeo As List(Of String)
                ' For TOM, the parcel under the end point supplies AGRUPACIO and EXPLOTACIO. If no
                ' parcel is found, sAgrupacio stays Nothing, which VB compares as equal to an
                ' empty AgrupIni.
                If Tipus_Node = "TOM" Then
                    pFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oParFClass, Nod3Point, "", "AGRUPACIO, EXPLOTACIO", -1)
                    NodFeature = pFeatureCursor.NextFeature
                    If Not NodFeature Is Nothing Then
                        sAgrupacio = CStr(NodFeature.Value(NodFeature.Fields.FindField("AGRUPACIO")))
                        sExplotacio = CStr(NodFeature.Value(NodFeature.Fields.FindField("EXPLOTACIO")))
                        If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                        pFeatureCursor = Nothing
                    End If
                    If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                    If AgrupIni <> sAgrupacio Then
                        bres = False
                        ' OK goes on and tries to reassign the explotation; Cancel clears
                        ' sNewExplot and aborts. bres is left False here but is set back to True
                        ' once the arc is stored.
                        resAgr = MsgBox("Ha colocado una toma fuera de la agrupación del Hidrante." & Chr(13) & Chr(10) & "Quiere añadir la explotación '" & sExplotacio & "' a la agrupación '" & AgrupIni & "'?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                        If resAgr = MsgBoxResult.Cancel Then
                            g_pNewlinefeedback = Nothing
                            g_hasMouseMoved = False
                            bres = False
                            sNewExplot = ""
                            GoTo isnull
                        Else
                            OutAgrupHid = AgrupIni
                            OutAgrupTom = sAgrupacio
                            lsAgrGeo = New List(Of String)
                            lsAgrGeo.Add(sExplotacio)
                            Dim bRet As Boolean
                            ' The single explotation is passed in a list together with the target
                            ' grouping. A False return aborts before any node or arc is created.
                            bRet = CabiaCodigosAgrupExplot2(lsAgrGeo, OutAgrupHid, True, True, sNewExplot)
                            If bRet = False Then
                                bres = False
                                GoTo isnull
                            End If
                        End If
                    End If

                ElseIf Tipus_Node = "EMI" Or Tipus_Node = "GOT" Then
                    pFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oParFClass, Nod3Point, "", "", -1)
                    NodFeature = pFeatureCursor.NextFeature
                    If Not NodFeature Is Nothing Then
                        ID_PAR = CStr(NodFeature.Value(NodFeature.Fields.FindField("ID_PAR")))
                    End If
                    If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)

                End If


                If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                ' Resolves the start point in order: an existing node sets TipusNode 1, otherwise
                ' an arc sets TipusNode 2, otherwise TipusNode 0 means a new network. The fields
                ' listed are the node attributes read just below.
                pFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oNodFClass, Nod1Point, "", "IDNODE, CONECT, RED, SUB_RED, IDRamal, Ramal, Contratista, PK", -1)
                NodIniFeature = pFeatureCursor.NextFeature

                lNumRamal = -1

                If Not NodIniFeature Is Nothing Then
                    ''--------------->NodeFeature es UN NODO
                    TipusNode = 1
                    ' The node's network, sub-network, branch, contractor and pk pass on to the
                    ' new end node and arc. Its SUB_RED also becomes the global sub-network being
                    ' edited.
                    NumNumNod = NodIniFeature.Value(NodIniFeature.Fields.FindField("IDNode"))
                    CONECT = CStr(NodIniFeature.Value(NodIniFeature.Fields.FindField("CONECT")))
                    sNomRed = CStr(NodIniFeature.Value(NodIniFeature.Fields.FindField("RED")))
                    ID_NumNumNODN2 = CStr(NodIniFeature.Value(NodIniFeature.Fields.FindField("SUB_RED")))
                    lNumRamal = CType(NodIniFeature.Value(NodIniFeature.Fields.FindField("IDRamal")), Integer)
                    sRamal = NodIniFeature.Value(NodIniFeature.Fields.FindField("Ramal")) & ""
                    sContratista = NodIniFeature.Value(NodIniFeature.Fields.FindField("contratista")) & ""
                    dPkNodo = CType(NodIniFeature.Value(NodIniFeature.Fields.FindField("pk")), Double)
                    g_theEditingSUBRed = ID_NumNumNODN2
                    'destriyo el puntero
                    If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                    pFeatureCursor = Nothing
                Else
                    If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                    pFeatureCursor = Nothing
                    pFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, Nod1Point, "", "", -1)
                    NodIniFeature = pFeatureCursor.NextFeature
                    If Not NodIniFeature Is Nothing Then
                        ' On an arc no pk is read; the pk at the split point is worked out after
                        ' the cut. TipusArc is kept only to choose the type of the new start node.
                        TipusNode = 2
                        CONECT = CStr(NodIniFeature.Value(NodIniFeature.Fields.FindField("CONECT")))
                        sNomRed = CStr(NodIniFeature.Value(NodIniFeature.Fields.FindField("RED")))
                        ID_NumNumNODN2 = CStr(NodIniFeature.Value(NodIniFeature.Fields.FindField("SUB_RED")))
                        TipusArc = CStr(NodIniFeature.Value(NodIniFeature.Fields.FindField("TIPUS")))
                        lNumRamal = CType(NodIniFeature.Value(NodIniFeature.Fields.FindField("IDRamal")), Integer)
                        sRamal = NodIniFeature.Value(NodIniFeature.Fields.FindField("Ramal")) & ""
                        sContratista = NodIniFeature.Value(NodIniFeature.Fields.FindField("contratista")) & ""

                    Else
                        ' HID and TOM must start on an existing node or arc; otherwise the call
                        ' returns False with no message here.
                        If Tipus_Node = "HID" Or Tipus_Node = "TOM" Then
                            If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                            bres = False
                            GoTo isnull
                        Else
                            TipusNode = 0
                            CONECT = "SI"
                            sNomRed = ""
                            ' Asks again until the name is non-empty and at most 10 characters
                            ' long. An empty answer, which is also what InputBox returns on
                            ' Cancel, aborts the call. UCase stores names in upper case, and the
                            ' sub-network gets the same name as the network.
                            While True
1:
                                sNomRed = UCase(InputBox(g_oRegional.GetRegionalText("spmsg133", "", "", "", ""), "SIGOPRAM", sNomRed))
                                ID_NumNumNODN2 = sNomRed
                                g_Tipo_proj = TipoProj.Reg_Demanda
                                If sNomRed = "" Then
                                    If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                                    g_pNewlinefeedback = Nothing
                                    g_hasMouseMoved = False
                                    bres = False
                                    GoTo isnull
                                End If
                                If Len(sNomRed) > 10 Then
                                    MsgBox("Network name has more than 10 digits!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                                Else
                                    Exit While
                                End If
                            End While
                        End If
                    End If
                    'destriyo el puntero
                    If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)

                End If
                ' Without a given oMeta, all Meta rows are loaded and the one whose nomRed equals
                ' the start network is picked; Find yields Nothing when there is no match. For
                ' TipusNode 0 the picked object is not read.
                If oMeta Is Nothing Then
                    oMeta = New cMeta(g_oGlobals.sConnString)
                    Dim lsRed As List(Of cMeta) = oMeta.GetListOfMeta()
                    oMeta.Dispose()
                    oMeta = lsRed.Find(Function(x) x.nomRed = sNomRed)
                End If
                If TipusNode <> 0 Then
                    DeltaN = oMeta.DeltaN
                    DeltaH = oMeta.DeltaH
                    PMinH = oMeta.PMinH
                    PMinN = oMeta.PMinN
                    Vmin = oMeta.Vmin
                    Vmax = oMeta.Vmax
                    LMinZanja = oMeta.LMinZanja
                Else
                    DeltaN = 0
                    DeltaH = 0
                    PMinH = 25
                    PMinN = 5
                    Vmin = 0.5
                    Vmax = 1.5
                    LMinZanja = 6
                End If

                ' A start node is created only when the start was on an arc or on empty ground.
                ' Its TIPUS is RES for a new network, NT for a TOM on an arc, GOT when the arc's
                ' TIPUS is L, and NOD otherwise.
                If TipusNode = 0 Or TipusNode = 2 Then
                    ''''' Creamos el nodo
                    ''''' Un primero
                    NodFeature = g_oGlobalsArcGis.oNodFClass.CreateFeature()
                    NodFeature.Shape = pResGeometry
                    NumNumNod = nodmax + 1
                    NodFeature.Value(NodFeature.Fields.FindField("IDNode")) = NumNumNod
                    If TipusNode = 0 Then
                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "RES"
                    Else
                        If Tipus_Node = "TOM" Then
                            NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "NT"
                        Else
                            If TipusArc = "L" Then
                                NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "GOT"
                            Else
                                NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "NOD"
                            End If
                        End If
                    End If
                    NodFeature.Value(NodFeature.Fields.FindField("X")) = Nod1Point.X
                    NodFeature.Value(NodFeature.Fields.FindField("Y")) = Nod1Point.Y
                    ' Height is the elevation raster value at the point plus the network's DeltaN
                    ' offset.
                    Z_N1 = GetPixelValue(g_oGlobalsArcGis.oMDT, CType(Nod1Point, IPoint), g_oGlobalsArcGis.oSRVector) + DeltaN
                    NodFeature.Value(NodFeature.Fields.FindField("Z")) = Z_N1
                    NodFeature.Value(NodFeature.Fields.FindField("PMin")) = PMinN
                    NodFeature.Value(NodFeature.Fields.FindField("EN_STATUS")) = 1
                    NodFeature.Value(NodFeature.Fields.FindField("CONECT")) = CONECT
                    NodFeature.Value(NodFeature.Fields.FindField("RED")) = sNomRed
                    NodFeature.Value(NodFeature.Fields.FindField("SUB_RED")) = ID_NumNumNODN2
                    NodFeature.Value(NodFeature.Fields.FindField("Hmax")) = 0
                    '''Le mentemos el lNumRamal para el arco
                    NodFeature.Value(NodFeature.Fields.FindField("IDRamal")) = lNumRamal
                    NodFeature.Value(NodFeature.Fields.FindField("Ramal")) = sRamal
                    NodFeature.Value(NodFeature.Fields.FindField("contratista")) = sContratista
                    ' The pk starts as -1. For a split it is overwritten by the SQL update below;
                    ' for a new network it stays -1.
                    NodFeature.Value(NodFeature.Fields.FindField("pk")) = -1
                    ' The start node is stored before the arc is cut, so the node already exists
                    ' at the cut point when the pieces are searched for.
                    NodFeature.Store()
                    If TipusNode = 2 Then
                        pFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, Nod1Point, "", "", -1)
                        NodFeature = pFeatureCursor.NextFeature
                        ' The original arc's TIPUS is kept and written back onto the pieces after
                        ' the cut.
                        PosicioN2 = CType(NodFeature.Value(NodFeature.Fields.FindField("TIPUS")), String)
                        Dim pPolyline As IPolyline
                        If Not NodFeature Is Nothing Then
                            pPolyline = NodFeature.Shape
                            Dim dlengthArc As Double
                            ' The cost rate is the arc's TUB_Coste divided by its 2D or 3D length,
                            ' and each piece then gets the rate times its own length. For example,
                            ' 1000 over 200 gives 5 per unit, so an 80-long piece costs 400.
                            If Not bUse3D Then
                                dlengthArc = pPolyline.Length
                            Else
                                dlengthArc = g_oGlobalsArcGis.Get3DLengthFromFeatuere(NodFeature)

                            End If

                            ' Arcs of type E or T get Zanja NO when they are no longer than
                            ' LMinZanja. Every other type keeps SI.
                            If PosicioN2 = "E" Or PosicioN2 = "T" Then
                                If pPolyline.Length > LMinZanja Then
                                    Zanjear = "SI"
                                Else
                                    Zanjear = "NO"
                                End If
                            Else
                                Zanjear = "SI"
                            End If


                            Dim dRelCosteArco As Double
                            If Not IsDBNull(NodFeature.Value(NodFeature.Fields.FindField("TUB_Coste"))) Then
                                dRelCosteArco = NodFeature.Value(NodFeature.Fields.FindField("TUB_Coste")) / dlengthArc
                            Else
                                dRelCosteArco = 0
                            End If

                            ''' Cortamos.
                            Call CutArcoInPoint(NodFeature, CType(Nod1Point, IPoint))

                            If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)

                            pFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, Nod1Point, "", "", -1)
                            Dim dLen_3D As Double
                            NodFeature = pFeatureCursor.NextFeature
                            While Not NodFeature Is Nothing
                                '-----CambiaPosicion-----
                                Dim sPosic As String
                                ' The DS piece gets the next arc ID, ArcoMax+1, and starts at the
                                ' new node. The other piece keeps its ID and gets the new node as
                                ' its end.
                                sPosic = ArcPosicionFromNode(NodFeature, Nod1Point)
                                If sPosic = "DS" Then
                                    pPolyline = NodFeature.Shape
                                    Dim pk_fin_actual As Double = CDbl(NodFeature.Value(NodFeature.Fields.FindField("pk_fin")))
                                    Dim pk_ini_actual As Double
                                    ' The DS piece keeps the original pk_fin, and its pk_ini is
                                    ' pk_fin minus its own length. For example, 500 minus 120
                                    ' gives 380. A -1 pk stays -1.
                                    If pk_fin_actual = -1 Then pk_ini_actual = -1 Else pk_ini_actual = pk_fin_actual - pPolyline.Length
                                    ' PkHidrante ends up holding the value from whichever piece
                                    ' the cursor returns last; with consistent pks, both pieces
                                    ' give the split point.
                                    PkHidrante = pk_ini_actual

                                    NodFeature.Value(NodFeature.Fields.FindField("Orden")) = ArcoMax + 1
                                    NodFeature.Value(NodFeature.Fields.FindField("IDArc")) = ArcoMax + 1
                                    NodFeature.Value(NodFeature.Fields.FindField("NINI")) = NumNumNod
                                    NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = PosicioN2
                                    NodFeature.Value(NodFeature.Fields.FindField("CONECT")) = CONECT
                                    NodFeature.Value(NodFeature.Fields.FindField("RED")) = sNomRed

                                    NodFeature.Value(NodFeature.Fields.FindField("SUB_RED")) = ID_NumNumNODN2
                                    NodFeature.Value(NodFeature.Fields.FindField("VMin")) = Vmin
                                    NodFeature.Value(NodFeature.Fields.FindField("Vmax")) = Vmax
                                    dLen_3D = g_oGlobalsArcGis.Get3DLengthFromFeatuere(NodFeature)
                                    NodFeature.Value(NodFeature.Fields.FindField("pk_ini")) = pk_ini_actual
                                    NodFeature.Value(NodFeature.Fields.FindField("pk_fin")) = pk_fin_actual

                                    If bUse3D Then
                                        NodFeature.Value(NodFeature.Fields.FindField("TUB_Coste")) = dRelCosteArco * dLen_3D
                                    Else
                                        pPolyline = NodFeature.Shape
                                        NodFeature.Value(NodFeature.Fields.FindField("TUB_Coste")) = dRelCosteArco * pPolyline.Length
                                    End If
                                    NodFeature.Value(NodFeature.Fields.FindField("Length_3D")) = dLen_3D

                                    NodFeature.Value(NodFeature.Fields.FindField("Zanja")) = Zanjear
                                    NodFeature.Store()

                                Else
                                    pPolyline = NodFeature.Shape
                                    Dim pk_ini_actual As Double = CDbl(NodFeature.Value(NodFeature.Fields.FindField("pk_ini")))
                                    Dim pk_fin_actual As Double
                                    If pk_ini_actual = -1 Then pk_fin_actual = -1 Else pk_fin_actual = pk_ini_actual + pPolyline.Length
                                    ' The upstream piece keeps its pk_ini, and its pk_fin becomes
                                    ' pk_ini plus its new length. For example, 0 plus 380 gives
                                    ' 380, which matches the DS piece's pk_ini.
                                    PkHidrante = pk_fin_actual

                                    NodFeature.Value(NodFeature.Fields.FindField("pk_fin")) = pk_fin_actual
                                    NodFeature.Value(NodFeature.Fields.FindField("CONECT")) = CONECT
                                    NodFeature.Value(NodFeature.Fields.FindField("NFin")) = NumNumNod
                                    ' Upstream pieces of type T or L keep their type and get the
                                    ' length-based trench flag. Any other type becomes R with
                                    ' Zanja SI, whereas the DS piece always keeps the original
                                    ' type.
                                    If PosicioN2 = "T" Or PosicioN2 = "L" Then
                                        'no toms en tramos
                                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = PosicioN2
                                        If pPolyline.Length > LMinZanja Then
                                            Zanjear = "SI"
                                        Else
                                            Zanjear = "NO"
                                        End If
                                    Else
                                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "R"
                                        Zanjear = "SI"
                                    End If
                                    NodFeature.Value(NodFeature.Fields.FindField("RED")) = sNomRed
                                    NodFeature.Value(NodFeature.Fields.FindField("SUB_RED")) = ID_NumNumNODN2
                                    NodFeature.Value(NodFeature.Fields.FindField("VMin")) = Vmin
                                    NodFeature.Value(NodFeature.Fields.FindField("Vmax")) = Vmax
                                    dLen_3D = g_oGlobalsArcGis.Get3DLengthFromFeatuere(NodFeature)
                                    NodFeature.Value(NodFeature.Fields.FindField("pk_ini")) = pk_ini_actual
                                    NodFeature.Value(NodFeature.Fields.FindField("pk_fin")) = pk_fin_actual
                                    If bUse3D Then
                                        NodFeature.Value(NodFeature.Fields.FindField("TUB_Coste")) = dRelCosteArco * dLen_3D
                                    Else
                                        pPolyline = NodFeature.Shape
                                        NodFeature.Value(NodFeature.Fields.FindField("TUB_Coste")) = dRelCosteArco * pPolyline.Length
                                    End If
                                    NodFeature.Value(NodFeature.Fields.FindField("Length_3D")) = dLen_3D
                                    NodFeature.Value(NodFeature.Fields.FindField("Zanja")) = Zanjear
                                    NodFeature.Store()

                                End If
                                NodFeature = pFeatureCursor.NextFeature
                            End While
                        End If
                        If Not pFeatureCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)

                        If TipusNode = 0 Or TipusNode = 2 Then
                            ' Commas are replaced with dots so that a pk formatted in a
                            ' comma-decimal locale, such as "380,5", becomes a numeric literal the
                            ' SQL accepts, "380.5".
                            Dim sValue2 As String = Replace(CStr(PkHidrante), ",", ".", 1, -1, CompareMethod.Text)

                            ' Writes the split-point pk onto the new start node by its IDNODE,
                            ' replacing the -1 stored when the node was created.
                            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE NODOS SET PK=" & sValue2 & " WHERE IDNODE='" & CStr(NumNumNod) & "'")

                        End If

                    End If
                Else
                    ' An existing start node passes its own pk on to the end node and to the new
                    ' arc's chain.
                    PkHidrante = dPkNodo
                End If

                'FIN DE NODO INICIAL

                'EL NODO FINAL
                ''''''''  Creamos un segundo nodo
                NodFeature = g_oGlobalsArcGis.oNodFClass.CreateFeature()
                NodFeature.Shape = pGeometry
                ' The end node takes nodmax+1 when the start node already existed, and nodmax+2
                ' when a start node was just created with nodmax+1. A computed 0 is stored as -1.
                If TipusNode = 1 Then
                    ID_NumNumNODN3 = nodmax + 1
                Else
                    ID_NumNumNODN3 = nodmax + 2
                End If
                If ID_NumNumNODN3 = 0 Then ID_NumNumNODN3 = -1

                NodFeature.Value(NodFeature.Fields.FindField("Tipus")) = Tipus_Node
                ' TOM and RED end nodes use DeltaH for the height offset and PMinH for PMin. Other
                ' types use DeltaN and PMinN, with DES forced to -9999, and only these other types
                ' set turno to 0.
                If Tipus_Node = "TOM" Or Tipus_Node = "RED" Then
                    Z_N1f = DeltaH
                    Z_N2 = PMinH
                Else
                    Z_N1f = DeltaN
                    Z_N2 = PMinN
                    If Tipus_Node = "DES" Then
                        Z_N2 = -9999
                    End If
                    TurnoNumero = 0
                End If

                NodFeature.Value(NodFeature.Fields.FindField("X")) = Nod3Point.X
                NodFeature.Value(NodFeature.Fields.FindField("Y")) = Nod3Point.Y
                ' End height is the elevation raster value at the end point plus the offset chosen
                ' above.
                Z_N3 = GetPixelValue(g_oGlobalsArcGis.oMDT, CType(Nod3Point, IPoint), g_oGlobalsArcGis.oSRVector) + Z_N1f
                NodFeature.Value(NodFeature.Fields.FindField("Z")) = Z_N3
                NodFeature.Value(NodFeature.Fields.FindField("EN_STATUS")) = 1

                NodFeature.Value(NodFeature.Fields.FindField("PMin")) = Z_N2
                NodFeature.Value(NodFeature.Fields.FindField("CONECT")) = CONECT
                NodFeature.Value(NodFeature.Fields.FindField("RED")) = sNomRed
                NodFeature.Value(NodFeature.Fields.FindField("SUB_RED")) = ID_NumNumNODN2
                NodFeature.Value(NodFeature.Fields.FindField("Hmax")) = 0
                NodFeature.Value(NodFeature.Fields.FindField("IDNode")) = ID_NumNumNODN3
                NodFeature.Value(NodFeature.Fields.FindField("turno")) = TurnoNumero
                '---ramal/explot
                NodFeature.Value(NodFeature.Fields.FindField("pk")) = If(Tipus_Node = "HID" Or Tipus_Node = "TOM", PkHidrante, -1)
                NodFeature.Value(NodFeature.Fields.FindField("idramal")) = If(Tipus_Node = "HID" Or Tipus_Node = "TOM", lNumRamal, -1)
                NodFeature.Value(NodFeature.Fields.FindField("ramal")) = If(Tipus_Node = "HID" Or Tipus_Node = "TOM", sRamal, "")
                NodFeature.Value(NodFeature.Fields.FindField("contratista")) = If(Tipus_Node = "HID" Or Tipus_Node = "TOM", sContratista, "")
                If Tipus_Node = "EMI" Or Tipus_Node = "GOT" Then
                    NodFeature.Value(NodFeature.Fields.FindField("EMI_IDPAR")) = ID_PAR
                End If
                NodFeature.Store()

                'el arco----------------------
                NodFeature = g_oGlobalsArcGis.oArcFClass.CreateFeature()
                NodFeature.Shape = CType(NewLineGeometry, IGeometry)

                Dim pPolyline2 As IPolyline
                pPolyline2 = NodFeature.Shape
                ' The new arc always takes ArcoMax+2, even when no split used ArcoMax+1.
                NodFeature.Value(NodFeature.Fields.FindField("Orden")) = ArcoMax + 2
                NodFeature.Value(NodFeature.Fields.FindField("IDArc")) = ArcoMax + 2
                NodFeature.Value(NodFeature.Fields.FindField("NIni")) = NumNumNod
                NodFeature.Value(NodFeature.Fields.FindField("NFin")) = ID_NumNumNODN3
                ' Tipus_Node values not listed here, such as EMI, leave the new arc's TIPUS unset.
                Select Case Tipus_Node
                    Case "NOD"
                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "R"
                    Case "RED"
                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "R"
                    Case "HID"
                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "E"
                    Case "TOM"
                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "T"
                    Case "GOT"
                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "L"
                    Case "DES"
                        NodFeature.Value(NodFeature.Fields.FindField("TIPUS")) = "D"

                End Select

                NodFeature.Value(NodFeature.Fields.FindField("CONECT")) = CONECT
                NodFeature.Value(NodFeature.Fields.FindField("RED")) = sNomRed
                NodFeature.Value(NodFeature.Fields.FindField("SUB_RED")) = ID_NumNumNODN2
                NodFeature.Value(NodFeature.Fields.FindField("VMin")) = Vmin
                NodFeature.Value(NodFeature.Fields.FindField("Vmax")) = Vmax
                NodFeature.Value(NodFeature.Fields.FindField("Length_3d")) = g_oGlobalsArcGis.Get3DLengthFromFeatuere(NodFeature)
                NodFeature.Value(NodFeature.Fields.FindField("sysArcoFijo")) = "NO"
                NodFeature.Value(NodFeature.Fields.FindField("Construido")) = "NO"
                '''Le mentemos el lNumRamal para el arco
                NodFeature.Value(NodFeature.Fields.FindField("idramal")) = lNumRamal
                NodFeature.Value(NodFeature.Fields.FindField("ramal")) = sRamal
                NodFeature.Value(NodFeature.Fields.FindField("contratista")) = sContratista

                ' HID, TOM and DES arcs start their own pk at 0 and set the trench flag by length.
                ' Other arcs continue the chain from PkHidrante; for example, PkHidrante 380 and
                ' length 50 give a pk range of 380 to 430.
                If Tipus_Node = "HID" Or Tipus_Node = "TOM" Or Tipus_Node = "DES" Then
                    NodFeature.Value(NodFeature.Fields.FindField("pk_ini")) = 0
                    NodFeature.Value(NodFeature.Fields.FindField("pk_fin")) = pPolyline2.Length
                    NodFeature.Value(NodFeature.Fields.FindField("Zanja")) = If(pPolyline2.Length > LMinZanja, "SI", "NO")
                Else
                    NodFeature.Value(NodFeature.Fields.FindField("pk_ini")) = PkHidrante
                    NodFeature.Value(NodFeature.Fields.FindField("pk_fin")) = PkHidrante + pPolyline2.Length
                    'ojo, no miro las longi
                    NodFeature.Value(NodFeature.Fields.FindField("Zanja")) = "SI"
                End If

                NodFeature.Store()

                ' The stored arc is handed back to the caller, and bres is reset to True even if
                ' the TOM branch had left it False.
                theArcfeature = NodFeature
                bres = True
                'Actualizamos el valor de la red y el estatus
                If TipusNode = 0 Then
                    Dim v_meta As ITable

                    'Actualzamos la tabla Meta
                    v_meta = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobals.sGeoPath, "Meta")
                    Dim TableCursor As IRow
                    TableCursor = v_meta.CreateRow
                    TableCursor.Value(TableCursor.Fields.FindField("DeltaN")) = 0
                    TableCursor.Value(TableCursor.Fields.FindField("DeltaH")) = 0
                    TableCursor.Value(TableCursor.Fields.FindField("PMinH")) = 25
                    TableCursor.Value(TableCursor.Fields.FindField("PMinN")) = 5
                    TableCursor.Value(TableCursor.Fields.FindField("CFC")) = -1
                    TableCursor.Value(TableCursor.Fields.FindField("HRiego")) = -1
                    TableCursor.Value(TableCursor.Fields.FindField("VMin")) = 0.5
                    TableCursor.Value(TableCursor.Fields.FindField("Vmax")) = 1.5
                    TableCursor.Value(TableCursor.Fields.FindField("NHidrantesIryda")) = -1
                    TableCursor.Value(TableCursor.Fields.FindField("nomRed")) = sNomRed
                    TableCursor.Value(TableCursor.Fields.FindField("IdNodeRES")) = NumNumNod
                    TableCursor.Value(TableCursor.Fields.FindField("Clementtoma")) = 1
                    TableCursor.Value(TableCursor.Fields.FindField("TurnosInNodes")) = 1

                    TableCursor.Value(TableCursor.Fields.FindField("LMinZanja")) = 6
                    TableCursor.Store()

                    If Not v_meta Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(v_meta) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(v_meta)
                    g_NodosQueryDef = g_NodosQueryDef & " Or Nodos.RED = '" & Replace(sNomRed, "'", "''") & "'"
                    g_ArcosQueryDef = g_ArcosQueryDef & " OR Arcos.RED = '" & Replace(sNomRed, "'", "''") & "'"
                    Call FiltraGeo(g_NodosQueryDef, g_ArcosQueryDef, "", "")
                    bres = True
                End If

            Else
                g_pNewlinefeedback = Nothing
                g_hasMouseMoved = False
                bres = False
            End If
            ' Only the normal path and the no-geometry path reach this line; early exits jump past
            ' it, so they leave the editing network unchanged.
            g_theEditingRed = sNomRed

            TerminarTramo_ = bres

        Catch ex As Exception
            g_pNewlinefeedback = Nothing
            g_hasMouseMoved = False
            bres = False
            MsgBox(ex.Message & ex.StackTrace)
        End Try
' Target of every early exit; it skips the editing-network update and the function-name assignment
' and returns bres directly.
isnull:
        Return bres
    End Function

End Module
