' Stand-in for the host's geodatabase storage: a personal geodatabase (.mdb path) or a file geodatabase (.gdb folder)
' is one SQLite database (Mono.Data.Sqlite over Debian's libsqlite3). Each SQLite file is opened once per process
' and shared by every workspace object that names it, so transactions and cursors see one connection.
' Table and column layout: see Fields.vb. Paths: "\" and "/" both separate folders, and each folder or file name is
' matched without regard to case when the exact name does not exist (the add-in writes geo.mdb, Geo.mdb and GEO.mdb).
Imports System.Globalization
Imports System.IO
Imports Mono.Data.Sqlite

Namespace ESRI.ArcGIS.Geodatabase

    Friend NotInheritable Class GdbPath

        ''' <summary>The file geodatabase's one SQLite file, inside the .gdb folder.</summary>
        Friend Const FileGdbDatabaseName As String = "gdb.sqlite"

        ''' <summary>Turns "\" into "/" and finds each existing part of the path without regard to case.</summary>
        Friend Shared Function Resolve(p As String) As String
            If String.IsNullOrEmpty(p) Then Return p
            Dim s As String = p.Replace("\"c, "/"c)
            If File.Exists(s) OrElse Directory.Exists(s) Then Return s
            Dim parts() As String = s.Split("/"c)
            Dim cur As String = If(s.StartsWith("/"), "/", "")
            For i As Integer = 0 To parts.Length - 1
                Dim part As String = parts(i)
                If part = "" Then Continue For
                Dim baseDir As String = If(cur = "", ".", cur)
                Dim found As String = Nothing
                If Directory.Exists(baseDir) Then
                    Dim exact As String = Path.Combine(baseDir, part)
                    If File.Exists(exact) OrElse Directory.Exists(exact) Then
                        found = part
                    Else
                        For Each e As String In Directory.EnumerateFileSystemEntries(baseDir)
                            Dim nm As String = Path.GetFileName(e)
                            If String.Equals(nm, part, StringComparison.OrdinalIgnoreCase) Then
                                found = nm
                                Exit For
                            End If
                        Next
                    End If
                End If
                If found Is Nothing Then
                    ' The rest does not exist: keep it as written.
                    Return If(cur = "", "", If(cur.EndsWith("/"), cur, cur & "/")) & String.Join("/", parts, i, parts.Length - i)
                End If
                cur = If(cur = "", found, If(cur.EndsWith("/"), cur & found, cur & "/" & found))
            Next
            Return cur
        End Function

        ''' <summary>Splits "...\geo.mdb\GEO\Parcelas" into the geodatabase path and the class path inside it.</summary>
        Friend Shared Function SplitDatasetPath(p As String, ByRef gdb As String, ByRef inner As String) As Boolean
            Dim s As String = p.Replace("\"c, "/"c)
            Dim parts() As String = s.Split("/"c)
            For i As Integer = parts.Length - 1 To 0 Step -1
                Dim low As String = parts(i).ToLowerInvariant()
                If low.EndsWith(".mdb") OrElse low.EndsWith(".gdb") OrElse low.EndsWith(".accdb") OrElse low.EndsWith(".sqlite") Then
                    gdb = String.Join("/", parts, 0, i + 1)
                    inner = If(i + 1 < parts.Length, String.Join("/", parts, i + 1, parts.Length - i - 1), "")
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>The SQLite file of a geodatabase path: the .mdb file itself, or the fixed file inside a .gdb folder.</summary>
        Friend Shared Function DatabaseFile(gdbPath As String) As String
            Dim r As String = Resolve(gdbPath)
            If Directory.Exists(r) Then Return Resolve(Path.Combine(r, FileGdbDatabaseName))
            Return r
        End Function
    End Class

    ''' <summary>One open SQLite geodatabase file.</summary>
    Friend NotInheritable Class GdbStore

        Private Shared ReadOnly s_open As New Dictionary(Of String, GdbStore)(StringComparer.Ordinal)

        Friend ReadOnly FilePath As String
        Friend ReadOnly Conn As SqliteConnection
        Friend InTransaction As Boolean
        Private ReadOnly m_fields As New Dictionary(Of String, Fields)(StringComparer.OrdinalIgnoreCase)
        Private m_schemaVersion As Long = -1
        Private m_identity As String

        Private Sub New(file As String)
            FilePath = file
            JetSql.RegisterFunctions()
            Conn = New SqliteConnection("Data Source=" & file & ";Version=3;")
            Conn.Open()
            Execute("PRAGMA busy_timeout = 10000")
            ' No disk flush at each commit: the add-in writes feature by feature outside transactions, and a flush per
            ' row makes a thousand rows take many seconds. Data written is still in the file for every other reader.
            Execute("PRAGMA synchronous = OFF")
        End Sub

        Friend Shared Function Open(dbFile As String) As GdbStore
            Dim full As String = If(dbFile = ":memory:", Nothing, Path.GetFullPath(dbFile))
            If full Is Nothing Then Return New GdbStore(":memory:")
            SyncLock s_open
                Dim st As GdbStore = Nothing
                ' A file deleted or replaced since it was opened (a test or a copy writing a new geo.mdb at the same
                ' path) gets a new connection; the old one would still read the old file.
                If s_open.TryGetValue(full, st) AndAlso Not st.InTransaction AndAlso
                   (Not File.Exists(full) OrElse FileIdentity(full) <> st.m_identity) Then
                    s_open.Remove(full)
                    st = Nothing
                End If
                If st Is Nothing Then
                    If Not File.Exists(full) Then Throw New Runtime.InteropServices.COMException("Geodatabase not found: " & dbFile, &H80040228)
                    st = New GdbStore(full)
                    st.m_identity = FileIdentity(full)
                    s_open(full) = st
                End If
                Return st
            End SyncLock
        End Function

        ' The device and inode of a file ("" when they cannot be read).
        Private Shared Function FileIdentity(p As String) As String
            Try
                Dim info As New Mono.Unix.UnixFileInfo(p)
                Return info.Device & ":" & info.Inode
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>A fresh in-memory database (raster attribute tables, spreadsheet sheets).</summary>
        Friend Shared Function OpenMemory() As GdbStore
            Return New GdbStore(":memory:")
        End Function

        Private Function NewCommand(sql As String, args() As Object) As SqliteCommand
            Dim cmd As SqliteCommand = Conn.CreateCommand()
            cmd.CommandText = sql
            For i As Integer = 0 To If(args Is Nothing, 0, args.Length) - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Friend Function Execute(sql As String, ParamArray args() As Object) As Integer
            Try
                Using cmd As SqliteCommand = NewCommand(sql, args)
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw SqlError(ex, sql)
            End Try
        End Function

        Friend Function Scalar(sql As String, ParamArray args() As Object) As Object
            Try
                Using cmd As SqliteCommand = NewCommand(sql, args)
                    Return cmd.ExecuteScalar()
                End Using
            Catch ex As SqliteException
                Throw SqlError(ex, sql)
            End Try
        End Function

        ' A SQLite error as the host reports a failed statement: a COM error naming the statement.
        Private Shared Function SqlError(ex As SqliteException, sql As String) As Exception
            Return New Runtime.InteropServices.COMException("An invalid SQL statement was used. " & ex.Message.Replace(vbLf, " ") & " [" & sql & "]", ex)
        End Function

        ''' <summary>Runs a query and returns every row, each value as SQLite stored it (Int64, Double, String, Byte(), DBNull).</summary>
        Friend Function Query(sql As String, ParamArray args() As Object) As List(Of Object())
            Dim rows As New List(Of Object())
            Try
                Using cmd As SqliteCommand = NewCommand(sql, args)
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        While r.Read()
                            Dim vals(r.FieldCount - 1) As Object
                            For i As Integer = 0 To r.FieldCount - 1
                                vals(i) = RawValue(r, i)
                            Next
                            rows.Add(vals)
                        End While
                    End Using
                End Using
            Catch ex As SqliteException
                Throw SqlError(ex, sql)
            End Try
            Return rows
        End Function

        ''' <summary>A column read as stored: wrapped so that the driver does not convert it by its declared type
        ''' (a SHAPE column declared POINT would otherwise come back as a number).</summary>
        Friend Shared Function RawColumn(name As String) As String
            Return "coalesce(" & JetSql.QuoteIdent(name) & ", NULL)"
        End Function

        Friend Shared Function RawColumns(flds As IFields) As String
            Dim cols As New List(Of String)
            For i As Integer = 0 To flds.FieldCount - 1
                cols.Add(RawColumn(flds.Field(i).Name))
            Next
            Return If(cols.Count = 0, "*", String.Join(", ", cols))
        End Function

        Private Shared Function RawValue(r As SqliteDataReader, i As Integer) As Object
            If r.IsDBNull(i) Then Return DBNull.Value
            Try
                Dim v As Object = r.GetValue(i)
                If TypeOf v Is Date Then Return JetSql.FormatDate(CDate(v))
                Return v
            Catch ex As FormatException
                Return r.GetString(i)
            Catch ex As InvalidCastException
                Return r.GetString(i)
            End Try
        End Function

        Friend Function TableNames() As List(Of String)
            Dim res As New List(Of String)
            For Each row As Object() In Query("SELECT name FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%' ORDER BY name")
                res.Add(CStr(row(0)))
            Next
            Return res
        End Function

        ''' <summary>The stored table that a class name names: dataset prefixes ("GEO\Parcelas") are dropped and case is
        ''' ignored. Nothing when there is none.</summary>
        Friend Function ResolveTable(name As String) As String
            If name Is Nothing Then Return Nothing
            Dim n As String = name.Replace("\"c, "/"c).Trim()
            If n.Contains("/") Then n = n.Substring(n.LastIndexOf("/"c) + 1)
            ' A sheet name of a spreadsheet may carry a trailing "$".
            For Each t As String In TableNames()
                If String.Equals(t, n, StringComparison.OrdinalIgnoreCase) Then Return t
            Next
            If n.EndsWith("$") Then Return ResolveTable(n.TrimEnd("$"c))
            Return Nothing
        End Function

        Friend Function GetFields(table As String) As Fields
            ' A schema change made anywhere (ExecuteSQL, another connection) drops the cached field lists.
            Dim ver As Long = Convert.ToInt64(Scalar("PRAGMA schema_version"))
            If ver <> m_schemaVersion Then
                m_fields.Clear()
                m_schemaVersion = ver
            End If
            Dim f As Fields = Nothing
            If m_fields.TryGetValue(table, f) Then Return f
            f = New Fields
            For Each row As Object() In Query("PRAGMA table_info(" & JetSql.QuoteIdent(table) & ")")
                ' cid, name, type, notnull, dflt_value, pk
                f.List.Add(Field.FromColumn(CStr(row(1)), If(TypeOf row(2) Is DBNull, "", CStr(row(2))), Convert.ToInt64(row(3)) <> 0))
            Next
            m_fields(table) = f
            Return f
        End Function

        ''' <summary>The EPSG code of the spatial reference the geodatabase records for a class (its row in GDB_GeomColumns),
        ''' 0 when it records none.</summary>
        Friend Function SpatialReferenceCode(table As String) As Integer
            If ResolveTable(GeomColumnsTable) Is Nothing Then Return 0
            Dim v As Object = Scalar("SELECT SRID FROM " & GeomColumnsTable & " WHERE TableName = @p0", table)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0
            Return CInt(Convert.ToInt64(v))
        End Function

        ''' <summary>Records the spatial reference of a class (where the geodatabase keeps them).</summary>
        Friend Sub SetSpatialReferenceCode(table As String, code As Integer)
            If ResolveTable(GeomColumnsTable) Is Nothing OrElse code = 0 Then Return
            Execute("DELETE FROM " & GeomColumnsTable & " WHERE TableName = @p0", table)
            Execute("INSERT INTO " & GeomColumnsTable & " (TableName, FieldName, SRID) VALUES (@p0, 'SHAPE', @p1)", table, code)
        End Sub

        ''' <summary>The geodatabase's own table of its classes' shape columns and their spatial references.</summary>
        Friend Const GeomColumnsTable As String = "GDB_GeomColumns"

        Friend Sub ForgetFields(table As String)
            m_fields.Remove(table)
        End Sub

        ' ---- value conversions between the host's types and SQLite storage ----

        ''' <summary>A stored value as the host hands it out for a field of the given type.</summary>
        Friend Shared Function FromDb(raw As Object, fld As IField) As Object
            If raw Is Nothing OrElse TypeOf raw Is DBNull Then Return DBNull.Value
            Try
                Select Case fld.Type
                    Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger
                        Return Convert.ToInt32(NumberOf(raw), CultureInfo.InvariantCulture)
                    Case esriFieldType.esriFieldTypeSmallInteger
                        Return Convert.ToInt16(NumberOf(raw), CultureInfo.InvariantCulture)
                    Case esriFieldType.esriFieldTypeSingle
                        Return Convert.ToSingle(NumberOf(raw), CultureInfo.InvariantCulture)
                    Case esriFieldType.esriFieldTypeDouble
                        Return Convert.ToDouble(NumberOf(raw), CultureInfo.InvariantCulture)
                    Case esriFieldType.esriFieldTypeDate
                        If TypeOf raw Is String Then
                            Dim d As Date
                            If Date.TryParse(CStr(raw), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
                            Return raw
                        End If
                        Return Date.FromOADate(Convert.ToDouble(raw, CultureInfo.InvariantCulture))
                    Case esriFieldType.esriFieldTypeGeometry
                        If TypeOf raw Is Byte() Then raw = Text.Encoding.UTF8.GetString(CType(raw, Byte()))
                        Return ShapeText.FromWkt(CStr(raw))
                    Case esriFieldType.esriFieldTypeString
                        If TypeOf raw Is Double Then Return CDbl(raw).ToString("R", CultureInfo.InvariantCulture)
                        Return Convert.ToString(raw, CultureInfo.InvariantCulture)
                    Case Else
                        Return raw
                End Select
            Catch ex As OverflowException
                Return raw
            Catch ex As FormatException
                Return raw
            End Try
        End Function

        Private Shared Function NumberOf(raw As Object) As Object
            If TypeOf raw Is String Then
                Dim d As Double
                If Double.TryParse(CStr(raw), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            End If
            Return raw
        End Function

        ''' <summary>A value set on a field, as it is stored in SQLite.</summary>
        Friend Shared Function ToDb(v As Object, fld As IField) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            Select Case fld.Type
                Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger
                    If TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Return DBNull.Value
                    Return CLng(v)
                Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                    If TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Return DBNull.Value
                    Return CDbl(v)
                Case esriFieldType.esriFieldTypeDate
                    If TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Return DBNull.Value
                    Return JetSql.FormatDate(CDate(v))
                Case esriFieldType.esriFieldTypeGeometry
                    If TypeOf v Is String Then Return v
                    Return ShapeText.ToWkt(CType(v, ESRI.ArcGIS.Geometry.IGeometry))
                Case esriFieldType.esriFieldTypeBlob
                    Return v
                Case Else
                    If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
                    If TypeOf v Is Date Then Return JetSql.FormatDate(CDate(v))
                    Dim s As String = CStr(v)
                    If TypeOf fld Is Field AndAlso CType(fld, Field).EnforcesLength AndAlso s.Length > fld.Length Then
                        Throw New Runtime.InteropServices.COMException("The value is longer than the field " & fld.Name & " allows.", &H80041044)
                    End If
                    Return s
            End Select
        End Function

    End Class

End Namespace
