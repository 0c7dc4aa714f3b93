''' <summary>
''' Copies a set of nodes and arcs into flat objects that hold only their plain values, grouped
''' under the region for JSON. The constructor fills one cWSNodos per node and one cWSArcos per arc,
''' keeping the input order.
''' </summary>
Public Class cWSProjecte

    Public lWSNodos As List(Of cWSNodos)
    Public lWSArcos As List(Of cWSArcos)

    ''' <summary>
    ''' Neither list may be Nothing.
    ''' </summary>
    Public Sub New(ByVal lNodos As List(Of cNodos), larcos As List(Of cArcos))
        lWSNodos = New List(Of cWSNodos)
        lWSArcos = New List(Of cWSArcos)
        Dim oWSNodo As cWSNodos
        Dim oWSArc As cWSArcos
        For Each oNodo In lNodos
            oWSNodo = New cWSNodos()
            oWSNodo.IDNode = oNodo.IDNode
            oWSNodo.PMAx = oNodo.PL_PMax
            oWSNodo.PMin = oNodo.PL_PMin
            oWSNodo.sysTag = oNodo.SYSTAG
            oWSNodo.Tipus = oNodo.TIPUS
            oWSNodo.PL_NodoConsolidado = oNodo.PL_NodoConsolidado
            lWSNodos.Add(oWSNodo)
        Next

        For Each oarco In larcos
            oWSArc = New cWSArcos
            oWSArc.IDArc = oarco.IDArc
            oWSArc.NFin = oarco.NFIN
            oWSArc.NINI = oarco.NINI
            ' Only the count of candidate pipes is kept, so every arc must have a non-null
            ' PL_lTuberiasCandidatas list.
            oWSArc.NTubosCandidatos = oarco.PL_lTuberiasCandidatas.Count
            oWSArc.SYSTAG = oarco.SysTag
            oWSArc.Tipus = oarco.TIPUS
            lWSArcos.Add(oWSArc)
        Next
    End Sub
End Class
#Region "Classes for JSON"
''' <summary>
''' The property names are the field names that the JSON output will carry.
''' </summary>
Public Class cWSArcos

    Public Property IDArc As String
    Public Property NINI As String
    Public Property NFin As String
    Public Property Tipus As String
    Public Property NTubosCandidatos As Integer
    Public Property SYSTAG As Integer
End Class

Public Class cWSNodos
    Public Property IDNode As String
    Public Property Tipus As String
    Public Property sysTag As Integer
    Public Property PMin As Double
    Public Property PMAx As Double
    Public Property PL_NodoConsolidado As Boolean


End Class
#End Region
