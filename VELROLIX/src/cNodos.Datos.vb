Option Compare Text

Imports System.Linq

' Loading of the nodes from the project's Nodos table.
Partial Public Class cNodos
    ''' <summary>
    ''' Set only by the loader constructor. The node objects built by NodoFromRow have neither.
    ''' </summary>
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    ''' <summary>A loader of the nodes of the geodatabase whose tables sConnString reaches.</summary>
    Public Sub New(ByVal sConnString As String)
        ' The argument goes through ConnStringFromGeoPath first. Both the builder and the manager
        ' use the converted string.
        sConnString = ConnStringFromGeoPath(sConnString)
        bSQL = NewSQLBuilder(sConnString)
        ' A failed connection only shows a message and leaves vsql Nothing. Unlike cMeta, there is
        ' no validity flag to check afterwards.
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object Nodos: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>The node of one row of Nodos (columns missing or null keep the defaults).</summary>
    Private Shared Function NodoFromRow(ByVal oRow As DataRow) As cNodos
        Dim o As New cNodos
        With o
            .OBJECTID = DRVal(oRow, "OBJECTID", 0)
            .IDNode = CStr(DRVal(oRow, "IDNode", ""))
            .TIPUS = DRVal(oRow, "TIPUS", "")
            ' "?" is the network of a row without RED. Such nodes pass a named filter only when
            ' sRed is "?", and always pass the empty filter.
            .RED = DRVal(oRow, "RED", "?")
            .SUB_RED = DRVal(oRow, "SUB_RED", "")
            .TIPUS_RED = DRVal(oRow, "TIPUS_RED", "")
            .CONECT = DRVal(oRow, "CONECT", "")
            .X = DRVal(oRow, "X", 0)
            .Y = DRVal(oRow, "Y", 0)
            .Z = DRVal(oRow, "Z", 0)
            .PMin = DRVal(oRow, "PMin", 0)
            .HMax = DRVal(oRow, "HMax", 0)
            .dH = DRVal(oRow, "dH", 0)
            .pK = DRVal(oRow, "pk", 0)
            ' -1 marks no branch, for both idRamal and idRamalGen.
            .idRamal = DRVal(oRow, "IDRamal", -1)
            .idRamalGen = DRVal(oRow, "idRamalGen", -1)
            .FlagNode = DRVal(oRow, "FlagNode", 0)
            .iNodeId = DRVal(oRow, "iNodeId", 0)
            .TipusNodeId = DRVal(oRow, "TipusNodeId", 0)
            ' A positive FlagNode marks the node as the final vertex of a branch. Otherwise it
            ' gets -1, the property's "none" value.
            .NODETYPE = If(.FlagNode > 0, enumEndNodeType.Node_Vertice_Final_rama, -1)
            ' -1 means the node irrigates in every turn. Demand returns Qn for any turn, and
            ' GetDSTurnos leaves it out.
            .TURNO = DRVal(oRow, "TURNO", -1)
            .Sector = DRVal(oRow, "Sector", 0)
            .Q_user = DRVal(oRow, "Q_user", 0)
            .C = DRVal(oRow, "C", 0)
            .Exp1 = DRVal(oRow, "Exp1", 0)
            .EN_STATUS = DRVal(oRow, "EN_Status", 0)
            .EN_Setting = DRVal(oRow, "EN_Setting", 0)
            .NOD_SP = DRVal(oRow, "NOD_SP", 0)
            .NOD_PEstatica = DRVal(oRow, "NOD_PEstatica", 0)
            .NOD_SubPEstatica = DRVal(oRow, "NOD_SubPEstatica", 0)
            .NOD_PDinamica = DRVal(oRow, "NOD_PDinamica", 0)
            .Explotacio = DRVal(oRow, "EXPLOTACIO", "")
            .sLabel = DRVal(oRow, "Label", "")
            .isVent_First = DRVal(oRow, "isVent_First", 0)
            .EMI_Altura = DRVal(oRow, "EMI_Altura", 0)
            .dDistAGUA = DRVal(oRow, "dDistAGUA", 0)
            ' The IDNode default depends on IDNode being assigned above. Moving this line before
            ' it would give an empty or stale default.
            .sGUID = DRVal(oRow, "sGUID", .IDNode)
            ' -1 leaves the node unnumbered. GetNodesDownStream then never counts it downstream
            ' until the topology sets L and R.
            .L = DRVal(oRow, "L", -1)
            .R = DRVal(oRow, "R", -1)
            ' Only TIPUS "PK" changes eTipNode. Every other node keeps Normal.
            If .TIPUS = "PK" Then .eTipNode = enumTipo_Node.Pk
        End With
        Return o
    End Function

    Private Function ReadNodos(ByVal sRed As String) As List(Of cNodos)
        Dim lRet As New List(Of cNodos)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "Nodos")
        ' An unreadable Nodos table gives an empty list. The network filter is checked row by row,
        ' case-insensitively under Option Compare Text.
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As cNodos = NodoFromRow(oRow)
            If sRed = "" OrElse o.RED = sRed Then lRet.Add(o)
        Next
        Return lRet
    End Function

    ''' <summary>
    ''' The nodes of network sRed (every node when sRed is empty), indexed by IDNode in dic when
    ''' the caller passes one.
    ''' </summary>
    Public Function GetListOfNodes(ByVal sRed As String, ByVal bOnlySelectedRed As Boolean, ByRef dic As Dictionary(Of String, cNodos)) As List(Of cNodos)
        Dim lRet As List(Of cNodos) = ReadNodos(sRed)
        If dic IsNot Nothing Then
            ' The caller's dictionary is emptied and refilled. When two rows share an IDNode, both
            ' stay in the list but the dictionary keeps the first.
            dic.Clear()
            For Each o As cNodos In lRet
                If Not dic.ContainsKey(o.IDNode) Then dic.Add(o.IDNode, o)
            Next
        End If
        Return lRet
    End Function

    ''' <summary>
    ''' The nodes with their demand data: an outlet (TOM) takes the plots whose ID_ARQUETA is the
    ''' node (largest and total area) and the pattern of the first of them; a RED node the pattern
    ''' of its TAB_NodosRed row. With bTodasRedes and not bOnlySelectedRed every network is loaded
    ''' (the topology needs them); otherwise only sRed. dicNodos is refilled by IDNode.
    ''' </summary>
    Public Function GetListOfNodes(ByVal lParceles As List(Of cParcelas), ByVal lPatronsReg As List(Of cPatronesReg), ByVal lNodosRED As List(Of cNodosRed),
                                   ByVal sRed As String, ByVal bTodasRedes As Boolean, ByRef dicNodos As Dictionary(Of String, cNodos), ByVal bOnlySelectedRed As Boolean) As List(Of cNodos)
        Dim sFiltro As String = sRed
        ' Only bTodasRedes True with bOnlySelectedRed False gives the empty filter, which loads
        ' every network. For example, True/True still loads only sRed.
        If bTodasRedes And Not bOnlySelectedRed Then sFiltro = ""
        Dim lRet As List(Of cNodos) = ReadNodos(sFiltro)
        ' dicNodos is ByRef, so a dictionary created here for a Nothing argument reaches the
        ' caller.
        If dicNodos Is Nothing Then dicNodos = New Dictionary(Of String, cNodos)
        dicNodos.Clear()

        Dim dicPar As New Dictionary(Of String, List(Of cParcelas))
        If lParceles IsNot Nothing Then
            For Each oPar As cParcelas In lParceles
                ' Plots without ID_ARQUETA are skipped. The rest are grouped by box id, keeping
                ' the order of lParceles.
                If oPar.ID_ARQUETA Is Nothing Then Continue For
                If Not dicPar.ContainsKey(oPar.ID_ARQUETA) Then dicPar.Add(oPar.ID_ARQUETA, New List(Of cParcelas))
                dicPar(oPar.ID_ARQUETA).Add(oPar)
            Next
        End If

        For Each o As cNodos In lRet
            If Not dicNodos.ContainsKey(o.IDNode) Then dicNodos.Add(o.IDNode, o)
            ' Dictionary keys use the default ordinal, case-sensitive comparer, unlike the string
            ' = tests here, so ID_ARQUETA must match IDNode exactly. TIPUS is not checked, so any
            ' node whose id matches takes the plots.
            If dicPar.ContainsKey(o.IDNode) Then
                o.lParcelesDominades = dicPar(o.IDNode)
                ' For example, plots of 2000 and 5000 m2 give 7000 as the total area and 5000 as
                ' the largest. CalcularCaudalNominal uses the largest.
                o.dSuperficieDominada = o.lParcelesDominades.Sum(Function(w) w.AREA_NETA)
                o.dSuperficieMaj = o.lParcelesDominades.Max(Function(w) w.AREA_NETA)
                If lPatronsReg IsNot Nothing Then
                    ' Each group holds at least one plot, so index 0 exists. It is the first
                    ' matching plot in lParceles order. Find leaves oPatroReg Nothing when no
                    ' pattern has that ID_HID.
                    Dim iHid As Integer = o.lParcelesDominades(0).ID_HID
                    o.oPatroReg = lPatronsReg.Find(Function(w) w.ID_HID = iHid)
                End If
            End If
            ' This runs after the plot step, so a RED node with a TAB_NodosRed row takes that
            ' pattern over any plot pattern. Without a row, it keeps what the plots gave.
            If o.TIPUS = "RED" AndAlso lNodosRED IsNot Nothing Then
                Dim sId As String = o.IDNode
                Dim oNR As cNodosRed = lNodosRED.Find(Function(w) w.IDNode = sId)
                If oNR IsNot Nothing Then o.oPatroReg = oNR.oPatroReg
            End If
        Next
        Return lRet
    End Function

    ''' <summary>Reloads the stored attributes (not the topology) of the nodes of lNodes of network sRed.</summary>
    Public Sub GetAtributos(ByVal lNodes As List(Of cNodos), ByVal sRed As String)
        ' Index of the table's nodes by IDNode. When rows share an id, the first is kept.
        Dim dic As New Dictionary(Of String, cNodos)
        For Each o As cNodos In ReadNodos(sRed)
            If Not dic.ContainsKey(o.IDNode) Then dic.Add(o.IDNode, o)
        Next
        For Each o As cNodos In lNodes
            Dim n As cNodos = Nothing
            ' Nodes with no row in the table are left untouched.
            If Not dic.TryGetValue(o.IDNode, n) Then Continue For
            ' Only these stored attributes are copied. L, R, the topology lists, Qn, plots and
            ' patterns keep their current values.
            o.TIPUS = n.TIPUS : o.RED = n.RED : o.SUB_RED = n.SUB_RED : o.X = n.X : o.Y = n.Y : o.Z = n.Z
            o.PMin = n.PMin : o.HMax = n.HMax : o.dH = n.dH : o.TURNO = n.TURNO : o.Q_user = n.Q_user
            o.EN_STATUS = n.EN_STATUS : o.EN_Setting = n.EN_Setting : o.NOD_SP = n.NOD_SP
            o.NOD_PEstatica = n.NOD_PEstatica : o.NOD_SubPEstatica = n.NOD_SubPEstatica : o.NOD_PDinamica = n.NOD_PDinamica
        Next
    End Sub

    Public Sub Dispose()
        ' The null check makes a second call harmless.
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
