' Stand-in for the EPANET 2 toolkit: the network held in memory between ENopen and ENclose (nodes, links,
' patterns, curves, options and times read from the .inp file by InpReader). Internal units are SI: m, m3/s.

Friend Enum ENNodeKind
    Junction
    Reservoir
    Tank
End Enum

Friend Class ENDemand
    Public Base As Double          ' flow units of the file
    Public Pattern As Integer      ' 0 = none (the default pattern applies)
End Class

Friend Class ENNode
    Public ID As String
    Public Kind As ENNodeKind
    Public Elevation As Double     ' m; a reservoir's head
    Public HeadPattern As Integer  ' reservoirs: head pattern (0 = none)
    Public TankLevel As Double     ' tanks: initial level, m (the tank is a fixed head at Elevation + TankLevel)
    Public Demands As New List(Of ENDemand)
    Public EmitterCoeff As Double  ' flow units / m ^ emitter exponent
    Public DemandsFromSection As Boolean ' [DEMANDS] replaced the [JUNCTIONS] demand
    ' Results of the last hydraulic solution.
    Public Head As Double          ' m
    Public Demand As Double        ' m3/s: demand plus emitter outflow (a fixed-head node: minus its net inflow)
    Public EmitterFlow As Double   ' m3/s
End Class

Friend Enum ENLinkKind
    Pipe
    CVPipe
    Pump
    PRV
    PSV
    TCV
    OtherValve ' FCV, PBV, GPV: treated as open valves with their minor loss
End Enum

Friend Enum ENLinkStatus
    Closed
    Open
    Active
End Enum

Friend Class ENLink
    Public ID As String
    Public Kind As ENLinkKind
    Public N1 As Integer           ' node index (1-based)
    Public N2 As Integer
    Public Length As Double        ' m
    Public Diameter As Double      ' mm
    Public Roughness As Double     ' H-W C, D-W mm, C-M n
    Public MinorLoss As Double
    Public Setting As Double       ' pumps: speed; PRV/PSV: pressure (m); TCV: loss coefficient
    Public Curve As Integer        ' pumps: head curve index
    Public UserClosed As Boolean   ' closed in [PIPES]/[STATUS]: no status check reopens it
    Public InitClosed As Boolean   ' UserClosed and Setting as read from the file (ENinitH restores them)
    Public InitSetting As Double
    ' State of the hydraulic solution.
    Public Status As ENLinkStatus
    Public Flow As Double          ' m3/s
End Class

Friend Class ENNetwork
    Public Nodes As New List(Of ENNode)      ' junctions first, then reservoirs and tanks
    Public Links As New List(Of ENLink)
    Public NodeIndex As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Public LinkIndex As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Public PatternIDs As New List(Of String)
    Public Patterns As New List(Of List(Of Double))
    Public CurveIDs As New List(Of String)
    Public Curves As New List(Of List(Of Double()))  ' points {x (flow units), y (m)}
    Public JunctionCount As Integer
    Public Rules As New RuleSet

    ' [OPTIONS]
    Public FlowFactor As Double = 0.001      ' file flow units -> m3/s (LPS)
    Public Headloss As String = "H-W"
    Public SpecificGravity As Double = 1
    Public Viscosity As Double = 1           ' relative to water at 20 °C
    Public Trials As Integer = 40
    Public Accuracy As Double = 0.001
    Public ExtraTrials As Integer = -1       ' Unbalanced: -1 = STOP, n = CONTINUE n
    Public DefaultPatternID As String = "1"
    Public DemandMultiplier As Double = 1
    Public EmitterExponent As Double = 0.5

    ' [TIMES], seconds
    Public Duration As Integer = 0
    Public HydStep As Integer = 3600
    Public PatternStep As Integer = 3600
    Public PatternStart As Integer = 0

    Function PatternIndexOf(id As String) As Integer
        For i As Integer = 0 To PatternIDs.Count - 1
            If String.Equals(PatternIDs(i), id, StringComparison.OrdinalIgnoreCase) Then Return i + 1
        Next
        Return 0
    End Function

    Function CurveIndexOf(id As String) As Integer
        For i As Integer = 0 To CurveIDs.Count - 1
            If String.Equals(CurveIDs(i), id, StringComparison.OrdinalIgnoreCase) Then Return i + 1
        Next
        Return 0
    End Function

    ''' <summary>Multiplier of pattern p (1-based; 0 = none, 1.0) at time t (s).</summary>
    Function PatternFactor(p As Integer, t As Integer) As Double
        If p <= 0 OrElse p > Patterns.Count Then Return 1
        Dim mults = Patterns(p - 1)
        If mults.Count = 0 Then Return 1
        Dim period As Long = (CLng(t) + PatternStart) \ Math.Max(1, PatternStep)
        Return mults(CInt(period Mod mults.Count))
    End Function
End Class
