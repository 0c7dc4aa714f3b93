' Stand-in for the EPANET 2 toolkit: the steady hydraulic solution of one time period by the global gradient method
' (Newton on node heads and link flows). Junction demands (x pattern x demand multiplier), emitters (q = C p^exponent),
' reservoirs and tanks as fixed heads, pipes (Hazen-Williams, Darcy-Weisbach, Chezy-Manning, plus minor losses),
' check valves, pumps (head curve x speed), PRV and PSV (open / active / closed), TCV (loss coefficient).
' The linear system of each step is solved by sparse elimination in minimum-degree order.

Friend Class HydraulicSolver

    Private Const G As Double = 9.81
    Private Const CBIG As Double = 10000000000.0   ' resistance of a closed link, m per m3/s
    Private Const GMIN As Double = 0.000001        ' smallest head-loss gradient used, m per m3/s
    Private Const HTOL As Double = 0.0005          ' head tolerance of the status checks, m
    Private Const QTOL As Double = 0.000001        ' flow tolerance of the status checks, m3/s
    Private Const NU_WATER As Double = 0.000001003 ' kinematic viscosity of water at 20 °C, m2/s

    Private ReadOnly m_Net As ENNetwork
    Private m_Fixed As Boolean()                   ' by node index - 1: the head is fixed this step
    Private m_FixedHead As Double()
    Private m_Dem As Double()                      ' junction demand at the current time, m3/s

    ''' <summary>Warning kept from the last solution (0, or 1 = unbalanced).</summary>
    Public Warning As Integer

    Sub New(net As ENNetwork)
        m_Net = net
    End Sub

    ''' <summary>Initial statuses and flows (the toolkit's ENinitH).</summary>
    Sub Init()
        For Each k In m_Net.Links
            k.UserClosed = k.InitClosed
            k.Setting = k.InitSetting
            If k.UserClosed Then
                k.Status = ENLinkStatus.Closed
            ElseIf k.Kind = ENLinkKind.PRV OrElse k.Kind = ENLinkKind.PSV Then
                k.Status = ENLinkStatus.Active
            ElseIf k.Kind = ENLinkKind.Pump AndAlso k.Setting = 0 Then
                k.Status = ENLinkStatus.Closed
            Else
                k.Status = ENLinkStatus.Open
            End If
            If k.Kind = ENLinkKind.Pump Then
                Dim pts = m_Net.Curves(k.Curve - 1)
                k.Flow = Math.Min(1.0, pts(pts.Count \ 2)(0) * m_Net.FlowFactor * k.Setting)
                If k.Flow <= 0 Then k.Flow = 0.001
            Else
                ' 0.3 m/s through the link's section.
                k.Flow = 0.3 * Math.PI * (k.Diameter / 1000) ^ 2 / 4
            End If
        Next
        For Each n In m_Net.Nodes
            n.EmitterFlow = n.EmitterCoeff * m_Net.FlowFactor
            n.Head = n.Elevation
        Next
    End Sub

    ''' <summary>Solves heads and flows at time t (s). Returns 0, 1 (unbalanced, with Unbalanced Continue) or 110.</summary>
    Function Solve(t As Integer) As Integer
        Dim nodes = m_Net.Nodes, links = m_Net.Links
        Dim nN As Integer = nodes.Count
        ReDim m_Fixed(nN - 1)
        ReDim m_FixedHead(nN - 1)
        ReDim m_Dem(nN - 1)
        Dim defPat As Integer = m_Net.PatternIndexOf(m_Net.DefaultPatternID)
        For i As Integer = 0 To nN - 1
            Dim n = nodes(i)
            Select Case n.Kind
                Case ENNodeKind.Junction
                    Dim d As Double = 0
                    For Each dm In n.Demands
                        d += dm.Base * m_Net.PatternFactor(If(dm.Pattern > 0, dm.Pattern, defPat), t)
                    Next
                    m_Dem(i) = d * m_Net.DemandMultiplier * m_Net.FlowFactor
                Case ENNodeKind.Reservoir
                    m_Fixed(i) = True
                    m_FixedHead(i) = n.Elevation * m_Net.PatternFactor(n.HeadPattern, t)
                Case ENNodeKind.Tank
                    m_Fixed(i) = True
                    m_FixedHead(i) = n.Elevation + n.TankLevel
            End Select
        Next

        Warning = 0
        Dim maxTrials As Integer = m_Net.Trials
        Dim freezeAfter As Integer = m_Net.Trials
        If m_Net.ExtraTrials > 0 Then maxTrials += m_Net.ExtraTrials
        Dim converged As Boolean = False
        Dim trial As Integer = 0
        Do While trial < maxTrials
            trial += 1
            Dim relErr As Double
            If Not Iterate(relErr) Then Return 110
            Dim changed As Boolean = False
            If trial <= freezeAfter AndAlso (relErr <= m_Net.Accuracy OrElse (trial <= 10 AndAlso trial Mod 2 = 0)) Then
                changed = CheckStatuses()
            End If
            If relErr <= m_Net.Accuracy AndAlso Not changed Then
                converged = True
                Exit Do
            End If
        Loop

        ' Results: heads, demands (fixed-head nodes: minus their net inflow).
        For i As Integer = 0 To nN - 1
            If m_Fixed(i) Then nodes(i).Head = m_FixedHead(i)
            nodes(i).Demand = If(nodes(i).Kind = ENNodeKind.Junction, m_Dem(i) + nodes(i).EmitterFlow, 0)
        Next
        For i As Integer = 0 To nN - 1
            If nodes(i).Kind <> ENNodeKind.Junction Then
                Dim net As Double = 0
                For Each k In links
                    If k.Status = ENLinkStatus.Closed Then Continue For
                    If k.N1 = i + 1 Then net -= k.Flow
                    If k.N2 = i + 1 Then net += k.Flow
                Next
                nodes(i).Demand = net
            End If
        Next
        If Not converged Then
            If m_Net.ExtraTrials < 0 Then Return 110
            Warning = 1
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>One Newton step: builds and solves the head equations, then updates the flows.</summary>
    Private Function Iterate(ByRef relErr As Double) As Boolean
        Dim nodes = m_Net.Nodes, links = m_Net.Links
        Dim nN As Integer = nodes.Count
        Dim fixedNow(nN - 1) As Boolean
        Dim headNow(nN - 1) As Double
        Array.Copy(m_Fixed, fixedNow, nN)
        Array.Copy(m_FixedHead, headNow, nN)
        Dim sg As Double = m_Net.SpecificGravity

        ' Active pressure valves fix the head of their controlled node.
        For Each k In links
            If k.Status <> ENLinkStatus.Active Then Continue For
            Dim ctl As Integer = ControlledNode(k)
            If ctl >= 0 AndAlso Not fixedNow(ctl) Then
                fixedNow(ctl) = True
                headNow(ctl) = nodes(ctl).Elevation + k.Setting / sg
            Else
                k.Status = ENLinkStatus.Open ' a valve cannot control a reservoir or a node another valve controls
            End If
        Next

        Dim diag(nN - 1) As Double, rhs(nN - 1) As Double
        Dim off(nN - 1) As Dictionary(Of Integer, Double)
        For i As Integer = 0 To nN - 1
            If Not fixedNow(i) Then
                off(i) = New Dictionary(Of Integer, Double)
                rhs(i) = -m_Dem(i)
            End If
        Next

        Dim p(links.Count - 1) As Double, y(links.Count - 1) As Double
        For kk As Integer = 0 To links.Count - 1
            Dim k = links(kk)
            Dim a As Integer = k.N1 - 1, b As Integer = k.N2 - 1
            If k.Status = ENLinkStatus.Active Then
                ' The valve's flow leaves its upstream node (PRV) or enters its downstream node (PSV).
                If Not fixedNow(a) Then rhs(a) -= k.Flow
                If Not fixedNow(b) Then rhs(b) += k.Flow
                Continue For
            End If
            Dim h, grad As Double
            LinkLoss(k, k.Flow, h, grad)
            p(kk) = 1 / grad
            y(kk) = h / grad
            Dim c As Double = k.Flow - y(kk)
            If Not fixedNow(a) Then
                diag(a) += p(kk)
                rhs(a) -= c
                If fixedNow(b) Then rhs(a) += p(kk) * headNow(b) Else AddOff(off(a), b, -p(kk))
            End If
            If Not fixedNow(b) Then
                diag(b) += p(kk)
                rhs(b) += c
                If fixedNow(a) Then rhs(b) += p(kk) * headNow(a) Else AddOff(off(b), a, -p(kk))
            End If
        Next

        ' Emitters: a link from the junction to a fixed head at its elevation.
        Dim gamma As Double = m_Net.EmitterExponent
        Dim pe(nN - 1) As Double, ye(nN - 1) As Double
        For i As Integer = 0 To nN - 1
            Dim n = nodes(i)
            If n.EmitterCoeff <= 0 OrElse fixedNow(i) Then Continue For
            Dim cs As Double = n.EmitterCoeff * m_Net.FlowFactor
            Dim qe As Double = n.EmitterFlow
            Dim r As Double = Math.Abs(qe) / cs
            Dim h As Double = Math.Sign(qe) * r ^ (1 / gamma) / sg
            Dim grad As Double = Math.Max(GMIN, (1 / gamma) * r ^ (1 / gamma - 1) / cs / sg)
            pe(i) = 1 / grad
            ye(i) = h / grad
            diag(i) += pe(i)
            rhs(i) += -(qe - ye(i)) + pe(i) * n.Elevation
        Next

        Dim heads As Double() = Nothing
        If Not SolveSparse(diag, off, rhs, fixedNow, heads) Then Return False
        For i As Integer = 0 To nN - 1
            If fixedNow(i) Then heads(i) = headNow(i)
            nodes(i).Head = heads(i)
        Next

        ' New flows.
        Dim sumDq As Double = 0, sumQ As Double = 0
        For kk As Integer = 0 To links.Count - 1
            Dim k = links(kk)
            If k.Status = ENLinkStatus.Active Then Continue For
            Dim q As Double = k.Flow - y(kk) + p(kk) * (heads(k.N1 - 1) - heads(k.N2 - 1))
            sumDq += Math.Abs(q - k.Flow)
            sumQ += Math.Abs(q)
            k.Flow = q
        Next
        For i As Integer = 0 To nN - 1
            Dim n = nodes(i)
            If n.EmitterCoeff <= 0 Then
                n.EmitterFlow = 0
            ElseIf fixedNow(i) Then
                Dim pr As Double = (heads(i) - n.Elevation) * sg
                n.EmitterFlow = Math.Sign(pr) * n.EmitterCoeff * m_Net.FlowFactor * Math.Abs(pr) ^ gamma
            Else
                Dim qe As Double = n.EmitterFlow - ye(i) + pe(i) * (heads(i) - n.Elevation)
                sumDq += Math.Abs(qe - n.EmitterFlow)
                sumQ += Math.Abs(qe)
                n.EmitterFlow = qe
            End If
        Next
        ' An active valve carries what its controlled node needs (PRV) or gives (PSV).
        For Each k In links
            If k.Status <> ENLinkStatus.Active Then Continue For
            Dim q As Double
            If k.Kind = ENLinkKind.PRV Then
                q = NodeOutflow(k.N2 - 1, k)
            Else
                q = -NodeOutflow(k.N1 - 1, k)
            End If
            sumDq += Math.Abs(q - k.Flow)
            sumQ += Math.Abs(q)
            k.Flow = q
        Next
        ' Relative flow change; a network at rest (no flow anywhere) is measured against QTOL per link.
        relErr = sumDq / Math.Max(sumQ, QTOL * Math.Max(1, links.Count))
        Return True
    End Function

    ''' <summary>Demand, emitter flow and flow out through the other links of node i, minus the inflow.</summary>
    Private Function NodeOutflow(i As Integer, skip As ENLink) As Double
        Dim n = m_Net.Nodes(i)
        Dim q As Double = If(n.Kind = ENNodeKind.Junction, m_Dem(i) + n.EmitterFlow, 0)
        For Each k In m_Net.Links
            If k Is skip Then Continue For
            If k.N1 = i + 1 Then q += k.Flow
            If k.N2 = i + 1 Then q -= k.Flow
        Next
        Return q
    End Function

    ''' <summary>The node whose head an active valve fixes (0-based), or -1.</summary>
    Private Function ControlledNode(k As ENLink) As Integer
        Dim i As Integer = If(k.Kind = ENLinkKind.PRV, k.N2 - 1, If(k.Kind = ENLinkKind.PSV, k.N1 - 1, -1))
        If i < 0 OrElse m_Net.Nodes(i).Kind <> ENNodeKind.Junction Then Return -1
        Return i
    End Function

    Private Shared Sub AddOff(row As Dictionary(Of Integer, Double), j As Integer, v As Double)
        Dim old As Double
        If row.TryGetValue(j, old) Then row(j) = old + v Else row(j) = v
    End Sub

    ''' <summary>Head loss h from N1 to N2 at flow q (m3/s) and its gradient (at least GMIN).</summary>
    Private Sub LinkLoss(k As ENLink, q As Double, ByRef h As Double, ByRef grad As Double)
        If k.Status = ENLinkStatus.Closed Then
            h = CBIG * q
            grad = CBIG
            Return
        End If
        Dim aq As Double = Math.Abs(q)
        If k.Kind = ENLinkKind.Pump Then
            Dim s As Double = k.Setting
            Dim hc, dhc As Double
            PumpCurve(k.Curve, q / s / m_Net.FlowFactor, hc, dhc)
            h = -s * s * hc
            grad = Math.Max(GMIN, -s * dhc / m_Net.FlowFactor)
            Return
        End If
        Dim d As Double = k.Diameter / 1000
        Dim area As Double = Math.PI * d * d / 4
        h = 0
        grad = 0
        If k.Kind = ENLinkKind.Pipe OrElse k.Kind = ENLinkKind.CVPipe Then
            Select Case m_Net.Headloss
                Case "D-W"
                    Dim nu As Double = NU_WATER * m_Net.Viscosity
                    Dim re As Double = aq / area * d / nu
                    Dim r As Double = k.Length / (d * 2 * G * area * area)
                    If re < 2000 Then
                        ' Laminar: h = 64 / Re * r * q^2, linear in q.
                        Dim lin As Double = 64 * nu * area / d * r
                        h = lin * q
                        grad = lin
                    Else
                        Dim f As Double = Friction(re, k.Roughness / 1000 / d)
                        h = f * r * q * aq
                        grad = 2 * f * r * aq
                    End If
                Case "C-M"
                    Dim r As Double = 10.29 * k.Roughness ^ 2 * k.Length / d ^ 5.333
                    h = r * q * aq
                    grad = 2 * r * aq
                Case Else
                    Dim r As Double = 10.67 * k.Length / (k.Roughness ^ 1.852 * d ^ 4.871)
                    h = r * q * aq ^ 0.852
                    grad = 1.852 * r * aq ^ 0.852
            End Select
        End If
        Dim kLoss As Double = k.MinorLoss
        If k.Kind = ENLinkKind.TCV Then kLoss = k.Setting
        If kLoss > 0 Then
            Dim m As Double = kLoss / (2 * G * area * area)
            h += m * q * aq
            grad += 2 * m * aq
        End If
        grad = Math.Max(grad, GMIN)
    End Sub

    ''' <summary>Darcy-Weisbach friction factor: Swamee-Jain above Re 4000, blended with 64/Re down to 2000.</summary>
    Private Shared Function Friction(re As Double, relRough As Double) As Double
        Dim sj = Function(r As Double) 0.25 / Math.Log10(relRough / 3.7 + 5.74 / r ^ 0.9) ^ 2
        If re >= 4000 Then Return sj(re)
        Dim f2000 As Double = 64 / 2000.0, f4000 As Double = sj(4000)
        Return f2000 + (f4000 - f2000) * (re - 2000) / 2000
    End Function

    ''' <summary>Head (m) and slope (m per flow unit) of a pump curve at flow x (flow units). One point: a parabola
    ''' through it with shutoff 4/3 of its head and no head at twice its flow; three points from zero flow: h = a - b x^c;
    ''' otherwise the points joined by straight lines (extended at the ends).</summary>
    Private Sub PumpCurve(c As Integer, x As Double, ByRef h As Double, ByRef dh As Double)
        Dim pts = m_Net.Curves(c - 1)
        If pts.Count = 1 Then
            Dim q1 As Double = pts(0)(0), h1 As Double = pts(0)(1)
            Dim h0 As Double = 4.0 / 3 * h1, r As Double = (h0 - h1) / (q1 * q1)
            h = h0 - r * x * Math.Abs(x)
            dh = -2 * r * Math.Abs(x)
            Return
        End If
        If pts.Count = 3 AndAlso pts(0)(0) = 0 AndAlso pts(1)(0) > 0 AndAlso pts(2)(0) > pts(1)(0) AndAlso
           pts(0)(1) > pts(1)(1) AndAlso pts(1)(1) > pts(2)(1) Then
            Dim a As Double = pts(0)(1)
            Dim cc As Double = Math.Log((a - pts(2)(1)) / (a - pts(1)(1))) / Math.Log(pts(2)(0) / pts(1)(0))
            Dim b As Double = (a - pts(1)(1)) / pts(1)(0) ^ cc
            Dim ax As Double = Math.Abs(x)
            h = a - b * Math.Sign(x) * ax ^ cc
            dh = -b * cc * ax ^ (cc - 1)
            If ax = 0 Then dh = 0
            Return
        End If
        Dim i As Integer = 1
        Do While i < pts.Count - 1 AndAlso x > pts(i)(0)
            i += 1
        Loop
        Dim x0 = pts(i - 1)(0), y0 = pts(i - 1)(1), x1 = pts(i)(0), y1 = pts(i)(1)
        dh = If(x1 <> x0, (y1 - y0) / (x1 - x0), 0)
        h = y0 + dh * (x - x0)
    End Sub

    ''' <summary>Shutoff head (m) of pump k at its speed.</summary>
    Private Function Shutoff(k As ENLink) As Double
        Dim h, dh As Double
        PumpCurve(k.Curve, 0, h, dh)
        Return k.Setting * k.Setting * h
    End Function

    ''' <summary>Opens and closes check valves, pumps and pressure valves from the current heads and flows.</summary>
    Private Function CheckStatuses() As Boolean
        Dim changed As Boolean = False
        Dim nodes = m_Net.Nodes
        Dim sg As Double = m_Net.SpecificGravity
        For Each k In m_Net.Links
            If k.UserClosed Then Continue For
            Dim h1 As Double = nodes(k.N1 - 1).Head, h2 As Double = nodes(k.N2 - 1).Head
            Dim dh As Double = h1 - h2
            Dim st As ENLinkStatus = k.Status
            Select Case k.Kind
                Case ENLinkKind.CVPipe
                    If Math.Abs(dh) > HTOL Then
                        st = If(dh < -HTOL OrElse k.Flow < -QTOL, ENLinkStatus.Closed, ENLinkStatus.Open)
                    ElseIf k.Flow < -QTOL Then
                        st = ENLinkStatus.Closed
                    End If
                Case ENLinkKind.Pump
                    If k.Setting = 0 Then Continue For
                    If k.Status = ENLinkStatus.Open Then
                        If -dh > Shutoff(k) + HTOL OrElse k.Flow < -QTOL Then st = ENLinkStatus.Closed
                    ElseIf -dh < Shutoff(k) - HTOL Then
                        st = ENLinkStatus.Open
                    End If
                Case ENLinkKind.PRV
                    Dim hs As Double = nodes(k.N2 - 1).Elevation + k.Setting / sg
                    Select Case k.Status
                        Case ENLinkStatus.Open
                            If k.Flow < -QTOL Then
                                st = ENLinkStatus.Closed
                            ElseIf h2 > hs + HTOL Then
                                st = ENLinkStatus.Active
                            End If
                        Case ENLinkStatus.Active
                            If k.Flow < -QTOL Then
                                st = ENLinkStatus.Closed
                            ElseIf h1 < hs - HTOL Then
                                st = ENLinkStatus.Open
                            End If
                        Case Else
                            If h1 >= hs + HTOL AndAlso h2 < hs - HTOL Then
                                st = ENLinkStatus.Active
                            ElseIf h1 < hs - HTOL AndAlso dh > HTOL Then
                                st = ENLinkStatus.Open
                            End If
                    End Select
                Case ENLinkKind.PSV
                    Dim hs As Double = nodes(k.N1 - 1).Elevation + k.Setting / sg
                    Select Case k.Status
                        Case ENLinkStatus.Open
                            If k.Flow < -QTOL Then
                                st = ENLinkStatus.Closed
                            ElseIf h1 < hs - HTOL Then
                                st = ENLinkStatus.Active
                            End If
                        Case ENLinkStatus.Active
                            If k.Flow < -QTOL Then
                                st = ENLinkStatus.Closed
                            ElseIf h2 > hs + HTOL Then
                                st = ENLinkStatus.Open
                            End If
                        Case Else
                            If h1 > hs + HTOL AndAlso h2 < hs - HTOL Then
                                st = ENLinkStatus.Active
                            ElseIf h2 > hs + HTOL AndAlso dh > HTOL Then
                                st = ENLinkStatus.Open
                            End If
                    End Select
            End Select
            If st <> k.Status Then
                If k.Status = ENLinkStatus.Closed Then
                    k.Flow = QTOL ' leave the closed link's tiny flow
                End If
                k.Status = st
                changed = True
            End If
        Next
        Return changed
    End Function

    ''' <summary>Solves the symmetric system (diag, off) x = rhs over the free nodes by elimination in
    ''' minimum-degree order (no fill on a branched network). False when a pivot is not positive.</summary>
    Private Shared Function SolveSparse(diag As Double(), off As Dictionary(Of Integer, Double)(), rhs As Double(),
                                        fixedNow As Boolean(), ByRef x As Double()) As Boolean
        Dim n As Integer = diag.Length
        ReDim x(n - 1)
        Dim order As New List(Of Integer)
        Dim pivots(n - 1) As Double
        Dim elim As KeyValuePair(Of Integer, Double)()() = New KeyValuePair(Of Integer, Double)(n - 1)() {}
        Dim queue As New SortedSet(Of Long)
        Dim keyOf = Function(i As Integer) (CLng(off(i).Count) << 32) Or CLng(i)
        For i As Integer = 0 To n - 1
            If Not fixedNow(i) Then queue.Add(keyOf(i))
        Next
        Do While queue.Count > 0
            Dim top As Long = queue.Min
            queue.Remove(top)
            Dim v As Integer = CInt(top And &HFFFFFFFFL)
            Dim d As Double = diag(v)
            If Not (d > 0) Then Return False
            Dim row = off(v).ToArray()
            pivots(v) = d
            elim(v) = row
            order.Add(v)
            For Each ea In row
                Dim a As Integer = ea.Key
                queue.Remove(keyOf(a))
                off(a).Remove(v)
                Dim f As Double = ea.Value / d
                rhs(a) -= f * rhs(v)
                diag(a) -= f * ea.Value
                For Each eb In row
                    If eb.Key <> a Then AddOff(off(a), eb.Key, -f * eb.Value)
                Next
            Next
            For Each ea In row
                queue.Add(keyOf(ea.Key))
            Next
        Loop
        For j As Integer = order.Count - 1 To 0 Step -1
            Dim v As Integer = order(j)
            Dim s As Double = rhs(v)
            For Each ea In elim(v)
                s -= ea.Value * x(ea.Key)
            Next
            x(v) = s / pivots(v)
        Next
        Return True
    End Function

End Class
