Option Compare Text

Imports System.Text

' The state of cSimulador (its constructor, dictionaries and flags), its nested result types and
' the members of cSimulationsSet the simulation loop uses. The simulation steps themselves are in
' cSimulador.vb, cSimulador.Escenarios.vb, cSimulador.WriteENetInputFile2.vb, cSimulador.WriteENetInputFile.vb
' and cSimulador.ArcsStats.vb.
Partial Public Class cSimulador

    ''' <summary>Which demands the network file carries.</summary>
    Public Enum Tipo_DemandaINPFile
        ''' <summary>Every outlet open at its nominal flow.</summary>
        AllOpen
        ''' <summary>The design flows of the Clement formula.</summary>
        Clement
        ''' <summary>Irrigation inside the farm (drippers and emitters).</summary>
        InFarm
        ''' <summary>The demands of a simulation kept in memory (clsSimulation).</summary>
        InMemorySimulation
        ''' <summary>The outlets of each turn.</summary>
        TurnBased
        ''' <summary>The scenario the user set (EN_STATUS of each node).</summary>
        User
    End Enum

    Public Property oProjecte As cProjecte
    ''' <summary>Scenario being simulated (CalculaNumeroDeTurnos reads it).</summary>
    Public Property TipoEscenario As TipoEscenarioEPANET
    ''' <summary>EPANET node index: base demand read from the network file.</summary>
    Public Property dOriginalDemands As New Dictionary(Of String, Double)
    ''' <summary>EPANET node index: opening probability of the node.</summary>
    Public Property dOriginalProbs As New Dictionary(Of String, Double)
    ''' <summary>EPANET indexes of the demand junctions (TOM, EMI, DRIP).</summary>
    Public Property lDemandJunctionsIndexes As New List(Of Integer)
    ''' <summary>IDNode: EPANET node index.</summary>
    Public Property dicIDNodeJunctionIndex As New Dictionary(Of String, Integer)
    ''' <summary>Arc EN_Status (as stored in Arcos): pipe status written to the network file.</summary>
    Public Property dicArc_En_Status As New Dictionary(Of String, String) From {
        {"0", "Closed"}, {"1", "Open"}, {"CLOSED", "Closed"}, {"OPEN", "Open"}, {"CV", "CV"}}
    ''' <summary>Pumping stations of the network by IDNode.</summary>
    Public Property lEBList As Dictionary(Of String, cEstacionBombeo2)
    ''' <summary>True while a run holds the EPANET toolkit.</summary>
    Public Property ENetIsBusy As Boolean
    ''' <summary>The network file (oProjecte.oGlobals.sENNetFile) the toolkit opens.</summary>
    Public Property oEpanetNet As String
    ''' <summary>Scenarios by turn (the simulations keep the turn of each run).</summary>
    Public Property bUseTurnos As Boolean

    Private Shared s_Random As New Random()

    Public Sub New(ByVal oProjecte As cProjecte)
        Me.oProjecte = oProjecte
        If oProjecte IsNot Nothing AndAlso oProjecte.oGlobals IsNot Nothing Then oEpanetNet = oProjecte.oGlobals.sENNetFile
    End Sub

    ''' <summary>
    ''' Opens the network file oEpanetNet in the EPANET toolkit, with its report beside it
    ''' (ENet_report.txt). Returns the toolkit's code (0: opened).
    ''' </summary>
    Public Function StartEPANETClass() As Integer
        If oEpanetNet Is Nothing Then oEpanetNet = oProjecte.oGlobals.sENNetFile
        Dim sReport As String = IO.Path.Combine(IO.Path.GetDirectoryName(oEpanetNet), "ENet_report.txt")
        Return clsEPANET.ENopen(oEpanetNet, sReport, "")
    End Function

    ''' <summary>The non-empty lines of a text file.</summary>
    Public Function FileToArray(ByVal sFile As String) As String()
        Return IO.File.ReadAllLines(sFile).Where(Function(s) s.Trim <> "").ToArray
    End Function

    ''' <summary>A random whole number from iMin to iMax (both included).</summary>
    Public Function RandomNumber(ByVal iMax As Integer, ByVal iMin As Integer) As Integer
        Return s_Random.Next(iMin, iMax + 1)
    End Function

    ''' <summary>
    ''' nCount random whole numbers from iMin to iMax; with bSinRepetir each at most once (a
    ''' shuffle of iMin..iMax when nCount covers the range).
    ''' </summary>
    Public Function RandomNumbers(ByVal nCount As Long, ByVal iMin As Integer, ByVal iMax As Long, ByVal bSinRepetir As Boolean) As Object()
        Dim lRet As New List(Of Object)
        If bSinRepetir Then
            Dim lPool As New List(Of Long)
            For i As Long = iMin To iMax
                lPool.Add(i)
            Next
            Do While lRet.Count < nCount And lPool.Count > 0
                Dim k As Integer = s_Random.Next(lPool.Count)
                lRet.Add(lPool(k))
                lPool.RemoveAt(k)
            Loop
        Else
            For i As Long = 1 To nCount
                lRet.Add(CLng(s_Random.Next(iMin, CInt(iMax) + 1)))
            Next
        End If
        Return lRet.ToArray
    End Function

    ''' <summary>Velocity statistics of an arc over the runs of a series.</summary>
    Public Class clsArcStats
        Public sLabel As String
        Public IDArc As String
        Public maxVel As Double
        Public avgVel As Double
        Public medianVel As Double
    End Class

    ''' <summary>Flow (l/s) and velocity (m/s) of an arc in one run.</summary>
    Public Class clsArcResults
        ''' <summary>The arc (cArcos); its IDArc and sLabel name it in the statistics.</summary>
        Public oArc As Object
        Public ArcFlow As Double
        Public ArcVelocity As Double
    End Class

    Partial Public Class cSimulationsSet
        Public Simul As String
        Public NumIteraciones As Integer
        Public FromOpenPercent As Double
        Public ToOpenPercent As Double
        Public TipoEscenariosApertura As TipoEscenarioEPANET
        Public Red As String
        ''' <summary>Series of the runs, in run order (a series repeats once per percent step).</summary>
        Public SeriesIDList As New List(Of String)
        ''' <summary>The runs of each series.</summary>
        Public dicSimulations As New Dictionary(Of String, List(Of clsSimulation))

        Public Sub StoreSimulation(ByVal sSerieID As String, ByVal oSim As clsSimulation)
            If Not dicSimulations.ContainsKey(sSerieID) Then dicSimulations.Add(sSerieID, New List(Of clsSimulation))
            dicSimulations(sSerieID).Add(oSim)
        End Sub

        ''' <summary>The arc results of every run of series aSerieID (of every series when Nothing).</summary>
        Public Function GetMergedArcsResults(ByVal aSerieID As String) As List(Of clsArcResults)
            Dim lRet As New List(Of clsArcResults)
            For Each kv In dicSimulations
                If aSerieID Is Nothing OrElse kv.Key = aSerieID Then
                    For Each oSim As clsSimulation In kv.Value
                        lRet.AddRange(oSim.lArcResults)
                    Next
                End If
            Next
            Return lRet
        End Function
    End Class

End Class

''' <summary>Scenarios of openings the simulator runs.</summary>
Public Enum TipoEscenarioEPANET
    Apertura_PEstatica
    Apertura_ProbClement
    Apertura_Turnos_100
    Apertura_Turnos_Aleatoria
    Apertura_Turnos_ProbClement
    Apertuta_Aleatoria
    Escenario_Usuario
    Escenario_para_generar_QClement
    Escenarios_Hydrogen
    RiegoInterior
End Enum
