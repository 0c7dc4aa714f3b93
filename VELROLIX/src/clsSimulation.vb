Option Compare Text

Imports System.Text

''' <summary>
''' The results of one EPANET run, read from the toolkit right after the run (while it still holds
''' that period's state): demand, head and pressure of each node and flow and velocity of each link.
''' </summary>
Public Class clsSimulation

    ''' <summary>Results of a node in the run.</summary>
    Public Class clsNodeResults
        Public IDNode As String
        ''' <summary>Demand (l/s).</summary>
        Public NodeDem As Double
        Public NodeHead As Double
        Public NodePressure As Double
    End Class

    Public oProjecte As cProjecte
    Public sNetFile As String
    Public SerieID As String
    Public NumIteracion As Long
    Public UniqueID As Long
    Public bUseTurnos As Boolean
    Public dicNodeResults As New Dictionary(Of String, clsNodeResults)
    Public lArcResults As New List(Of cSimulador.clsArcResults)

    Public Sub New(ByVal oProjecte As cProjecte, ByVal sNetFile As Object, ByVal SerieID As String, ByVal NumIteracion As Long,
                   ByVal UniqueID As Int64, ByVal bUseTurnos As Boolean)
        Me.oProjecte = oProjecte
        Me.sNetFile = CStr(sNetFile)
        Me.SerieID = SerieID
        Me.NumIteracion = NumIteracion
        Me.UniqueID = UniqueID
        Me.bUseTurnos = bUseTurnos
        Dim nNodes, nLinks As Integer
        clsEPANET.ENgetcount(clsEPANET.EN_NODECOUNT, nNodes)
        clsEPANET.ENgetcount(clsEPANET.EN_LINKCOUNT, nLinks)
        Dim sb As New StringBuilder
        For i As Integer = 1 To nNodes
            sb.Clear()
            clsEPANET.ENgetnodeid(i, sb)
            Dim oRes As New clsNodeResults With {.IDNode = sb.ToString}
            clsEPANET.ENgetnodevalue(i, clsEPANET.EN_DEMAND, oRes.NodeDem)
            clsEPANET.ENgetnodevalue(i, clsEPANET.EN_HEAD, oRes.NodeHead)
            clsEPANET.ENgetnodevalue(i, clsEPANET.EN_PRESSURE, oRes.NodePressure)
            dicNodeResults(oRes.IDNode) = oRes
        Next
        For i As Integer = 1 To nLinks
            sb.Clear()
            clsEPANET.ENgetlinkid(i, sb)
            Dim sID As String = sb.ToString
            Dim oArc As Object = oProjecte.lArcos.Find(Function(w) w.IDArc = sID)
            If oArc Is Nothing Then Continue For
            Dim oRes As New cSimulador.clsArcResults With {.oArc = oArc}
            clsEPANET.ENgetlinkvalue(i, clsEPANET.EN_FLOW, oRes.ArcFlow)
            clsEPANET.ENgetlinkvalue(i, clsEPANET.EN_VELOCITY, oRes.ArcVelocity)
            lArcResults.Add(oRes)
        Next
    End Sub

    ''' <summary>The results of node sIDNode in this run; Nothing when the network file has no such node.</summary>
    Public Function GetNode(ByVal sIDNode As String) As clsNodeResults
        Dim oRes As clsNodeResults = Nothing
        dicNodeResults.TryGetValue(sIDNode, oRes)
        Return oRes
    End Function

End Class
