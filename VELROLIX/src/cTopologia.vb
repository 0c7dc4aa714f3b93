Option Compare Text
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
''' <summary>
''' Builds a topology snapshot of one network in a project. Only the nodes and arcs whose RED equals
''' the project's sRED are kept, and each neighbour object is replaced by its identifier string.
''' </summary>
Public Class cTopologia
    ''' <summary>
    ''' Has one entry per matching project node, in the order of the project's node list. It is
    ''' empty, not Nothing, when no node matches.
    ''' </summary>
    Public lNodos As List(Of cTopoNodos)
    ''' <summary>
    ''' Has one entry per matching project arc, in the order of the project's arc list. It is empty
    ''' when no arc matches.
    ''' </summary>
    Public lArcos As List(Of cTopoArcos)
    ''' <summary>
    ''' The network name used as the filter for both lists.
    ''' </summary>
    Public sRedNom As String

    ''' <summary>
    ''' Any exception stops the build and is shown in a message box instead of being raised. The
    ''' caller still gets an object, whose lists may then be Nothing or only partly filled.
    ''' </summary>
    Public Sub New(oProjecte As cProjecte)
        Try
            Dim CheckModel As Boolean = False

            Dim T0 As Date = Now
            sRedNom = oProjecte.sRED

            lNodos = New List(Of cTopoNodos)
            ' Under Option Compare Text the network-name match ignores case, so "Red1" and "RED1"
            ' select the same network.
            For Each oNodo As cNodos In oProjecte.lNodes.FindAll(Function(w As cNodos) w.RED = oProjecte.sRED)
                Dim oTopoNodo As New cTopoNodos
                ' The identifier is copied unchanged, so it keeps whatever type the project node
                ' exposes.
                oTopoNodo.IDnode = oNodo.IDNode
                ' ToList copies the identifiers into new lists, so later edits to the project's
                ' neighbour lists do not change this snapshot.
                oTopoNodo.lArcsAmunt_ID = oNodo.lArcsAmunt.Select(Of String)(Function(w As cArcos) w.IDArc).ToList
                oTopoNodo.lArcsAvall_ID = oNodo.lArcsAvall.Select(Of String)(Function(w As cArcos) w.IDArc).ToList
                oTopoNodo.lNodesAmunt_ID = oNodo.lNodosAmunt.Select(Of String)(Function(w As cNodos) w.IDNode).ToList
                oTopoNodo.lNodosAvall_ID = oNodo.lNodosAvall.Select(Of String)(Function(w As cNodos) w.IDNode).ToList
                ' The singular downstream neighbours are copied into their own list, beside the
                ' full downstream list.
                oTopoNodo.lNodesAvallSingulares_ID = oNodo.lNodosAvallSingulares.Select(Of String)(Function(w As cNodos) w.IDNode).ToList
                lNodos.Add(oTopoNodo)
            Next

            lArcos = New List(Of cTopoArcos)
            Dim sHashCode As String = ""
            ' Arcs are filtered the same way as nodes, and the name match ignores case here too.
            For Each oArco As cArcos In oProjecte.lArcos.FindAll(Function(w As cArcos) w.RED = oProjecte.sRED)
                Dim oTopoArco As New cTopoArcos
                oTopoArco.IDArc = oArco.IDArc
                ' Nini and NFin are copied unchanged from NINI and NFIN.
                oTopoArco.Nini = oArco.NINI
                oTopoArco.NFin = oArco.NFIN
                ' The arc's neighbour lists become identifier lists in the same way as the node
                ' lists above.
                oTopoArco.lArcsAmunt_ID = oArco.lArcsAmunt.Select(Of String)(Function(w As cArcos) w.IDArc).ToList
                oTopoArco.lArcsAvall_ID = oArco.lArcsAvall.Select(Of String)(Function(w As cArcos) w.IDArc).ToList
                oTopoArco.lNodesAmunt_ID = oArco.lNodesAmunt.Select(Of String)(Function(w As cNodos) w.IDNode).ToList
                oTopoArco.lNodosAvall_ID = oArco.lNodosAvall.Select(Of String)(Function(w As cNodos) w.IDNode).ToList
                lArcos.Add(oTopoArco)
                If CheckModel = True Then
                    sHashCode = sHashCode & oTopoArco.IDArc & "." & oTopoArco.Nini & "." & oTopoArco.NFin
                End If
            Next

            If CheckModel Then
                Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
                Dim s As Byte() = System.Text.Encoding.ASCII.GetBytes(sHashCode)
                s = md5.ComputeHash(s)
                Dim myHash As String = ""
                For Each b In s
                    ' The "x2" format gives two lowercase hex digits per byte, so the 16-byte MD5
                    ' becomes a 32-character string.
                    myHash = myHash & b.ToString("x2")
                Next
                HashCode = myHash
            End If
            Dim T1 As Date = Now

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Property HashCode As String

End Class
''' <summary>
''' Holds one node as identifier strings for its neighbouring nodes and arcs instead of object
''' references. Code that reads it must look up the other entries in lNodos and lArcos by ID.
''' </summary>
Public Class cTopoNodos
    ''' <summary>
    ''' No type is declared, so this property holds Object and keeps whatever type IDNode returns.
    ''' </summary>
    Public Property IDnode
    Public Property lNodesAmunt_ID As List(Of String)
    Public Property lNodosAvall_ID As List(Of String)
    Public Property lNodesAvallSingulares_ID As List(Of String)
    Public Property lArcsAmunt_ID As List(Of String)
    Public Property lArcsAvall_ID As List(Of String)
End Class
''' <summary>
''' Holds one arc as its ID, its Nini and NFin values and identifier lists for its neighbouring
''' nodes and arcs.
''' </summary>
Public Class cTopoArcos
    Public Property IDArc As String
    Public Property Nini As String
    Public Property NFin As String
    Public Property lNodesAmunt_ID As List(Of String)
    Public Property lNodosAvall_ID As List(Of String)
    Public Property lArcsAmunt_ID As List(Of String)
    Public Property lArcsAvall_ID As List(Of String)
End Class
