Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Network edits: whether a point joins several arcs, creating a node and splitting the arc under
''' it in two, the side of an arc a node is on, common trenches, groupings of exploitations, the
''' network filter of the map, cutting plots and updating groupings, checking a drawn line, storing
''' the classified topology.
''' </summary>
Partial Module modGIS_Editor

    ''' <summary>
    ''' True when more than one arc of the project touches the point (it is a junction already); with
    ''' bIncluyeNodos also when a node is there.
    ''' </summary>
    Public Function ChequeaSiPuntoSobreVariosArcos(ByVal oPoint As IPoint, ByVal bIncluyeNodos As Boolean) As Boolean
        Dim nArcos As Integer = -1
        MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, oPoint, "", "", nArcos)
        If nArcos > 1 Then Return True
        If bIncluyeNodos Then
            Dim nNodos As Integer = -1
            MODGIS_F.SearchFeature(g_oGlobalsArcGis.oNodFClass, oPoint, "", "", nNodos)
            If nNodos > 0 Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Creates a node of type sTipus at the point (Nodos: next IDNode, network and branch of the arc
    ''' under it, X, Y and Z, Z from the terrain model when there is one). When a node is already
    ''' there none is created: NewIDNode is -1 and sExistingIDNode returns that node. With
    ''' bCortarArco the arc under the point is split there (CutArcoInPoint); oArcFeatNew returns its
    ''' new half. The result holds NewIDNode, IDRamal (-1 without an arc) and NewIDArc (-1 when no arc
    ''' was split). sSubRed and sAgrupacio fill those fields when given.
    ''' </summary>
    Public Function CreaNodo_(ByVal oPoint As IPoint, ByVal sTipus As String, ByRef oArcFeatNew As IFeature, ByVal sSubRed As String,
                              ByVal sAgrupacio As String, ByRef sExistingIDNode As String, ByVal bUse3D As Boolean, ByVal oProj As cProjecte,
                              ByVal bCortarArco As Boolean) As Dictionary(Of String, Object)
        Dim dicRes As New Dictionary(Of String, Object)
        dicRes("NewIDNode") = -1L
        dicRes("IDRamal") = -1L
        dicRes("NewIDArc") = -1L
        Dim oGAM As cGlobalsArcMap = g_oGlobalsArcGis

        Dim oNodCursor As IFeatureCursor = MODGIS_F.SearchFeature(oGAM.oNodFClass, oPoint, "", "", -1)
        Dim oExisting As IFeature = oNodCursor.NextFeature
        If Not oExisting Is Nothing Then
            sExistingIDNode = CStr(oExisting.Value(oExisting.Fields.FindField("IDNode")))
            Return dicRes
        End If

        Dim oArc As IFeature = MODGIS_F.SearchFeature(oGAM.oArcFClass, oPoint, "", "", -1).NextFeature
        Dim sRed As String = ""
        If Not oProj Is Nothing Then sRed = oProj.sRED
        If Not oArc Is Nothing Then
            sRed = CStr(FieldValue(oArc, "RED", sRed))
            dicRes("IDRamal") = CLng(FieldValue(oArc, "IDRamal", -1))
        End If

        Dim dZ As Double = oPoint.Z
        If Not oGAM.oMDT Is Nothing Then
            Dim dMDT As Double = MODGIS_F.GetPixelValue(oGAM.oMDT, oPoint, oGAM.oSRVector)
            If dMDT <> -9999 Then dZ = dMDT
        End If
        If Double.IsNaN(dZ) Then dZ = 0
        Dim oNodPoint As IPoint = New Point
        CType(oNodPoint, IZAware).ZAware = True
        oNodPoint.PutCoords(oPoint.X, oPoint.Y)
        oNodPoint.Z = dZ

        Dim lIDNode As Long = MODGIS_F.GetMaxValue(oGAM.oNodFClass, "IDNode", "") + 1
        Dim oNewNode As IFeature = oGAM.oNodFClass.CreateFeature
        oNewNode.Shape = oNodPoint
        SetValue(oNewNode, "IDNode", CStr(lIDNode))
        SetValue(oNewNode, "TIPUS", sTipus)
        SetValue(oNewNode, "RED", sRed)
        SetValue(oNewNode, "X", oNodPoint.X)
        SetValue(oNewNode, "Y", oNodPoint.Y)
        SetValue(oNewNode, "Z", dZ)
        SetValue(oNewNode, "IDRamal", dicRes("IDRamal"))
        If sSubRed <> "" Then SetValue(oNewNode, "SUB_RED", sSubRed)
        If sAgrupacio <> "" Then SetValue(oNewNode, "AGRUPACIO", sAgrupacio)
        oNewNode.Store()
        dicRes("NewIDNode") = lIDNode
        ' The network in memory knows the new node too (its callers look it up there: GetNodo).
        If Not oProj Is Nothing Then oProj.lNodes.Add(New cNodos With {.IDNode = CStr(lIDNode), .TIPUS = sTipus, .RED = sRed, .X = oNodPoint.X, .Y = oNodPoint.Y, .Z = dZ})

        If bCortarArco AndAlso Not oArc Is Nothing Then
            oArcFeatNew = CutArcoInPoint(oArc, oNodPoint)
            If Not oArcFeatNew Is Nothing Then dicRes("NewIDArc") = CLng(FieldValue(oArcFeatNew, "IDArc", -1))
        End If
        If Not oProj Is Nothing AndAlso gm_dicProjectes.ContainsKey(oProj.sRED) Then gm_dicProjectes.Remove(oProj.sRED)
        Return dicRes
    End Function

    ''' <summary>
    ''' Splits the arc at the point nearest to oPoint: the arc keeps its part up to the point and ends
    ''' at the node there (NFIN); a new arc (next IDArc, the same attributes) runs from the point to
    ''' the old end. Lengths are stored again (2D and, when the class has it, 3D). Returns the new
    ''' arc, or Nothing when the point is at an end of the arc.
    ''' </summary>
    Public Function CutArcoInPoint(ByVal oArcFeature As IFeature, ByVal oPoint As IPoint) As IFeature
        Dim oGAM As cGlobalsArcMap = g_oGlobalsArcGis
        Dim oLine As IPolyline = oArcFeature.ShapeCopy
        Dim oOnLine As IPoint = New Point
        Dim dAlong As Double, dFrom As Double, bRight As Boolean
        oLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, oPoint, False, oOnLine, dAlong, dFrom, bRight)
        If dAlong <= 0.001 OrElse dAlong >= oLine.Length - 0.001 Then Return Nothing

        Dim oPart1 As IPointCollection = New Polyline, oPart2 As IPointCollection = New Polyline
        CType(oPart1, IZAware).ZAware = True
        CType(oPart2, IZAware).ZAware = True
        Dim oPC As IPointCollection = oLine
        Dim dAcum As Double = 0
        Dim bSecond As Boolean = False
        For i As Integer = 0 To oPC.PointCount - 1
            Dim p As IPoint = oPC.Point(i)
            If i > 0 And Not bSecond Then
                Dim q As IPoint = oPC.Point(i - 1)
                Dim dSeg As Double = Math.Sqrt((p.X - q.X) ^ 2 + (p.Y - q.Y) ^ 2)
                If dAcum + dSeg >= dAlong Then
                    Dim t As Double = IIf(dSeg > 0, (dAlong - dAcum) / dSeg, 0)
                    Dim oCut As IPoint = New Point
                    CType(oCut, IZAware).ZAware = True
                    oCut.PutCoords(q.X + t * (p.X - q.X), q.Y + t * (p.Y - q.Y))
                    Dim qz As Double = IIf(Double.IsNaN(q.Z), 0, q.Z), pz As Double = IIf(Double.IsNaN(p.Z), 0, p.Z)
                    oCut.Z = qz + t * (pz - qz)
                    oPart1.AddPoint(oCut)
                    oPart2.AddPoint(oCut)
                    bSecond = True
                End If
                dAcum += dSeg
            End If
            If bSecond Then
                If Not (oPart2.PointCount > 0 AndAlso SamePoint(oPart2.Point(oPart2.PointCount - 1), p)) Then oPart2.AddPoint(p)
            Else
                oPart1.AddPoint(p)
            End If
        Next

        Dim sNodo As String = ""
        Dim oNod As IFeature = MODGIS_F.SearchFeature(oGAM.oNodFClass, oOnLine, "", "", -1).NextFeature
        If Not oNod Is Nothing Then sNodo = CStr(oNod.Value(oNod.Fields.FindField("IDNode")))
        Dim sNFin As Object = FieldValue(oArcFeature, "NFIN", "")

        Dim oNew As IFeature = oGAM.oArcFClass.CreateFeature
        For i As Integer = 0 To oArcFeature.Fields.FieldCount - 1
            Dim oField As IField = oArcFeature.Fields.Field(i)
            If oField.Type = esriFieldType.esriFieldTypeOID Or oField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            Dim j As Integer = oNew.Fields.FindField(oField.Name)
            If j >= 0 Then oNew.Value(j) = oArcFeature.Value(i)
        Next
        oNew.Shape = oPart2
        SetValue(oNew, "IDArc", CStr(MODGIS_F.GetMaxValue(oGAM.oArcFClass, "IDArc", "") + 1))
        SetValue(oNew, "NINI", sNodo)
        SetValue(oNew, "NFIN", sNFin)
        SetLengths(oNew, oPart2)
        oNew.Store()

        oArcFeature.Shape = oPart1
        SetValue(oArcFeature, "NFIN", sNodo)
        SetLengths(oArcFeature, oPart1)
        oArcFeature.Store()
        Return oNew
    End Function

    ''' <summary>
    ''' Stores the network's topology as classified in memory (oProj) in the project geodatabase: for
    ''' each arc its branch (IDRamal), nested-set numbers (L, R) and start and end PKs; for each node its
    ''' branch, generating branch (idRamalGen), flag (FlagNode 1 where idRamalGen names a branch), L, R
    ''' and PK. Only the network sRed ("" the project's). With bAvisa the user is told how many were stored.
    ''' </summary>
    Public Sub NetClass_SaveTopologicalData2(ByVal oProj As cProjecte, ByVal sRed As String, ByVal bAvisa As Boolean)
        Dim oGAM As cGlobalsArcMap = g_oGlobalsArcGis
        If oProj Is Nothing OrElse Not oGAM.GetProjectFClasses(False) Then Exit Sub
        If sRed Is Nothing OrElse sRed = "" Then sRed = oProj.sRED
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"

        Dim dicArcos As New Dictionary(Of String, cArcos)(StringComparer.OrdinalIgnoreCase)
        For Each oArc As cArcos In oProj.lArcos
            If Not dicArcos.ContainsKey(oArc.IDArc) Then dicArcos.Add(oArc.IDArc, oArc)
        Next
        Dim nArcos As Integer = 0, nNodos As Integer = 0
        Dim oCursor As IFeatureCursor = oGAM.oArcFClass.Update(oQF, False)
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oArc As cArcos = Nothing
            If dicArcos.TryGetValue(CStr(FieldValue(oFeature, "IDArc", "")), oArc) Then
                SetValue(oFeature, "IDRamal", oArc.iRamalId)
                SetValue(oFeature, "L", oArc.L)
                SetValue(oFeature, "R", oArc.R)
                SetValue(oFeature, "pk_ini", Math.Round(oArc.pki, 3))
                SetValue(oFeature, "pk_fin", Math.Round(oArc.pkf, 3))
                oCursor.UpdateFeature(oFeature)
                nArcos += 1
            End If
            oFeature = oCursor.NextFeature
        Loop

        Dim dicNodos As New Dictionary(Of String, cNodos)(StringComparer.OrdinalIgnoreCase)
        For Each oNod As cNodos In oProj.lNodes
            If Not dicNodos.ContainsKey(oNod.IDNode) Then dicNodos.Add(oNod.IDNode, oNod)
        Next
        oCursor = oGAM.oNodFClass.Update(oQF, False)
        oFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oNod As cNodos = Nothing
            If dicNodos.TryGetValue(CStr(FieldValue(oFeature, "IDNode", "")), oNod) Then
                SetValue(oFeature, "IDRamal", oNod.idRamal)
                SetValue(oFeature, "idRamalGen", oNod.idRamalGen)
                SetValue(oFeature, "FlagNode", If(oNod.idRamalGen <> -1, 1, 0))
                SetValue(oFeature, "L", oNod.L)
                SetValue(oFeature, "R", oNod.R)
                SetValue(oFeature, "PK", Math.Round(oNod.pK, 3))
                oCursor.UpdateFeature(oFeature)
                nNodos += 1
            End If
            oFeature = oCursor.NextFeature
        Loop
        If bAvisa Then MsgBox("Topología guardada: " & nArcos & " arcos, " & nNodos & " nodos", MsgBoxStyle.Information, "SIGOPRAM")
    End Sub

    ''' <summary>
    ''' "DS" when the arc starts at the point (it runs downstream from the node there), "US" when it
    ''' ends there (the end nearer to the point decides).
    ''' </summary>
    Public Function ArcPosicionFromNode(ByVal oArcFeature As IFeature, ByVal oPoint As IPoint) As String
        Dim oPC As IPointCollection = oArcFeature.Shape
        Dim a As IPoint = oPC.Point(0), b As IPoint = oPC.Point(oPC.PointCount - 1)
        Dim dA As Double = (a.X - oPoint.X) ^ 2 + (a.Y - oPoint.Y) ^ 2
        Dim dB As Double = (b.X - oPoint.X) ^ 2 + (b.Y - oPoint.Y) ^ 2
        Return IIf(dA <= dB, "DS", "US")
    End Function

    ''' <summary>
    ''' Common trench: when the drawn line starts on (within the search tolerance of) a tertiary arc
    ''' (TIPUS "T"), that arc is the trench (oTomGeom) and oRasaGeometry is the drawn line with its
    ''' start moved onto the nearest point of it; otherwise both stay Nothing.
    ''' </summary>
    Public Sub GetRasacomunGeo(ByVal oStart As IPoint, ByVal oLine As IGeometry, ByRef oRasaGeometry As IGeometry, ByRef oTomGeom As IGeometry)
        oRasaGeometry = Nothing
        oTomGeom = Nothing
        Dim oArc As IFeature = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, oStart, "TIPUS='T'", "", -1).NextFeature
        If oArc Is Nothing Then Exit Sub
        oTomGeom = oArc.ShapeCopy
        Dim oOn As IPoint = CType(oTomGeom, IProximityOperator).ReturnNearestPoint(oStart, esriSegmentExtension.esriNoExtension)
        Dim oSrc As IPointCollection = oLine
        Dim oNew As IPointCollection = New Polyline
        CType(oNew, IZAware).ZAware = True
        For i As Integer = 0 To oSrc.PointCount - 1
            If i = 0 Then
                Dim oP As IPoint = New Point
                CType(oP, IZAware).ZAware = True
                oP.PutCoords(oOn.X, oOn.Y)
                oP.Z = oSrc.Point(0).Z
                oNew.AddPoint(oP)
            Else
                oNew.AddPoint(oSrc.Point(i))
            End If
        Next
        oRasaGeometry = oNew
    End Sub

    ''' <summary>
    ''' Puts the exploitations (EXPLOTACIO) of the list in the grouping sAgrupacio: their plots (with
    ''' bParcelas) and their nodes (with bNodos) take it as AGRUPACIO. sNewExplot returns the first
    ''' exploitation moved. False when nothing was moved.
    ''' </summary>
    Public Function CabiaCodigosAgrupExplot2(ByVal lsExplotaciones As List(Of String), ByVal sAgrupacio As String, ByVal bParcelas As Boolean,
                                             ByVal bNodos As Boolean, ByRef sNewExplot As String) As Boolean
        If lsExplotaciones Is Nothing OrElse lsExplotaciones.Count = 0 Then Return False
        Dim lQuoted As New List(Of String)
        For Each sExp As String In lsExplotaciones
            lQuoted.Add("'" & Replace(sExp, "'", "''") & "'")
        Next
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "EXPLOTACIO IN (" & String.Join(",", lQuoted) & ")"
        Dim n As Integer = 0
        Dim lClasses As New List(Of IFeatureClass)
        If bParcelas Then lClasses.Add(g_oGlobalsArcGis.oParFClass)
        If bNodos Then lClasses.Add(g_oGlobalsArcGis.oNodFClass)
        For Each oFClass As IFeatureClass In lClasses
            If oFClass Is Nothing OrElse oFClass.FindField("AGRUPACIO") < 0 Then Continue For
            Dim oCursor As IFeatureCursor = oFClass.Update(oQF, False)
            Dim oFeature As IFeature = oCursor.NextFeature
            Do While Not oFeature Is Nothing
                SetValue(oFeature, "AGRUPACIO", sAgrupacio)
                oCursor.UpdateFeature(oFeature)
                n += 1
                oFeature = oCursor.NextFeature
            Loop
        Next
        If n = 0 Then Return False
        sNewExplot = lsExplotaciones(0)
        Return True
    End Function

    ''' <summary>
    ''' Shows in the map only the nodes, arcs and plots meeting the expressions (an empty one shows
    ''' all); a leading OR/AND left by joining expressions is dropped. sOtros is for other layers,
    ''' none of which is filtered here.
    ''' </summary>
    Public Sub FiltraGeo(ByVal sNodos As String, ByVal sArcos As String, ByVal sParcelas As String, ByVal sOtros As String)
        Dim dicDefs As New Dictionary(Of String, String) From {{"Nodos", sNodos}, {"Arcos", sArcos}, {"Parcelas", sParcelas}}
        For Each kv As KeyValuePair(Of String, String) In dicDefs
            Dim oDef As ESRI.ArcGIS.Carto.IFeatureLayerDefinition = TryCast(MODGIS_F.GetFlayer(kv.Key), ESRI.ArcGIS.Carto.IFeatureLayerDefinition)
            If oDef Is Nothing Then Continue For
            Dim sDef As String = Trim(kv.Value & "")
            For Each sOp As String In New String() {"OR ", "AND "}
                If sDef.StartsWith(sOp, StringComparison.OrdinalIgnoreCase) Then sDef = Trim(sDef.Substring(sOp.Length))
            Next
            oDef.DefinitionExpression = sDef
        Next
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' Cuts the plots (Parcelas) the drawn line crosses: each becomes one plot per piece left on either
    ''' side of the line. The first piece keeps the plot's feature; the others are new plots with its
    ''' attributes and the next ID_PAR. The pieces are separated by a cut 1 mm wide.
    ''' </summary>
    Public Sub CortarParcela(ByVal oLine As IGeometry)
        If oLine Is Nothing OrElse oLine.IsEmpty Then Exit Sub
        Dim oGAM As cGlobalsArcMap = g_oGlobalsArcGis
        If Not oGAM.GetProjectFClasses(False) OrElse oGAM.oParFClass Is Nothing Then Exit Sub
        Dim oCut As IGeometry = CType(oLine, ITopologicalOperator).Buffer(0.0005)
        Dim oCursor As IFeatureCursor = MODGIS_F.SearchUpdateFeature(oGAM.oParFClass, oLine)
        Dim lNuevas As New List(Of KeyValuePair(Of IFeature, IGeometry))
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oRest As IGeometry = CType(oFeature.ShapeCopy, ITopologicalOperator).Difference(oCut)
            Dim oBag As IGeometryCollection = TryCast(CType(oRest, IPolygon4).ExteriorRingBag, IGeometryCollection)
            If Not oBag Is Nothing AndAlso oBag.GeometryCount > 1 Then
                For i As Integer = 0 To oBag.GeometryCount - 1
                    Dim oPiece As IPointCollection = New Polygon
                    oPiece.AddPointCollection(CType(oBag.Geometry(i), IPointCollection))
                    CType(oPiece, IPolygon).Close()
                    If i = 0 Then
                        oFeature.Shape = oPiece
                        oCursor.UpdateFeature(oFeature)
                    Else
                        lNuevas.Add(New KeyValuePair(Of IFeature, IGeometry)(oFeature, oPiece))
                    End If
                Next
            End If
            oFeature = oCursor.NextFeature
        Loop
        Dim lIDPar As Long = MODGIS_F.GetMaxValue(oGAM.oParFClass, "ID_PAR", "")
        For Each kv As KeyValuePair(Of IFeature, IGeometry) In lNuevas
            Dim oNew As IFeature = oGAM.oParFClass.CreateFeature
            For i As Integer = 0 To kv.Key.Fields.FieldCount - 1
                Dim oField As IField = kv.Key.Fields.Field(i)
                If oField.Type = esriFieldType.esriFieldTypeOID Or oField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                Dim j As Integer = oNew.Fields.FindField(oField.Name)
                If j >= 0 Then oNew.Value(j) = kv.Key.Value(i)
            Next
            oNew.Shape = kv.Value
            lIDPar += 1
            SetValue(oNew, "ID_PAR", CStr(lIDPar))
            oNew.Store()
        Next
    End Sub

    ''' <summary>
    ''' Checks a drawn line before it is inserted in the network: the project node at each end
    ''' (oStartNode, oEndNode: an empty node, IDNode Nothing, when there is none) and the arc each end
    ''' lies on (oFirstArc, oLastArc). A line that touches the network only at its end was drawn
    ''' against the flow: bEsReves is True and the ends are swapped. Returns the new arc (its network,
    ''' that of its start or the project's when that is "?", and its type from the types of its end
    ''' nodes, GetArcTipus), or Nothing when the line touches no node or arc of the project.
    ''' </summary>
    Public Function GetInsertTramoArcTipus(ByVal oLine As IPolyline, ByVal oProj As cProjecte, ByRef bEsReves As Boolean, ByRef oStartNode As cNodos,
                                           ByRef oEndNode As cNodos, ByRef oFirstArc As cArcos, ByRef oLastArc As cArcos) As cArcos
        Dim dTol As Double = MODGIS_F.SearchTolerance()
        Dim oPC As IPointCollection = oLine
        Dim oP0 As IPoint = oPC.Point(0), oP1 As IPoint = oPC.Point(oPC.PointCount - 1)
        oStartNode = NodoEn(oProj, oP0, dTol)
        oEndNode = NodoEn(oProj, oP1, dTol)
        oFirstArc = ArcoEn(oProj, oP0, dTol)
        oLastArc = ArcoEn(oProj, oP1, dTol)
        Dim bIni As Boolean = oStartNode.IDNode IsNot Nothing OrElse oFirstArc IsNot Nothing
        Dim bFin As Boolean = oEndNode.IDNode IsNot Nothing OrElse oLastArc IsNot Nothing
        If Not bIni And Not bFin Then Return Nothing
        bEsReves = Not bIni And bFin
        If bEsReves Then
            Dim oNodTmp As cNodos = oStartNode : oStartNode = oEndNode : oEndNode = oNodTmp
            Dim oArcTmp As cArcos = oFirstArc : oFirstArc = oLastArc : oLastArc = oArcTmp
        End If
        Dim oArc As New cArcos
        oArc.RED = IIf(oStartNode.IDNode IsNot Nothing, oStartNode.RED, IIf(oFirstArc IsNot Nothing, oFirstArc?.RED, oProj.sRED))
        If oArc.RED = "?" Then oArc.RED = oProj.sRED
        Dim sStd As String = ""
        Dim sTipoIni As String = IIf(oStartNode.IDNode IsNot Nothing, oStartNode.TIPUS, "NOD")
        Dim sTipoFin As String = IIf(oEndNode.IDNode IsNot Nothing, oEndNode.TIPUS, "NOD")
        oArc.TIPUS = g_oGlobalsArcGis.GetArcTipus(sTipoIni, sTipoFin, sStd, True, False)
        oArc.shape = oLine
        Return oArc
    End Function

    Private Function NodoEn(ByVal oProj As cProjecte, ByVal oP As IPoint, ByVal dTol As Double) As cNodos
        Dim oNod As cNodos = oProj.lNodes.Find(Function(w) Math.Sqrt((w.X - oP.X) ^ 2 + (w.Y - oP.Y) ^ 2) <= dTol)
        If oNod Is Nothing Then oNod = New cNodos
        Return oNod
    End Function

    Private Function ArcoEn(ByVal oProj As cProjecte, ByVal oP As IPoint, ByVal dTol As Double) As cArcos
        Return oProj.lArcos.Find(Function(w) Not w.shape Is Nothing AndAlso CType(w.shape, IProximityOperator).ReturnDistance(oP) <= dTol)
    End Function

    ''' <summary>
    ''' After plots were deleted or moved: the hydrants of each grouping of the list take again the
    ''' exploitations of the plots left in it (EXPLOTACIO, joined with ",") and their number (NTomas);
    ''' lParcelas are the project's plots as they are now.
    ''' </summary>
    Public Sub ActualizaAgrupacioesn2(ByVal lsAgrupaciones As List(Of String), ByVal lParcelas As List(Of cParcelas))
        Dim oHid As IFeatureClass = g_oGlobalsArcGis.oHidFClass
        If oHid Is Nothing OrElse lsAgrupaciones Is Nothing Then Exit Sub
        For Each sAgr As String In lsAgrupaciones.Distinct
            Dim lExplot As List(Of String) = lParcelas.Where(Function(w) String.Equals(w.AGRUPACIO, sAgr, StringComparison.OrdinalIgnoreCase) AndAlso w.EXPLOTACIO <> "") _
                                                      .Select(Function(w) w.EXPLOTACIO).Distinct(StringComparer.OrdinalIgnoreCase).OrderBy(Function(w) w).ToList
            Dim oQF As IQueryFilter = New QueryFilter
            oQF.WhereClause = "AGRUPACIO='" & Replace(sAgr, "'", "''") & "'"
            Dim oCursor As IFeatureCursor = oHid.Update(oQF, False)
            Dim oFeature As IFeature = oCursor.NextFeature
            Do While Not oFeature Is Nothing
                SetValue(oFeature, "EXPLOTACIO", String.Join(",", lExplot))
                SetValue(oFeature, "NTomas", lExplot.Count)
                oCursor.UpdateFeature(oFeature)
                oFeature = oCursor.NextFeature
            Loop
        Next
    End Sub

    Private Sub SetLengths(ByVal oFeature As IFeature, ByVal oPart As IPointCollection)
        Dim d2 As Double = 0, d3 As Double = 0
        For i As Integer = 1 To oPart.PointCount - 1
            Dim a As IPoint = oPart.Point(i - 1), b As IPoint = oPart.Point(i)
            Dim dd As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
            Dim dz As Double = IIf(Double.IsNaN(b.Z - a.Z), 0, b.Z - a.Z)
            d2 += dd
            d3 += Math.Sqrt(dd ^ 2 + dz ^ 2)
        Next
        SetValue(oFeature, "Length_3D", d3)
    End Sub

    Private Function SamePoint(ByVal a As IPoint, ByVal b As IPoint) As Boolean
        Return Math.Abs(a.X - b.X) < 0.000001 And Math.Abs(a.Y - b.Y) < 0.000001
    End Function

    Private Function FieldValue(ByVal oRow As IRowBuffer, ByVal sField As String, ByVal vDefault As Object) As Object
        Dim i As Integer = oRow.Fields.FindField(sField)
        If i < 0 Then Return vDefault
        Dim v As Object = oRow.Value(i)
        If v Is Nothing OrElse IsDBNull(v) Then Return vDefault
        Return v
    End Function

    Private Sub SetValue(ByVal oRow As IRowBuffer, ByVal sField As String, ByVal v As Object)
        Dim i As Integer = oRow.Fields.FindField(sField)
        If i >= 0 Then oRow.Value(i) = IIf(v Is Nothing, DBNull.Value, v)
    End Sub

End Module
