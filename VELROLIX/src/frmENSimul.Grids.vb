Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' Members of the scenario-simulation form that its code calls: the result grids and the node mark.
' The results are g_ENResultsDic: percent -> iteration -> node -> values, where value 2 is the node's
' PMin, 3 its dynamic pressure and 7 its pressure deficit (the series of MSChartPerfil).
Partial Public Class frmENSimul

    ''' <summary>
    ''' Fills DGrid1 with the dynamic pressure of each node (rows) in each scenario iteration
    ''' numbered iIterIni..iIterFin (columns) of the percent chosen in cbxPercents (all for "TOTAL").
    ''' </summary>
    Private Sub FillDataGrid1(ByVal iIterIni As Integer, ByVal iIterFin As Integer)
        ' Columns are added with column auto-size off (Mono's grid fails resizing while a column is added).
        Dim eModo As DataGridViewAutoSizeColumnsMode = DGrid1.AutoSizeColumnsMode
        DGrid1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        DGrid1.Rows.Clear()
        DGrid1.Columns.Clear()
        If g_ENResultsDic Is Nothing Then Exit Sub
        Dim sPercent As String = "TOTAL"
        If cbxPercents.SelectedIndex > 0 Then sPercent = Trim(CStr(cbxPercents.SelectedItem))
        DGrid1.Columns.Add("IDNode", "Nodo")
        Dim dFilas As New Dictionary(Of String, Integer)
        For Each sPer As String In g_ENResultsDic.Keys
            If sPercent <> "TOTAL" And sPer <> sPercent Then Continue For
            Dim dIter As Dictionary(Of String, Object) = g_ENResultsDic(sPer)
            For Each sIter As String In dIter.Keys
                Dim iIter As Integer
                If Integer.TryParse(sIter, iIter) AndAlso (iIter < iIterIni Or iIter > iIterFin) Then Continue For
                Dim iCol As Integer = DGrid1.Columns.Add(sPer & "_" & sIter, sPer & "%/i" & sIter)
                Dim dNodos As Dictionary(Of String, Object) = dIter(sIter)
                For Each sNodo As String In dNodos.Keys
                    If Not dFilas.ContainsKey(sNodo) Then dFilas(sNodo) = DGrid1.Rows.Add(sNodo)
                    Dim lValores As List(Of Double) = dNodos(sNodo)
                    If lValores.Count > 3 Then DGrid1.Rows(dFilas(sNodo)).Cells(iCol).Value = Math.Round(lValores(3), 1)
                Next
            Next
        Next
        DGrid1.AutoSizeColumnsMode = eModo
    End Sub

    ''' <summary>
    ''' Fills dGridFallos with the nodes that had a pressure deficit in some iteration of percent
    ''' sPercent ("TOTAL": all percents): node, number of iterations with deficit, largest deficit.
    ''' sIDNode, when given, keeps only that node.
    ''' </summary>
    Private Sub FillDataGridFallos(ByVal sPercent As String, ByVal sIDNode As String)
        dGridFallos.Rows.Clear()
        If dGridFallos.Columns.Count = 0 Then
            Dim eModo As DataGridViewAutoSizeColumnsMode = dGridFallos.AutoSizeColumnsMode
            dGridFallos.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            dGridFallos.Columns.Add("IDNode", "Nodo")
            dGridFallos.Columns.Add("NFallos", "Nº fallos")
            dGridFallos.Columns.Add("DefMax", "Déficit máx (m)")
            dGridFallos.AutoSizeColumnsMode = eModo
        End If
        If g_ENResultsDic Is Nothing Then Exit Sub
        Dim dFallos As New Dictionary(Of String, Integer)
        Dim dMax As New Dictionary(Of String, Double)
        For Each sPer As String In g_ENResultsDic.Keys
            If sPercent <> "TOTAL" And sPer <> sPercent Then Continue For
            Dim dIter As Dictionary(Of String, Object) = g_ENResultsDic(sPer)
            For Each sIter As String In dIter.Keys
                Dim dNodos As Dictionary(Of String, Object) = dIter(sIter)
                For Each sNodo As String In dNodos.Keys
                    If sIDNode <> "" And sNodo <> sIDNode Then Continue For
                    Dim lValores As List(Of Double) = dNodos(sNodo)
                    If lValores.Count <= 7 OrElse lValores(7) <= 0 Then Continue For
                    If Not dFallos.ContainsKey(sNodo) Then
                        dFallos(sNodo) = 0
                        dMax(sNodo) = 0
                    End If
                    dFallos(sNodo) += 1
                    dMax(sNodo) = Math.Max(dMax(sNodo), lValores(7))
                Next
            Next
        Next
        For Each sNodo As String In dFallos.Keys.OrderByDescending(Function(s) dFallos(s))
            dGridFallos.Rows.Add(sNodo, dFallos(sNodo), Math.Round(dMax(sNodo), 1))
        Next
    End Sub

    ''' <summary>
    ''' Marks node sIDNode on the map; bSolo removes the marks drawn before and centres the map on it.
    ''' </summary>
    Private Sub MarcaEscenario(ByVal sIDNode As String, ByVal bSolo As Boolean)
        Dim pFeat As IFeature = GetNodeFeature(sIDNode)
        If pFeat Is Nothing Then Exit Sub
        Dim pPoint As IPoint = TryCast(pFeat.Shape, IPoint)
        If pPoint Is Nothing Then Exit Sub
        If bSolo Then
            CenterMapToPoint(pPoint.X, pPoint.Y, True, True, sIDNode, System.Drawing.Color.Red, System.Drawing.Color.Red, 8)
        Else
            Dim oElement As ESRI.ArcGIS.Carto.IElement = Nothing
            AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pPoint, System.Drawing.Color.Red, System.Drawing.Color.Red, oElement, "", sIDNode, True, 8)
        End If
    End Sub

End Class
