Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' How a drawn line joins the network before it is inserted (InsertarTramoV2RI).
Partial Module modGIS_Editor

    ''' <summary>
    ''' The arc a drawn line makes in the network, Nothing when neither end lies on it: its network (RED)
    ''' and type (GetArcTipus from the node types at its ends; a point on a pipe or a free end counts as
    ''' a plain node, NOD). theStartNode and theEndNode return the nodes at its ends (a node with no
    ''' IDNode where there is none), theFirstConectedArc and theLastConectedArc the pipes its ends lie on.
    ''' When only the end lies on the network the line was drawn towards it: bEsRevesOriginal is True and
    ''' the ends are given the other way round.
    ''' </summary>
    Private Function GetInsertTramoArcTipus(ByVal pLinea As IPolyline, ByVal oProjecte As cProjecte, ByRef bEsRevesOriginal As Boolean,
                                            ByRef theStartNode As cNodos, ByRef theEndNode As cNodos,
                                            ByRef theFirstConectedArc As cArcos, ByRef theLastConectedArc As cArcos) As cArcos
        theStartNode = NodoEnPunto(pLinea.FromPoint, oProjecte)
        theEndNode = NodoEnPunto(pLinea.ToPoint, oProjecte)
        theFirstConectedArc = ArcoEnPunto(pLinea.FromPoint, oProjecte)
        theLastConectedArc = ArcoEnPunto(pLinea.ToPoint, oProjecte)
        Dim bIni As Boolean = theStartNode.IDNode IsNot Nothing OrElse theFirstConectedArc IsNot Nothing
        Dim bFin As Boolean = theEndNode.IDNode IsNot Nothing OrElse theLastConectedArc IsNot Nothing
        If Not bIni AndAlso Not bFin Then Return Nothing
        bEsRevesOriginal = Not bIni
        If bEsRevesOriginal Then
            Dim oNodo As cNodos = theStartNode : theStartNode = theEndNode : theEndNode = oNodo
            Dim oArco As cArcos = theFirstConectedArc : theFirstConectedArc = theLastConectedArc : theLastConectedArc = oArco
        End If
        Dim sRed As String = If(theStartNode.IDNode IsNot Nothing, theStartNode.RED, theFirstConectedArc.RED)
        Dim sStd As String = ""
        Dim oArc As New cArcos
        oArc.RED = sRed
        oArc.TIPUS = g_oGlobalsArcGis.GetArcTipus(If(theStartNode.TIPUS, "NOD"), If(theEndNode.TIPUS, "NOD"), sStd, True, GetTipoProj(sRed, False) = TipoProj.Reg_Interior)
        Return oArc
    End Function

    ''' <summary>The project's node at the point, else a node with no IDNode.</summary>
    Private Function NodoEnPunto(ByVal oPoint As IPoint, ByVal oProjecte As cProjecte) As cNodos
        Dim oFeat As IFeature = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oNodFClass, oPoint).NextFeature
        Dim oNodo As cNodos = Nothing
        If oFeat IsNot Nothing Then oNodo = oProjecte.GetNodo(CStr(oFeat.Value(oFeat.Fields.FindField("IDNode"))))
        Return If(oNodo, New cNodos)
    End Function

    ''' <summary>The project's pipe the point lies on, Nothing when there is none.</summary>
    Private Function ArcoEnPunto(ByVal oPoint As IPoint, ByVal oProjecte As cProjecte) As cArcos
        Dim oFeat As IFeature = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, oPoint).NextFeature
        If oFeat Is Nothing Then Return Nothing
        Return oProjecte.GetArco(CStr(oFeat.Value(oFeat.Fields.FindField("IDArc"))))
    End Function

End Module
