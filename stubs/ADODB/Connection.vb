' Stand-in for the ADO library (ADODB.Connection): a Jet connection string names a .mdb path, which is a SQLite file.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Class Connection
        Private m_oDb As SqliteConnection
        Private m_oTrans As SqliteTransaction

        ''' <summary>A provider name; may carry more of the connection string after a ";" (as in
        ''' "Microsoft.Jet.OLEDB.4.0;data Source = C:\x.mdb").</summary>
        Public Property Provider As String = ""
        Public Property ConnectionString As String = ""

        ''' <summary>
        ''' Jet (or ACE) providers open the SQLite file named by "Data Source"; a missing file is an error, as
        ''' it is for Jet. A SQL Server provider names a server that is not on this machine, so it fails as a
        ''' connection to an absent server does.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            If m_oDb IsNot Nothing Then Throw New COMException("Operation is not allowed when the object is open.", &H800A0E79)
            Dim sProvider As String = ""
            Dim sSource As String = ""
            For Each sPart In (Me.Provider & ";" & Me.ConnectionString).Split(";"c)
                Dim iEq = sPart.IndexOf("="c)
                If iEq < 0 Then
                    If sProvider = "" AndAlso sPart.Trim() <> "" Then sProvider = sPart.Trim()
                    Continue For
                End If
                Dim sKey = sPart.Substring(0, iEq).Trim().ToUpperInvariant()
                Dim sValue = sPart.Substring(iEq + 1).Trim().Trim(""""c, "'"c)
                Select Case sKey
                    Case "PROVIDER" : sProvider = sValue
                    Case "DATA SOURCE", "DBQ" : sSource = sValue
                End Select
            Next
            Dim sUp = sProvider.ToUpperInvariant()
            If sUp.StartsWith("SQLOLEDB") OrElse sUp.StartsWith("SQLNCLI") OrElse sUp.StartsWith("MSOLEDBSQL") Then
                Throw New COMException("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied: server '" & sSource & "' is not on this machine.", &H80004005)
            End If
            ' Any provider other than Jet, ACE or the SQL Server ones fails here, whereas ADO
            ' would load any provider that is installed.
            If Not (sUp.StartsWith("MICROSOFT.JET.OLEDB") OrElse sUp.StartsWith("MICROSOFT.ACE.OLEDB")) Then
                Throw New COMException("Provider cannot be found. It may not be properly installed.", &H800A0E7A)
            End If
            Dim sPath = JetSql.LocalPath(sSource)
            If sPath = "" OrElse Not File.Exists(sPath) Then
                Throw New COMException("Could not find file '" & sSource & "'.", &H80004005)
            End If
            Dim csb As New SqliteConnectionStringBuilder
            csb.DataSource = sPath
            m_oDb = New SqliteConnection(csb.ToString())
            m_oDb.Open()
        End Sub

        Public Sub Close()
            CheckOpen()
            If m_oTrans IsNot Nothing Then
                m_oTrans.Rollback()
                m_oTrans = Nothing
            End If
            m_oDb.Close()
            m_oDb.Dispose()
            m_oDb = Nothing
        End Sub

        ''' <summary>
        ''' Options is ignored in this stub, so the text always runs as a Jet statement, unlike ADO,
        ''' where Options can say the text is a table name or a stored procedure.
        ''' </summary>
        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            Dim n As Integer
            Execute = Run(CommandText, Nothing, n)
            RecordsAffected = n
        End Function

        Public Function BeginTrans() As Integer
            CheckOpen()
            If m_oTrans IsNot Nothing Then Throw New COMException("Only one transaction can be open on this connection.", &H80004005)
            m_oTrans = m_oDb.BeginTransaction()
            Return 1
        End Function

        Public Sub CommitTrans()
            CheckOpen()
            If m_oTrans Is Nothing Then Throw New COMException("No transaction is active.", &H800A0CAE)
            m_oTrans.Commit()
            m_oTrans = Nothing
        End Sub

        Public Sub RollbackTrans()
            CheckOpen()
            If m_oTrans Is Nothing Then Throw New COMException("No transaction is active.", &H800A0CAE)
            m_oTrans.Rollback()
            m_oTrans = Nothing
        End Sub

        Private Sub CheckOpen()
            If m_oDb Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
        End Sub

        ''' <summary>Runs one Jet statement with its parameters bound in order.</summary>
        Friend Function Run(ByVal sSql As String, ByVal lParams As Parameters, ByRef nAffected As Integer) As Recordset
            CheckOpen()
            Try
                Return RunSql(sSql, lParams, nAffected)
            Catch ex As SqliteException
                ' Database errors reach the caller as the library's errors do.
                Throw New COMException(ex.Message & " [" & sSql & "]", &H80004005)
            End Try
        End Function

        Private Function RunSql(ByVal sSql As String, ByVal lParams As Parameters, ByRef nAffected As Integer) As Recordset
            Dim mInto = JetSql.MatchSelectInto(sSql)
            If mInto IsNot Nothing Then
                nAffected = SelectInto(mInto)
                Return New Recordset()
            End If
            Dim nMarkers As Integer
            Using cmd = m_oDb.CreateCommand()
                cmd.CommandText = JetSql.Translate(sSql, nMarkers)
                cmd.Transaction = m_oTrans
                If lParams IsNot Nothing Then
                    For i As Integer = 0 To lParams.Count - 1
                        If lParams(i).Direction = ParameterDirectionEnum.adParamInput Then
                            cmd.Parameters.Add(New SqliteParameter("@p" & cmd.Parameters.Count, lParams(i).DbValue()))
                        End If
                    Next
                End If
                If cmd.Parameters.Count < nMarkers Then
                    Throw New COMException("No value given for one or more required parameters.", &H80040E10)
                End If
                Using reader = cmd.ExecuteReader()
                    If reader.FieldCount > 0 Then
                        nAffected = -1
                        Return New Recordset(reader)
                    End If
                    nAffected = reader.RecordsAffected
                    Return New Recordset()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' SELECT cols INTO t [IN 'file'] FROM rest: makes table t (in the other file when IN names one) and
        ''' copies the rows. When the whole of one table is copied, the new table gets that table's own
        ''' definition (so OBJECTID stays the key).
        ''' </summary>
        Private Function SelectInto(ByVal m As Text.RegularExpressions.Match) As Integer
            Dim sTarget = JetSql.Quote(JetSql.Unbracket(m.Groups("t").Value))
            Dim sFile = m.Groups("file").Value
            Dim bAttached As Boolean = False
            If m.Groups("file").Success Then
                Dim sPath = JetSql.LocalPath(sFile)
                If Not File.Exists(sPath) Then Throw New COMException("Could not find file '" & sFile & "'.", &H80004005)
                Exec("ATTACH DATABASE @f AS jet_in", sPath)
                bAttached = True
                sTarget = "jet_in." & sTarget
            End If
            Try
                Dim nMarkers As Integer
                Dim sRest = JetSql.Translate(m.Groups("rest").Value, nMarkers)
                Dim sCreate As String = Nothing
                If m.Groups("cols").Value.Trim() = "*" AndAlso Text.RegularExpressions.Regex.IsMatch(sRest, "^\s*(\[[^\]]+\]|\w+)\s*$") Then
                    Using cmd = m_oDb.CreateCommand()
                        cmd.CommandText = "SELECT sql FROM main.sqlite_master WHERE type='table' AND name=@n COLLATE NOCASE"
                        cmd.Parameters.Add(New SqliteParameter("@n", JetSql.Unbracket(sRest)))
                        sCreate = TryCast(cmd.ExecuteScalar(), String)
                    End Using
                End If
                If sCreate IsNot Nothing Then
                    sCreate = Text.RegularExpressions.Regex.Replace(sCreate, "^\s*CREATE\s+TABLE\s+(""[^""]*""|\[[^\]]*\]|`[^`]*`|[^\s(]+)",
                                                                    "CREATE TABLE " & sTarget.Replace("$", "$$"), Text.RegularExpressions.RegexOptions.IgnoreCase)
                    Exec(sCreate, Nothing)
                    Return Exec("INSERT INTO " & sTarget & " SELECT * FROM main." & JetSql.Quote(JetSql.Unbracket(sRest)), Nothing)
                End If
                Return Exec("CREATE TABLE " & sTarget & " AS SELECT " & m.Groups("cols").Value & " FROM " & sRest, Nothing)
            Finally
                If bAttached Then Exec("DETACH DATABASE jet_in", Nothing)
            End Try
        End Function

        Private Function Exec(ByVal sSql As String, ByVal oFile As Object) As Integer
            Using cmd = m_oDb.CreateCommand()
                cmd.CommandText = sSql
                cmd.Transaction = m_oTrans
                If oFile IsNot Nothing Then cmd.Parameters.Add(New SqliteParameter("@f", oFile))
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace
