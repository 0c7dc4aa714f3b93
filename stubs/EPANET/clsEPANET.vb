' Stand-in for the EPANET 2 toolkit (epanet2.dll) and its binding class clsEPANET, which the add-in calls through
' Shared functions: EN* functions with the toolkit's integer return codes (0 = success, 1..6 = warnings,
' 100 and up = errors) and ByRef outputs. A plain managed solver (InpReader, HydraulicSolver) reads the .inp file
' and solves heads and flows per hydraulic time step. Node indexes run from 1: junctions first, then reservoirs
' and tanks; links in file order. Values are in the file's flow units (SI only), metres and metres of pressure.
' Rules act at the hydraulic time steps. Not modelled: simple [CONTROLS], tank level changes (tanks are fixed heads), water quality, energy,
' the binary output file, US customary units, POWER pumps, FCV/PBV/GPV (open valves with their minor loss).
Imports System.IO
Imports System.Text

''' <summary>
''' Keeps one network, its solver and the report path in Shared fields, so every EN call works on
''' the single network loaded by the last successful ENopen. The calls run in order: ENopen,
''' ENopenH, ENinitH, then ENrunH and ENnextH in turn until ENnextH returns a step of 0, then
''' ENcloseH and ENclose. A call out of order returns 102 when no network is open and 103 when
''' hydraulics are not opened or initialised. ENrunH solves at the current time, and ENnextH applies
''' the rules and then advances that time. Flow values are stored in m3/s and divided by FlowFactor
''' on the way out.
''' </summary>
Public Class clsEPANET

#Region "Toolkit constants"
    ' ENgetcount
    Public Const EN_NODECOUNT As Integer = 0
    Public Const EN_TANKCOUNT As Integer = 1
    Public Const EN_LINKCOUNT As Integer = 2
    Public Const EN_PATCOUNT As Integer = 3
    Public Const EN_CURVECOUNT As Integer = 4
    Public Const EN_CONTROLCOUNT As Integer = 5
    ' Node values
    Public Const EN_ELEVATION As Integer = 0
    Public Const EN_BASEDEMAND As Integer = 1
    Public Const EN_PATTERN As Integer = 2
    Public Const EN_EMITTER As Integer = 3
    Public Const EN_TANKLEVEL As Integer = 8
    Public Const EN_DEMAND As Integer = 9
    Public Const EN_HEAD As Integer = 10
    Public Const EN_PRESSURE As Integer = 11
    ' Link values
    Public Const EN_DIAMETER As Integer = 0
    Public Const EN_LENGTH As Integer = 1
    Public Const EN_ROUGHNESS As Integer = 2
    Public Const EN_MINORLOSS As Integer = 3
    Public Const EN_INITSTATUS As Integer = 4
    Public Const EN_INITSETTING As Integer = 5
    Public Const EN_FLOW As Integer = 8
    Public Const EN_VELOCITY As Integer = 9
    Public Const EN_HEADLOSS As Integer = 10
    Public Const EN_STATUS As Integer = 11
    Public Const EN_SETTING As Integer = 12
#End Region

    Private Shared s_Net As ENNetwork
    Private Shared s_Solver As HydraulicSolver
    Private Shared s_ReportFile As String
    Private Shared s_HydOpen As Boolean
    Private Shared s_HydInit As Boolean
    Private Shared s_Time As Integer

    ''' <summary>Opens the toolkit on an input file: 0, 302 (cannot open it), 303 (report file) or 200 (input errors,
    ''' listed in the report file).</summary>
    Public Shared Function ENopen(inpFile As String, rptFile As String, outFile As String) As Integer
        ENclose()
        s_ReportFile = If(String.IsNullOrEmpty(rptFile), Nothing, rptFile)
        If s_ReportFile IsNot Nothing Then
            Try
                File.WriteAllText(s_ReportFile, "Hydraulic network stand-in report" & Environment.NewLine &
                                  "Input file: " & inpFile & Environment.NewLine)
            Catch ex As Exception
                s_ReportFile = Nothing
                Return 303
            End Try
        End If
        Dim reader As New InpReader
        Dim net As ENNetwork = Nothing
        Dim code As Integer = reader.Read(inpFile, net)
        For Each line In reader.Errors
            Report(line)
        Next
        If code <> 0 Then Return code
        s_Net = net
        s_Solver = New HydraulicSolver(net)
        Report("Nodes: " & net.Nodes.Count & " (junctions " & net.JunctionCount & "), links: " & net.Links.Count)
        Return 0
    End Function

    Public Shared Function ENclose() As Integer
        s_Net = Nothing
        s_Solver = Nothing
        s_HydOpen = False
        s_HydInit = False
        Return 0
    End Function

    Public Shared Function ENopenH() As Integer
        If s_Net Is Nothing Then Return 102
        s_HydOpen = True
        s_HydInit = False
        Return 0
    End Function

    ''' <summary>
    ''' saveFlag is ignored here, while in the toolkit a nonzero value saves each period's hydraulic
    ''' results to the hydraulics file.
    ''' </summary>
    Public Shared Function ENinitH(saveFlag As Integer) As Integer
        If s_Net Is Nothing Then Return 102
        If Not s_HydOpen Then Return 103
        s_Solver.Init()
        s_Time = 0
        s_HydInit = True
        Return 0
    End Function

    ''' <summary>Solves the current period; t returns its time (s). 0, 1 (unbalanced) or 110 (cannot solve).</summary>
    Public Shared Function ENrunH(ByRef t As Integer) As Integer
        If s_Net Is Nothing Then Return 102
        If Not s_HydInit Then Return 103
        t = s_Time
        Dim code As Integer = s_Solver.Solve(s_Time)
        If code = 110 Then
            Report("Error 110: cannot solve network hydraulic equations at " & Clock(s_Time))
        ElseIf code = 1 Then
            Report("WARNING: System unbalanced at " & Clock(s_Time))
        ElseIf s_Net.Nodes.Any(Function(n) n.Kind = ENNodeKind.Junction AndAlso n.Head < n.Elevation) Then
            Report("WARNING: Negative pressures at " & Clock(s_Time))
            code = 6
        End If
        Return code
    End Function

    ''' <summary>Moves to the next hydraulic period; tstep returns the time advanced (s), 0 at the end.</summary>
    Public Shared Function ENnextH(ByRef tstep As Integer) As Integer
        If s_Net Is Nothing Then Return 102
        If Not s_HydInit Then Return 103
        tstep = 0
        If s_Time >= s_Net.Duration Then Return 0
        ' Rule-based controls act on the solution just found and hold from the next period on.
        If s_Net.Rules.Count > 0 Then s_Net.Rules.Apply(s_Net)
        ' Only the hydraulic step, the next pattern boundary and the end of Duration bound the
        ' step here; the toolkit also shortens it at tank fill or drain times, control times and
        ' reporting times.
        Dim dt As Integer = Math.Min(Math.Max(1, s_Net.HydStep), s_Net.Duration - s_Time)
        Dim ps As Integer = Math.Max(1, s_Net.PatternStep)
        Dim toPattern As Integer = ps - ((s_Time + s_Net.PatternStart) Mod ps)
        dt = Math.Min(dt, toPattern)
        s_Time += dt
        tstep = dt
        Return 0
    End Function

    Public Shared Function ENcloseH() As Integer
        If s_Net Is Nothing Then Return 102
        s_HydOpen = False
        s_HydInit = False
        Return 0
    End Function

    Public Shared Function ENgetcount(code As Integer, ByRef count As Integer) As Integer
        count = 0
        If s_Net Is Nothing Then Return 102
        Select Case code
            Case EN_NODECOUNT : count = s_Net.Nodes.Count
            Case EN_TANKCOUNT : count = s_Net.Nodes.Count - s_Net.JunctionCount
            Case EN_LINKCOUNT : count = s_Net.Links.Count
            Case EN_PATCOUNT : count = s_Net.Patterns.Count
            Case EN_CURVECOUNT : count = s_Net.Curves.Count
            ' Always 0 here, whereas the toolkit returns the number of simple controls read from
            ' [CONTROLS].
            Case EN_CONTROLCOUNT : count = 0
            Case Else : Return 251
        End Select
        Return 0
    End Function

    Public Shared Function ENgetnodeindex(id As String, ByRef index As Integer) As Integer
        index = 0
        If s_Net Is Nothing Then Return 102
        If id Is Nothing OrElse Not s_Net.NodeIndex.TryGetValue(id, index) Then Return 203
        Return 0
    End Function

    Public Shared Function ENgetnodeid(index As Integer, id As StringBuilder) As Integer
        If s_Net Is Nothing Then Return 102
        If index < 1 OrElse index > s_Net.Nodes.Count Then Return 203
        id.Clear()
        id.Append(s_Net.Nodes(index - 1).ID)
        Return 0
    End Function

    Public Shared Function ENgetnodevalue(index As Integer, code As Integer, ByRef value As Double) As Integer
        value = 0
        If s_Net Is Nothing Then Return 102
        If index < 1 OrElse index > s_Net.Nodes.Count Then Return 203
        Dim n = s_Net.Nodes(index - 1)
        Dim junction As Boolean = n.Kind = ENNodeKind.Junction
        Select Case code
            Case EN_ELEVATION : value = n.Elevation
            Case EN_BASEDEMAND : If junction AndAlso n.Demands.Count > 0 Then value = n.Demands(0).Base
            Case EN_PATTERN
                If junction AndAlso n.Demands.Count > 0 Then value = n.Demands(0).Pattern
                If n.Kind = ENNodeKind.Reservoir Then value = n.HeadPattern
            Case EN_EMITTER : value = n.EmitterCoeff
            Case EN_TANKLEVEL : If n.Kind = ENNodeKind.Tank Then value = n.TankLevel
            Case EN_DEMAND : value = n.Demand / s_Net.FlowFactor
            Case EN_HEAD : value = n.Head
            Case EN_PRESSURE : value = (n.Head - n.Elevation) * s_Net.SpecificGravity
            Case 4 To 7, 12, 13 : value = 0 ' water quality: not modelled
            Case Else : Return 251
        End Select
        Return 0
    End Function

    Public Shared Function ENsetnodevalue(index As Integer, code As Integer, value As Double) As Integer
        If s_Net Is Nothing Then Return 102
        If index < 1 OrElse index > s_Net.Nodes.Count Then Return 203
        Dim n = s_Net.Nodes(index - 1)
        Dim junction As Boolean = n.Kind = ENNodeKind.Junction
        Select Case code
            Case EN_ELEVATION
                n.Elevation = value
            Case EN_BASEDEMAND
                If junction Then
                    If n.Demands.Count = 0 Then n.Demands.Add(New ENDemand)
                    n.Demands(0).Base = value
                End If
            Case EN_PATTERN
                Dim p As Integer = CInt(value)
                If p < 0 OrElse p > s_Net.Patterns.Count Then Return 205
                If junction Then
                    If n.Demands.Count = 0 Then n.Demands.Add(New ENDemand)
                    n.Demands(0).Pattern = p
                ElseIf n.Kind = ENNodeKind.Reservoir Then
                    n.HeadPattern = p
                End If
            Case EN_EMITTER
                If value < 0 Then Return 202
                If junction Then n.EmitterCoeff = value
            Case EN_TANKLEVEL
                If n.Kind = ENNodeKind.Tank Then n.TankLevel = value
            Case Else
                Return 251
        End Select
        Return 0
    End Function

    ' Link results, for the add-in's simulation result holder (flows and velocities per arc).

    Public Shared Function ENgetlinkid(index As Integer, id As StringBuilder) As Integer
        If s_Net Is Nothing Then Return 102
        If index < 1 OrElse index > s_Net.Links.Count Then Return 204
        id.Clear()
        id.Append(s_Net.Links(index - 1).ID)
        Return 0
    End Function

    Public Shared Function ENgetlinkvalue(index As Integer, code As Integer, ByRef value As Double) As Integer
        value = 0
        If s_Net Is Nothing Then Return 102
        If index < 1 OrElse index > s_Net.Links.Count Then Return 204
        Dim k = s_Net.Links(index - 1)
        Dim flow As Double = If(k.Status = ENLinkStatus.Closed, 0, k.Flow)
        Select Case code
            Case EN_DIAMETER : value = k.Diameter
            Case EN_LENGTH : value = k.Length
            Case EN_ROUGHNESS : value = k.Roughness
            Case EN_MINORLOSS : value = k.MinorLoss
            Case EN_INITSTATUS : value = If(k.UserClosed, 0, 1)
            Case EN_INITSETTING, EN_SETTING
                value = If(k.Kind = ENLinkKind.Pipe OrElse k.Kind = ENLinkKind.CVPipe, k.Roughness, k.Setting)
            Case EN_FLOW : value = flow / s_Net.FlowFactor
            Case EN_VELOCITY
                If k.Kind <> ENLinkKind.Pump Then value = Math.Abs(flow) / (Math.PI * (k.Diameter / 1000) ^ 2 / 4)
            Case EN_HEADLOSS
                Dim dh As Double = s_Net.Nodes(k.N1 - 1).Head - s_Net.Nodes(k.N2 - 1).Head
                value = If(k.Kind = ENLinkKind.Pump, dh, Math.Abs(dh))
            Case EN_STATUS : value = If(k.Status = ENLinkStatus.Closed, 0, 1)
            Case 6, 7, 13 : value = 0 ' reactions and energy: not modelled
            Case Else : Return 251
        End Select
        Return 0
    End Function

    Private Shared Sub Report(line As String)
        If s_ReportFile Is Nothing Then Return
        Try
            File.AppendAllText(s_ReportFile, line & Environment.NewLine)
        Catch
        End Try
    End Sub

    Private Shared Function Clock(t As Integer) As String
        Return (t \ 3600) & ":" & ((t Mod 3600) \ 60).ToString("00") & ":" & (t Mod 60).ToString("00")
    End Function

End Class
