Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The network of one RED held in memory, read from the project geodatabase (Nodos and Arcos):
''' node data, arc data, the topology (parent and child arcs of each node) and the singular
''' nodes (RES, VRP, EB, CRC, VSP) upstream of every node. The sizing and pressure routines
''' read it through NetGetNodeInfo and NetGetArcInfo.
''' </summary>
Module ModVar_NetWorkAnalysis

    ''' <summary>Node data in memory, in the order of the lists of g_DicNodeINFO.</summary>
    Public Enum NodeInfo
        Z = 0
        Tipus = 1
        PDin = 2
        Hmax = 3
        PMin = 4
    End Enum

    ''' <summary>Arc data in memory, in the order of the lists of g_DicArcINFO.</summary>
    Public Enum ArcInfo
        Length = 0
        Tub_Q = 1
        Material = 2
        NFin = 3
        Nini = 4
    End Enum

    ''' <summary>Singular nodes with node types that set a head: the source and the regulating nodes.</summary>
    Public ReadOnly g_lTiposSingulares As String() = {"RES", "VRP", "EB", "CRC", "VSP"}

    ''' <summary>IDNode: List(Of Object) {Z, Tipus, PDin, Hmax, PMin} (NodeInfo order).</summary>
    Public g_DicNodeINFO As New Dictionary(Of Object, Object)
    ''' <summary>IDArc: List(Of Object) {Length, Tub_Q, Material, NFin, Nini, DN} (ArcInfo order, then DN).</summary>
    Public g_DicArcINFO As New Dictionary(Of Object, Object)
    ''' <summary>IDNode: List(Of String) of the singular nodes upstream of it, the nearest first.</summary>
    Public g_dicNodeUSSingularNodes As New Dictionary(Of Object, Object)
    ''' <summary>IDNode: IDArc of the arc that ends at it (its parent arc).</summary>
    Public g_dicNodArcPare As New Dictionary(Of String, String)
    ''' <summary>IDNode: IDArcs of the arcs that start at it (its child arcs).</summary>
    Public g_dicNodArcsFills As New Dictionary(Of String, List(Of String))
    ''' <summary>Network whose topology is in memory.</summary>
    Public g_sRedEnMemoria As String = Nothing

    ''' <summary>Forgets the network held in memory.</summary>
    Public Sub ClearNetMemory()
        g_DicNodeINFO.Clear()
        g_DicArcINFO.Clear()
        g_dicNodeUSSingularNodes.Clear()
        g_dicNodArcPare.Clear()
        g_dicNodArcsFills.Clear()
        g_sRedEnMemoria = Nothing
    End Sub

    ''' <summary>
    ''' Parent and child arcs of every node of network sRed, from NINI/NFIN of its arcs. Without
    ''' bRecarga the topology already in memory for sRed is kept.
    ''' </summary>
    Public Sub NetTopoToMemory(ByVal sRed As String, ByVal bRecarga As Boolean)
        If Not bRecarga And g_sRedEnMemoria = sRed And g_dicNodArcPare.Count > 0 Then Exit Sub
        g_dicNodArcPare.Clear()
        g_dicNodArcsFills.Clear()
        Dim oCursor As IFeatureCursor = BuscaRed(NetArcFClass(), sRed)
        If oCursor Is Nothing Then Exit Sub
        Dim oFeat As IFeature = oCursor.NextFeature
        Do Until oFeat Is Nothing
            Dim sArc As String = CStr(FieldVal(oFeat, "IDArc", ""))
            Dim sIni As String = CStr(FieldVal(oFeat, "NINI", ""))
            Dim sFin As String = CStr(FieldVal(oFeat, "NFIN", ""))
            If sFin <> "" And Not g_dicNodArcPare.ContainsKey(sFin) Then g_dicNodArcPare.Add(sFin, sArc)
            If sIni <> "" Then
                If Not g_dicNodArcsFills.ContainsKey(sIni) Then g_dicNodArcsFills.Add(sIni, New List(Of String))
                g_dicNodArcsFills(sIni).Add(sArc)
            End If
            oFeat = oCursor.NextFeature
        Loop
        g_sRedEnMemoria = sRed
    End Sub

    ''' <summary>
    ''' Length (the 3D length when stored, else the shape's), flow TUB_Q, material, end and start
    ''' node and DN of every arc of network sRed.
    ''' </summary>
    Public Sub NetArcsToMemory(ByVal sRed As String)
        g_DicArcINFO.Clear()
        Dim oCursor As IFeatureCursor = BuscaRed(NetArcFClass(), sRed)
        If oCursor Is Nothing Then Exit Sub
        Dim oFeat As IFeature = oCursor.NextFeature
        Do Until oFeat Is Nothing
            Dim sArc As String = CStr(FieldVal(oFeat, "IDArc", ""))
            Dim dLong As Double = CDbl(FieldVal(oFeat, "Length_3D", 0))
            If dLong <= 0 AndAlso TypeOf oFeat.Shape Is ICurve Then dLong = CType(oFeat.Shape, ICurve).Length
            Dim lInfo As New List(Of Object) From {dLong,
                                                  CDbl(FieldVal(oFeat, "TUB_Q", 0)),
                                                  CStr(FieldVal(oFeat, "TUB_MATERIAL", "")),
                                                  CStr(FieldVal(oFeat, "NFIN", "")),
                                                  CStr(FieldVal(oFeat, "NINI", "")),
                                                  CDbl(FieldVal(oFeat, "DN", 0))}
            g_DicArcINFO(sArc) = lInfo
            oFeat = oCursor.NextFeature
        Loop
    End Sub

    ''' <summary>
    ''' Z, type, dynamic pressure, HMax and PMin of every node of network sRed. With bLeePDinamica
    ''' the stored dynamic pressure (Nod_PDinamica) is read; otherwise it starts at 0.
    ''' </summary>
    Public Sub NetNodesToMemory(ByVal sRed As String, ByVal bLeePDinamica As Boolean)
        g_DicNodeINFO.Clear()
        Dim oCursor As IFeatureCursor = BuscaRed(NetNodFClass(), sRed)
        If oCursor Is Nothing Then Exit Sub
        Dim oFeat As IFeature = oCursor.NextFeature
        Do Until oFeat Is Nothing
            Dim sNod As String = CStr(FieldVal(oFeat, "IDNode", ""))
            Dim lInfo As New List(Of Object) From {CDbl(FieldVal(oFeat, "Z", 0)),
                                                  CStr(FieldVal(oFeat, "TIPUS", "")),
                                                  If(bLeePDinamica, CDbl(FieldVal(oFeat, "Nod_PDinamica", 0)), 0.0),
                                                  CDbl(FieldVal(oFeat, "Hmax", 0)),
                                                  CDbl(FieldVal(oFeat, "PMin", 0))}
            g_DicNodeINFO(sNod) = lInfo
            oFeat = oCursor.NextFeature
        Loop
    End Sub

    ''' <summary>
    ''' For every node in memory, the singular nodes met going upstream through the parent arcs
    ''' (the node itself first when it is one), up to the source. Loads the topology when it is not
    ''' in memory.
    ''' </summary>
    Public Sub NetDominioNodosSingularestoMemory(ByVal sRed As String)
        NetTopoToMemory(sRed, False)
        If g_DicArcINFO.Count = 0 Then NetArcsToMemory(sRed)
        g_dicNodeUSSingularNodes.Clear()
        For Each sNod As String In g_DicNodeINFO.Keys
            Dim lSing As New List(Of String)
            Dim sActual As String = sNod
            Dim hVistos As New HashSet(Of String)
            Do While sActual IsNot Nothing AndAlso hVistos.Add(sActual)
                If g_DicNodeINFO.ContainsKey(sActual) AndAlso
                    Array.IndexOf(g_lTiposSingulares, UCase(CStr(NetGetNodeInfo(sActual, NodeInfo.Tipus)))) >= 0 Then
                    lSing.Add(sActual)
                End If
                sActual = NodoAmunt(sActual)
            Loop
            g_dicNodeUSSingularNodes(sNod) = lSing
        Next
    End Sub

    ''' <summary>The node at the start of the parent arc of sIDNode; Nothing at the source.</summary>
    Public Function NodoAmunt(ByVal sIDNode As String) As String
        Dim sArc As String = Nothing
        If Not g_dicNodArcPare.TryGetValue(sIDNode, sArc) Then Return Nothing
        If g_DicArcINFO.ContainsKey(sArc) Then Return CStr(NetGetArcInfo(sArc, ArcInfo.Nini))
        Return Nothing
    End Function

    ''' <summary>The value kept in memory for node sIDNode; Nothing when the node is not in memory.</summary>
    Public Function NetGetNodeInfo(ByVal sIDNode As String, ByVal eInfo As NodeInfo) As Object
        Dim lInfo As Object = Nothing
        If sIDNode Is Nothing OrElse Not g_DicNodeINFO.TryGetValue(sIDNode, lInfo) Then Return Nothing
        Return CType(lInfo, List(Of Object))(eInfo)
    End Function

    ''' <summary>The value kept in memory for arc sIDArc; Nothing when the arc is not in memory.</summary>
    Public Function NetGetArcInfo(ByVal sIDArc As String, ByVal eInfo As ArcInfo) As Object
        Dim lInfo As Object = Nothing
        If sIDArc Is Nothing OrElse Not g_DicArcINFO.TryGetValue(sIDArc, lInfo) Then Return Nothing
        Return CType(lInfo, List(Of Object))(eInfo)
    End Function

    ''' <summary>Stores a node value in memory (the pressure routines keep their results here).</summary>
    Public Sub NetSetNodeInfo(ByVal sIDNode As String, ByVal eInfo As NodeInfo, ByVal vValor As Object)
        Dim lInfo As Object = Nothing
        If g_DicNodeINFO.TryGetValue(sIDNode, lInfo) Then CType(lInfo, List(Of Object))(eInfo) = vValor
    End Sub

    ' ---- Reading the geodatabase ----

    Friend Function NetNodFClass() As IFeatureClass
        If g_NodFClass Is Nothing AndAlso g_oGlobalsArcGis IsNot Nothing Then
            If g_oGlobalsArcGis.oNodFClass Is Nothing Then g_oGlobalsArcGis.GetProjectFClasses(False)
            g_NodFClass = g_oGlobalsArcGis.oNodFClass
        End If
        Return g_NodFClass
    End Function

    Friend Function NetArcFClass() As IFeatureClass
        If g_ArcFClass Is Nothing AndAlso g_oGlobalsArcGis IsNot Nothing Then
            If g_oGlobalsArcGis.oArcFClass Is Nothing Then g_oGlobalsArcGis.GetProjectFClasses(False)
            g_ArcFClass = g_oGlobalsArcGis.oArcFClass
        End If
        Return g_ArcFClass
    End Function

    ''' <summary>The features of network sRed ("TODAS" or empty: every network).</summary>
    Friend Function BuscaRed(ByVal oFClass As IFeatureClass, ByVal sRed As String) As IFeatureCursor
        If oFClass Is Nothing Then Return Nothing
        Dim oQF As IQueryFilter = Nothing
        If sRed <> "" And sRed <> "TODAS" Then
            oQF = New QueryFilter
            oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
        End If
        Return oFClass.Search(oQF, False)
    End Function

    ''' <summary>The value of field sField of a row, or vDefault when there is no such field or it is null.</summary>
    Friend Function FieldVal(ByVal oRow As IRow, ByVal sField As String, ByVal vDefault As Object) As Object
        Dim i As Integer = oRow.Fields.FindField(sField)
        If i < 0 Then Return vDefault
        Dim v As Object = oRow.Value(i)
        If v Is Nothing OrElse IsDBNull(v) Then Return vDefault
        If TypeOf vDefault Is Double AndAlso Not IsNumeric(v) Then Return vDefault
        Return v
    End Function

End Module
