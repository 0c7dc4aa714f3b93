' Stand-in for the ADO library (ADODB): turns the Jet SQL that the add-in sends through ADODB into SQLite SQL.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace ADODB

    ''' <summary>
    ''' Jet SQL to SQLite, for what the add-in's ADODB callers send: "&amp;" joins strings ("||"),
    ''' "DELETE * FROM" is "DELETE FROM", and parameter markers ("?" or "@name") are taken in order of
    ''' appearance, as Jet binds them, and become @p0, @p1, ... "SELECT ... INTO t [IN 'file'] FROM ..." is
    ''' matched by <see cref="MatchSelectInto"/> and run by the connection. Text inside quotes is left alone.
    ''' </summary>
    Friend Module JetSql

        Friend Function Translate(ByVal sSql As String, ByRef nMarkers As Integer) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            nMarkers = 0
            While i < sSql.Length
                Dim ch = sSql(i)
                If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                    ' A literal or a bracketed name runs to its closing mark; a doubled quote stays inside.
                    Dim cEnd = If(ch = "["c, "]"c, ch)
                    Dim j = i + 1
                    While j < sSql.Length
                        If sSql(j) = cEnd Then
                            If cEnd <> "]"c AndAlso j + 1 < sSql.Length AndAlso sSql(j + 1) = cEnd Then
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        j += 1
                    End While
                    j = Math.Min(j, sSql.Length - 1)
                    sb.Append(sSql, i, j - i + 1)
                    i = j + 1
                ElseIf ch = "&"c Then
                    sb.Append("||")
                    i += 1
                ElseIf ch = "?"c Then
                    sb.Append("@p").Append(nMarkers)
                    nMarkers += 1
                    i += 1
                ElseIf ch = "@"c AndAlso i + 1 < sSql.Length AndAlso (Char.IsLetter(sSql(i + 1)) OrElse sSql(i + 1) = "_"c) Then
                    Dim j = i + 1
                    While j < sSql.Length AndAlso (Char.IsLetterOrDigit(sSql(j)) OrElse sSql(j) = "_"c)
                        j += 1
                    End While
                    sb.Append("@p").Append(nMarkers)
                    nMarkers += 1
                    i = j
                Else
                    sb.Append(ch)
                    i += 1
                End If
            End While
            Return Regex.Replace(sb.ToString(), "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
        End Function

        Private ReadOnly reSelectInto As New Regex(
            "^\s*SELECT\s+(?<cols>.+?)\s+INTO\s+(?<t>\[[^\]]+\]|[^\s\[]+)(\s+IN\s+'(?<file>[^']*)')?\s+FROM\s+(?<rest>.+?)\s*;?\s*$",
            RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>Nothing unless the statement is a SELECT ... INTO.</summary>
        Friend Function MatchSelectInto(ByVal sSql As String) As Match
            Dim m = reSelectInto.Match(sSql)
            If m.Success Then Return m
            Return Nothing
        End Function

        Friend Function Unbracket(ByVal sName As String) As String
            sName = sName.Trim()
            If sName.StartsWith("[") AndAlso sName.EndsWith("]") Then Return sName.Substring(1, sName.Length - 2)
            Return sName
        End Function

        Friend Function Quote(ByVal sName As String) As String
            Return """" & sName.Replace("""", """""") & """"
        End Function

        ''' <summary>A Windows path as the add-in builds it, for this machine.</summary>
        Friend Function LocalPath(ByVal sPath As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then sPath = sPath.Replace("\"c, "/"c)
            ' Windows names files without regard to case (Geo.mdb is geo.mdb).
            Dim sDir As String = IO.Path.GetDirectoryName(sPath)
            If Not IO.File.Exists(sPath) AndAlso sDir <> "" AndAlso IO.Directory.Exists(sDir) Then
                sPath = If(IO.Directory.GetFiles(sDir).FirstOrDefault(Function(x) String.Equals(IO.Path.GetFileName(x), IO.Path.GetFileName(sPath), StringComparison.OrdinalIgnoreCase)), sPath)
            End If
            Return sPath
        End Function

    End Module

End Namespace
