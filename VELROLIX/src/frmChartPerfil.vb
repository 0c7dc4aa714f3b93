Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' Profile between two nodes clicked with the node/arc information tool: the pipes that join them
''' in the network of the click (Arcos NINI/NFin), and along that path the terrain (node Z), the
''' dynamic piezometric line (Z + Nod_PDinamica), the static one (Z + Nod_PEstatica) and the
''' set-point line (Z + PMin), against the distance from the first node.
''' </summary>
Public Class frmChartPerfil

    ''' <summary>
    ''' The two profile ends, fixed by the constructor: BuscaCamino searches from m_sIniNode to
    ''' m_sFinNode, and the chart's distance axis starts at m_sIniNode.
    ''' </summary>
    Private m_sIniNode As String
    Private m_sFinNode As String

    Public Sub New(ByVal sIniNode As String, ByVal sFinNode As String)
        InitializeComponent()
        m_sIniNode = sIniNode
        m_sFinNode = sFinNode
    End Sub

    ''' <summary>
    ''' Any error while building the profile is shown in a message box, and the form stays open with
    ''' whatever was drawn.
    ''' </summary>
    Private Sub frmChartPerfil_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
        Try
            DibujaPerfil()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>
    ''' The global is cleared only while it still points to this instance, so a newer profile form
    ''' opened meanwhile keeps its reference.
    ''' </summary>
    Private Sub frmChartPerfil_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If theChartPerfilForm Is Me Then theChartPerfilForm = Nothing
    End Sub

    ''' <summary>The nodes from m_sIniNode to m_sFinNode and the length of each step, or Nothing when not joined.</summary>
    Private Function BuscaCamino(ByRef lLongitudes As List(Of Double)) As List(Of String)
        ' Adjacency of the network's arcs, both ways.
        Dim dAdj As New Dictionary(Of String, List(Of KeyValuePair(Of String, Double)))(StringComparer.OrdinalIgnoreCase)
        ' With no clicked network the where clause is empty, so arcs of every network join the
        ' adjacency.
        Dim pQF As IQueryFilter = New QueryFilterClass
        pQF.WhereClause = If(g_ClickRed <> "", "RED='" & Replace(g_ClickRed, "'", "''") & "'", "")
        Dim pCursor As IFeatureCursor = g_ArcFClass.Search(pQF, False)
        Dim pFeat As IFeature = pCursor.NextFeature
        Do While pFeat IsNot Nothing
            Dim sIni As String = GetFieldText(pFeat, "NINI"), sFin As String = GetFieldText(pFeat, "NFin")
            If sIni <> "" And sFin <> "" Then
                ' The pipe length is taken from Length_3D, then Shape_Length, then the curve
                ' geometry; it stays 0 when none of them gives a value.
                Dim dL As Double = GetFieldDouble(pFeat, "Length_3D")
                If dL = 0 Then dL = GetFieldDouble(pFeat, "Shape_Length")
                If dL = 0 AndAlso TypeOf pFeat.Shape Is ICurve Then dL = CType(pFeat.Shape, ICurve).Length
                If Not dAdj.ContainsKey(sIni) Then dAdj(sIni) = New List(Of KeyValuePair(Of String, Double))
                If Not dAdj.ContainsKey(sFin) Then dAdj(sFin) = New List(Of KeyValuePair(Of String, Double))
                ' Each arc is added in both directions, so the path is found whichever way the
                ' pipe was digitised.
                dAdj(sIni).Add(New KeyValuePair(Of String, Double)(sFin, dL))
                dAdj(sFin).Add(New KeyValuePair(Of String, Double)(sIni, dL))
            End If
            pFeat = pCursor.NextFeature
        Loop
        ' Breadth-first search: the path with the fewest pipes (a branched network has only one).
        Dim dPrev As New Dictionary(Of String, KeyValuePair(Of String, Double))(StringComparer.OrdinalIgnoreCase)
        Dim q As New Queue(Of String)
        q.Enqueue(m_sIniNode)
        ' The start has a Nothing predecessor, which stops the walk back, and a length of 0, so
        ' the first chart point sits at distance 0.
        dPrev(m_sIniNode) = New KeyValuePair(Of String, Double)(Nothing, 0)
        Do While q.Count > 0
            Dim s As String = q.Dequeue()
            If String.Equals(s, m_sFinNode, StringComparison.OrdinalIgnoreCase) Then Exit Do
            If Not dAdj.ContainsKey(s) Then Continue Do
            For Each kv In dAdj(s)
                ' Only the first discovery of a node is kept, so loops are not revisited and the
                ' breadth-first order gives the path with the fewest pipes.
                If Not dPrev.ContainsKey(kv.Key) Then
                    dPrev(kv.Key) = New KeyValuePair(Of String, Double)(s, kv.Value)
                    q.Enqueue(kv.Key)
                End If
            Next
        Loop
        ' The end node was never reached, for example because it lies in another network or has no
        ' arcs. When both ends are the same node, the result is that single node.
        If Not dPrev.ContainsKey(m_sFinNode) Then Return Nothing
        Dim lNodos As New List(Of String)
        lLongitudes = New List(Of Double)
        Dim sNodo As String = m_sFinNode
        ' The walk goes back from the end through the predecessors, inserting at the front. With
        ' pipes A-B of 100 and B-C of 50, this gives nodes A, B, C and lengths 0, 100, 50.
        Do While sNodo IsNot Nothing
            lNodos.Insert(0, sNodo)
            lLongitudes.Insert(0, dPrev(sNodo).Value)
            sNodo = dPrev(sNodo).Key
        Loop
        Return lNodos
    End Function

    Private Sub DibujaPerfil()
        lblPerfil.Text = m_sIniNode & " - " & m_sFinNode
        MSChartPerfil.Series.Clear()
        ' Both the arc and node classes are needed, for the path and for the node values
        ' respectively.
        If g_ArcFClass Is Nothing Or g_NodFClass Is Nothing Then Exit Sub
        Dim lLongitudes As List(Of Double) = Nothing
        Dim lNodos As List(Of String) = BuscaCamino(lLongitudes)
        If lNodos Is Nothing Then
            lblPerfil.Text &= ": los nodos no están unidos"
            Exit Sub
        End If
        Dim sTerreno As Series = NuevaSerie("Terreno", System.Drawing.Color.SaddleBrown)
        Dim sDin As Series = NuevaSerie("Piezométrica dinámica", System.Drawing.Color.Blue)
        Dim sEst As Series = NuevaSerie("Piezométrica estática", System.Drawing.Color.SteelBlue)
        Dim sPmin As Series = NuevaSerie("Z + PMin", System.Drawing.Color.Red)
        Dim dDist As Double = 0
        ' The distance accumulates before a missing node is skipped, so later points keep their
        ' true positions. With lengths 0, 100, 50 the points fall at x = 0, 100 and 150.
        For i As Integer = 0 To lNodos.Count - 1
            dDist += lLongitudes(i)
            Dim pNode As IFeature = GetNodeFeature(lNodos(i), g_ClickRed)
            If pNode Is Nothing Then Continue For
            Dim dZ As Double = GetFieldDouble(pNode, "Z")
            Dim x As Double = Math.Round(dDist, 2)
            sTerreno.Points.AddXY(x, dZ)
            sDin.Points.AddXY(x, dZ + GetFieldDouble(pNode, "Nod_PDinamica"))
            sEst.Points.AddXY(x, dZ + GetFieldDouble(pNode, "Nod_PEstatica"))
            sPmin.Points.AddXY(x, dZ + GetFieldDouble(pNode, "PMin"))
        Next
        ' The total length counts every step of the path, including steps to nodes that had no
        ' feature to plot.
        lblPerfil.Text &= ": " & lNodos.Count & " nodos, " & Math.Round(dDist, 1) & " m"
    End Sub

    ''' <summary>
    ''' Each series is a 2-pixel line bound by name to the chart area "ChartArea1" and the legend
    ''' "Legend1" of MSChartPerfil.
    ''' </summary>
    Private Function NuevaSerie(ByVal sNombre As String, ByVal oColor As System.Drawing.Color) As Series
        Dim s As New Series
        s.Name = sNombre
        s.ChartType = SeriesChartType.Line
        s.Color = oColor
        s.BorderWidth = 2
        s.ChartArea = "ChartArea1"
        s.Legend = "Legend1"
        MSChartPerfil.Series.Add(s)
        Return s
    End Function

End Class
