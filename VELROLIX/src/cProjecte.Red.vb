Option Compare Text

Imports System.Linq

' The project's network model: how it is built from the geodatabase (constructors), its lists and
' dictionaries, the look-ups callers use, the topology (L/R numbering, upstream and downstream
' lists) and the PK (chainage) of nodes, arcs and vertices along each branch.
Partial Public Class cProjecte

    ''' <summary>Kind of irrigation network (Meta.Tipo_red); same values as ModVar.TipoProj and cMeta.enumTipo_Reg.</summary>
    Public Enum Tipo_Reg
        Reg_Demanda = 0
        Reg_Turnos = 1
        Reg_Interior = 2
    End Enum

    ''' <summary>What the constructor loads besides the network's nodes, arcs and topology.</summary>
    Public Enum Tabla
        ''' <summary>Also patterns, allocations, RED nodes, plots and their checks; nominal flows.</summary>
        completa = 1
        ''' <summary>Nodes, arcs, topology and PKs only.</summary>
        topologia = 2
        ''' <summary>As topologia, and the hydrants.</summary>
        hidrantes = 3
        ''' <summary>As topologia, and the plots and hydrants.</summary>
        parcelas = 4
        ''' <summary>As topologia, and the pipe catalogue (axes editing).</summary>
        eixos = 6
    End Enum

    Public Property oGlobals As cGlobals
    ''' <summary>Connection string of the project's tables (the geodatabase).</summary>
    Public Property sConStringGeo As String
    Public Property ProjectName As String
    ''' <summary>Folder name of the project (under the projects folder), as the web service knows it.</summary>
    Public Property sCarpetaproyecto As String
    Public Property IDProjecte As String
    Public Property bOnlySelectedRed As Boolean
    Public Property bHasTopologia As Boolean
    Public Property bUse3DLength As Boolean
    Public Property sHeadLossformula As String = "H-W"

    Public Property DicNodos As Dictionary(Of String, cNodos) = New Dictionary(Of String, cNodos)
    Public Property DicArcos As Dictionary(Of String, cArcos) = New Dictionary(Of String, cArcos)
    Public Property lArcosMalla As List(Of cArcos) = New List(Of cArcos)
    Public Property lNodosMalla As List(Of cNodos) = New List(Of cNodos)
    Public Property dicNodArcPare As Dictionary(Of String, cArcos) = New Dictionary(Of String, cArcos)
    Public Property dicNodArcsFills As Dictionary(Of String, List(Of cArcos)) = New Dictionary(Of String, List(Of cArcos))
    Public Property dicNodeConectedArcs As Dictionary(Of String, List(Of cArcos)) = New Dictionary(Of String, List(Of cArcos))
    Public Property dicParcelas As Dictionary(Of String, cParcelas) = New Dictionary(Of String, cParcelas)
    Public Property dicTurnosNodes As Dictionary(Of String, List(Of cNodos))
    Public Property dicSectoresNodes As Dictionary(Of String, List(Of cNodos)) = New Dictionary(Of String, List(Of cNodos))
    Public Property dicTomas_Lin As Dictionary(Of String, cTomas_Lin) = New Dictionary(Of String, cTomas_Lin)
    Public Property dicTuberias As Dictionary(Of String, cTuberias) = New Dictionary(Of String, cTuberias)
    ''' <summary>Counts by kind ("NODOS", "PARCELAS"...) of the last load.</summary>
    Public Property dicStatistics As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

    Public Property lMeta As List(Of cMeta) = New List(Of cMeta)
    Public Property lTab_Ramals As List(Of cTab_Ramals) = New List(Of cTab_Ramals)
    Public Property lTab_Tuberias As List(Of cTuberias) = New List(Of cTuberias)
    Public Property lTab_Ventosas As List(Of cTab_ventosas) = New List(Of cTab_ventosas)
    Public Property lTab_Macizos As List(Of cTab_Macizos) = New List(Of cTab_Macizos)
    Public Property lTab_Hidrantes As List(Of cTab_Hidrantes) = New List(Of cTab_Hidrantes)
    Public Property lTab_Tomas As List(Of cTab_Tomas) = New List(Of cTab_Tomas)
    Public Property lTab_Emisores As List(Of cTab_Emisores) = New List(Of cTab_Emisores)
    Public Property lHidrantes As List(Of cHidrantes) = New List(Of cHidrantes)
    Public Property lTomas_lin As List(Of cTomas_Lin) = New List(Of cTomas_Lin)
    Public Property lEstaciones As List(Of cEstaciones) = New List(Of cEstaciones)

    ''' <summary>Branch and PK of the last GetPointFromRamalPK(iRamal, pk), for FindArcoRamalTramoRed.</summary>
    Private m_iRamalBusca As Integer = -1
    Private m_dPkBusca As Double
    Private m_iLR As Long

    ''' <summary>
    ''' Loads network sRed (every network when empty) from the geodatabase of sConnString:
    ''' Meta, the branch table, nodes and arcs with their vertices, then the topology from the
    ''' network's source (nested-set L/R numbers, parent and child arcs, upstream and downstream
    ''' lists) and the PKs along each branch. iTabla (Tabla) adds what it names. bOnlySelectedRed
    ''' keeps other networks out; bWithParcelas loads the plots; bWithPatrones the patterns,
    ''' allocations and RED nodes; bWithLR builds the topology; bShowAlertas shows the checks of a
    ''' full load; bValidaSoloRedSeleccionada checks only sRed.
    ''' </summary>
    Public Sub New(ByVal sConnString As String, ByVal sRed As String, ByVal oGlobals As cGlobals,
                   Optional ByVal iTabla As Integer = Tabla.topologia,
                   Optional ByVal bOnlySelectedRed As Boolean = True,
                   Optional ByVal bWithParcelas As Boolean = False,
                   Optional ByVal bWithPatrones As Boolean = False,
                   Optional ByVal bWithLR As Boolean = True,
                   Optional ByVal bShowAlertas As Boolean = False,
                   Optional ByVal aTopologia As cTopologia = Nothing,
                   Optional ByVal bValidaSoloRedSeleccionada As Boolean = False,
                   Optional ByVal bReservado As Boolean = False)
        Me.oGlobals = oGlobals
        Me.sConStringGeo = sConnString
        Me.bOnlySelectedRed = bOnlySelectedRed And sRed <> ""
        Me.sRED = sRed
        If oGlobals IsNot Nothing Then
            ProjectName = oGlobals.sSimulName
            sCarpetaproyecto = oGlobals.sSimulName
            IDProjecte = oGlobals.sSimulName
        End If
        lDotacions = New List(Of cDotaciones)
        lPatronsReg = New List(Of cPatronesReg)
        lNodosRED = New List(Of cNodosRed)
        lParceles = New List(Of cParcelas)
        lArcos = New List(Of cArcos)
        lNodes = New List(Of cNodos)
        lGarantiaSuministres = New List(Of cGarantiaSuministro) From {New cGarantiaSuministro}
        lTab_VariacionP = New List(Of cTab_VariacionP)
        dicTabRamals = New Dictionary(Of String, cTab_Ramals)
        oValidador = New cValidador(Me)

        Dim oMetaGral As New cMetaGeneral(sGeoPathOf())
        sHeadLossformula = oMetaGral.sHeadLossFormula
        bUse3DLength = oMetaGral.bUse3DLength
        Get_ListMeta()
        CargaTabRamals(sRed)

        If iTabla = Tabla.completa Or bWithPatrones Then Get_ListaPatronesReg()
        If iTabla = Tabla.completa Or bWithPatrones Then
            Dim OND As New cNodosRed(sConStringGeo)
            lNodosRED = OND.GetListOfNodesRed(lPatronsReg)
            OND.Dispose()
        End If
        If iTabla = Tabla.completa Then InicialitzarRedCompleja(sRed, bShowAlertas, bValidaSoloRedseleccionada)

        InicializarTopologia(sRed, bWithParcelas Or iTabla = Tabla.completa Or iTabla = Tabla.parcelas, bWithLR, aTopologia)

        If iTabla = Tabla.completa Then
            For Each oNd As cNodos In lNodes.FindAll(Function(w) w.TIPUS = "TOM")
                oNd.CalcularCaudalNominal(oNd)
            Next
            For Each oNd As cNodos In lNodes.FindAll(Function(w) w.TIPUS = "HID")
                oNd.CalcularCaudalNominalHid(oNd)
            Next
        End If
        If iTabla = Tabla.hidrantes Or iTabla = Tabla.parcelas Then Get_ListaHidrantes(sRed)
        If iTabla = Tabla.eixos Then Get_ListTabTuberias()
        SetStatistics("NODOS")
    End Sub

    ''' <summary>Path of the geodatabase: the globals' one, or the Data Source of the connection string.</summary>
    Private Function sGeoPathOf() As String
        If oGlobals IsNot Nothing AndAlso oGlobals.sGeoPath IsNot Nothing Then Return oGlobals.sGeoPath
        Dim i As Integer = InStr(sConStringGeo, "Data Source=", CompareMethod.Text)
        If i = 0 Then Return sConStringGeo
        Return Split(Mid(sConStringGeo, i + Len("Data Source=")), ";")(0)
    End Function

    ''' <summary>The branch table of network sRed and its dictionary by IDRamal.</summary>
    Private Sub CargaTabRamals(ByVal sRed As String)
        Try
            Dim oClase As New cTab_Ramals(sConStringGeo)
            Dim l As List(Of cTab_Ramals) = oClase.GetListOfRamlas(sRed)
            oClase.Dispose()
            If l Is Nothing Then Exit Sub
            lTab_Ramals = l.FindAll(Function(w) w.IDRamal <> -1)
            dicTabRamals = New Dictionary(Of String, cTab_Ramals)
            For Each oRam As cTab_Ramals In lTab_Ramals
                If Not dicTabRamals.ContainsKey(CStr(oRam.IDRamal)) Then dicTabRamals.Add(CStr(oRam.IDRamal), oRam)
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "CargaTabRamals")
        End Try
    End Sub

    ' ---- Look-ups ----

    Public Function GetNodo(ByVal sIDNode As String) As cNodos
        Dim o As cNodos = Nothing
        If sIDNode IsNot Nothing AndAlso DicNodos.TryGetValue(sIDNode, o) AndAlso lNodes.Contains(o) Then Return o
        Return lNodes.Find(Function(w) w.IDNode = sIDNode)
    End Function

    ''' <summary>The node of id sIDNode searched in lNodes (not in the dictionary).</summary>
    Public Function GetNodo2(ByVal sIDNode As String) As cNodos
        Return lNodes.Find(Function(w) w.IDNode = sIDNode)
    End Function

    Public Function GetArco(ByVal sIDArc As String) As cArcos
        Dim o As cArcos = Nothing
        If sIDArc IsNot Nothing AndAlso DicArcos.TryGetValue(sIDArc, o) Then Return o
        Return GetArco2(sIDArc)
    End Function

    ''' <summary>The arc of id sIDArc searched in lArcos, then among the mesh arcs.</summary>
    Public Function GetArco2(ByVal sIDArc As String) As cArcos
        Dim o As cArcos = lArcos.Find(Function(w) w.IDArc = sIDArc)
        If o Is Nothing Then o = lArcosMalla.Find(Function(w) w.IDArc = sIDArc)
        Return o
    End Function

    Public Function GetMeta(ByVal sRed As String) As cMeta
        Return lMeta.Find(Function(w) w.nomRed = sRed)
    End Function

    Public Function GetParcela(ByVal sID As String) As cParcelas
        Dim o As cParcelas = lParceles.Find(Function(w) w.ID_PAR = sID)
        If o Is Nothing Then dicParcelas.TryGetValue(sID, o)
        Return o
    End Function

    ''' <summary>The source node (RES) of the current network, or the first one when it has none.</summary>
    Public Function GetResNode() As cNodos
        Dim o As cNodos = lNodes.Find(Function(w) w.TIPUS = "RES" And w.RED = sRED)
        If o Is Nothing Then o = lNodes.Find(Function(w) w.TIPUS = "RES")
        Return o
    End Function

    ''' <summary>The node closest to (X, Y) of type sTipus ("NOD" or empty: any); dDist gets its distance.</summary>
    Public Function GetClosestNode(ByVal X As Double, ByVal Y As Double, ByVal sTipus As String, ByRef dDist As Double) As cNodos
        Dim oRet As cNodos = Nothing
        dDist = Double.MaxValue
        For Each o As cNodos In lNodes
            If sTipus <> "" And sTipus <> "NOD" And o.TIPUS <> sTipus Then Continue For
            Dim d As Double = Math.Sqrt((o.X - X) ^ 2 + (o.Y - Y) ^ 2)
            If d < dDist Then
                dDist = d
                oRet = o
            End If
        Next
        Return oRet
    End Function

    ''' <summary>
    ''' Id of the first node of type sTipus upstream of sIDNode (the node itself when it is of that
    ''' type); Nothing when there is none. lNodos, when given, is searched instead of lNodes.
    ''' </summary>
    Public Function GetUpStringNodeType(ByVal sIDNode As String, ByVal sTipus As String, Optional ByVal lNodos As List(Of cNodos) = Nothing) As String
        Dim oNd As cNodos = If(lNodos Is Nothing, GetNodo(sIDNode), lNodos.Find(Function(w) w.IDNode = sIDNode))
        If oNd Is Nothing Then Return Nothing
        If oNd.TIPUS = sTipus Then Return oNd.IDNode
        Dim oUp As cNodos = oNd.lNodosAmunt.Find(Function(w) w.TIPUS = sTipus)
        If oUp Is Nothing Then Return Nothing
        Return oUp.IDNode
    End Function

    ''' <summary>
    ''' The demand node of network sRed that needs the most head: the highest Z plus minimum
    ''' pressure (and, with bConPatron, its pattern's fixed head) among outlets and hydrants.
    ''' </summary>
    Public Function GetCriticNode(ByVal sRed As String, ByVal bConPatron As Boolean) As cNodos
        Dim lDem As List(Of cNodos) = lNodes.FindAll(Function(w) w.RED = sRed And (w.TIPUS = "TOM" Or w.TIPUS = "HID"))
        If lDem.Count = 0 Then Return Nothing
        Return lDem.OrderByDescending(Function(w) w.Z + w.PMin + If(bConPatron AndAlso w.oPatroReg IsNot Nothing, w.oPatroReg.GetPatronHFija, 0)).First
    End Function

    ''' <summary>True when every arc of branch sIDRamal is tertiary (TIPUS "T").</summary>
    Public Function isRamal3ria(ByVal sIDRamal As String) As Boolean
        Dim l As List(Of cArcos) = lArcos.FindAll(Function(w) CStr(w.iRamalId) = sIDRamal)
        Return l.Count > 0 AndAlso l.TrueForAll(Function(w) w.TIPUS = "T")
    End Function

    Public Function GetTopologia() As cTopologia
        Return New cTopologia(Me)
    End Function

    Public Function GetListaSeccionamentos(ByVal sRed As String) As List(Of cSeccionament)
        Return New cSeccionament().GetListOfSeccionaments(sRed)
    End Function

    Public Function GetListRecintos(ByVal sRed As String) As List(Of cRecintos)
        Return New cRecintos().GetListaRecintos(sRed, lHidrantes, lTomas_lin, lEstaciones)
    End Function

    ' ---- Predicates for List.FindAll (AddressOf) ----

    ''' <summary>Flag nodes (idRamalGen other than -1) of the current network.</summary>
    Public Function FindNodoByIdRamalGen(ByVal w As cNodos) As Boolean
        Return w.idRamalGen <> -1 And w.RED = sRED
    End Function

    ''' <summary>Flag nodes (idRamalGen other than -1), of any network.</summary>
    Public Function FindNodoByNodID(ByVal w As cNodos) As Boolean
        Return w.idRamalGen <> -1
    End Function

    ''' <summary>Nodes of the current network (their branch is to be reset).</summary>
    Public Function FindNodoByIdRamal(ByVal w As cNodos) As Boolean
        Return w.RED = sRED
    End Function

    ''' <summary>The source node of the current network.</summary>
    Public Function FindNodoById(ByVal w As cNodos) As Boolean
        Return w.TIPUS = "RES" And w.RED = sRED
    End Function

    ''' <summary>Arcs of the current network (their branch is to be reset).</summary>
    Public Function FindArcoByIdRamal(ByVal w As cArcos) As Boolean
        Return w.RED = sRED
    End Function

    Public Function FindArcoRemovePertenenciaBanderola(ByVal w As cArcos) As Boolean
        Return w.RED = sRED
    End Function

    ''' <summary>The arc of the current network holding the branch and PK of the last GetPointFromRamalPK.</summary>
    Public Function FindArcoRamalTramoRed(ByVal w As cArcos) As Boolean
        Return w.iRamalId = m_iRamalBusca And w.pki <= m_dPkBusca And w.pkf >= m_dPkBusca And w.RED = sRED
    End Function

    ' ---- PK (chainage) ----

    ''' <summary>
    ''' The point at PK dPk of branch iRamal: on the arc of the branch whose PK range holds it,
    ''' interpolated between its vertices. Nothing when the branch does not reach that PK.
    ''' </summary>
    Public Function GetPointFromRamalPK(ByVal iRamal As Integer, ByVal dPk As Double) As cArcosVertices
        m_iRamalBusca = iRamal
        m_dPkBusca = dPk
        Dim oArc As cArcos = lArcos.Find(Function(w) w.iRamalId = iRamal And w.pki <= dPk And w.pkf >= dPk)
        If oArc Is Nothing Then Return Nothing
        Return GetPointFromRamalPK(oArc.lVertices, dPk)
    End Function

    ''' <summary>The point at PK dPk of a list of vertices in PK order, interpolated; Nothing outside it.</summary>
    Public Function GetPointFromRamalPK(ByVal lVertices As List(Of cArcosVertices), ByVal dPk As Double) As cArcosVertices
        If lVertices Is Nothing OrElse lVertices.Count = 0 Then Return Nothing
        For i As Integer = 0 To lVertices.Count - 1
            Dim a As cArcosVertices = lVertices(i)
            Dim b As cArcosVertices = If(i < lVertices.Count - 1, lVertices(i + 1), a)
            If (dPk >= a.pkIn And dPk <= b.pkIn) Or (i = lVertices.Count - 1 And Math.Abs(dPk - a.pkIn) < 0.000001) Then
                Dim t As Double = 0
                If b.pkIn > a.pkIn Then t = (dPk - a.pkIn) / (b.pkIn - a.pkIn)
                Dim oV As New cArcosVertices
                oV.X = a.X + t * (b.X - a.X)
                oV.Y = a.Y + t * (b.Y - a.Y)
                oV.Z = a.Z + t * (b.Z - a.Z)
                oV.pkIn = dPk
                oV.pkFi = a.pkFi
                oV.oArco = a.oArco
                oV.IDArc = a.IDArc
                oV.iRamal = a.iRamal
                oV.IDRamal = a.IDRamal
                oV.Hoja = a.Hoja
                If b IsNot a Then oV.Rumbo1Rad = Math.Atan2(b.Y - a.Y, b.X - a.X) Else oV.Rumbo1Rad = a.Rumbo1Rad
                Return oV
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' PKs along each branch: a branch starts at its TAB_Ramals pkini; each of its arcs starts
    ''' where its parent arc on the same branch ends (or at pkini) and runs its length (3D when
    ''' Meta_General says so); its vertices get the PK of their distance along it and its end node
    ''' the branch and the end PK. A source node takes the start of the branch leaving it.
    ''' </summary>
    Public Sub ClasificaNodosConRamalPks()
        Dim dicIni As New Dictionary(Of Integer, Double)
        For Each oArc As cArcos In lArcos.FindAll(Function(w) w.L <> -1).OrderBy(Function(w) w.L)
            Dim n0 As cNodos = oArc.lNodesArc(0), n1 As cNodos = oArc.lNodesArc(1)
            If n0 Is Nothing Or n1 Is Nothing Then Continue For
            Dim iRam As Integer = oArc.iRamalId
            Dim oPare As cArcos = n0.oArcPare
            If oPare IsNot Nothing AndAlso oPare.iRamalId = iRam AndAlso oPare.L <> -1 Then
                oArc.pki = oPare.pkf
            Else
                If Not dicIni.ContainsKey(iRam) Then dicIni.Add(iRam, GetRamalPKIniSafe(iRam))
                oArc.pki = dicIni(iRam)
                If oPare Is Nothing Then
                    n0.pK = oArc.pki
                    n0.idRamal = iRam
                End If
            End If
            Dim dAcum As Double = 0
            For i As Integer = 0 To oArc.lVertices.Count - 1
                Dim oV As cArcosVertices = oArc.lVertices(i)
                If i > 0 Then
                    Dim p As cArcosVertices = oArc.lVertices(i - 1)
                    Dim dd As Double = Math.Sqrt((oV.X - p.X) ^ 2 + (oV.Y - p.Y) ^ 2)
                    If bUse3DLength Then dd = Math.Sqrt(dd ^ 2 + (oV.Z - p.Z) ^ 2)
                    dAcum += dd
                End If
                oV.pkIn = oArc.pki + dAcum
                oV.iRamal = iRam
                oV.IDRamal = iRam
            Next
            If oArc.lVertices.Count < 2 Then dAcum = If(bUse3DLength, oArc.dLongitud3D, oArc.dLongitud)
            oArc.pkf = oArc.pki + dAcum
            oArc.lVertices.ForEach(Sub(w) w.pkFi = oArc.pkf)
            n1.pK = oArc.pkf
            n1.idRamal = iRam
        Next
    End Sub

    Private Function GetRamalPKIniSafe(ByVal iRamal As Integer) As Double
        If dicTabRamals Is Nothing Then Return 0
        Return GetRamalPKIni(CStr(iRamal))
    End Function

    ' ---- Topology ----

    ''' <summary>
    ''' Numbers the tree below oSourceNode (nested sets: a node's descendants have L and R inside
    ''' its own), following each node's child arcs (lArcsFills) depth first and going on from
    ''' cont; nodes already numbered are not entered again. cont ends at the last number given.
    ''' </summary>
    Public Sub ClasificaNodosLR(ByVal oSourceNode As cNodos, ByRef cont As Long)
        Dim stack As New Stack(Of KeyValuePair(Of cNodos, Integer))
        cont += 1
        oSourceNode.L = cont
        stack.Push(New KeyValuePair(Of cNodos, Integer)(oSourceNode, 0))
        While stack.Count > 0
            Dim kv As KeyValuePair(Of cNodos, Integer) = stack.Pop
            Dim oNd As cNodos = kv.Key
            Dim i As Integer = kv.Value
            Dim lFills As List(Of cArcos) = oNd.lArcsFills.FindAll(Function(w) w.TIPUS <> "M")
            Dim bBajado As Boolean = False
            While i < lFills.Count
                Dim oHijo As cNodos = lFills(i).lNodesArc(1)
                i += 1
                If oHijo IsNot Nothing AndAlso oHijo.L = -1 AndAlso oHijo IsNot oSourceNode Then
                    stack.Push(New KeyValuePair(Of cNodos, Integer)(oNd, i))
                    cont += 1
                    oHijo.L = cont
                    stack.Push(New KeyValuePair(Of cNodos, Integer)(oHijo, 0))
                    bBajado = True
                    Exit While
                End If
            End While
            If Not bBajado Then
                cont += 1
                oNd.R = cont
            End If
        End While
    End Sub

    ''' <summary>
    ''' Builds the topology of the network whose source is oSourceNode: with bInicializa every
    ''' node and arc is first unnumbered; the tree is numbered (ClasificaNodosLR), each arc takes
    ''' the L/R of its end node, the upstream and downstream lists of its nodes and arcs are
    ''' filled and the PKs computed. A root already numbered from an earlier root is left as it is.
    ''' aTopologia (a snapshot of an earlier build) is not needed, as the lists are rebuilt. False
    ''' when the source node is missing.
    ''' </summary>
    Public Function CreaTopologia(ByVal oSourceNode As cNodos, ByVal bExcluyeDesconectadas As Boolean, ByVal bInicializa As Boolean, Optional ByVal aTopologia As cTopologia = Nothing) As Boolean
        If oSourceNode Is Nothing Then Return False
        ' A root already reached from an earlier one is part of that tree.
        If Not bInicializa And oSourceNode.L <> -1 Then Return True
        If bInicializa Then
            m_iLR = 0
            For Each oNd As cNodos In lNodes
                oNd.L = -1
                oNd.R = -1
            Next
        End If
        ClasificaNodosLR(oSourceNode, m_iLR)
        For Each oA As cArcos In lArcos
            If oA.lNodesArc.Count > 1 AndAlso oA.lNodesArc(1) IsNot Nothing Then
                oA.L = oA.lNodesArc(1).L
                oA.R = oA.lNodesArc(1).R
            End If
        Next
        RellenaListasArbol(oSourceNode)
        bHasTopologia = True
        ClasificaNodosConRamalPks()
        Return True
    End Function

    ''' <summary>The upstream and downstream lists of the nodes and arcs of the tree of oSourceNode.</summary>
    Private Sub RellenaListasArbol(ByVal oSourceNode As cNodos)
        Dim lTree As List(Of cNodos) = lNodes.FindAll(Function(w) w.L >= oSourceNode.L And w.R <= oSourceNode.R And w.L <> -1).OrderBy(Function(w) w.L).ToList
        Dim aL() As Double = lTree.Select(Function(w) w.L).ToArray
        Dim lSing As String() = {"EB", "VRP", "CRC", "RES"}
        For Each oNd As cNodos In lTree
            ' Descendants follow the node in L order up to the first L beyond its R.
            Dim iPos As Integer = Array.BinarySearch(aL, oNd.L)
            Dim lAvall As New List(Of cNodos)
            For j As Integer = iPos + 1 To lTree.Count - 1
                If lTree(j).L > oNd.R Then Exit For
                lAvall.Add(lTree(j))
            Next
            oNd.lNodosAvall = lAvall
            oNd.lNodosAvallSingulares = lAvall.FindAll(Function(w) lSing.Contains(w.TIPUS))
            oNd.lArcsAvall = lAvall.FindAll(Function(w) w.oArcPare IsNot Nothing).Select(Function(w) w.oArcPare).ToList
            ' Ancestors, nearest first.
            Dim lAmunt As New List(Of cNodos)
            Dim oArcUp As cArcos = oNd.oArcPare
            While oArcUp IsNot Nothing AndAlso oArcUp.lNodesArc(0) IsNot Nothing AndAlso Not lAmunt.Contains(oArcUp.lNodesArc(0))
                lAmunt.Add(oArcUp.lNodesArc(0))
                oArcUp = oArcUp.lNodesArc(0).oArcPare
            End While
            oNd.lNodosAmunt = lAmunt
            oNd.lArcsAmunt = New List(Of cArcos)
            If oNd.oArcPare IsNot Nothing Then oNd.lArcsAmunt.Add(oNd.oArcPare)
            oNd.lArcsAmunt.AddRange(lAmunt.FindAll(Function(w) w.oArcPare IsNot Nothing).Select(Function(w) w.oArcPare))
        Next
        For Each oA As cArcos In lArcos.FindAll(Function(w) w.L <> -1 And w.L >= oSourceNode.L And w.R <= oSourceNode.R)
            Dim n0 As cNodos = oA.lNodesArc(0), n1 As cNodos = oA.lNodesArc(1)
            oA.lNodosAvall = New List(Of cNodos) From {n1}
            oA.lNodosAvall.AddRange(n1.lNodosAvall)
            oA.lArcsAvall = n1.lArcsAvall
            oA.lNodesAmunt = New List(Of cNodos) From {n0}
            oA.lNodesAmunt.AddRange(n0.lNodosAmunt)
            oA.lArcsAmunt = n0.lArcsAmunt
        Next
    End Sub

    ''' <summary>Connection state: "SI" for the nodes and arcs the topology reached, "NO" for the rest.</summary>
    Public Sub CheckConectividad()
        lNodes.ForEach(Sub(w) w.CONECT = If(w.L <> -1, "SI", "NO"))
        lArcos.ForEach(Sub(w) w.CONECT = If(w.L <> -1, "SI", "NO"))
    End Sub

    ''' <summary>
    ''' Turns round the arcs drawn against the flow: walking the network without direction from
    ''' each source, an arc first reached from its end node has its ends, nodes and vertices swapped.
    ''' </summary>
    Public Sub CheckArcsDirection()
        Dim lTodos As New List(Of cArcos)(lArcos)
        lTodos.AddRange(lArcosMalla)
        Dim dicAdj As New Dictionary(Of String, List(Of cArcos))
        For Each oA As cArcos In lTodos
            For Each s As String In {oA.NINI, oA.NFIN}
                If s Is Nothing Then Continue For
                If Not dicAdj.ContainsKey(s) Then dicAdj.Add(s, New List(Of cArcos))
                dicAdj(s).Add(oA)
            Next
        Next
        Dim hVisto As New HashSet(Of String)
        Dim hArcs As New HashSet(Of cArcos)
        For Each oRes As cNodos In lNodes.FindAll(Function(w) w.TIPUS = "RES")
            Dim q As New Queue(Of String)
            q.Enqueue(oRes.IDNode)
            hVisto.Add(oRes.IDNode)
            While q.Count > 0
                Dim s As String = q.Dequeue
                If Not dicAdj.ContainsKey(s) Then Continue While
                For Each oA As cArcos In dicAdj(s)
                    If hArcs.Contains(oA) Then Continue For
                    hArcs.Add(oA)
                    If oA.NFIN = s Then
                        Dim sTmp As String = oA.NINI
                        oA.NINI = oA.NFIN
                        oA.NFIN = sTmp
                        oA.lNodesArc.Reverse()
                        oA.lVertices.Reverse()
                    End If
                    If Not hVisto.Contains(oA.NFIN) Then
                        hVisto.Add(oA.NFIN)
                        q.Enqueue(oA.NFIN)
                    End If
                Next
            End While
        Next
    End Sub

    ' ---- Tables and data derived from them ----

    ''' <summary>The pipe catalogue by reference (loaded first when bCarga or not loaded yet).</summary>
    Public Sub SetTuberiasDic(ByVal bCarga As Boolean)
        If bCarga Or lTab_Tuberias Is Nothing OrElse lTab_Tuberias.Count = 0 Then Get_ListTabTuberias()
        dicTuberias = New Dictionary(Of String, cTuberias)
        For Each o As cTuberias In lTab_Tuberias
            If o.Referencia IsNot Nothing AndAlso Not dicTuberias.ContainsKey(o.Referencia) Then dicTuberias.Add(o.Referencia, o)
        Next
    End Sub

    ''' <summary>Outer and inner diameters of each arc from the pipe catalogue (by TUB_Material).</summary>
    Public Sub CalculaDExteriorTuberias()
        If dicTuberias Is Nothing OrElse dicTuberias.Count = 0 Then SetTuberiasDic(False)
        For Each oA As cArcos In lArcos
            Dim oT As cTuberias = Nothing
            If oA.TUB_Material IsNot Nothing AndAlso dicTuberias.TryGetValue(oA.TUB_Material, oT) Then
                oA.TUB_DExt = oT.DExt
                If oT.DInt > 0 Then oA.TUB_DInt = oT.DInt
            End If
        Next
    End Sub

    Public Sub SetStatistics(ByVal sQue As String)
        Dim n As Integer
        Select Case UCase(sQue)
            Case "PARCELAS"
                n = If(lParceles Is Nothing, 0, lParceles.Count)
            Case "NODOS"
                n = If(lNodes Is Nothing, 0, lNodes.Count)
            Case Else
                n = If(lArcos Is Nothing, 0, lArcos.Count)
        End Select
        dicStatistics(UCase(sQue)) = n
    End Sub

    ''' <summary>Outlets of the current network by turn (key: the turn), -1 left out; also kept in dicTurnosNodes.</summary>
    Public Function GetTurnosNodes() As Dictionary(Of String, List(Of cNodos))
        Dim dic As New Dictionary(Of String, List(Of cNodos))
        For Each oNd As cNodos In lNodes.FindAll(Function(w) w.TIPUS = "TOM" And w.TURNO <> -1 And (sRED = "" Or w.RED = sRED)).OrderBy(Function(w) w.TURNO)
            Dim k As String = CStr(oNd.TURNO)
            If Not dic.ContainsKey(k) Then dic.Add(k, New List(Of cNodos))
            dic(k).Add(oNd)
        Next
        dicTurnosNodes = dic
        Return dic
    End Function

    ''' <summary>Nodes of the current network by sector (key: the sector), in dicSectoresNodes; sTipo is not used.</summary>
    Public Sub GetSectoresNodes(ByVal sTipo As String)
        Dim dic As New Dictionary(Of String, List(Of cNodos))
        For Each oNd As cNodos In lNodes.FindAll(Function(w) w.Sector <> 0 And (sRED = "" Or w.RED = sRED)).OrderBy(Function(w) w.Sector)
            Dim k As String = CStr(oNd.Sector)
            If Not dic.ContainsKey(k) Then dic.Add(k, New List(Of cNodos))
            dic(k).Add(oNd)
        Next
        dicSectoresNodes = dic
    End Sub

    ''' <summary>Outlets without a turn take the turn of the hydrant above them (network sRed).</summary>
    Public Sub AsignaTurnosTomas(ByVal sRed As String)
        For Each oT As cNodos In lNodes.FindAll(Function(w) w.TIPUS = "TOM" And w.TURNO = -1 And w.RED = sRed)
            Dim oHid As cNodos = oT.lNodosAmunt.Find(Function(w) w.TIPUS = "HID")
            If oHid IsNot Nothing Then oT.TURNO = oHid.TURNO
        Next
    End Sub

    ''' <summary>An outlet serving plots of several patterns takes the pattern of its largest plot.</summary>
    Public Sub getPatronesMixtos()
        If lPatronsReg Is Nothing Then Exit Sub
        For Each oNd As cNodos In lNodes.FindAll(Function(w) w.lParcelesDominades.Select(Function(p) p.ID_HID).Distinct.Count > 1)
            Dim iHid As Integer = oNd.lParcelesDominades.OrderByDescending(Function(p) p.AREA_NETA).First.ID_HID
            oNd.oPatroReg = lPatronsReg.Find(Function(w) w.ID_HID = iHid)
        Next
    End Sub

    ''' <summary>Drip nodes (GOT) take network, sub-network, turn and sector of the first other node above them.</summary>
    Public Sub UpdateNodosGOT()
        For Each oG As cNodos In lNodes.FindAll(Function(w) w.TIPUS = "GOT")
            Dim oUp As cNodos = oG.lNodosAmunt.Find(Function(w) w.TIPUS <> "GOT")
            If oUp Is Nothing Then Continue For
            oG.RED = oUp.RED
            oG.SUB_RED = oUp.SUB_RED
            oG.TURNO = oUp.TURNO
            oG.Sector = oUp.Sector
        Next
    End Sub

    ' ---- Pressures ----

    ''' <summary>
    ''' Static pressure of each node: the static head of the singular node above it less its
    ''' height. A source (RES) gives its HMax (its Z when none), a reducing valve (VRP) its Z plus
    ''' its setting, a pump (EB) adds its setting to the head above it, a break tank (CRC) its Z.
    ''' NOD_SubPEstatica is the same with the reducing valves failed open.
    ''' </summary>
    Public Sub CalcularPresionEstaticaNodos()
        For Each oRes As cNodos In lNodes.FindAll(Function(w) w.TIPUS = "RES" And w.L <> -1)
            Dim dH As Double = If(oRes.HMax > 0, oRes.HMax, oRes.Z)
            Dim dicH As New Dictionary(Of cNodos, Double()) From {{oRes, {dH, dH}}}
            oRes.NOD_PEstatica = dH - oRes.Z
            oRes.NOD_SubPEstatica = dH - oRes.Z
            For Each oNd As cNodos In oRes.lNodosAvall
                Dim oUp As cNodos = If(oNd.oArcPare Is Nothing, Nothing, oNd.oArcPare.lNodesArc(0))
                If oUp Is Nothing OrElse Not dicH.ContainsKey(oUp) Then Continue For
                Dim h() As Double = dicH(oUp).Clone
                Select Case oNd.TIPUS
                    Case "VRP"
                        h(0) = Math.Min(h(0), oNd.Z + oNd.EN_Setting)
                    Case "EB"
                        h(0) += oNd.EN_Setting
                        h(1) += oNd.EN_Setting
                    Case "CRC"
                        h(0) = oNd.Z
                        h(1) = oNd.Z
                End Select
                dicH.Add(oNd, h)
                oNd.NOD_PEstatica = h(0) - oNd.Z
                oNd.NOD_SubPEstatica = h(1) - oNd.Z
            Next
        Next
    End Sub

    ''' <summary>
    ''' Over-pressure NOD_SP of the nodes of network sRed from the pumps' SP_User: with
    ''' bAguasAbajo it passes downstream (each node keeps the largest of its own and its parent's),
    ''' otherwise upstream (the largest of its own and its children's). sFunctionParam is not
    ''' used. The values are stored in the nodes and returned by IDNode.
    ''' </summary>
    Public Function CalcularSP(ByVal bAguasAbajo As Boolean, ByVal sFunctionParam As String, ByVal sRed As String) As Dictionary(Of String, Double)
        Dim dic As New Dictionary(Of String, Double)
        Dim lRed As List(Of cNodos) = lNodes.FindAll(Function(w) (sRed = "" Or w.RED = sRed)).OrderBy(Function(w) w.L).ToList
        If Not bAguasAbajo Then lRed.Reverse()
        Dim dicBase As New Dictionary(Of cNodos, Double)
        lRed.ForEach(Sub(w) dicBase(w) = w.NOD_SP)
        For Each oNd As cNodos In lRed
            Dim v As Double = dicBase(oNd)
            If bAguasAbajo Then
                If oNd.oArcPare IsNot Nothing AndAlso oNd.oArcPare.lNodesArc(0) IsNot Nothing AndAlso dicBase.ContainsKey(oNd.oArcPare.lNodesArc(0)) Then
                    v = Math.Max(v, dicBase(oNd.oArcPare.lNodesArc(0)))
                End If
            Else
                For Each oA As cArcos In oNd.lArcsFills
                    If oA.lNodesArc(1) IsNot Nothing AndAlso dicBase.ContainsKey(oA.lNodesArc(1)) Then v = Math.Max(v, dicBase(oA.lNodesArc(1)))
                Next
            End If
            dicBase(oNd) = v
        Next
        For Each oNd As cNodos In lRed
            oNd.NOD_SP = dicBase(oNd)
            If Not dic.ContainsKey(oNd.IDNode) Then dic.Add(oNd.IDNode, oNd.NOD_SP)
        Next
        Return dic
    End Function

End Class
