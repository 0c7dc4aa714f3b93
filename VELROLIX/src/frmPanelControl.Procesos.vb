Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Text.RegularExpressions

' The jobs of the control panel's "Calcular" (frmPanelControl.Calcular.vb) that the form calls by name. The
' panel is a screen of another version that nothing opens; these work on this version's geodatabase
' (g_GeoPath): they read and write only the fields its classes have (a missing field is skipped).
Partial Public Class frmPanelControl

    ' ---- helpers ----

    Private Function GetFClassFromGeoDataBase(ByVal sGeoPath As String, ByVal sName As String) As IFeatureClass
        Return g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, sName, False)
    End Function

    ''' <summary>The network named by a filter such as " AND Nodos.RED='R1'" ("" when it names none).</summary>
    Private Shared Function RedDelFiltro(ByVal sFiltro As String) As String
        If sFiltro Is Nothing Then Return ""
        Dim m As Match = Regex.Match(sFiltro, "RED\s*=\s*'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value.Replace("''", "'"), "")
    End Function

    ''' <summary>A where clause without a leading AND/OR ("" stays "").</summary>
    Private Shared Function Where(ByVal sFiltro As String) As String
        If sFiltro Is Nothing Then Return ""
        Return Regex.Replace(sFiltro.Trim, "^(AND|OR)\s+", "", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>The features of a class that meet a where clause ("" all), read into a list.</summary>
    Private Function Features(ByVal pFClass As IFeatureClass, ByVal sWhere As String, Optional ByVal bUpdate As Boolean = False) As List(Of IFeature)
        Dim l As New List(Of IFeature)
        If pFClass Is Nothing Then Return l
        Dim pQF As IQueryFilter = New QueryFilterClass
        pQF.WhereClause = Where(sWhere)
        Dim pCursor As IFeatureCursor = pFClass.Search(pQF, False)
        Dim pFeat As IFeature = pCursor.NextFeature
        Do While pFeat IsNot Nothing
            l.Add(pFeat)
            pFeat = pCursor.NextFeature
        Loop
        Return l
    End Function

    Private Shared Function Red(ByVal sRed As String) As String
        Return "RED='" & Replace(sRed, "'", "''") & "'"
    End Function

    ''' <summary>Terrain elevation at (x, y) from the project's terrain model; NaN without one or outside it.</summary>
    Private Shared Function CotaMDT(ByVal x As Double, ByVal y As Double) As Double
        Dim oMDT = g_oGlobalsArcGis.oMDT
        If oMDT Is Nothing Then Return Double.NaN
        Try
            Dim v As Object = oMDT.GetPixelValue(0, oMDT.ToPixelColumn(x), oMDT.ToPixelRow(y))
            If v Is Nothing OrElse IsDBNull(v) Then Return Double.NaN
            Return CDbl(v)
        Catch ex As Exception
            Return Double.NaN
        End Try
    End Function

    ' ---- jobs ----

    ''' <summary>
    ''' "Actualiza coordenadas": writes X, Y and Z of each point of class sTabla (of the network the
    ''' filter names, when the class has RED) from its shape. bSoloVacios: only where X is empty.
    ''' </summary>
    Private Sub Actualiza_Puntos_X_Y_Z(ByVal sTabla As String, ByVal sFiltro As String, ByVal bSoloVacios As Boolean)
        Dim pFClass As IFeatureClass = GetFClassFromGeoDataBase(g_GeoPath, sTabla)
        If pFClass Is Nothing Then Exit Sub
        Dim sRed As String = RedDelFiltro(sFiltro)
        Dim sWhere As String = If(sRed <> "" And pFClass.FindField("RED") >= 0, Red(sRed), "")
        For Each pFeat As IFeature In Features(pFClass, sWhere)
            If bSoloVacios AndAlso GetFieldText(pFeat, "X") <> "" Then Continue For
            Dim pPoint As IPoint = TryCast(pFeat.Shape, IPoint)
            If pPoint Is Nothing AndAlso TypeOf pFeat.Shape Is IArea Then pPoint = CType(pFeat.Shape, IArea).Centroid
            If pPoint Is Nothing Then Continue For
            Dim b As Boolean = SetFieldText(pFeat, "X", CStr(pPoint.X)) Or SetFieldText(pFeat, "Y", CStr(pPoint.Y))
            If CType(pPoint, IZAware).ZAware AndAlso Not Double.IsNaN(pPoint.Z) Then b = SetFieldText(pFeat, "Z", CStr(pPoint.Z)) Or b
            If b Then pFeat.Store()
        Next
    End Sub

    ''' <summary>"Actualiza coordenadas Puntos Z": X, Y and Z of the critical points (Puntos_Z) meeting sWhere.</summary>
    Private Sub ActualizaPuntosZ(ByVal sWhere As String)
        For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Puntos_Z"), sWhere)
            Dim pPoint As IPoint = TryCast(pFeat.Shape, IPoint)
            If pPoint Is Nothing Then Continue For
            SetFieldText(pFeat, "X", CStr(pPoint.X))
            SetFieldText(pFeat, "Y", CStr(pPoint.Y))
            Dim dZ As Double = CotaMDT(pPoint.X, pPoint.Y)
            If Double.IsNaN(dZ) AndAlso CType(pPoint, IZAware).ZAware Then dZ = pPoint.Z
            If Not Double.IsNaN(dZ) Then SetFieldText(pFeat, "Z", CStr(dZ))
            pFeat.Store()
        Next
    End Sub

    ''' <summary>
    ''' "Renumerar red": with bRenumera, gives the nodes IDNode lMinNodos, lMinNodos+1... and the arcs
    ''' IDArc lMinArcos... (in OBJECTID order) and carries the new node ids into the arcs' NINI/NFin
    ''' and the IDNode of the plots, hydrants, intakes and critical points.
    ''' </summary>
    Private Sub Recodifica_OIDs(ByVal sGeoPath As String, ByVal bRenumera As Boolean, ByVal lMinArcos As Long, ByVal lMinNodos As Long)
        If Not bRenumera Then Exit Sub
        Dim dNodos As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim lId As Long = lMinNodos
        For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(sGeoPath, "Nodos"), "").OrderBy(Function(f) f.OID)
            Dim sOld As String = GetFieldText(pFeat, "IDNode")
            If sOld <> "" AndAlso Not dNodos.ContainsKey(sOld) Then dNodos(sOld) = CStr(lId)
            SetFieldText(pFeat, "IDNode", CStr(lId))
            pFeat.Store()
            lId += 1
        Next
        lId = lMinArcos
        For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(sGeoPath, "Arcos"), "").OrderBy(Function(f) f.OID)
            SetFieldText(pFeat, "IDArc", CStr(lId))
            For Each sCampo As String In {"NINI", "NFin", "IDNode"}
                Dim s As String = GetFieldText(pFeat, sCampo)
                If dNodos.ContainsKey(s) Then SetFieldText(pFeat, sCampo, dNodos(s))
            Next
            pFeat.Store()
            lId += 1
        Next
        ' IDNode and ID_HID (the hydrant node) of the plots, hydrants, intakes and critical points.
        For Each sClase As String In {"Parcelas", "Hidrantes", "Tomas_Lin", "Puntos_Z"}
            For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(sGeoPath, sClase), "")
                Dim b As Boolean = False
                For Each sCampo As String In {"IDNode", "ID_HID"}
                    Dim s As String = GetFieldText(pFeat, sCampo)
                    If dNodos.ContainsKey(s) Then b = SetFieldText(pFeat, sCampo, dNodos(s)) Or b
                Next
                If b Then pFeat.Store()
            Next
        Next
    End Sub

    ''' <summary>
    ''' "Arreglar estructura": stores a project setting in MetaGeneral, in the column of that name when
    ''' the table has one (this version keeps no structure version there, so "Version" changes nothing).
    ''' </summary>
    Private Sub SetMetaInfo(ByVal sClave As String, ByVal sValor As String)
        Dim oTable As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_GeoPath, "MetaGeneral")
        If oTable Is Nothing OrElse oTable.FindField(sClave) < 0 Then Exit Sub
        Dim oCursor As ICursor = oTable.Search(Nothing, False)
        Dim oRow As IRow = oCursor.NextRow
        Do While oRow IsNot Nothing
            If SetFieldText(oRow, sClave, sValor) Then oRow.Store()
            oRow = oCursor.NextRow
        Loop
    End Sub

    ''' <summary>Closes the connection opened with OpenGeoCon.</summary>
    Private Sub CloseDioCon()
        CloseGeoCon()
    End Sub

    ''' <summary>"Inicializar capa Parcelas": plots with no network get "?" (no network yet), as "Codificar" expects.</summary>
    Private Sub InicializaParcelario()
        For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Parcelas"), "RED IS NULL OR RED=''")
            SetFieldText(pFeat, "RED", "?")
            pFeat.Store()
        Next
    End Sub

    ''' <summary>
    ''' "Calcular área neta": the plot area less its non-cultivable parts (Incultivables), in the
    ''' plots' Area_neta field when they have one; the total goes to the status bar.
    ''' </summary>
    Private Sub CalculaAreaNeta(ByVal sFiltro As String)
        Dim lInc As List(Of IFeature) = Features(GetFClassFromGeoDataBase(g_GeoPath, "Incultivables"), "")
        Dim dTotal As Double = 0
        For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Parcelas"), sFiltro)
            Dim pPar As IGeometry = pFeat.Shape
            If pPar Is Nothing OrElse Not TypeOf pPar Is IArea Then Continue For
            Dim dArea As Double = CType(pPar, IArea).Area
            For Each pInc As IFeature In lInc
                If pInc.Shape Is Nothing OrElse CType(pPar, IRelationalOperator).Disjoint(pInc.Shape) Then Continue For
                Dim pCut As IGeometry = CType(pPar, ITopologicalOperator).Intersect(pInc.Shape, esriGeometryDimension.esriGeometry2Dimension)
                If pCut IsNot Nothing AndAlso TypeOf pCut Is IArea Then dArea -= CType(pCut, IArea).Area
            Next
            If SetFieldText(pFeat, "Area_neta", CStr(Math.Round(dArea, 2))) Then pFeat.Store()
            dTotal += dArea
        Next
        g_StatusBar.Message(0) = "Área neta: " & Math.Round(dTotal / 10000, 2) & " ha"
    End Sub

    ''' <summary>
    ''' "Codificar parcelas con red": each plot meeting sFiltroParcelas takes the network of its
    ''' hydrant node (ID_HID among the nodes meeting sFiltroNodos) and Rega "SI"; a plot whose hydrant
    ''' is not among them gets Rega "NO".
    ''' </summary>
    Private Sub MarcaAbastecidas(ByVal sFiltroParcelas As String, ByVal sFiltroNodos As String)
        Dim dNodos As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pNode As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), sFiltroNodos)
            dNodos(GetFieldText(pNode, "IDNode")) = GetFieldText(pNode, "RED")
        Next
        For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Parcelas"), sFiltroParcelas)
            Dim sHid As String = GetFieldText(pFeat, "ID_HID")
            If dNodos.ContainsKey(sHid) Then
                SetFieldText(pFeat, "RED", dNodos(sHid))
                SetFieldText(pFeat, "Rega", "SI")
            Else
                SetFieldText(pFeat, "Rega", "NO")
            End If
            pFeat.Store()
        Next
    End Sub

    ''' <summary>
    ''' "Crea agrupaciones y explotaciones": this version keeps them as plot fields; a plot with no
    ''' grouping takes its hydrant (ID_HID), one with no holding its own plot id.
    ''' </summary>
    Private Sub CreaAgrupaciones(ByVal sWhere As String)
        For Each pFeat As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Parcelas"), sWhere)
            Dim b As Boolean = False
            If GetFieldText(pFeat, "AGRUPACIO") = "" AndAlso GetFieldText(pFeat, "ID_HID") <> "" Then b = SetFieldText(pFeat, "AGRUPACIO", GetFieldText(pFeat, "ID_HID"))
            If GetFieldText(pFeat, "Explotacio") = "" AndAlso GetFieldText(pFeat, "ID_PAR") <> "" Then b = SetFieldText(pFeat, "Explotacio", GetFieldText(pFeat, "ID_PAR")) Or b
            If b Then pFeat.Store()
        Next
    End Sub

    ''' <summary>
    ''' "Dimensiona tomas": an intake point (Tomas_Lin) for each intake node (TOM) meeting sWhere, at
    ''' the centre of its plots (bCentro) or at the node; existing intakes are moved there.
    ''' </summary>
    Private Sub dibujatomas(ByVal sWhere As String, ByVal bCentro As Boolean)
        Dim pTomas As IFeatureClass = GetFClassFromGeoDataBase(g_GeoPath, "Tomas_Lin")
        If pTomas Is Nothing Then Exit Sub
        Dim lParcelas As List(Of IFeature) = Features(GetFClassFromGeoDataBase(g_GeoPath, "Parcelas"), "")
        For Each pNode As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), "(" & Where(sWhere) & ") AND TIPUS='TOM'")
            Dim sID As String = GetFieldText(pNode, "IDNode")
            Dim pPoint As IPoint = TryCast(pNode.Shape, IPoint)
            If pPoint Is Nothing Then Continue For
            If bCentro Then
                Dim lMias = lParcelas.Where(Function(p) GetFieldText(p, "IDNode") = sID And TypeOf p.Shape Is IArea).ToList()
                If lMias.Count > 0 Then
                    Dim c As New PointClass
                    c.PutCoords(lMias.Average(Function(p) CType(p.Shape, IArea).Centroid.X), lMias.Average(Function(p) CType(p.Shape, IArea).Centroid.Y))
                    pPoint = c
                End If
            End If
            Dim pToma As IFeature = Features(pTomas, "IDNode='" & Replace(sID, "'", "''") & "'").FirstOrDefault()
            If pToma Is Nothing Then pToma = pTomas.CreateFeature()
            pToma.Shape = pPoint
            SetFieldText(pToma, "IDNode", sID)
            SetFieldText(pToma, "RED", GetFieldText(pNode, "RED"))
            SetFieldText(pToma, "TIPUS", "TOM")
            SetFieldText(pToma, "EXPLOTACIO", GetFieldText(pNode, "Explotacio"))
            SetFieldText(pToma, "AGRUPACIO", GetFieldText(pNode, "AGRUPACIO"))
            Dim dQ As Double = GetFieldDouble(pNode, "TUB_Q")
            SetFieldText(pToma, "Q_ls", CStr(dQ))
            SetFieldText(pToma, "Q_m3h", CStr(Math.Round(dQ * 3.6, 3)))
            pToma.Store()
        Next
    End Sub

    ''' <summary>
    ''' "Dimensiona hidrantes": each hydrant node (HID) meeting sWhere takes the hydrant type of
    ''' TAB_HIDRANTES whose flow range (m3/h) holds its flow (TUB_Q, l/s): DN from DN_CUELLO, TIPO from Tipo2.
    ''' </summary>
    Private Sub DimensionaHidrantesTipo2(ByVal sWhere As String)
        Dim oTable As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_GeoPath, "TAB_HIDRANTES")
        If oTable Is Nothing Then Exit Sub
        Dim lTipos As New List(Of IRow)
        Dim oCursor As ICursor = oTable.Search(Nothing, False)
        Dim oRow As IRow = oCursor.NextRow
        Do While oRow IsNot Nothing
            lTipos.Add(oRow)
            oRow = oCursor.NextRow
        Loop
        lTipos = lTipos.OrderBy(Function(r) GetFieldDouble(r, "Q_Max")).ToList()
        For Each pNode As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), "(" & Where(sWhere) & ") AND TIPUS='HID'")
            Dim dQm3h As Double = GetFieldDouble(pNode, "TUB_Q") * 3.6
            Dim oTipo As IRow = lTipos.FirstOrDefault(Function(r) dQm3h >= GetFieldDouble(r, "Q_Min") And dQm3h <= GetFieldDouble(r, "Q_Max"))
            If oTipo Is Nothing Then Continue For
            Dim sDN As String = Regex.Match(GetFieldText(oTipo, "DN_CUELLO"), "[\d.]+").Value
            If sDN <> "" Then SetFieldText(pNode, "DN", sDN)
            SetFieldText(pNode, "TIPO", GetFieldText(oTipo, "Tipo2"))
            pNode.Store()
        Next
    End Sub

    ''' <summary>
    ''' The automatic set-point pressure of an intake: the pressure its critical points (Puntos_Z of the
    ''' node) need, PMIN plus their height over the node; without critical points its own PMin.
    ''' </summary>
    Private Function PMinAuto(ByVal pNode As IFeature, ByVal lPuntosZ As List(Of IFeature)) As Double
        Dim sID As String = GetFieldText(pNode, "IDNode")
        Dim dZNodo As Double = GetFieldDouble(pNode, "Z")
        Dim lMios = lPuntosZ.Where(Function(p) GetFieldText(p, "IDNode") = sID).ToList()
        If lMios.Count = 0 Then Return GetFieldDouble(pNode, "PMin")
        Return lMios.Max(Function(p) GetFieldDouble(p, "PMIN") + GetFieldDouble(p, "Z") - dZNodo)
    End Function

    ''' <summary>
    ''' "Asignar PMinAuto al campo": writes the automatic set-point pressure of the nodes meeting sWhere
    ''' into field sCampo ("PMin", or "PMinAuto", kept in PMinH when the nodes have no such field).
    ''' </summary>
    Private Sub SetFieldToPMinAuto(ByVal sWhere As String, ByVal sCampo As String, ByVal sRed As String)
        Dim pNodos As IFeatureClass = GetFClassFromGeoDataBase(g_GeoPath, "Nodos")
        If pNodos Is Nothing Then Exit Sub
        If pNodos.FindField(sCampo) < 0 AndAlso sCampo = "PMinAuto" Then sCampo = "PMinH"
        Dim lPuntosZ As List(Of IFeature) = Features(GetFClassFromGeoDataBase(g_GeoPath, "Puntos_Z"), Red(sRed))
        For Each pNode As IFeature In Features(pNodos, sWhere)
            If SetFieldText(pNode, sCampo, CStr(Math.Round(PMinAuto(pNode, lPuntosZ), 2))) Then pNode.Store()
        Next
    End Sub

    ''' <summary>
    ''' "Ajustar PMin según dZ ficticio de balsa": the critical nodes meeting sWhere (dynamic pressure
    ''' below their PMin) take as PMin the pressure they get with the reservoir dZ metres higher.
    ''' </summary>
    Private Sub AjustarPMinNodosCriticos(ByVal sWhere As String, ByVal dZ As Double, ByVal sRed As String)
        For Each pNode As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), sWhere)
            Dim dPDin As Double = GetFieldDouble(pNode, "Nod_PDinamica")
            If GetFieldText(pNode, "Nod_PDinamica") = "" OrElse dPDin >= GetFieldDouble(pNode, "PMin") Then Continue For
            If SetFieldText(pNode, "PMin", CStr(Math.Round(dPDin + dZ, 2))) Then pNode.Store()
        Next
    End Sub

    ''' <summary>Path length from the network's reservoir (RES node) to each node, along the arcs.</summary>
    Private Function DistanciasDesdeOrigen(ByVal sRed As String, ByRef sOrigen As String) As Dictionary(Of String, Double)
        Dim dAdj As New Dictionary(Of String, List(Of KeyValuePair(Of String, Double)))(StringComparer.OrdinalIgnoreCase)
        For Each pArc As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Arcos"), Red(sRed))
            Dim a As String = GetFieldText(pArc, "NINI"), b As String = GetFieldText(pArc, "NFin")
            Dim dL As Double = GetFieldDouble(pArc, "Length_3D")
            If dL = 0 Then dL = GetFieldDouble(pArc, "Shape_Length")
            If dL = 0 AndAlso TypeOf pArc.Shape Is ICurve Then dL = CType(pArc.Shape, ICurve).Length
            For Each s As String In {a, b}
                If Not dAdj.ContainsKey(s) Then dAdj(s) = New List(Of KeyValuePair(Of String, Double))
            Next
            dAdj(a).Add(New KeyValuePair(Of String, Double)(b, dL))
            dAdj(b).Add(New KeyValuePair(Of String, Double)(a, dL))
        Next
        Dim dDist As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
        Dim pRes As IFeature = Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), Red(sRed) & " AND TIPUS='RES'").FirstOrDefault()
        If pRes Is Nothing Then Return dDist
        sOrigen = GetFieldText(pRes, "IDNode")
        dDist(sOrigen) = 0
        Dim q As New Queue(Of String)
        q.Enqueue(sOrigen)
        Do While q.Count > 0
            Dim s As String = q.Dequeue()
            If Not dAdj.ContainsKey(s) Then Continue Do
            For Each kv In dAdj(s)
                If Not dDist.ContainsKey(kv.Key) Then
                    dDist(kv.Key) = dDist(s) + kv.Value
                    q.Enqueue(kv.Key)
                End If
            Next
        Loop
        Return dDist
    End Function

    ''' <summary>
    ''' "Estudiar criticidad" by sTipo: the node of network sRed with the highest static pressure
    ''' (PMAX), the steepest mean hydraulic gradient from the reservoir (J: head lost over path length),
    ''' the longest path (L), or the pipe with the highest velocity (V); shown and selected on the map.
    ''' </summary>
    Private Sub PendienteHidraulicaMedia(ByVal sRed As String, ByVal sTipo As String)
        Dim sOrigen As String = ""
        Dim dDist As Dictionary(Of String, Double) = DistanciasDesdeOrigen(sRed, sOrigen)
        Dim lNodos As List(Of IFeature) = Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), Red(sRed))
        Dim pRes As IFeature = lNodos.FirstOrDefault(Function(n) GetFieldText(n, "IDNode") = sOrigen)
        Dim dHRes As Double = If(pRes Is Nothing, 0, GetFieldDouble(pRes, "Z") + GetFieldDouble(pRes, "Nod_PDinamica"))
        Dim sCritico As String = "", dValor As Double = Double.MinValue, sUnidad As String = ""
        If sTipo = "V" Then
            For Each pArc As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Arcos"), Red(sRed))
                Dim v As Double = GetFieldDouble(pArc, "TUB_Velocidad")
                If v > dValor Then dValor = v : sCritico = "arco " & GetFieldText(pArc, "IDArc")
            Next
            sUnidad = "m/s"
        Else
            For Each pNode As IFeature In lNodos
                Dim sID As String = GetFieldText(pNode, "IDNode")
                If sID = sOrigen OrElse Not dDist.ContainsKey(sID) Then Continue For
                Dim v As Double
                Select Case sTipo
                    Case "PMAX" : v = GetFieldDouble(pNode, "Nod_PEstatica") : sUnidad = "m"
                    Case "L" : v = dDist(sID) : sUnidad = "m"
                    Case Else
                        If dDist(sID) <= 0 Then Continue For
                        v = (dHRes - GetFieldDouble(pNode, "Z") - GetFieldDouble(pNode, "Nod_PDinamica")) / dDist(sID) : sUnidad = "m/m"
                End Select
                If v > dValor Then dValor = v : sCritico = "nodo " & sID
            Next
        End If
        If sCritico = "" Then Exit Sub
        MsgBox("Red " & sRed & " (" & sTipo & "): " & sCritico & " = " & Math.Round(dValor, 4) & " " & sUnidad, MsgBoxStyle.Information, "SIGOPRAM")
    End Sub

    ''' <summary>"Estudiar criticidad" by Lds: the length of pipe of network sRed by diameter.</summary>
    Private Sub CalculaLDS(ByVal sRed As String)
        Dim dL As New SortedDictionary(Of Double, Double)
        For Each pArc As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Arcos"), Red(sRed))
            Dim dn As Double = GetFieldDouble(pArc, "DN")
            Dim l As Double = GetFieldDouble(pArc, "Length_3D")
            If l = 0 Then l = GetFieldDouble(pArc, "Shape_Length")
            If l = 0 AndAlso TypeOf pArc.Shape Is ICurve Then l = CType(pArc.Shape, ICurve).Length
            If Not dL.ContainsKey(dn) Then dL(dn) = 0
            dL(dn) += l
        Next
        Dim sb As New System.Text.StringBuilder("Red " & sRed & ": longitud por DN" & vbCrLf)
        For Each kv In dL
            sb.AppendLine("DN " & kv.Key & ": " & Math.Round(kv.Value, 1) & " m")
        Next
        MsgBox(sb.ToString, MsgBoxStyle.Information, "SIGOPRAM")
    End Sub

    ''' <summary>"Crea hidrantes desde capa Nodos" when the project has no Hidrantes class: it cannot be made here.</summary>
    Private Sub CreaCapaHidrantes(ByVal sWhere As String)
        MsgBox("La geodatabase no tiene la capa Hidrantes.", MsgBoxStyle.Exclamation, "SIGOPRAM")
    End Sub

    ''' <summary>"Crea hidrantes desde capa Nodos": a Hidrantes point for each hydrant node (HID) meeting sWhere that has none.</summary>
    Private Sub AppendCapaHidrantes(ByVal sWhere As String)
        Dim pHid As IFeatureClass = GetFClassFromGeoDataBase(g_GeoPath, "Hidrantes")
        If pHid Is Nothing Then Exit Sub
        Dim dTiene As New HashSet(Of String)(Features(pHid, "").Select(Function(f) GetFieldText(f, "IDNode")), StringComparer.OrdinalIgnoreCase)
        For Each pNode As IFeature In Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), "(" & Where(sWhere).Replace("Nodos.", "") & ") AND TIPUS='HID'")
            Dim sID As String = GetFieldText(pNode, "IDNode")
            If dTiene.Contains(sID) Then Continue For
            Dim pFeat As IFeature = pHid.CreateFeature()
            pFeat.Shape = pNode.Shape
            SetFieldText(pFeat, "IDNode", sID)
            SetFieldText(pFeat, "ID_HID", sID)
            SetFieldText(pFeat, "RED", GetFieldText(pNode, "RED"))
            SetFieldText(pFeat, "AGRUPACIO", GetFieldText(pNode, "AGRUPACIO"))
            SetFieldText(pFeat, "EXPLOTACIO", GetFieldText(pNode, "Explotacio"))
            SetFieldText(pFeat, "TIPUS", "HID")
            pFeat.Store()
        Next
    End Sub

    ''' <summary>
    ''' "Crea capa de puntos críticos": for each plot meeting sFiltro, its critical point (the vertex
    ''' highest on the terrain model; without one, the vertex farthest from its node) in Puntos_Z, with
    ''' the plot's node, grouping and PMin. bBorrar first removes the old points of those plots.
    ''' </summary>
    Private Function CreaPuntosZ(ByVal bBorrar As Boolean, ByVal sFiltro As String) As Boolean
        Dim pPuntos As IFeatureClass = GetFClassFromGeoDataBase(g_GeoPath, "Puntos_Z")
        If pPuntos Is Nothing Then Return False
        Dim lParcelas As List(Of IFeature) = Features(GetFClassFromGeoDataBase(g_GeoPath, "Parcelas"), sFiltro)
        If bBorrar Then
            Dim hPar As New HashSet(Of String)(lParcelas.Select(Function(p) GetFieldText(p, "ID_PAR")), StringComparer.OrdinalIgnoreCase)
            For Each pOld As IFeature In Features(pPuntos, "")
                If hPar.Contains(GetFieldText(pOld, "ID_PAR")) Then pOld.Delete()
            Next
        End If
        For Each pPar As IFeature In lParcelas
            Dim pCol As IPointCollection = TryCast(pPar.Shape, IPointCollection)
            If pCol Is Nothing OrElse pCol.PointCount = 0 Then Continue For
            Dim pNode As IFeature = GetNodeFeature(GetFieldText(pPar, "IDNode"), GetFieldText(pPar, "RED"))
            Dim pBest As IPoint = Nothing, dBest As Double = Double.MinValue
            For i As Integer = 0 To pCol.PointCount - 1
                Dim p As IPoint = pCol.Point(i)
                Dim v As Double = CotaMDT(p.X, p.Y)
                If Double.IsNaN(v) Then
                    If pNode Is Nothing Then Exit For
                    Dim pn As IPoint = CType(pNode.Shape, IPoint)
                    v = -1000000.0 + Math.Sqrt((p.X - pn.X) ^ 2 + (p.Y - pn.Y) ^ 2)
                End If
                If v > dBest Then dBest = v : pBest = p
            Next
            If pBest Is Nothing Then pBest = CType(pPar.Shape, IArea).Centroid
            Dim pFeat As IFeature = pPuntos.CreateFeature()
            Dim pNew As New PointClass
            pNew.PutCoords(pBest.X, pBest.Y)
            pFeat.Shape = pNew
            Dim dZ As Double = CotaMDT(pBest.X, pBest.Y)
            If Double.IsNaN(dZ) AndAlso pNode IsNot Nothing Then dZ = GetFieldDouble(pNode, "Z")
            For Each sCampo As String In {"ID_PAR", "IDNode", "ID_HID", "ID_REG", "AGRUPACIO", "EXPLOTACIO", "RED", "PMIN"}
                SetFieldText(pFeat, sCampo, GetFieldText(pPar, sCampo))
            Next
            SetFieldText(pFeat, "X", CStr(pBest.X))
            SetFieldText(pFeat, "Y", CStr(pBest.Y))
            If Not Double.IsNaN(dZ) Then SetFieldText(pFeat, "Z", CStr(dZ))
            pFeat.Store()
        Next
        Return True
    End Function

    ''' <summary>
    ''' "Calcular presiones disponibles": a grid (ESRI ASCII, Temp\&lt;red&gt;\&lt;sNombre&gt;.asc beside the
    ''' project, cells of the terrain model or of 1/100 of the network's extent) of the pressure
    ''' available over the network: the head of the nearest nodes (Z + sCampo, inverse-distance
    ''' weighted) less the terrain elevation (the nodes' own elevation without a terrain model).
    ''' </summary>
    Private Sub ZonaRegable(ByVal sCampo As String, ByVal sNombre As String, ByVal sRed As String, ByVal sOtro As String)
        Dim lNodos As List(Of IFeature) = Features(GetFClassFromGeoDataBase(g_GeoPath, "Nodos"), If(sRed = "", "", Red(sRed)))
        Dim lPts = lNodos.Where(Function(n) TypeOf n.Shape Is IPoint).Select(Function(n) New With {
                .P = CType(n.Shape, IPoint), .Z = GetFieldDouble(n, "Z"), .H = GetFieldDouble(n, "Z") + GetFieldDouble(n, sCampo)}).ToList()
        If lPts.Count = 0 Then Exit Sub
        Dim xMin As Double = lPts.Min(Function(p) p.P.X), xMax As Double = lPts.Max(Function(p) p.P.X)
        Dim yMin As Double = lPts.Min(Function(p) p.P.Y), yMax As Double = lPts.Max(Function(p) p.P.Y)
        Dim dCell As Double = Math.Max(Math.Max(xMax - xMin, yMax - yMin) / 100, 1)
        Dim nCols As Integer = CInt(Math.Ceiling((xMax - xMin) / dCell)) + 1, nRows As Integer = CInt(Math.Ceiling((yMax - yMin) / dCell)) + 1
        Dim sb As New System.Text.StringBuilder
        Dim inv = Globalization.CultureInfo.InvariantCulture
        sb.AppendLine("ncols " & nCols).AppendLine("nrows " & nRows)
        sb.AppendLine("xllcorner " & (xMin - dCell / 2).ToString(inv)).AppendLine("yllcorner " & (yMin - dCell / 2).ToString(inv))
        sb.AppendLine("cellsize " & dCell.ToString(inv)).AppendLine("NODATA_value -9999")
        For r As Integer = nRows - 1 To 0 Step -1
            Dim aLinea(nCols - 1) As String
            For c As Integer = 0 To nCols - 1
                Dim x As Double = xMin + c * dCell, y As Double = yMin + r * dCell
                Dim sw As Double = 0, sh As Double = 0, sz As Double = 0
                For Each p In lPts
                    Dim d2 As Double = (p.P.X - x) ^ 2 + (p.P.Y - y) ^ 2
                    Dim w As Double = 1 / Math.Max(d2, 0.000001)
                    sw += w : sh += w * p.H : sz += w * p.Z
                Next
                Dim dZ As Double = CotaMDT(x, y)
                If Double.IsNaN(dZ) Then dZ = sz / sw
                aLinea(c) = Math.Round(sh / sw - dZ, 2).ToString(inv)
            Next
            sb.AppendLine(String.Join(" ", aLinea))
        Next
        Dim sFolder As String = System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(g_SimulPath, g_Simul), "Temp"), sRed)
        System.IO.Directory.CreateDirectory(sFolder)
        System.IO.File.WriteAllText(System.IO.Path.Combine(sFolder, sNombre & ".asc"), sb.ToString)
    End Sub

    ''' <summary>
    ''' "Analizar telescopicidad": lists the pipes of network sRed whose diameter is larger than the
    ''' diameter of the pipe that feeds them (walking from the reservoir), and selects them on the map.
    ''' </summary>
    Private Sub TelescopicidadCheck(ByVal sRed As String, ByVal oOpciones As Object)
        Dim lArcos As List(Of IFeature) = Features(GetFClassFromGeoDataBase(g_GeoPath, "Arcos"), Red(sRed))
        Dim sOrigen As String = ""
        Dim dDist As Dictionary(Of String, Double) = DistanciasDesdeOrigen(sRed, sOrigen)
        ' Each arc runs from its node nearer the reservoir; its feeder is the arc that ends there.
        Dim dEntrada As New Dictionary(Of String, IFeature)(StringComparer.OrdinalIgnoreCase)
        For Each pArc As IFeature In lArcos
            Dim a As String = GetFieldText(pArc, "NINI"), b As String = GetFieldText(pArc, "NFin")
            If Not dDist.ContainsKey(a) Or Not dDist.ContainsKey(b) Then Continue For
            dEntrada(If(dDist(a) > dDist(b), a, b)) = pArc
        Next
        Dim lMal As New List(Of String)
        For Each pArc As IFeature In lArcos
            Dim a As String = GetFieldText(pArc, "NINI"), b As String = GetFieldText(pArc, "NFin")
            If Not dDist.ContainsKey(a) Or Not dDist.ContainsKey(b) Then Continue For
            Dim sDesde As String = If(dDist(a) <= dDist(b), a, b)
            If Not dEntrada.ContainsKey(sDesde) Then Continue For
            If GetFieldDouble(pArc, "DN") > GetFieldDouble(dEntrada(sDesde), "DN") Then lMal.Add(GetFieldText(pArc, "IDArc"))
        Next
        If lMal.Count = 0 Then
            MsgBox("Red " & sRed & ": diámetros telescópicos.", MsgBoxStyle.Information, "SIGOPRAM")
        Else
            MsgBox("Red " & sRed & ": arcos con DN mayor que el de su arco de entrada:" & vbCrLf & String.Join(", ", lMal), MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If
    End Sub

End Class
