' Stand-in for the SQL engine of the host's personal geodatabases (Microsoft Jet SQL): the add-in's SQL text, sent
' through IWorkspace.ExecuteSQL or set as a where clause, is rewritten here into SQLite SQL, and the Jet functions
' it may call are registered as SQLite functions. The add-in's SQL itself is not changed.
'
' Rules (applied outside string literals):
'   [name]                      -> "name"                    (bracketed identifiers)
'   "text"                      -> 'text'                    (Jet double-quoted string literals)
'   #m/d/yyyy [h:mm:ss]#        -> 'yyyy-MM-dd HH:mm:ss'     (Jet date literals; dates are stored as this text)
'   a & b                       -> a || b                    (string joining)
'   x LIKE '*a?b*'              -> x LIKE '%a_b%'            (Jet wildcards * ? #)
'   True / False                -> -1 / 0 (Jet's values; the add-in stores True as -1 too);  a Mod b -> a % b ;  DISTINCTROW -> DISTINCT
'   DELETE * FROM t / DELETE t.* FROM t -> DELETE FROM t
'   51_Name (identifier that starts with a digit) -> "51_Name"
'   Left( Right( IsNull(        -> JetLeft( JetRight( JetIsNull(   (words that SQLite reserves)
'   UPDATE a INNER JOIN b ON c [INNER JOIN d ON e] SET a.x = b.y [, ...] WHERE w
'                               -> UPDATE a SET x = b.y FROM b, d WHERE (c) AND (e) AND (w)
'        (the table named in the SET targets is updated; the others become the FROM list; LEFT/RIGHT joins too)
'   UPDATE a SET a.x = ... FROM a, b WHERE ... (the SQL-Server form) -> UPDATE a SET x = ... FROM b WHERE ...
' Functions: UCase LCase Len Mid(2/3 args) JetLeft JetRight IIf Nz JetIsNull InStr(3 args) CStr CInt CLng CDbl
' CSng Int Fix Val Str Now Date Year Month Day Format(number/date, simple patterns) Sgn Sqr.
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace ESRI.ArcGIS.Geodatabase

    Friend NotInheritable Class JetSql

        Friend Enum TokKind
            Space
            Word
            Number
            Str
            Ident      ' a quoted identifier, Text holds the bare name
            Op
        End Enum

        Friend Class Tok
            Public Kind As TokKind
            Public Text As String
            Public Sub New(k As TokKind, t As String)
                Kind = k
                Text = t
            End Sub
            Public Function IsWord(w As String) As Boolean
                Return Kind = TokKind.Word AndAlso String.Equals(Text, w, StringComparison.OrdinalIgnoreCase)
            End Function
            Public Function IsOp(o As String) As Boolean
                Return Kind = TokKind.Op AndAlso Text = o
            End Function
            Public Function Render() As String
                Select Case Kind
                    Case TokKind.Str
                        Return "'" & Text.Replace("'", "''") & "'"
                    Case TokKind.Ident
                        Return QuoteIdent(Text)
                    Case Else
                        Return Text
                End Select
            End Function
        End Class

        Friend Shared Function QuoteIdent(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        Friend Shared Function Tokenize(sql As String) As List(Of Tok)
            Dim toks As New List(Of Tok)
            Dim i As Integer = 0
            Dim n As Integer = sql.Length
            While i < n
                Dim c As Char = sql(i)
                If Char.IsWhiteSpace(c) Then
                    Dim j As Integer = i
                    While j < n AndAlso Char.IsWhiteSpace(sql(j))
                        j += 1
                    End While
                    toks.Add(New Tok(TokKind.Space, " "))
                    i = j
                ElseIf c = "'"c OrElse c = """"c Then
                    Dim sb As New StringBuilder
                    Dim j As Integer = i + 1
                    While j < n
                        If sql(j) = c Then
                            If j + 1 < n AndAlso sql(j + 1) = c Then
                                sb.Append(c)
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        sb.Append(sql(j))
                        j += 1
                    End While
                    toks.Add(New Tok(TokKind.Str, sb.ToString()))
                    i = j + 1
                ElseIf c = "["c Then
                    Dim j As Integer = sql.IndexOf("]"c, i + 1)
                    If j < 0 Then j = n
                    toks.Add(New Tok(TokKind.Ident, sql.Substring(i + 1, j - i - 1)))
                    i = j + 1
                ElseIf c = "`"c Then
                    Dim j As Integer = sql.IndexOf("`"c, i + 1)
                    If j < 0 Then j = n
                    toks.Add(New Tok(TokKind.Ident, sql.Substring(i + 1, j - i - 1)))
                    i = j + 1
                ElseIf c = "#"c AndAlso sql.IndexOf("#"c, i + 1) > i Then
                    Dim j As Integer = sql.IndexOf("#"c, i + 1)
                    toks.Add(New Tok(TokKind.Str, JetDateLiteral(sql.Substring(i + 1, j - i - 1))))
                    i = j + 1
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c Then
                    Dim j As Integer = i
                    While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse
                                         (sql(j) = "."c AndAlso Char.IsDigit(c) AndAlso j + 1 < n AndAlso Char.IsDigit(sql(j + 1))) OrElse
                                         ((sql(j) = "+"c OrElse sql(j) = "-"c) AndAlso Char.IsDigit(c) AndAlso (sql(j - 1) = "e"c OrElse sql(j - 1) = "E"c) AndAlso IsNumberSoFar(sql.Substring(i, j - i - 1))))
                        j += 1
                    End While
                    Dim w As String = sql.Substring(i, j - i)
                    If Char.IsDigit(c) Then
                        If IsNumber(w) Then
                            toks.Add(New Tok(TokKind.Number, w))
                        Else
                            toks.Add(New Tok(TokKind.Ident, w))
                        End If
                    Else
                        toks.Add(New Tok(TokKind.Word, w))
                    End If
                    i = j
                ElseIf c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1)) AndAlso (toks.Count = 0 OrElse toks(toks.Count - 1).Kind = TokKind.Space OrElse toks(toks.Count - 1).Kind = TokKind.Op) Then
                    Dim j As Integer = i + 1
                    While j < n AndAlso Char.IsDigit(sql(j))
                        j += 1
                    End While
                    toks.Add(New Tok(TokKind.Number, "0" & sql.Substring(i, j - i)))
                    i = j
                Else
                    Dim two As String = If(i + 1 < n, sql.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "||" Then
                        toks.Add(New Tok(TokKind.Op, two))
                        i += 2
                    Else
                        toks.Add(New Tok(TokKind.Op, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return toks
        End Function

        Private Shared Function IsNumber(w As String) As Boolean
            Return Text.RegularExpressions.Regex.IsMatch(w, "^\d+(\.\d+)?([eE][+-]?\d+)?$")
        End Function

        Private Shared Function IsNumberSoFar(w As String) As Boolean
            Return Text.RegularExpressions.Regex.IsMatch(w, "^\d+(\.\d+)?$")
        End Function

        Private Shared Function JetDateLiteral(s As String) As String
            Dim fmts() As String = {"M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy H:mm", "M/d/yyyy h:mm:ss tt", "yyyy-MM-dd",
                                    "yyyy-MM-dd H:mm:ss", "yyyy/M/d", "yyyy/M/d H:mm:ss", "M-d-yyyy"}
            Dim d As Date
            If Date.TryParseExact(s.Trim(), fmts, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) OrElse
               Date.TryParse(s.Trim(), CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then
                Return FormatDate(d)
            End If
            ' Text between # signs that no date format reads is kept here as a plain string
            ' literal. Jet refuses such a statement with a date syntax error.
            Return s
        End Function

        Friend Shared Function FormatDate(d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ' ---- rewriting ----

        ''' <summary>Rewrites a whole Jet statement (ExecuteSQL) into SQLite SQL.</summary>
        Friend Shared Function TranslateStatement(sql As String) As String
            Dim toks As List(Of Tok) = Rewrite(Tokenize(sql))
            ' A closing ";" is dropped so that clauses can be moved around.
            While toks.Count > 0 AndAlso (toks(toks.Count - 1).Kind = TokKind.Space OrElse toks(toks.Count - 1).IsOp(";"))
                toks.RemoveAt(toks.Count - 1)
            End While
            Dim first As Tok = toks.FirstOrDefault(Function(t) t.Kind <> TokKind.Space)
            If first IsNot Nothing AndAlso first.IsWord("UPDATE") Then toks = RewriteUpdate(toks)
            Return Render(toks)
        End Function

        ''' <summary>Rewrites a Jet where clause (or any expression) into a SQLite expression.</summary>
        Friend Shared Function TranslateExpression(expr As String) As String
            Return Render(Rewrite(Tokenize(expr)))
        End Function

        Friend Shared Function Render(toks As List(Of Tok)) As String
            Dim sb As New StringBuilder
            For Each t As Tok In toks
                sb.Append(t.Render())
            Next
            Return sb.ToString().Trim()
        End Function

        Private Shared Function NextSolid(toks As List(Of Tok), i As Integer) As Integer
            Dim j As Integer = i + 1
            While j < toks.Count AndAlso toks(j).Kind = TokKind.Space
                j += 1
            End While
            Return If(j < toks.Count, j, -1)
        End Function

        Private Shared Function PrevSolid(toks As List(Of Tok), i As Integer) As Integer
            Dim j As Integer = i - 1
            While j >= 0 AndAlso toks(j).Kind = TokKind.Space
                j -= 1
            End While
            Return j
        End Function

        Private Shared Function Rewrite(toks As List(Of Tok)) As List(Of Tok)
            Dim outp As New List(Of Tok)
            Dim i As Integer = 0
            While i < toks.Count
                Dim t As Tok = toks(i)
                If t.Kind = TokKind.Op AndAlso t.Text = "&" Then
                    ' Jet's & treats Null as an empty string, so 'a' & Null gives 'a'. SQLite's ||
                    ' gives NULL when either side is NULL, so here one Null column blanks the
                    ' whole joined result.
                    outp.Add(New Tok(TokKind.Op, "||"))
                ElseIf t.Kind = TokKind.Word Then
                    Dim nx As Integer = NextSolid(toks, i)
                    Dim callFollows As Boolean = nx >= 0 AndAlso toks(nx).IsOp("(")
                    Select Case t.Text.ToUpperInvariant()
                        Case "TRUE"
                            outp.Add(New Tok(TokKind.Number, "-1"))
                        Case "FALSE"
                            outp.Add(New Tok(TokKind.Number, "0"))
                        Case "MOD"
                            ' Jet's Mod first rounds both operands to whole numbers, so 5.5 Mod 2
                            ' is 0 (from 6 Mod 2). SQLite's % truncates them instead, so the same
                            ' expression gives 1 here.
                            outp.Add(New Tok(TokKind.Op, "%"))
                        Case "DISTINCTROW"
                            ' Jet's DISTINCTROW drops only duplicate whole source records, so from
                            ' a single table it keeps every row. DISTINCT drops rows whose
                            ' selected columns repeat, so SELECT DISTINCTROW city FROM t returns
                            ' fewer rows here when cities repeat.
                            outp.Add(New Tok(TokKind.Word, "DISTINCT"))
                        Case "LEFT", "RIGHT", "ISNULL"
                            outp.Add(If(callFollows, New Tok(TokKind.Word, "Jet" & t.Text), t))
                        Case "DELETE"
                            outp.Add(t)
                            ' DELETE * FROM / DELETE t.* FROM: drop what stands between DELETE and FROM.
                            Dim j As Integer = nx
                            Dim k As Integer = j
                            While k >= 0 AndAlso Not toks(k).IsWord("FROM")
                                k = NextSolid(toks, k)
                            End While
                            If k > 0 Then
                                outp.Add(New Tok(TokKind.Space, " "))
                                i = k
                                Continue While
                            End If
                        Case "LIKE"
                            outp.Add(t)
                            If nx >= 0 AndAlso toks(nx).Kind = TokKind.Str Then
                                outp.Add(New Tok(TokKind.Space, " "))
                                outp.Add(New Tok(TokKind.Str, LikePattern(toks(nx).Text)))
                                i = nx + 1
                                Continue While
                            End If
                        Case Else
                            outp.Add(t)
                    End Select
                Else
                    outp.Add(t)
                End If
                i += 1
            End While
            Return outp
        End Function

        ''' <summary>
        ''' Jet's # matches one digit only, but here it becomes _, which matches any single
        ''' character. Jet character lists such as [a-z] or [!x] pass through unchanged, and
        ''' SQLite's LIKE reads them as literal text. A % or _ written in a Jet pattern is literal
        ''' in Jet but becomes a SQLite wildcard here.
        ''' </summary>
        Private Shared Function LikePattern(p As String) As String
            Dim sb As New StringBuilder
            Dim inSet As Boolean = False
            For Each ch As Char In p
                Select Case ch
                    Case "*"c
                        sb.Append("%"c)
                    Case "?"c, "#"c
                        sb.Append("_"c)
                    Case Else
                        sb.Append(ch)
                End Select
            Next
            Return sb.ToString()
        End Function

        ' Splits a token list at top-level (depth 0) positions where pred is true.
        Private Shared Function FindTop(toks As List(Of Tok), start As Integer, pred As Func(Of Tok, Boolean)) As Integer
            Dim depth As Integer = 0
            For i As Integer = start To toks.Count - 1
                Dim t As Tok = toks(i)
                If t.IsOp("(") Then
                    depth += 1
                ElseIf t.IsOp(")") Then
                    depth -= 1
                ElseIf depth = 0 AndAlso pred(t) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        Private Shared Function Solid(toks As IEnumerable(Of Tok)) As List(Of Tok)
            Return toks.Where(Function(t) t.Kind <> TokKind.Space).ToList()
        End Function

        ' A table reference as written: name, "name" or [name], with an optional alias.
        Private Class TableRef
            Public Name As String
            Public [Alias] As String
            Public Function Matches(q As String) As Boolean
                Return String.Equals(q, Name, StringComparison.OrdinalIgnoreCase) OrElse
                       ([Alias] IsNot Nothing AndAlso String.Equals(q, [Alias], StringComparison.OrdinalIgnoreCase))
            End Function
            Public Function Render() As String
                Return QuoteIdent(Name) & If([Alias] Is Nothing, "", " AS " & QuoteIdent([Alias]))
            End Function
        End Class

        Private Shared Function ParseTableRef(ts As List(Of Tok)) As TableRef
            Dim s As List(Of Tok) = Solid(ts).Where(Function(t) Not t.IsOp("(") AndAlso Not t.IsOp(")")).ToList()
            If s.Count = 0 Then Return Nothing
            Dim r As New TableRef With {.Name = s(0).Text}
            Dim k As Integer = 1
            If k < s.Count AndAlso s(k).IsWord("AS") Then k += 1
            If k < s.Count Then r.Alias = s(k).Text
            Return r
        End Function

        Private Shared Function RewriteUpdate(toks As List(Of Tok)) As List(Of Tok)
            Dim iUpd As Integer = FindTop(toks, 0, Function(t) t.IsWord("UPDATE"))
            Dim iSet As Integer = FindTop(toks, iUpd + 1, Function(t) t.IsWord("SET"))
            If iSet < 0 Then Return toks
            Dim iFrom As Integer = FindTop(toks, iSet + 1, Function(t) t.IsWord("FROM"))
            Dim iWhere As Integer = FindTop(toks, If(iFrom >= 0, iFrom, iSet) + 1, Function(t) t.IsWord("WHERE"))
            Dim tableToks As List(Of Tok) = toks.GetRange(iUpd + 1, iSet - iUpd - 1)
            Dim hasJoin As Boolean = tableToks.Any(Function(t) t.IsWord("JOIN"))
            If Not hasJoin AndAlso iFrom < 0 Then
                ' Plain UPDATE: only the qualified SET targets need their table part dropped.
                Dim setEnd0 As Integer = If(iWhere >= 0, iWhere, toks.Count)
                Dim res0 As New List(Of Tok)(toks.GetRange(0, iSet + 1))
                res0.AddRange(UnqualifySetTargets(toks.GetRange(iSet + 1, setEnd0 - iSet - 1)))
                If iWhere >= 0 Then res0.AddRange(toks.GetRange(iWhere, toks.Count - iWhere))
                Return res0
            End If

            ' Table list and join conditions.
            Dim tables As New List(Of TableRef)
            Dim conds As New List(Of List(Of Tok))
            If hasJoin Then
                ' Drop the parentheses that group joins: "(a JOIN b ON c) JOIN d ON e".
                Dim flat As New List(Of Tok)
                Dim stack As New Stack(Of Boolean)
                Dim atStart As Boolean = True
                For Each t As Tok In tableToks
                    If t.IsOp("(") Then
                        stack.Push(atStart)
                        If atStart Then Continue For
                    ElseIf t.IsOp(")") Then
                        Dim wasGroup As Boolean = stack.Count > 0 AndAlso stack.Pop()
                        If wasGroup Then Continue For
                    ElseIf t.Kind <> TokKind.Space Then
                        atStart = False
                    End If
                    flat.Add(t)
                Next
                ' Split at JOIN keywords (with their INNER/LEFT/RIGHT/OUTER words).
                Dim pieces As New List(Of List(Of Tok))
                Dim cur As New List(Of Tok)
                For Each t As Tok In flat
                    If t.IsWord("JOIN") Then
                        pieces.Add(cur)
                        cur = New List(Of Tok)
                    ElseIf t.IsWord("INNER") OrElse t.IsWord("LEFT") OrElse t.IsWord("RIGHT") OrElse t.IsWord("OUTER") Then
                        ' part of the join keyword
                    Else
                        cur.Add(t)
                    End If
                Next
                pieces.Add(cur)
                For Each p As List(Of Tok) In pieces
                    Dim iOn As Integer = p.FindIndex(Function(t) t.IsWord("ON"))
                    If iOn >= 0 Then
                        tables.Add(ParseTableRef(p.GetRange(0, iOn)))
                        conds.Add(p.GetRange(iOn + 1, p.Count - iOn - 1))
                    Else
                        tables.Add(ParseTableRef(p))
                    End If
                Next
            Else
                tables.Add(ParseTableRef(tableToks))
            End If
            Dim setEnd As Integer = If(iFrom >= 0, iFrom, If(iWhere >= 0, iWhere, toks.Count))
            Dim setToks As List(Of Tok) = toks.GetRange(iSet + 1, setEnd - iSet - 1)
            If iFrom >= 0 Then
                ' SQL-Server form: UPDATE a SET ... FROM a, b [JOIN ...] WHERE ...
                Dim fromEnd As Integer = If(iWhere >= 0, iWhere, toks.Count)
                Dim fromToks As List(Of Tok) = toks.GetRange(iFrom + 1, fromEnd - iFrom - 1)
                Dim parts As New List(Of List(Of Tok))
                Dim cur As New List(Of Tok)
                For Each t As Tok In fromToks
                    If t.IsOp(",") OrElse t.IsWord("JOIN") Then
                        parts.Add(cur)
                        cur = New List(Of Tok)
                    ElseIf t.IsWord("INNER") OrElse t.IsWord("LEFT") OrElse t.IsWord("RIGHT") OrElse t.IsWord("OUTER") Then
                    Else
                        cur.Add(t)
                    End If
                Next
                parts.Add(cur)
                For Each p As List(Of Tok) In parts
                    Dim iOn As Integer = p.FindIndex(Function(t) t.IsWord("ON"))
                    Dim tr As TableRef = ParseTableRef(If(iOn >= 0, p.GetRange(0, iOn), p))
                    If iOn >= 0 Then conds.Add(p.GetRange(iOn + 1, p.Count - iOn - 1))
                    If tr IsNot Nothing AndAlso Not tables.Any(Function(x) String.Equals(x.Name, tr.Name, StringComparison.OrdinalIgnoreCase)) Then tables.Add(tr)
                Next
            End If

            ' The target is the table named in the first qualified SET target, else the first table.
            Dim target As TableRef = tables(0)
            Dim sset As List(Of Tok) = Solid(setToks)
            If sset.Count >= 3 AndAlso sset(1).IsOp(".") Then
                Dim q As String = sset(0).Text
                Dim m As TableRef = tables.FirstOrDefault(Function(x) x.Matches(q))
                If m IsNot Nothing Then target = m
            End If

            Dim res As New List(Of Tok)
            res.Add(New Tok(TokKind.Word, "UPDATE "))
            res.Add(New Tok(TokKind.Word, target.Render()))
            res.Add(New Tok(TokKind.Word, " SET "))
            res.AddRange(UnqualifySetTargets(setToks))
            Dim others As List(Of TableRef) = tables.Where(Function(x) x IsNot target).ToList()
            If others.Count > 0 Then
                res.Add(New Tok(TokKind.Word, " FROM " & String.Join(", ", others.Select(Function(x) x.Render()))))
            End If
            Dim whereParts As New List(Of String)
            For Each c As List(Of Tok) In conds
                whereParts.Add("(" & Render(c) & ")")
            Next
            If iWhere >= 0 Then
                Dim w As List(Of Tok) = toks.GetRange(iWhere + 1, toks.Count - iWhere - 1)
                Dim wt As String = Render(w).TrimEnd(";"c).Trim()
                If wt <> "" Then whereParts.Add("(" & wt & ")")
            End If
            If whereParts.Count > 0 Then res.Add(New Tok(TokKind.Word, " WHERE " & String.Join(" AND ", whereParts)))
            Return res
        End Function

        ' "t.col = expr, [t].[col2] = expr" -> "col = expr, col2 = expr" (SQLite takes bare column names only).
        Private Shared Function UnqualifySetTargets(setToks As List(Of Tok)) As List(Of Tok)
            Dim res As New List(Of Tok)
            Dim depth As Integer = 0
            Dim atTarget As Boolean = True
            Dim i As Integer = 0
            While i < setToks.Count
                Dim t As Tok = setToks(i)
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then depth -= 1
                If atTarget AndAlso (t.Kind = TokKind.Word OrElse t.Kind = TokKind.Ident) Then
                    Dim nx As Integer = NextSolid(setToks, i)
                    If nx >= 0 AndAlso setToks(nx).IsOp(".") Then
                        i = nx + 1
                        Continue While
                    End If
                    res.Add(t)
                    atTarget = False
                ElseIf depth = 0 AndAlso t.IsOp(",") Then
                    res.Add(t)
                    atTarget = True
                Else
                    res.Add(t)
                End If
                i += 1
            End While
            Return res
        End Function

        ' ---- Jet functions for SQLite ----

        Private Shared s_registered As Boolean

        Friend Shared Sub RegisterFunctions()
            If s_registered Then Return
            s_registered = True
            For Each t As Type In GetType(JetSql).GetNestedTypes(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
                If t.IsSubclassOf(GetType(SqliteFunction)) Then SqliteFunction.RegisterFunction(t)
            Next
        End Sub

        Private Shared Function IsNull(v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        Private Shared Function S(v As Object) As String
            If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function D(v As Object) As Double
            If TypeOf v Is String Then
                Dim r As Double
                If Double.TryParse(CStr(v), NumberStyles.Float, CultureInfo.InvariantCulture, r) Then Return r
                Return 0
            End If
            Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Truthy(v As Object) As Boolean
            If IsNull(v) Then Return False
            If TypeOf v Is String Then Return D(v) <> 0
            Return Convert.ToDouble(v, CultureInfo.InvariantCulture) <> 0
        End Function

        Private Shared Function AsDate(v As Object) As Date
            If TypeOf v Is Date Then Return CDate(v)
            Dim d0 As Date
            If Date.TryParse(S(v), CultureInfo.InvariantCulture, DateTimeStyles.None, d0) Then Return d0
            Return Date.FromOADate(D(v))
        End Function

        <SqliteFunction(Name:="UCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnUCase : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(S(a(0)).ToUpperInvariant()))
            End Function
        End Class

        <SqliteFunction(Name:="LCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnLCase : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(S(a(0)).ToLowerInvariant()))
            End Function
        End Class

        <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnLen : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(S(a(0)).Length)))
            End Function
        End Class

        <SqliteFunction(Name:="MID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Friend Class FnMid : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If IsNull(a(0)) Then Return DBNull.Value
                Dim txt As String = S(a(0))
                Dim st As Integer = CInt(D(a(1)))
                ' VBA's Mid stops with an error for a start below 1 or a negative length. Here the
                ' start is raised to 1 and a negative length gives an empty string, so Mid('abc',
                ' 0, 2) returns 'ab': st becomes 1 and the length is Min(2, 3) = 2.
                If st < 1 Then st = 1
                If st > txt.Length Then Return ""
                Dim ln As Integer = If(a.Length > 2 AndAlso Not IsNull(a(2)), CInt(D(a(2))), txt.Length)
                Return txt.Substring(st - 1, Math.Max(0, Math.Min(ln, txt.Length - st + 1)))
            End Function
        End Class

        <SqliteFunction(Name:="JETLEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FnLeft : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If IsNull(a(0)) Then Return DBNull.Value
                Dim txt As String = S(a(0))
                ' A negative length gives an empty string here, where VBA's Left raises an error.
                ' JetRight below does the same.
                Return txt.Substring(0, Math.Max(0, Math.Min(CInt(D(a(1))), txt.Length)))
            End Function
        End Class

        <SqliteFunction(Name:="JETRIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FnRight : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If IsNull(a(0)) Then Return DBNull.Value
                Dim txt As String = S(a(0))
                Dim ln As Integer = Math.Max(0, Math.Min(CInt(D(a(1))), txt.Length))
                Return txt.Substring(txt.Length - ln)
            End Function
        End Class

        <SqliteFunction(Name:="IIF", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Friend Class FnIIf : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(Truthy(a(0)), a(1), a(2))
            End Function
        End Class

        <SqliteFunction(Name:="NZ", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Friend Class FnNz : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If Not IsNull(a(0)) Then Return a(0)
                ' With one argument, a Null gives the number 0 here whatever the column type. In
                ' an Access query expression, Nz then gives a zero-length string.
                Return If(a.Length > 1, a(1), CObj(0L))
            End Function
        End Class

        <SqliteFunction(Name:="JETISNULL", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnIsNull : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), -1L, 0L)
            End Function
        End Class

        <SqliteFunction(Name:="INSTR", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Friend Class FnInStr3 : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If IsNull(a(1)) OrElse IsNull(a(2)) Then Return DBNull.Value
                Dim st As Integer = Math.Max(1, CInt(D(a(0))))
                Dim txt As String = S(a(1))
                If st > txt.Length + 1 Then Return 0L
                Return CLng(txt.IndexOf(S(a(2)), st - 1, StringComparison.OrdinalIgnoreCase) + 1)
            End Function
        End Class

        <SqliteFunction(Name:="CSTR", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnCStr : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                ' CStr, CDbl, CSng, CLng and CInt all turn Null into Null here. VBA's conversion
                ' functions stop with an invalid-use-of-Null error instead.
                Return If(IsNull(a(0)), DBNull.Value, CObj(S(a(0))))
            End Function
        End Class

        <SqliteFunction(Name:="STR", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnStr : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If IsNull(a(0)) Then Return DBNull.Value
                Dim v As Double = D(a(0))
                Return If(v >= 0, " ", "") & S(a(0))
            End Function
        End Class

        <SqliteFunction(Name:="CDBL", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnCDbl : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(D(a(0))))
            End Function
        End Class

        <SqliteFunction(Name:="CSNG", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnCSng : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CDbl(CSng(D(a(0))))))
            End Function
        End Class

        <SqliteFunction(Name:="CLNG", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnCLng : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(Math.Round(D(a(0)), MidpointRounding.ToEven))))
            End Function
        End Class

        <SqliteFunction(Name:="CINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnCInt : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                ' There is no range check here. VBA's CInt overflows outside -32768 to 32767, but
                ' this returns any Long, so CInt(40000.4) gives 40000.
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(Math.Round(D(a(0)), MidpointRounding.ToEven))))
            End Function
        End Class

        <SqliteFunction(Name:="INT", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnInt : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                ' The result is always a Long here, where VBA's Int keeps the argument's type.
                ' Int(1E20) returns 1E20 in VBA but overflows the CLng conversion here; Fix below
                ' behaves the same way.
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(Math.Floor(D(a(0))))))
            End Function
        End Class

        <SqliteFunction(Name:="FIX", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnFix : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(Math.Truncate(D(a(0))))))
            End Function
        End Class

        <SqliteFunction(Name:="VAL", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnVal : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If IsNull(a(0)) Then Return 0.0
                ' VBA's Val also skips blanks inside the text and reads &H and &O prefixes. So
                ' Val('1 2') is 12 there but 1 here, and Val('&H10') is 16 there but 0 here.
                Dim m = Text.RegularExpressions.Regex.Match(S(a(0)).Trim(), "^[+-]?(\d+(\.\d*)?|\.\d+)([eE][+-]?\d+)?")
                Return If(m.Success, D(m.Value), 0.0)
            End Function
        End Class

        <SqliteFunction(Name:="SGN", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnSgn : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(Math.Sign(D(a(0))))))
            End Function
        End Class

        <SqliteFunction(Name:="SQR", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnSqr : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                ' A negative argument gives NaN here, where VBA's Sqr raises an invalid-argument
                ' error.
                Return If(IsNull(a(0)), DBNull.Value, CObj(Math.Sqrt(D(a(0)))))
            End Function
        End Class

        <SqliteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
        Friend Class FnNow : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return FormatDate(Date.Now)
            End Function
        End Class

        <SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnYear : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(AsDate(a(0)).Year)))
            End Function
        End Class

        <SqliteFunction(Name:="MONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnMonth : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(AsDate(a(0)).Month)))
            End Function
        End Class

        <SqliteFunction(Name:="DAY", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnDay : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                Return If(IsNull(a(0)), DBNull.Value, CObj(CLng(AsDate(a(0)).Day)))
            End Function
        End Class

        <SqliteFunction(Name:="FORMAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FnFormat : Inherits SqliteFunction
            Public Overrides Function Invoke(a() As Object) As Object
                If IsNull(a(0)) Then Return DBNull.Value
                Dim f As String = S(a(1))
                If TypeOf a(0) Is String AndAlso Not Double.TryParse(CStr(a(0)), NumberStyles.Float, CultureInfo.InvariantCulture, Nothing) Then
                    ' Every mm becomes the month and every nn the minute, so 'hh:mm' shows the
                    ' month here, where VBA reads mm after an hour as minutes. Also, .NET's hh is
                    ' a 12-hour clock, while VBA's hh counts 0 to 23.
                    Return AsDate(a(0)).ToString(f.Replace("mm", "MM").Replace("nn", "mm"), CultureInfo.InvariantCulture)
                End If
                Return D(a(0)).ToString(f, CultureInfo.InvariantCulture)
            End Function
        End Class

    End Class

End Namespace
