' Assigns network names to parcels from their emitters, numbers nodes and arcs with left/right
' values around a source node, and spreads branch ids over arcs starting from flag nodes.
' CalsificaRamalsFromFlagNodes clears one network's arc branch ids and then fills them from REP
' flag nodes and then TOM flag nodes, through CalsificaRamalFromFlagNode. getFlagNodes and
' GetArcoFromPK are lookups over the same node and arc lists. Option Compare Text makes every
' string equality below, such as the RED and TIPUS tests, case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.DataSourcesGDB
Imports Newtonsoft.Json

Partial Public Class cProjecte

    Sub UpdateParcelasRedFromlNodoEMI()
        Try


            For Each Op As cParcelas In lParceles
                ' Emitters marked "?" are ignored, and the remaining names are de-duplicated. For
                ' example, emitters A, A and ? give one name, so RED becomes A. Emitters A and B
                ' give "Error", a warning, and the parcel is added to the validator's list.
                Dim lemis As List(Of cNodos) = Op.lNodosEmi.FindAll(Function(x) x.RED <> "?")
                Dim lnameemis As List(Of String) = lemis.Select(Function(w) w.RED).ToList.Distinct.ToList

                If lnameemis.Count = 1 Then
                    Op.RED = lnameemis.Item(0)
                ElseIf lnameemis.Count = 0 Then
                    Op.RED = ""
                Else
                    Op.RED = "Error"
                    Op.lWarnigsMessages.Add("Emisores de redes distintas dentro de la parcela")
                    oValidador.lParcelasWarnings.Add(Op)
                End If

            Next
        Catch ex As Exception
            ' The Try wraps the whole loop, so an exception stops processing at the failing
            ' parcel.
            MsgBox(ex.Message)
        End Try
    End Sub
    Sub CreaTopologiaSubRed_(ByVal oSourceNode As cNodos, ByVal bInicializaParesiFills As Boolean, ByVal ExcludeDesconectadas As Boolean)
        Dim lNodosSel As List(Of cNodos)
        Dim lArcos As List(Of cArcos)
        Dim cont As Long

        'A partir de una parcela JALVOTRO iniciamos la ordenación de todo sobre ella
        Dim oArcToma As cArcos = Me.lArcos.Find(Function(a) a.L > oSourceNode.L And a.R < oSourceNode.R And a.TIPUS = "T" And a.iRamalId >= 0)
        ' A source node with no enclosed "T" arc that already has a branch id leaves every node
        ' and arc unchanged.
        If oArcToma Is Nothing Then Exit Sub
        cont = oArcToma.lNodesArc(0).L

        'Creamos los hidrantes pare e hijos
        CreaNodeArcParesiFills()

        oSourceNode.L = -1
        oSourceNode.R = -1
        ClasificaNodosLR(oSourceNode, cont)
        ' CImpares is taken from the source node's span after ClasificaNodosLR has run.
        Dim CImpares As Long = oSourceNode.R - oSourceNode.L + 1
        lNodosSel = Me.lNodes.FindAll(Function(w) w.L = -1)
        lNodosSel.ForEach(Sub(w)
                              ' Nodes still at -1 get scaled values. For example, cont = 3 and
                              ' CImpares = 4 give 7 * 100 / 9. The cont counter carries on into
                              ' the R pass below, so the R values follow on from the L values.
                              w.L = (cont * 2 + 1) * 100 / (CImpares * 2 + 1)
                              cont = cont + 1
                          End Sub)
        lNodosSel = Me.lNodes.FindAll(Function(w) w.R = -1)
        lNodosSel.ForEach(Sub(w)
                              w.R = (cont * 2) * 100 / (CImpares * 2 + 1)
                              cont = cont + 1
                          End Sub)

        ' Each arc takes its L and R from its end node, index 1.
        Me.lArcos.ForEach(Sub(w) w.L = w.lNodesArc(1).L)
        Me.lArcos.ForEach(Sub(w) w.R = w.lNodesArc(1).R)

        lArcos = New List(Of cArcos)
        lArcos.AddRange(Me.lArcos.FindAll(Function(a) a.L <= oSourceNode.L And a.R >= oSourceNode.R And a.R <> -1).OrderBy(Function(w) w.R).ToList)
        lArcos.AddRange(Me.lArcos.FindAll(Function(a) a.L > oSourceNode.L And a.L <> -1).OrderBy(Function(w) w.L).ToList)
        lArcos.Add(oSourceNode.oArcPare)
    End Sub
    Sub CalsificaRamalFromFlagNode(ByVal oFlagnode As cNodos, ByVal NewRamal As Integer)
        Dim lAmunt As List(Of cArcos)
        ' A TOM flag node sets every upstream "T" arc to the new branch, even one that already has
        ' an id.
        If oFlagnode.TIPUS = "TOM" Then
            lAmunt = oFlagnode.lArcsAmunt.FindAll(Function(w) w.TIPUS = "T")
            lAmunt.ForEach(Sub(w) w.iRamalId = NewRamal)
        Else
            ' Other flag nodes take only upstream arcs that are not in state "D" and have no
            ' branch yet. The non-"R" child arcs of those arcs' end nodes, and the downstream arcs
            ' of those children, then inherit the id whatever id they held.
            lAmunt = oFlagnode.lArcsAmunt.FindAll(Function(x) x.estat <> "D" And x.iRamalId = -1)
            lAmunt.ForEach(Sub(w) w.iRamalId = NewRamal)
            For Each oArc As cArcos In lAmunt
                For Each a In oArc.lNodesArc(1).lArcsFills.FindAll(Function(w) w.TIPUS <> "R")
                    a.iRamalId = oArc.iRamalId
                    a.lArcsAvall.ForEach(Sub(x) x.iRamalId = oArc.iRamalId)
                Next
            Next
        End If
    End Sub
    Sub CalsificaRamalsFromFlagNodes(ByVal sRedFiltro As String)


        Dim lFlagnode As New List(Of cNodos)
        ' The reset to -1 is what lets the unassigned test in CalsificaRamalFromFlagNode pick up
        ' this network's arcs.
        lArcos.FindAll(Function(w) w.RED = sRedFiltro).ForEach(Sub(w) w.iRamalId = -1)

        'Se hace menos, primero son los de branch point
        lFlagnode = Me.lNodes.FindAll(Function(w) w.FlagNode = 1 And w.RED = sRedFiltro And (w.TIPUS = "REP")).OrderBy(Function(w) w.idRamalGen).ToList
        For Each Onode As cNodos In lFlagnode
            CalsificaRamalFromFlagNode(Onode, Onode.idRamalGen)
        Next

        'TIPS y repartos en funcion de branch id
        lFlagnode = Me.lNodes.FindAll(Function(w) w.FlagNode = 1 And w.RED = sRedFiltro And (w.TIPUS = "TOM")).OrderBy(Function(w) w.idRamalGen).ToList
        For Each Onode As cNodos In lFlagnode
            CalsificaRamalFromFlagNode(Onode, Onode.idRamalGen)
        Next

    End Sub


    Function getFlagNodes(ByVal aRed As String) As List(Of cNodos)
        Dim lFlagnode As New List(Of cNodos)
        Dim lFlagnodeTotal As List(Of cNodos)
        Dim lRamalId As List(Of Integer)

        lFlagnodeTotal = lNodes.FindAll(Function(x) x.FlagNode > 0 And x.RED = aRed)
        ' The result holds the same flag nodes, grouped by idRamal in order of first appearance.
        lRamalId = lFlagnodeTotal.Select(Function(w) w.idRamal).Distinct.ToList()

        For Each iRamalId As Integer In lRamalId
            Dim lFlagnodeRamal As List(Of cNodos) = lFlagnodeTotal.FindAll(Function(x) x.idRamal = iRamalId)
            lFlagnode.AddRange(lFlagnodeRamal)
        Next
        getFlagNodes = lFlagnode

    End Function
    Friend Function GetArcoFromPK(ByVal idRamal As Integer, ByVal pK As Double, ByVal aRed As String, ByVal tipusArc As String) As cArcos
        ' At a boundary PK two adjacent arcs match, and the first one in lArcos is returned.
        Dim lOArc = lArcos.FindAll(Function(x) x.idRamal = idRamal _
                                   And x.lNodesArc(0).PK <= pK _
                                   And x.lNodesArc(1).PK >= pK _
                                   And x.RED = aRed _
                                   And x.TIPUS = tipusArc)
        ' When nothing matches, FindAll returns an empty list, which gives Nothing.
        If Not lOArc Is Nothing AndAlso lOArc.Count > 0 Then
            GetArcoFromPK = lOArc(0)
        Else
            GetArcoFromPK = Nothing
        End If
    End Function
End Class
