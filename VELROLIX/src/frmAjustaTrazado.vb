' Lists the branches of the network named in sRed whose axis has at least one demand node, and
' snaps each branch the user selects onto its axis polyline in the Ejes_ZM layer. On load, the
' form reads the branch and pipe catalogues, the network model (oProjecte) and every Ejes_ZM
' feature of the network, then offers to generalise axes whose vertices are dense. The adjust
' button calls AjustaTrazadoRamal for each selected branch and refreshes chainages on success.
' That function moves the branch's nodes onto the axis and reshapes the arcs touching them. It
' then splits the axis at the new node positions, writes the pieces back as the branch's arcs with
' new cost and 3D length, and commits one edit transaction. If a node would move farther than the
' tolerance or land on another node, it aborts and restores the in-memory coordinates. sRed must
' be set before the form loads, because Load and the adjustment both read it and the state Load
' builds.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public Class frmAjustaTrazado
    ''' <summary>
    ''' Read from the geo path; here it is used only to take the bUse3DLength setting.
    ''' </summary>
    Dim oMetaGeneral As cMetaGeneral
    Dim oTuberias As cTuberias
    ''' <summary>
    ''' Picks the length used for pipe cost: the 3D length when True, the planar polyline length
    ''' otherwise.
    ''' </summary>
    Dim bUse3d As Boolean
    ''' <summary>
    ''' Branch catalogue of this network, searched by IDRamal while the Ejes_ZM features are scanned
    ''' on load.
    ''' </summary>
    Dim lTabRamals As List(Of cTab_Ramals)
    ''' <summary>
    ''' Pipe catalogue, matched on Referencia against an arc's TUB_MATERIAL to get a unit cost; it
    ''' is loaded once and kept for every adjustment.
    ''' </summary>
    Dim lTuberias As List(Of cTuberias)
    ''' <summary>
    ''' In-memory network model built on load; AjustaTrazadoRamal reads its arcs and nodes and
    ''' writes new X/Y values straight into its node objects.
    ''' </summary>
    Dim oProjecte As cProjecte
    Public sRed As String   ' Referencia de la Red que queremos ajustar trazado de ramales.
    ''' <summary>
    ''' Ordering of the branch list: by NomRamal when True, by IDRamal otherwise; CheckBox1 flips
    ''' it.
    ''' </summary>
    Dim m_ordenaporNombre As Boolean = True

    ''' <summary>
    ''' Builds the list of adjustable branches and checks axis vertex density; everything it loads
    ''' is kept in fields for the adjust button.
    ''' </summary>
    Private Sub frmAjustaTrazado_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oMetaGeneral = New cMetaGeneral(g_oGlobals.sGeoPath)
        bUse3d = oMetaGeneral.bUse3DLength
        Dim oTab_Ramals As New cTab_Ramals(g_oGlobals.sConnString)
        lTabRamals = oTab_Ramals.GetListOfRamlas(sRed)
        oTab_Ramals.Dispose()
        oTuberias = New cTuberias(g_oGlobals.sConnString)
        lTuberias = New List(Of cTuberias)
        lTuberias = oTuberias.GetListTuberies
        oTuberias.Dispose()

        g_oGlobalsArcGis.GetProjectFClasses(False)
        Dim oEjes_ZM As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ejes_ZM", True)

        Dim oQFilter As IQueryFilter = New QueryFilter
        ' Single quotes are doubled so a network name containing an apostrophe stays inside the
        ' SQL literal.
        oQFilter.WhereClause = "Red='" & Replace(sRed, "'", "''") & "'"
        Dim oFCursor As IFeatureCursor = oEjes_ZM.Search(oQFilter, False)
        Dim oFeature As IFeature = oFCursor.NextFeature


        Dim lRamals As New List(Of cTab_Ramals)

        Dim bSort As Boolean = True

        Dim lLinksLength As New List(Of Double)

        oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, cProjecte.Tabla.eixos, True, False, False, True, False, Nothing, False, False)
        'Miramos si tiene Nodos de DADES_GENERALS 
        Dim lNodosConDemanda As List(Of cNodos) = oProjecte.lNodes.FindAll(Function(w) w.idRamalGen <> -1 And w.RED = sRed)
        Dim lRamalesConDemanda = lNodosConDemanda.Select(Function(n) n.idRamalGen).ToList


        Dim sRamalsWithoutTrb As String = ""
        ' Only features with a non-null IDRamal are looked at; each of them feeds the vertex
        ' spacing check, whether or not its branch is listed.
        While Not oFeature Is Nothing

            If Not IsDBNull(oFeature.Value(oFeature.Fields.FindField("IDRamal"))) Then
                Dim iRamalID As Integer = oFeature.Value(oFeature.Fields.FindField("IDRamal"))
                ' An IDRamal missing from the catalogue is neither listed nor reported.
                Dim oRamal As cTab_Ramals = lTabRamals.Find(Function(w) w.IDRamal = iRamalID)

                If Not oRamal Is Nothing Then
                    If lRamalesConDemanda.Contains(oRamal.IDRamal) Then
                        lRamals.Add(oRamal)
                    Else
                        ' IDs build up as "12, 15, "; the trailing separator is trimmed before the
                        ' message is shown.
                        sRamalsWithoutTrb = sRamalsWithoutTrb & iRamalID & ", "
                    End If
                End If
                Dim oPtCol As IPointCollection
                Dim oPoly As IPolycurve = oFeature.ShapeCopy
                oPtCol = oPoly
                ' Average spacing is length divided by vertex count; for example, a 20 m axis with
                ' 41 vertices gives about 0.49 m.
                lLinksLength.Add(oPoly.Length / oPtCol.PointCount)
            End If
            oFeature = oFCursor.NextFeature
        End While

        If m_ordenaporNombre Then
            ' The bound list is what CheckBox1 later re-sorts and what the adjust button reads
            ' through SelectedItems.
            lstEjesM.DataSource = (From x As cTab_Ramals In lRamals Order By x.NomRamal).ToList
        Else
            lstEjesM.DataSource = (From x As cTab_Ramals In lRamals Order By x.IDRamal).ToList
        End If


        ' With no Ejes_ZM features for the network, both the density prompt and the missing-branch
        ' warning are skipped.
        If lLinksLength.Count = 0 Then Exit Sub
        ' The smallest average decides, so a single axis with spacing under 1 is enough to offer
        ' generalising with 0.05 (5 cm, per the prompt).
        Dim iFirstLinkLenght As Double = lLinksLength.Min
        If iFirstLinkLenght < 1 Then 'Desea generalizar Ejes_ZM
            Dim iRes As MsgBoxResult
            iRes = MsgBox("Ejes_ZM con alta densidad de vertices (cada " & Math.Round(iFirstLinkLenght, 3) & " m)" & vbCrLf &
                          "Desea generalizar la capa Ejes_ZM con una toleracia de 5 cm?", MsgBoxStyle.YesNo, "SIGOPRAM")
            If iRes = MsgBoxResult.Yes Then
                g_oGlobalsArcGis.GeneralizaEjesM(0.05)
            End If
        End If

        'Mostramos los ramales que no tengan Benderola (Ramal)
        If sRamalsWithoutTrb <> "" Then
            ' Mid drops the last two characters, so "12, 15, " becomes "12, 15".
            sRamalsWithoutTrb = "Se han detectado Ejes_ZM sin la benderola del IDRamal correspondiente: " & Mid(sRamalsWithoutTrb, 1, Len(sRamalsWithoutTrb) - 2) & "!"
            MsgBox(sRamalsWithoutTrb, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAjustar.Click
        ' CDbl parses with the current culture; text that is not a number throws before any edit
        ' starts.
        Dim iTolerancia As Double = CDbl(TextBox1.Text) + 0
        Dim sNoAdjustedRamals As String = ""
        ' Runs once per click with a fixed 0.5, before any branch is processed and regardless of
        ' the tolerance typed in TextBox1.
        g_oGlobalsArcGis.AjustarInicio_Ejes_ZM(0.5)
        ' Each branch is adjusted in its own transaction, so a failed branch does not undo the
        ' ones already committed; its name and ID are added to the final message.
        For Each oSeleccio As cTab_Ramals In lstEjesM.SelectedItems
            If AjustaTrazadoRamal(oProjecte, sRed, oSeleccio.IDRamal, iTolerancia) Then
                ' Chainages are refreshed only for branches whose adjustment committed.
                g_oGlobalsArcGis.UpdatePksElementosPlanta(oProjecte, sRed, oSeleccio.IDRamal)
            Else
                sNoAdjustedRamals = sNoAdjustedRamals & vbCrLf & "Error en ramal: " & " " & oSeleccio.NomRamal & " (" & oSeleccio.IDRamal & ")"
            End If
        Next
        MsgBox("Proceso de ajuste de ramales concluido" & sNoAdjustedRamals, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Returns True after committing, and False if the branch has no nodes, no axis feature, a node
    ''' beyond tolerance or a node that would overlap another. sRamalID goes unquoted into SQL, so
    ''' it must be numeric text.
    ''' </summary>
    Private Function AjustaTrazadoRamal(ByVal oProjecte As cProjecte, ByVal sRed As String, ByVal sRamalID As String, ByVal dTolerancia As Double) As Boolean

        'Inicializamos el proceso -> seleccionar todos los Nodos del Ramal
        Dim lNodes As New List(Of cNodos)
        ' Collects the distinct start (lNodesArc(0)) and end (lNodesArc(1)) nodes of the branch's
        ' type "R" arcs in this network; Option Compare Text makes "r" match too.
        For Each oArc As cArcos In oProjecte.lArcos.FindAll(Function(w) w.iRamalId = CDbl(sRamalID) And w.TIPUS = "R" And w.RED = sRed)
            Dim oNIni As cNodos = oArc.lNodesArc(0)
            Dim oNFI As cNodos = oArc.lNodesArc(1)

            If Not lNodes.Contains(oNIni) Then lNodes.Add(oNIni)
            If Not lNodes.Contains(oNFI) Then lNodes.Add(oNFI)
        Next

        ' No transaction has started yet, so returning here needs no rollback.
        If lNodes.Count = 0 Then
            MsgBox("No se encontraron nodos del Ramal ID= " & sRamalID, MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return False
        End If

        'Seleccionamos la linia del Eje_M del Ramal ID
        Dim oEjes_ZM As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ejes_ZM", True)

        Dim oQFilter As IQueryFilter = New QueryFilter
        ' Only the first matching axis feature is used.
        oQFilter.WhereClause = "IDRamal =" & sRamalID & " and Red='" & Replace(sRed, "'", "''") & "'"
        Dim oFCursor As IFeatureCursor = oEjes_ZM.Search(oQFilter, False)
        Dim oFeature As IFeature = oFCursor.NextFeature

        If oFeature Is Nothing Then
            MsgBox("Eje_M IDRamal =" & sRamalID & " no encontrado! " & vbCrLf &
                   "Verifique que los campos IDRamal y Red estén correctamente informados.", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return False
        End If

        'Liberamos el cursor para su reutilización
        If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
        ' This geometry is the snapping target for every node, and at the end it is split to make
        ' the branch's new arc shapes.
        Dim oPoly As IGeometry = oFeature.Shape


        'Seleccionaremos las estaciones del Ramal
        Dim oNodFClass As IFeatureClass = g_oGlobalsArcGis.oNodFClass

        oQFilter.WhereClause = "IDRamal=" & sRamalID & " And Red='" & Replace(sRed, "'", "''") & "'"
        ' The cursor walks every node feature of the layer; lNodes decides which ones are
        ' adjusted.
        Dim oFCursorND As IFeatureCursor = oNodFClass.Search(Nothing, False)
        Dim oFeatureND As IFeature = oFCursorND.NextFeature

        ' From here on, every return either aborts or commits this transaction.
        g_oGlobalsArcGis.oTransaction.StartTransaction()

        'Lo hacemos usando la colección de puntos anteriormente guardada para no volver a recorrer todos los nodos
        Dim oDictPts As New Dictionary(Of String, IPoint)
        Dim oNodePath As IPointCollection = New Multipoint
        Dim dicOldXY As New Dictionary(Of cNodos, Double())
        While Not oFeatureND Is Nothing

            Dim sIDNode As String = oFeatureND.Value(oFeatureND.Fields.FindField("idNode"))
            ' Node IDs are compared without regard to case under Option Compare Text.
            Dim oRamNode As cNodos = lNodes.Find(Function(w) w.IDNode = sIDNode)

            If Not oRamNode Is Nothing Then

                Dim oLocPoint As Point = New Point
                oLocPoint = oFeatureND.Shape

                Dim oConduccions As List(Of cArcos) = oRamNode.lArcsFills.FindAll(Function(w) w.TIPUS = "R")
                Dim oROp As IProximityOperator = oPoly
                ' The default new position is the nearest point on the axis, with no extension
                ' past its ends.
                Dim oNodePos As IPoint = oROp.ReturnNearestPoint(oLocPoint, esriSegmentExtension.esriNoExtension)


                ' A node with more than one type "R" child arc is a junction; it takes the first
                ' vertex of an axis instead of the projected point.
                If oConduccions.Count > 1 Then 'Puede suceder que después del ajuste 2 nodos coincidan en el mismo punto 
                    'Cambiará una polilinea ya modificada y por lo tanto su punto de coneción con el nodo ya ajustado
                    'Según la linia que se esté ajustando así será el modo del nodo

                    If oRamNode.idRamal = sRamalID Then
                        'Es el primer que se ajusta. 3 posibles casos:
                        '1. El nodo coincide con el nodo inicial de un Ramal con más de dos Arcos
                        '2. El nodo coincide con el un nodo intermedio del ramal (en una unión de conducción) -> Debe desplazarme el nodo inicial de la conducción
                        '3. El ramal es un ramal simple -> mueves el nodo inicial del ramal
                        Dim first_iRamalID As Integer
                        ' Picks the first child arc of a different branch; if every child belongs
                        ' to this branch, the loop ends holding this branch's own ID.
                        For Each oTmpLink As cArcos In oConduccions
                            first_iRamalID = oTmpLink.iRamalId
                            If first_iRamalID <> CDbl(sRamalID) Then
                                Exit For
                            End If
                        Next
                        'Retrieve line geom from RamalID
                        oQFilter.WhereClause = "IDRamal = " & first_iRamalID & " And Red='" & Replace(sRed, "'", "''") & "'"
                        oFCursor = oEjes_ZM.Search(oQFilter, False)

                        Dim oNodePosTmp = oFCursor.NextFeature
                        ' If no axis exists for that branch, oNodePos keeps the projected point.
                        If Not oNodePosTmp Is Nothing Then
                            Dim Tmp_ramal_geom As IGeometry = oNodePosTmp.Shape
                            Dim dummy2 As IPointCollection = Tmp_ramal_geom
                            dummy2.QueryPoint(0, oNodePos)
                        End If
                    Else
                        ' The node belongs to another branch, so it goes to the first vertex of
                        ' this branch's axis.
                        Dim dummy As IPointCollection = oPoly
                        dummy.QueryPoint(0, oNodePos)
                    End If
                    If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
                End If
                ' Only the planar distance is checked; for example, a move of (3, 4) gives 5,
                ' which aborts with a tolerance of 2.
                Dim dDistNewPos As Double = Math.Sqrt(Math.Pow(oNodePos.X - oLocPoint.X, 2) + Math.Pow(oNodePos.Y - oLocPoint.Y, 2))
                If dDistNewPos > dTolerancia Then
                    MsgBox("Ramal ID=" & sRamalID & ". Nodo " & oRamNode.IDNode & " se desplazaria una distancias demasiado elevadas! Por Seguridad se abortá el proceso de ajuste." & vbCrLf &
                           "Verifique que los ramales estén bien clasificado o aumente tolerancia.", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    CenterMapToPoint(oNodePos.X, oNodePos.Y, True, True, "Node=" & oRamNode.IDNode, Color.Yellow, Color.Red, 10)
                    ' Aborting discards the stored features, but the model's nodes were changed
                    ' directly, so their saved X/Y are written back.
                    g_oGlobalsArcGis.oTransaction.AbortTransaction()
                    For Each kvpOld As KeyValuePair(Of cNodos, Double()) In dicOldXY
                        kvpOld.Key.X = kvpOld.Value(0)
                        kvpOld.Key.Y = kvpOld.Value(1)
                    Next
                    If System.Runtime.InteropServices.Marshal.IsComObject(oFCursorND) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursorND)
                    Return False
                Else
                    ' Dictionary.Add throws if the same idNode appears on two node features.
                    oDictPts.Add(sIDNode, oNodePos)
                    oNodePath.AddPoint(oNodePos)

                    Dim oFCursorArcos As IFeatureCursor

                    Dim lExistingNodes As Boolean = True
                    If lExistingNodes Then
                        'El punto al que queremos ajustar existe en otro Nodo. En el punto de existir no permitimos 
                        ' que exista un punto al que queremos ajustar, por lo cual abortamos.

                        Dim oFCursorExist As IFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oNodFClass, oNodePos, "IDNode<>'" & Replace(oRamNode.IDNode, "'", "''") & "'", "", -1)
                        Dim oNodeFeature As IFeature = oFCursorExist.NextFeature
                        If Not oNodeFeature Is Nothing Then  'ya existe un nodo en la posición buclado
                            MsgBox("Ramal ID=" & sRamalID & ", nodo" & oRamNode.IDNode & " se solaparia con nodo en el mismo punto! Por Seguridad se abortá el proceso de ajuste." & vbCrLf &
                                   "Verifique que los ramales estén bien clasificado o aumente tolerancia.", MsgBoxStyle.Exclamation, "SIGOPRAM")
                            CenterMapToPoint(oNodePos.X, oNodePos.Y, True, True, "Node=" & oRamNode.IDNode, Color.Yellow, Color.Red, 10)
                            g_oGlobalsArcGis.oTransaction.AbortTransaction()
                            For Each kvpOld As KeyValuePair(Of cNodos, Double()) In dicOldXY
                                kvpOld.Key.X = kvpOld.Value(0)
                                kvpOld.Key.Y = kvpOld.Value(1)
                            Next
                            If System.Runtime.InteropServices.Marshal.IsComObject(oFCursorND) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursorND)
                            If System.Runtime.InteropServices.Marshal.IsComObject(oFCursorExist) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursorExist)
                            Return False
                        End If
                        If System.Runtime.InteropServices.Marshal.IsComObject(oFCursorExist) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursorExist)


                        ' Original coordinates are saved only the first time, so a restore returns
                        ' the values from before the adjustment.
                        If Not dicOldXY.ContainsKey(oRamNode) Then dicOldXY.Add(oRamNode, New Double() {oRamNode.X, oRamNode.Y})
                        oRamNode.X = oNodePos.X
                        oRamNode.Y = oNodePos.Y


                        'Retrieve LINIA and move its first/last vertex 
                        oFeatureND.Shape = oNodePos

                        oFeatureND.Value(oFeatureND.Fields.FindField("X")) = oNodePos.X
                        oFeatureND.Value(oFeatureND.Fields.FindField("Y")) = oNodePos.Y

                        If oRamNode.TIPUS <> "RES" Then
                            oFeatureND.Value(oFeatureND.Fields.FindField("Z")) = MODGIS_F.GetPixelValue(g_oGlobalsArcGis.oMDT, oNodePos, g_oGlobalsArcGis.oSRVector)
                        End If
                        oFeatureND.Store()


                        'Por si el nodo que ajusto no pertenece a la polilinea del Ramal, buscamos 
                        'los elementos que conectan en el nodo (para cambiarles la geometria)
                        oFCursorArcos = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, oLocPoint, "", "", -1)
                        Dim oFeatureArc As IFeature = oFCursorArcos.NextFeature   'Buscamos todos los Arcos que vertices compartan el nodo 

                        While Not oFeatureArc Is Nothing    'Encontrado elemento de Arco que contiene punto a mover

                            Dim sIDNiArc As String = oFeatureArc.Value(oFeatureArc.Fields.FindField("NINI"))

                            Dim oCol As IPolyline2 = oFeatureArc.Shape
                            Dim oPtCO As IPointCollection = oCol

                            ' An arc whose NINI is this node has its first vertex moved; any other
                            ' arc found here is treated as ending at the node and has its last
                            ' vertex moved.
                            If sIDNiArc = sIDNode Then
                                oPtCO.UpdatePoint(0, oNodePos)

                                'Con más de 2 puntos, de forma que puedan existir ramales de más de 2 puntos, no hay 
                                'ningún problema ya que la polilinea a la que queremos ajustar existe, y la puedo cambiar (eje_m)

                                For i As Integer = 1 To oPtCO.PointCount - 2 Step 1
                                    Dim oP1 As IPoint = New Point
                                    Dim oP2 As IPoint = New Point
                                    oPtCO.QueryPoint(i, oP1)
                                    oPtCO.QueryPoint(i + 1, oP2)

                                    Dim oLine As IPolyline = g_oGlobalsArcGis.GetPolylineFromPoints(oP1, oP2)
                                    Dim oRelOper As IRelationalOperator2 = oLine
                                    If oRelOper.IsNear(oNodePos, 0.0001) Then
                                        oPtCO.RemovePoints(1, i)
                                        Exit For
                                    End If
                                Next
                            Else
                                oPtCO.UpdatePoint(oPtCO.PointCount - 1, oNodePos)

                                ' Finds the first segment that touches the new end and removes the
                                ' vertices between it and the end; with 5 vertices and a hit on
                                ' segment 1–2, vertices 2 and 3 go. The last segment always
                                ' touches, so at worst nothing is removed.
                                For i As Integer = 0 To oPtCO.PointCount - 2 Step 1
                                    Dim oP1 As IPoint = New Point
                                    Dim oP2 As IPoint = New Point
                                    oPtCO.QueryPoint(i, oP1)
                                    oPtCO.QueryPoint(i + 1, oP2)

                                    Dim oLine As IPolyline = g_oGlobalsArcGis.GetPolylineFromPoints(oP1, oP2)
                                    Dim oRelOper As IRelationalOperator2 = oLine
                                    If oRelOper.IsNear(oNodePos, 0.0001) Then
                                        oPtCO.RemovePoints(i + 1, oPtCO.PointCount - i - 2)
                                        Exit For
                                    End If
                                Next
                            End If

                            'Actualizamos a la base de datos
                            Dim oArcLine As IPolyline = oPtCO
                            oFeatureArc.Shape = oArcLine

                            'Calculamos sus longitudes dstr e tram
                            Dim lenght_3d As Double = g_oGlobalsArcGis.Get3DLengthFromFeatuere(oFeatureArc)
                            Dim length_for_costs As Double
                            ' Variables para recostar.
                            If bUse3d Then
                                length_for_costs = lenght_3d
                            Else
                                length_for_costs = oArcLine.Length
                            End If

                            'Calculamos el coste y el Shape_Length
                            If Not IsDBNull(oFeatureArc.Value(oFeatureArc.Fields.FindField("TUB_MATERIAL"))) Then
                                Dim sTUB_MATERIAL As String = oFeatureArc.Value(oFeatureArc.Fields.FindField("TUB_MATERIAL"))
                                Dim oTuberies As cTuberias = lTuberias.Find(Function(w) w.Referencia = sTUB_MATERIAL)
                                If Not oTuberies Is Nothing Then
                                    oFeatureArc.Value(oFeatureArc.Fields.FindField("TUB_COSTE")) = oTuberies.Coste * length_for_costs
                                End If
                            Else
                                oFeatureArc.Value(oFeatureArc.Fields.FindField("TUB_COSTE")) = 0
                            End If

                            oFeatureArc.Value(oFeatureArc.Fields.FindField("Length_3d")) = lenght_3d
                            oFeatureArc.Store()

                            'Buscamos el siguiente Arco
                            oFeatureArc = oFCursorArcos.NextFeature

                        End While
                    End If
                    'Liberamos el cursor para poder usarlo con el siguiente nodo (si existe)
                    If System.Runtime.InteropServices.Marshal.IsComObject(oFCursorArcos) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursorArcos)
                    ' The node cursor moves on only after this node and its arcs are stored.
                    oFeatureND = oFCursorND.NextFeature
                End If 'After searching for nodes
            Else
                oFeatureND = oFCursorND.NextFeature
            End If
        End While

        If System.Runtime.InteropServices.Marshal.IsComObject(oFCursorND) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursorND)

        'Geometria del Eje_M
        Dim oPolycurve As IPolycurve2 = oPoly
        ' Splits the axis at every adjusted node position into separate parts, one per stretch
        ' between nodes, without projecting the points onto the curve.
        oPolycurve.SplitAtPoints(oNodePath.EnumVertices, False, True, 100)

        Dim oGeomColl As IGeometryCollection = oPolycurve

        Dim dicPolyLines As New Dictionary(Of String, IPolyline)
        For i As Integer = 0 To oGeomColl.GeometryCount - 1 Step 1
            Dim sIDI As String
            Dim oPointCollection As IPointCollection = oGeomColl.Geometry(i)
            Dim oPolyline As Polyline = New Polyline

            For j As Integer = 0 To oPointCollection.PointCount - 1 Step 1
                CType(oPolyline, IPointCollection).AddPoint(oPointCollection.Point(j))
            Next

            Dim oFPoint As IPoint = oPointCollection.Point(0)

            ' "-1" marks a part whose first vertex is not exactly one of the stored positions; no
            ' arc then matches and the part is dropped.
            sIDI = -1
            For Each oEntry In oDictPts
                If oEntry.Value.X = oFPoint.X And oEntry.Value.Y = oFPoint.Y Then
                    sIDI = oEntry.Key
                    Exit For
                End If
            Next

            'Buscamos el Arco al que pertenece, ya que queremos conservar su ID original!
            Dim oArcoID As cArcos = oProjecte.lArcos.Find(Function(w) w.NINI = sIDI And w.iRamalId = sRamalID And w.TIPUS = "R")
            If Not oArcoID Is Nothing Then
                ' Add throws if two parts resolve to the same arc.
                dicPolyLines.Add(oArcoID.IDArc, oPolyline)
            End If
        Next

        'Añadimos los cambios a la Base de datos
        Dim dPolyLine As IPolyline

        oQFilter.WhereClause = "IDRamal=" & sRamalID & " and Red ='" & Replace(sRed, "'", "''") & "'"

        'Reset Cursor
        oFCursor = g_oGlobalsArcGis.oArcFClass.Search(oQFilter, False)
        oFeature = oFCursor.NextFeature


        While Not oFeature Is Nothing
            Dim sIDArc As String = oFeature.Value(oFeature.Fields.FindField("IDArc"))
            If dicPolyLines.ContainsKey(sIDArc) Then
                'Recuperamos la polilinea
                dicPolyLines.TryGetValue(sIDArc, dPolyLine)
                oFeature.Shape = dPolyLine


                'Calculamos sus longitudes dstr e tram
                Dim lenght_3d As Double = g_oGlobalsArcGis.Get3DLengthFromFeatuere(oFeature)
                Dim length_for_costs As Double
                ' Variables para recostar.
                If bUse3d Then
                    length_for_costs = lenght_3d
                Else
                    length_for_costs = dPolyLine.Length
                End If

                'Calculamos el coste y el Shape_Length
                If Not IsDBNull(oFeature.Value(oFeature.Fields.FindField("TUB_MATERIAL"))) Then
                    Dim sTUB_MATERIAL As String = oFeature.Value(oFeature.Fields.FindField("TUB_MATERIAL"))
                    Dim oTuberies As cTuberias = lTuberias.Find(Function(w) w.Referencia = sTUB_MATERIAL)
                    If Not oTuberies Is Nothing Then
                        oFeature.Value(oFeature.Fields.FindField("TUB_COSTE")) = oTuberies.Coste * length_for_costs
                    End If
                Else
                    oFeature.Value(oFeature.Fields.FindField("TUB_COSTE")) = 0
                End If

                oFeature.Value(oFeature.Fields.FindField("Length_3d")) = lenght_3d
                oFeature.Store()
                oFeature = oFCursor.NextFeature
            Else
                oFeature = oFCursor.NextFeature
            End If
        End While

        'Liberamos el ultimo cursor usado en el proceso de ajuste. 
        If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
        ' Reached only when no check failed; the model's nodes keep their new coordinates.
        g_oGlobalsArcGis.oTransaction.CommitTransaction()
        Return True
    End Function


    ''' <summary>
    ''' Clears the global form reference and shows the main window again.
    ''' </summary>
    Private Sub frmAjustaTrazado_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        theAjustaTrazadoForm.Dispose()
        theAjustaTrazadoForm = Nothing
        g_App.Visible = True
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs)
        ' Dots are turned into the current culture's decimal separator before CDbl, so "0.05"
        ' parses whatever that separator is.
        Dim dTolerancia As Double = CDbl(Replace(InputBox("Tolerancia (m)", "", "", -1, -1), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
        g_oGlobalsArcGis.GeneralizaEjesM(dTolerancia)
    End Sub

    Private Sub lstEjesM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstEjesM.SelectedIndexChanged

    End Sub

    Private Sub lstEjesM_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lstEjesM.MouseDoubleClick


    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Flips the ordering flag and re-sorts the branches already bound to the list, without
        ' querying the data again.
        m_ordenaporNombre = Not (m_ordenaporNombre)
        Dim lRamals As List(Of cTab_Ramals) = lstEjesM.DataSource
        If m_ordenaporNombre Then
            lRamals = (From x As cTab_Ramals In lRamals Order By x.NomRamal).ToList
        Else
            lRamals = (From x As cTab_Ramals In lRamals Order By x.IDRamal).ToList
        End If

        lstEjesM.DataSource = lRamals
    End Sub
End Class
