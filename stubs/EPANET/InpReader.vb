' Stand-in for the EPANET 2 toolkit: reads an EPANET input (.inp) file into an ENNetwork. Sections used:
' [JUNCTIONS] [RESERVOIRS] [TANKS] [PIPES] [PUMPS] [VALVES] [DEMANDS] [STATUS] [PATTERNS] [CURVES] [EMITTERS]
' [RULES] [OPTIONS] [TIMES]; the others (controls, energy, quality, map sections, ...) are skipped. SI flow units only.
Imports System.Globalization
Imports System.IO

Friend Class InpReader

    Private Class InpLine
        Public Section As String
        Public Tokens As String()
        Public Number As Integer
    End Class

    Private ReadOnly m_Net As New ENNetwork
    Private ReadOnly m_Errors As New List(Of String)
    Private m_FirstError As Integer

    ''' <summary>Input errors, one line each, for the report.</summary>
    ReadOnly Property Errors As List(Of String)
        Get
            Return m_Errors
        End Get
    End Property

    ''' <summary>Reads the file; returns 0, or 302 when it cannot be opened, or 200 after input errors.</summary>
    Function Read(path As String, ByRef net As ENNetwork) As Integer
        Dim text As String()
        Try
            text = File.ReadAllLines(path)
        Catch ex As Exception
            m_Errors.Add("Error 302: cannot open input file " & path)
            Return 302
        End Try

        Dim lines As New List(Of InpLine)
        Dim section As String = ""
        For i As Integer = 0 To text.Length - 1
            Dim s As String = text(i)
            Dim c As Integer = s.IndexOf(";"c)
            If c >= 0 Then s = s.Substring(0, c)
            s = s.Trim()
            If s.Length = 0 Then Continue For
            If s.StartsWith("[") Then
                section = s.Trim("["c, "]"c).Trim().ToUpperInvariant()
                Continue For
            End If
            lines.Add(New InpLine With {.Section = section, .Number = i + 1,
                      .Tokens = s.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)})
        Next

        ' Options first (flow units), then nodes (junctions before reservoirs and tanks, as the toolkit indexes
        ' them), patterns and curves, links, and what refers to nodes or links.
        For Each l In lines.Where(Function(w) w.Section = "OPTIONS")
            ReadOption(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "TIMES")
            ReadTime(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "PATTERNS")
            ReadPattern(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "CURVES")
            ReadCurve(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "JUNCTIONS")
            ReadJunction(l)
        Next
        m_Net.JunctionCount = m_Net.Nodes.Count
        For Each l In lines.Where(Function(w) w.Section = "RESERVOIRS" OrElse w.Section = "TANKS")
            ReadFixedNode(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "PIPES" OrElse w.Section = "PUMPS" OrElse w.Section = "VALVES")
            ReadLink(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "DEMANDS")
            ReadDemand(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "STATUS")
            ReadStatus(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "EMITTERS")
            ReadEmitter(l)
        Next
        For Each l In lines.Where(Function(w) w.Section = "RULES")
            If Not m_Net.Rules.AddLine(l.Tokens) Then Fail(201, l, "syntax error")
        Next

        For Each k In m_Net.Links
            k.InitClosed = k.UserClosed
            k.InitSetting = k.Setting
        Next
        If m_FirstError = 0 AndAlso m_Net.Nodes.Count - m_Net.JunctionCount = 0 Then Fail(224, Nothing, "no tanks or reservoirs")
        If m_FirstError = 0 AndAlso m_Net.Nodes.Count < 2 Then Fail(223, Nothing, "not enough nodes")
        If m_FirstError <> 0 Then Return 200
        net = m_Net
        Return 0
    End Function

    Private Sub Fail(code As Integer, l As InpLine, text As String)
        If m_FirstError = 0 Then m_FirstError = code
        If l Is Nothing Then
            m_Errors.Add("Error " & code & ": " & text)
        Else
            m_Errors.Add("Error " & code & ": " & text & " in [" & l.Section & "] line " & l.Number & ": " & String.Join(" ", l.Tokens))
        End If
    End Sub

    Private Function Num(l As InpLine, i As Integer, ByRef value As Double) As Boolean
        If i >= l.Tokens.Length OrElse Not Double.TryParse(l.Tokens(i), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
            Fail(202, l, "illegal numeric value")
            Return False
        End If
        Return True
    End Function

    Private Function IsNum(s As String) As Boolean
        Dim v As Double
        Return Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, v)
    End Function

    Private Function AddNode(l As InpLine, kind As ENNodeKind) As ENNode
        Dim id As String = l.Tokens(0)
        If m_Net.NodeIndex.ContainsKey(id) Then
            Fail(215, l, "duplicate ID " & id)
            Return Nothing
        End If
        Dim n As New ENNode With {.ID = id, .Kind = kind}
        m_Net.Nodes.Add(n)
        m_Net.NodeIndex(id) = m_Net.Nodes.Count
        Return n
    End Function

    ''' <summary>
    ''' The time pattern named in token t, if the line has one (0 = none); False, with error 205, when that pattern is
    ''' not defined.
    ''' </summary>
    Private Function OptionalPattern(l As InpLine, t As Integer, ByRef pat As Integer) As Boolean
        pat = 0
        If l.Tokens.Length <= t Then Return True
        pat = m_Net.PatternIndexOf(l.Tokens(t))
        If pat <> 0 Then Return True
        Fail(205, l, "undefined time pattern " & l.Tokens(t))
        Return False
    End Function

    Private Sub ReadJunction(l As InpLine)
        Dim elev As Double, dem As Double = 0, pat As Integer
        If Not Num(l, 1, elev) Then Return
        If l.Tokens.Length > 2 AndAlso Not Num(l, 2, dem) Then Return
        If Not OptionalPattern(l, 3, pat) Then Return
        Dim n = AddNode(l, ENNodeKind.Junction)
        If n Is Nothing Then Return
        n.Elevation = elev
        n.Demands.Add(New ENDemand With {.Base = dem, .Pattern = pat})
    End Sub

    Private Sub ReadFixedNode(l As InpLine)
        Dim elev As Double
        If Not Num(l, 1, elev) Then Return
        If l.Section = "RESERVOIRS" Then
            Dim pat As Integer
            If Not OptionalPattern(l, 2, pat) Then Return
            Dim n = AddNode(l, ENNodeKind.Reservoir)
            If n Is Nothing Then Return
            n.Elevation = elev
            n.HeadPattern = pat
        Else
            ' Only the elevation and initial level of a tank are read. EPANET also requires the
            ' minimum level, maximum level and diameter, and uses them together with the minimum
            ' volume and an optional volume curve. Here those columns are neither checked nor
            ' kept.
            Dim level As Double
            If Not Num(l, 2, level) Then Return
            Dim n = AddNode(l, ENNodeKind.Tank)
            If n Is Nothing Then Return
            n.Elevation = elev
            n.TankLevel = level
        End If
    End Sub

    Private Function NodeOf(l As InpLine, i As Integer) As Integer
        Dim idx As Integer
        If i >= l.Tokens.Length OrElse Not m_Net.NodeIndex.TryGetValue(l.Tokens(i), idx) Then
            Fail(203, l, "undefined node " & If(i < l.Tokens.Length, l.Tokens(i), ""))
            Return 0
        End If
        Return idx
    End Function

    Private Sub ReadLink(l As InpLine)
        If l.Tokens.Length < 3 Then
            Fail(201, l, "syntax error")
            Return
        End If
        Dim id As String = l.Tokens(0)
        If m_Net.LinkIndex.ContainsKey(id) Then
            Fail(215, l, "duplicate ID " & id)
            Return
        End If
        Dim n1 As Integer = NodeOf(l, 1), n2 As Integer = NodeOf(l, 2)
        If n1 = 0 OrElse n2 = 0 Then Return
        If n1 = n2 Then
            Fail(222, l, "same start and end nodes")
            Return
        End If
        Dim k As New ENLink With {.ID = id, .N1 = n1, .N2 = n2, .Setting = 1}

        Select Case l.Section
            Case "PIPES"
                k.Kind = ENLinkKind.Pipe
                If Not (Num(l, 3, k.Length) AndAlso Num(l, 4, k.Diameter) AndAlso Num(l, 5, k.Roughness)) Then Return
                Dim i As Integer = 6
                If l.Tokens.Length > i AndAlso IsNum(l.Tokens(i)) Then
                    Num(l, i, k.MinorLoss)
                    i += 1
                End If
                If l.Tokens.Length > i Then
                    Select Case l.Tokens(i).ToUpperInvariant()
                        Case "OPEN"
                        Case "CLOSED" : k.UserClosed = True
                        Case "CV" : k.Kind = ENLinkKind.CVPipe
                        Case Else
                            Fail(213, l, "illegal option value " & l.Tokens(i))
                            Return
                    End Select
                End If
                If k.Length <= 0 OrElse k.Diameter <= 0 OrElse k.Roughness <= 0 OrElse k.MinorLoss < 0 Then
                    Fail(211, l, "illegal link property")
                    Return
                End If
            Case "PUMPS"
                k.Kind = ENLinkKind.Pump
                Dim i As Integer = 3
                Do While i + 1 < l.Tokens.Length
                    Dim key As String = l.Tokens(i).ToUpperInvariant()
                    Dim value As String = l.Tokens(i + 1)
                    Select Case key
                        Case "HEAD"
                            k.Curve = m_Net.CurveIndexOf(value)
                            If k.Curve = 0 Then
                                Fail(206, l, "undefined curve " & value)
                                Return
                            End If
                        Case "SPEED"
                            If Not Num(l, i + 1, k.Setting) Then Return
                            If k.Setting < 0 Then
                                Fail(211, l, "illegal link property")
                                Return
                            End If
                        Case "PATTERN"
                            ' A speed pattern: not applied by this stand-in.
                        Case Else
                            ' POWER pumps are not modelled by this stand-in.
                            Fail(213, l, "pump option not handled here: " & key)
                            Return
                    End Select
                    i += 2
                Loop
                If k.Curve = 0 Then
                    Fail(213, l, "pump without HEAD curve")
                    Return
                End If
            Case Else ' VALVES: ID N1 N2 Diameter Type Setting [MinorLoss]
                ' If the diameter parses but the line has fewer than six tokens, the valve is
                ' dropped here with no error, whereas EPANET reports a syntax error (201) for a
                ' short valve line.
                If Not (Num(l, 3, k.Diameter) AndAlso l.Tokens.Length > 5) Then Return
                Dim typ As String = l.Tokens(4).ToUpperInvariant()
                Select Case typ
                    Case "PRV" : k.Kind = ENLinkKind.PRV
                    Case "PSV" : k.Kind = ENLinkKind.PSV
                    Case "TCV" : k.Kind = ENLinkKind.TCV
                    Case "FCV", "PBV", "GPV" : k.Kind = ENLinkKind.OtherValve
                    Case Else
                        Fail(213, l, "illegal valve type " & typ)
                        Return
                End Select
                ' A GPV's sixth token, the ID of its head-loss curve, is neither looked up nor
                ' stored here, so its setting stays at 1. EPANET instead reports error 206 when
                ' that curve is not defined.
                If typ <> "GPV" AndAlso Not Num(l, 5, k.Setting) Then Return
                If l.Tokens.Length > 6 AndAlso Not Num(l, 6, k.MinorLoss) Then Return
                If k.Diameter <= 0 Then
                    Fail(211, l, "illegal link property")
                    Return
                End If
        End Select
        m_Net.Links.Add(k)
        m_Net.LinkIndex(id) = m_Net.Links.Count
    End Sub

    Private Sub ReadDemand(l As InpLine)
        Dim idx As Integer = NodeOf(l, 0)
        If idx = 0 Then Return
        Dim dem As Double
        If Not Num(l, 1, dem) Then Return
        Dim pat As Integer
        If Not OptionalPattern(l, 2, pat) Then Return
        Dim n = m_Net.Nodes(idx - 1)
        If n.Kind <> ENNodeKind.Junction Then Return
        ' The first [DEMANDS] entry of a junction replaces its [JUNCTIONS] demand; later ones add categories.
        If Not n.DemandsFromSection Then
            n.Demands.Clear()
            n.DemandsFromSection = True
        End If
        n.Demands.Add(New ENDemand With {.Base = dem, .Pattern = pat})
    End Sub

    Private Sub ReadStatus(l As InpLine)
        Dim idx As Integer
        If l.Tokens.Length < 2 OrElse Not m_Net.LinkIndex.TryGetValue(l.Tokens(0), idx) Then
            Fail(204, l, "undefined link")
            Return
        End If
        Dim k = m_Net.Links(idx - 1)
        Select Case l.Tokens(1).ToUpperInvariant()
            Case "OPEN" : k.UserClosed = False
            Case "CLOSED" : k.UserClosed = True
            Case Else
                Dim v As Double
                If Not Num(l, 1, v) Then Return
                If k.Kind = ENLinkKind.Pump Then
                    k.Setting = v
                ElseIf k.Kind <> ENLinkKind.Pipe AndAlso k.Kind <> ENLinkKind.CVPipe Then
                    k.Setting = v
                End If
        End Select
    End Sub

    Private Sub ReadEmitter(l As InpLine)
        Dim idx As Integer = NodeOf(l, 0)
        If idx = 0 Then Return
        Dim c As Double
        If Not Num(l, 1, c) Then Return
        If c < 0 Then
            Fail(202, l, "illegal numeric value")
            Return
        End If
        ' As in the toolkit, a third column is not read: the exponent is the one of [OPTIONS].
        If m_Net.Nodes(idx - 1).Kind = ENNodeKind.Junction Then m_Net.Nodes(idx - 1).EmitterCoeff = c
    End Sub

    Private Sub ReadPattern(l As InpLine)
        Dim p As Integer = m_Net.PatternIndexOf(l.Tokens(0))
        If p = 0 Then
            m_Net.PatternIDs.Add(l.Tokens(0))
            m_Net.Patterns.Add(New List(Of Double))
            p = m_Net.Patterns.Count
        End If
        For i As Integer = 1 To l.Tokens.Length - 1
            Dim v As Double
            If Not Num(l, i, v) Then Return
            m_Net.Patterns(p - 1).Add(v)
        Next
    End Sub

    Private Sub ReadCurve(l As InpLine)
        Dim x, y As Double
        If Not (Num(l, 1, x) AndAlso Num(l, 2, y)) Then Return
        Dim c As Integer = m_Net.CurveIndexOf(l.Tokens(0))
        If c = 0 Then
            m_Net.CurveIDs.Add(l.Tokens(0))
            m_Net.Curves.Add(New List(Of Double()))
            c = m_Net.Curves.Count
        End If
        m_Net.Curves(c - 1).Add(New Double() {x, y})
    End Sub

    Private Sub ReadOption(l As InpLine)
        Dim key As String = l.Tokens(0).ToUpperInvariant()
        Dim arg As String = If(l.Tokens.Length > 1, l.Tokens(l.Tokens.Length - 1), "")
        Dim v As Double
        ' Option keys not matched below, such as CHECKFREQ, MAXCHECK, DAMPLIMIT or QUALITY, are
        ' ignored without error here, whereas EPANET reads and applies them.
        Select Case key
            Case "UNITS"
                Select Case arg.ToUpperInvariant()
                    Case "LPS" : m_Net.FlowFactor = 0.001
                    Case "LPM" : m_Net.FlowFactor = 0.001 / 60
                    Case "MLD" : m_Net.FlowFactor = 1000.0 / 86400
                    Case "CMH" : m_Net.FlowFactor = 1.0 / 3600
                    Case "CMD" : m_Net.FlowFactor = 1.0 / 86400
                    ' The US flow units CFS, GPM, MGD, IMGD and AFD all end here with error 213.
                    ' EPANET accepts them and then takes the other quantities in US customary
                    ' units.
                    Case Else : Fail(213, l, "flow units not handled here (SI units only)")
                End Select
            Case "HEADLOSS"
                Select Case arg.ToUpperInvariant()
                    Case "H-W", "D-W", "C-M" : m_Net.Headloss = arg.ToUpperInvariant()
                    Case Else : Fail(213, l, "illegal option value")
                End Select
            Case "SPECIFIC"
                If Num(l, l.Tokens.Length - 1, v) Then m_Net.SpecificGravity = v
            Case "VISCOSITY"
                If Num(l, 1, v) Then m_Net.Viscosity = v
            Case "TRIALS"
                If Num(l, 1, v) Then m_Net.Trials = Math.Max(1, CInt(v))
            Case "ACCURACY"
                If Num(l, 1, v) Then m_Net.Accuracy = v
            Case "UNBALANCED"
                If l.Tokens.Length > 1 AndAlso l.Tokens(1).ToUpperInvariant().StartsWith("C") Then
                    m_Net.ExtraTrials = 0
                    If l.Tokens.Length > 2 AndAlso Num(l, 2, v) Then m_Net.ExtraTrials = CInt(v)
                Else
                    m_Net.ExtraTrials = -1
                End If
            Case "PATTERN"
                m_Net.DefaultPatternID = arg
            Case "DEMAND"
                If Num(l, l.Tokens.Length - 1, v) Then m_Net.DemandMultiplier = v
            Case "EMITTER"
                If Num(l, l.Tokens.Length - 1, v) Then m_Net.EmitterExponent = v
        End Select
    End Sub

    Private Sub ReadTime(l As InpLine)
        Dim key As String = l.Tokens(0).ToUpperInvariant()
        Dim sub1 As String = If(l.Tokens.Length > 1, l.Tokens(1).ToUpperInvariant(), "")
        ' Only the duration, the hydraulic step and the pattern step and start are read. REPORT
        ' TIMESTEP, REPORT START, QUALITY TIMESTEP, RULE TIMESTEP and START CLOCKTIME fall through
        ' without effect, whereas EPANET reads them.
        Select Case key
            Case "DURATION"
                m_Net.Duration = Seconds(l, 1)
            Case "HYDRAULIC"
                m_Net.HydStep = Seconds(l, 2)
            Case "PATTERN"
                If sub1 = "TIMESTEP" Then m_Net.PatternStep = Seconds(l, 2)
                If sub1 = "START" Then m_Net.PatternStart = Seconds(l, 2)
        End Select
    End Sub

    ''' <summary>A time as h:mm[:ss] or as a number with optional units (hours by default), in seconds.</summary>
    Private Function Seconds(l As InpLine, i As Integer) As Integer
        If i >= l.Tokens.Length Then
            Fail(201, l, "syntax error")
            Return 0
        End If
        Dim s As String = l.Tokens(i)
        If s.Contains(":") Then
            Dim parts = s.Split(":"c)
            Dim total As Double = 0, f As Double = 3600
            For Each p In parts
                Dim v As Double
                If Not Double.TryParse(p, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
                    Fail(213, l, "illegal time value")
                    Return 0
                End If
                total += v * f
                f /= 60
            Next
            Return CInt(total)
        End If
        Dim x As Double
        If Not Num(l, i, x) Then Return 0
        Dim unit As String = If(i + 1 < l.Tokens.Length, l.Tokens(i + 1).ToUpperInvariant(), "HOURS")
        If unit.StartsWith("S") Then Return CInt(x)
        If unit.StartsWith("M") Then Return CInt(x * 60)
        If unit.StartsWith("D") Then Return CInt(x * 86400)
        Return CInt(x * 3600)
    End Function

End Class
