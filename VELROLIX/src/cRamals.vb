Option Compare Text

Imports System.Linq

''' <summary>
''' Branches of a network. GetRamals groups the arcs by branch id; ClasificaRamals numbers the
''' branches of the tree below a root node, following at each fork the arc the criterion prefers
''' as the main branch and opening a new branch for every other arc.
''' </summary>
Public Class cRamals
    Private m_oRoot As cNodos
    Private m_iNext As Integer

    Public Property lArcos As List(Of cArcos) = New List(Of cArcos)

    Public Sub New()

    End Sub

    Public Sub New(ByVal oRoot As cNodos)
        m_oRoot = oRoot
    End Sub

    ''' <summary>Weight of an arc for the main-branch choice.</summary>
    Private Shared Function Peso(ByVal oArc As cArcos, ByVal eModo As Enumerations.enumOptimitzationMode) As Double
        Select Case eModo
            Case Enumerations.enumOptimitzationMode.HazenDN
                Return oArc.TUB_DInt
            Case Enumerations.enumOptimitzationMode.MQ
                Return Math.Abs(oArc.TUB_Q)
            Case Else
                Return Math.Abs(oArc.TUB_Q) * (oArc.dLongitud + oArc.lArcsAvall.Sum(Function(w) w.dLongitud))
        End Select
    End Function

    ''' <summary>
    ''' Gives branch ids to the arcs below oRoot, from iPrimerRamal on: the main child of each node
    ''' keeps its parent's branch, the others (heaviest first) open new ones. lArcos ends with
    ''' every arc reached, in walking order.
    ''' </summary>
    Public Sub ClasificaRamals(ByVal oRoot As cNodos, ByVal iPrimerRamal As Integer, ByVal eModo As Enumerations.enumOptimitzationMode)
        m_oRoot = oRoot
        m_iNext = iPrimerRamal
        lArcos = New List(Of cArcos)
        If oRoot Is Nothing Then Exit Sub
        Dim stack As New Stack(Of KeyValuePair(Of cNodos, Integer))
        stack.Push(New KeyValuePair(Of cNodos, Integer)(oRoot, -1))
        While stack.Count > 0
            Dim kv As KeyValuePair(Of cNodos, Integer) = stack.Pop
            Dim lHijos As List(Of cArcos) = kv.Key.lArcsFills.FindAll(Function(w) w.TIPUS <> "M" And Not lArcos.Contains(w)).OrderByDescending(Function(w) Peso(w, eModo)).ToList
            For i As Integer = 0 To lHijos.Count - 1
                Dim oArc As cArcos = lHijos(i)
                If i = 0 And kv.Value <> -1 Then
                    oArc.iRamalId = kv.Value
                Else
                    oArc.iRamalId = m_iNext
                    m_iNext += 1
                End If
                lArcos.Add(oArc)
            Next
            For i As Integer = lHijos.Count - 1 To 0 Step -1
                If lHijos(i).lNodesArc.Count > 1 AndAlso lHijos(i).lNodesArc(1) IsNot Nothing Then
                    stack.Push(New KeyValuePair(Of cNodos, Integer)(lHijos(i).lNodesArc(1), lHijos(i).iRamalId))
                End If
            Next
        End While
    End Sub

    ''' <summary>
    ''' Marks the start node of each branch of network sRed as its flag node (FlagNode = 1,
    ''' idRamalGen = the branch id).
    ''' </summary>
    Public Sub FindFlagNodes(ByVal sRed As String)
        For Each iRam As Integer In lArcos.Select(Function(w) w.iRamalId).Distinct
            Dim iR As Integer = iRam
            Dim oFirst As cArcos = lArcos.Find(Function(w) w.iRamalId = iR And (w.RED = sRed Or sRed = ""))
            If oFirst Is Nothing OrElse oFirst.lNodesArc(0) Is Nothing Then Continue For
            oFirst.lNodesArc(0).FlagNode = 1
            oFirst.lNodesArc(0).idRamalGen = iR
        Next
    End Sub

    ''' <summary>Stores the branch id of each arc of lArcos (Arcos.IDRamal) and the flag data of its start node.</summary>
    Public Sub SaveRamal(ByVal sConnString As String)
        Dim bSQL As SQLBuilder = NewSQLBuilder(sConnString)
        Dim oCon As New ADODB.Connection
        oCon.Open(sConnString)
        Try
            For Each oArc As cArcos In lArcos
                Ejecuta(oCon, "UPDATE Arcos SET IDRamal = ? WHERE IDArc = ?",
                        bSQL.createSQLParameter("@IDRamal", OleDb.OleDbType.Integer, oArc.iRamalId, False),
                        bSQL.createSQLParameter("@IDArc", OleDb.OleDbType.VarWChar, oArc.IDArc, False))
                Dim oNd As cNodos = oArc.lNodesArc(0)
                If oNd IsNot Nothing Then
                    Ejecuta(oCon, "UPDATE Nodos SET FlagNode = ?, idRamalGen = ? WHERE IDNode = ?",
                            bSQL.createSQLParameter("@FlagNode", OleDb.OleDbType.Integer, oNd.FlagNode, False),
                            bSQL.createSQLParameter("@idRamalGen", OleDb.OleDbType.Integer, oNd.idRamalGen, False),
                            bSQL.createSQLParameter("@IDNode", OleDb.OleDbType.VarWChar, oNd.IDNode, False))
                End If
            Next
        Catch ex As Exception
            MsgBox("Error guardando ramales: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        Finally
            oCon.Close()
        End Try
    End Sub

    Private Shared Sub Ejecuta(ByVal oCon As ADODB.Connection, ByVal sSQL As String, ByVal ParamArray aParams() As ADODB.Parameter)
        Dim oCmd As New ADODB.Command
        oCmd.ActiveConnection = oCon
        oCmd.CommandText = sSQL
        For Each p As ADODB.Parameter In aParams
            oCmd.Parameters.Append(p)
        Next
        oCmd.Execute()
    End Sub

End Class
