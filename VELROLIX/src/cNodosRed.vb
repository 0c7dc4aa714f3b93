Option Compare Text

Imports System.Linq

''' <summary>
''' Demand of a RED node (Nodos_Red): the area (m2) and outlets of the network it feeds under
''' one irrigation pattern (one row per pattern/month), and the nodes it relates to.
''' </summary>
Public Class cNodosRed
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property IDNode As String
    Public Property ID_REG As Integer
    Public Property oPatroReg As cPatronesReg
    Public Property Superficie As Double
    Public Property NTomas As Integer
    ''' <summary>Nominal flow of each outlet (l/s).</summary>
    Public Property Qn As Double
    ''' <summary>Flow of the node (l/s): the stored one (Nodos_Red.Q), or Clement's after CalculaQClem.</summary>
    Public Property Q As Double
    ''' <summary>IDs of the nodes the record relates to (its own node included).</summary>
    Public Property lResNodesRelacionat As List(Of String) = New List(Of String)

    Public Sub New()

    End Sub

    Public Sub New(ByVal sConnString As String)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object NodosRed: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>Every row, each linked to its pattern (lPatrones, by ID_REG).</summary>
    Public Function GetListOfNodesRed(ByVal lPatrones As List(Of cPatronesReg)) As List(Of cNodosRed)
        Dim lRet As New List(Of cNodosRed)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "Nodos_Red")
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cNodosRed
            o.IDNode = DRVal(oRow, "IDNode", "")
            o.ID_REG = DRVal(oRow, "ID_REG", -1)
            o.Superficie = DRVal(oRow, "Superficie", 0)
            o.NTomas = DRVal(oRow, "NTomas", 0)
            o.Qn = DRVal(oRow, "Qn", 0)
            o.Q = DRVal(oRow, "Q", 0)
            o.lResNodesRelacionat.Add(o.IDNode)
            For Each s As String In CStr(DRVal(oRow, "ResNodes", "")).Split(","c)
                If s.Trim <> "" And Not o.lResNodesRelacionat.Contains(s.Trim) Then o.lResNodesRelacionat.Add(s.Trim)
            Next
            If lPatrones IsNot Nothing Then
                Dim iReg As Integer = o.ID_REG
                o.oPatroReg = lPatrones.Find(Function(w) w.ID_REG = iReg)
            End If
            lRet.Add(o)
        Next
        Return lRet
    End Function

    ''' <summary>
    ''' Clement flow of the NTomas outlets of Qn l/s: each opens with probability p = monthly volume
    ''' (allocation of the pattern's month times the area) over NTomas * Qn running the pattern's
    ''' irrigation hours; Q = N p Qn + 1.645 sqrt(N p (1 - p)) Qn, at most N Qn. Without pattern,
    ''' allocation or outlets Q keeps the stored flow.
    ''' </summary>
    Public Sub CalculaQClem()
        If oPatroReg Is Nothing OrElse oPatroReg.oDotacio Is Nothing OrElse NTomas <= 0 OrElse Qn <= 0 Then Exit Sub
        Dim dHoras As Double = oPatroReg.HRiego * oPatroReg.DRiego
        If dHoras <= 0 Then Exit Sub
        Dim dVol As Double = oPatroReg.oDotacio.GetDotMes(oPatroReg.Mes) * Superficie / 10000
        Dim p As Double = Math.Min(1, dVol / (NTomas * Qn * 3.6 * dHoras))
        Q = Math.Min(NTomas * Qn, NTomas * p * Qn + 1.645 * Math.Sqrt(NTomas * p * (1 - p)) * Qn)
    End Sub

    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
