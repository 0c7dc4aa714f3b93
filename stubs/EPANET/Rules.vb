' Stand-in for the EPANET 2 toolkit: rule-based controls ([RULES]) of the form the add-in writes (IF LINK x FLOW > a
' AND ... THEN PUMP p STATUS IS OPEN ELSE PUMP p STATUS IS CLOSED). Premises on links (FLOW, STATUS, SETTING) and
' nodes (HEAD, PRESSURE, DEMAND, LEVEL) are joined left to right by AND / OR; actions set a link's STATUS (OPEN /
' CLOSED) or SETTING. The rules are evaluated on each solved period, when the toolkit moves to the next one, and
' their actions hold from that next period on (a rule time step equal to the hydraulic step). The first rule with
' the highest PRIORITY wins when two rules act on the same link. SYSTEM premises (time, clock time) are not read.
Imports System.Globalization

Friend Class ENRule
    Public ID As String
    Public Priority As Double
    Public Premises As New List(Of String())    ' tokens, from IF / AND / OR
    Public ThenActions As New List(Of String())
    Public ElseActions As New List(Of String())
End Class

Friend Class RuleSet

    Private ReadOnly m_Rules As New List(Of ENRule)

    ReadOnly Property Count As Integer
        Get
            Return m_Rules.Count
        End Get
    End Property

    ''' <summary>Adds one line of [RULES] (tokens without comments); False when it does not fit the rule form.</summary>
    Function AddLine(tokens As String()) As Boolean
        Dim key As String = tokens(0).ToUpperInvariant()
        If key = "RULE" Then
            m_Rules.Add(New ENRule With {.ID = If(tokens.Length > 1, tokens(1), "")})
            Return True
        End If
        If m_Rules.Count = 0 Then Return False
        Dim r = m_Rules(m_Rules.Count - 1)
        Select Case key
            Case "IF"
                r.Premises.Add(tokens)
            Case "AND", "OR"
                If r.ElseActions.Count > 0 Then
                    r.ElseActions.Add(tokens)
                ElseIf r.ThenActions.Count > 0 Then
                    r.ThenActions.Add(tokens)
                Else
                    r.Premises.Add(tokens)
                End If
            Case "THEN"
                r.ThenActions.Add(tokens)
            Case "ELSE"
                r.ElseActions.Add(tokens)
            Case "PRIORITY"
                If tokens.Length < 2 OrElse Not Double.TryParse(tokens(1), NumberStyles.Float, CultureInfo.InvariantCulture, r.Priority) Then Return False
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>Evaluates every rule on the current solution and applies the actions; True if a link changed.</summary>
    Function Apply(net As ENNetwork) As Boolean
        Dim chosen As New Dictionary(Of ENLink, KeyValuePair(Of Double, String()))
        For Each r In m_Rules
            Dim actions = If(Evaluate(r, net), r.ThenActions, r.ElseActions)
            For Each a In actions
                ' THEN/ELSE/AND object id STATUS|SETTING IS value
                If a.Length < 6 Then Continue For
                Dim li As Integer
                If Not net.LinkIndex.TryGetValue(a(2), li) Then Continue For
                Dim k = net.Links(li - 1)
                If Not chosen.ContainsKey(k) OrElse chosen(k).Key < r.Priority Then
                    chosen(k) = New KeyValuePair(Of Double, String())(r.Priority, a)
                End If
            Next
        Next
        Dim changed As Boolean = False
        For Each c In chosen
            Dim k = c.Key, a = c.Value.Value
            Dim attr As String = a(3).ToUpperInvariant(), value As String = a(5).ToUpperInvariant()
            If attr = "STATUS" Then
                Dim closed As Boolean = value = "CLOSED"
                If closed <> k.UserClosed Then
                    k.UserClosed = closed
                    k.Status = If(closed, ENLinkStatus.Closed, If(k.Kind = ENLinkKind.PRV OrElse k.Kind = ENLinkKind.PSV, ENLinkStatus.Active, ENLinkStatus.Open))
                    changed = True
                End If
            ElseIf attr = "SETTING" Then
                Dim v As Double
                If Double.TryParse(a(5), NumberStyles.Float, CultureInfo.InvariantCulture, v) AndAlso v <> k.Setting Then
                    k.Setting = v
                    changed = True
                End If
            End If
        Next
        Return changed
    End Function

    Private Function Evaluate(r As ENRule, net As ENNetwork) As Boolean
        Dim result As Boolean = True
        For i As Integer = 0 To r.Premises.Count - 1
            Dim p = r.Premises(i)
            Dim v As Boolean = Premise(p, net)
            If i = 0 Then
                result = v
            ElseIf p(0).ToUpperInvariant() = "OR" Then
                result = result OrElse v
            Else
                result = result AndAlso v
            End If
        Next
        Return result
    End Function

    ''' <summary>IF/AND/OR object id attribute relation value.</summary>
    Private Function Premise(p As String(), net As ENNetwork) As Boolean
        If p.Length < 6 Then Return False
        Dim obj As String = p(1).ToUpperInvariant(), attr As String = p(3).ToUpperInvariant()
        Dim rel As String = p(4).ToUpperInvariant(), valueText As String = p(5).ToUpperInvariant()
        Dim actual As Double
        Dim target As Double
        Select Case obj
            Case "LINK", "PIPE", "PUMP", "VALVE"
                Dim li As Integer
                If Not net.LinkIndex.TryGetValue(p(2), li) Then Return False
                Dim k = net.Links(li - 1)
                Select Case attr
                    Case "FLOW" : actual = If(k.Status = ENLinkStatus.Closed, 0, k.Flow) / net.FlowFactor
                    Case "SETTING" : actual = k.Setting
                    Case "STATUS"
                        actual = If(k.Status = ENLinkStatus.Closed, 0, If(k.Status = ENLinkStatus.Active, 2, 1))
                        target = If(valueText = "CLOSED", 0, If(valueText = "ACTIVE", 2, 1))
                        Return Compare(actual, If(rel = "NOT", "<>", If(rel = "IS", "=", rel)), target)
                    Case Else : Return False
                End Select
            Case "NODE", "JUNCTION", "RESERVOIR", "TANK"
                Dim ni As Integer
                If Not net.NodeIndex.TryGetValue(p(2), ni) Then Return False
                Dim n = net.Nodes(ni - 1)
                Select Case attr
                    Case "HEAD" : actual = n.Head
                    Case "PRESSURE" : actual = (n.Head - n.Elevation) * net.SpecificGravity
                    Case "DEMAND" : actual = n.Demand / net.FlowFactor
                    Case "LEVEL" : actual = n.Head - n.Elevation
                    Case Else : Return False
                End Select
            Case Else
                Return False
        End Select
        If Not Double.TryParse(p(5), NumberStyles.Float, CultureInfo.InvariantCulture, target) Then Return False
        Return Compare(actual, rel, target)
    End Function

    Private Shared Function Compare(a As Double, rel As String, b As Double) As Boolean
        Select Case rel
            Case "=", "IS" : Return Math.Abs(a - b) < 0.000001
            Case "<>", "NOT" : Return Math.Abs(a - b) >= 0.000001
            Case "<", "BELOW" : Return a < b
            Case ">", "ABOVE" : Return a > b
            Case "<=" : Return a <= b
            Case ">=" : Return a >= b
        End Select
        Return False
    End Function

End Class
