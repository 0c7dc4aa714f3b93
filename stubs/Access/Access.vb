' Stand-in for Access automation (Microsoft.Office.Interop.Access): the members cReporting calls to export the reports of
' the report database to PDF.
'
' The report database is a SQLite file (a ".mdb" path names a SQLite file on this machine). A report is written as a
' plain PDF listing the rows of its record source:
'   - the record source of report R is the table or view named R in the report database (the template
'     Datos/DefSimul/Reports.sql makes one view per report, e.g. "QInf_Datos_Arcos");
'   - when the database has a table ReportSources (ReportName TEXT, RecordSource TEXT) with a row for R, the table or
'     view named by its RecordSource is used instead.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Microsoft.Office.Interop.Access

    Public Enum AcOutputObjectType
        acOutputReport = 3
    End Enum

    Public Enum AcQuitOption
        acQuitSaveAll = 1
    End Enum

    ''' <summary>The application object of Access automation, as the add-in uses it.</summary>
    Public Interface Application
        ReadOnly Property DoCmd As DoCmd
        Sub OpenCurrentDatabase(filepath As String, Optional Exclusive As Boolean = False, Optional bstrPassword As String = "")
        Sub CloseCurrentDatabase()
        Sub Quit(Optional [Option] As AcQuitOption = AcQuitOption.acQuitSaveAll)
    End Interface

    Public Class ApplicationClass
        Implements Application

        Private ReadOnly _doCmd As DoCmd
        Friend Connection As SqliteConnection
        ''' <summary>The instances not quit yet: like an Access process, each runs (with its database open) until Quit,
        ''' whether or not the caller still holds it.</summary>
        Private Shared ReadOnly Running As New List(Of ApplicationClass)

        Public Sub New()
            _doCmd = New DoCmd(Me)
            SyncLock Running
                Running.Add(Me)
            End SyncLock
        End Sub

        Public ReadOnly Property DoCmd As DoCmd Implements Application.DoCmd
            Get
                Return _doCmd
            End Get
        End Property

        ''' <summary>Opens the report database (a SQLite file); a missing file is an error, as in Access.</summary>
        Public Sub OpenCurrentDatabase(filepath As String, Optional Exclusive As Boolean = False, Optional bstrPassword As String = "") Implements Application.OpenCurrentDatabase
            Dim path As String = LocalPath(filepath)
            If Not File.Exists(path) Then Throw New FileNotFoundException("Cannot open the database '" & filepath & "'.", path)
            CloseCurrentDatabase()
            Connection = New SqliteConnection("Data Source=" & path & ";Version=3;FailIfMissing=True")
            Connection.Open()
        End Sub

        Public Sub CloseCurrentDatabase() Implements Application.CloseCurrentDatabase
            If Connection IsNot Nothing Then
                Connection.Close()
                Connection.Dispose()
                Connection = Nothing
            End If
        End Sub

        Public Sub Quit(Optional [Option] As AcQuitOption = AcQuitOption.acQuitSaveAll) Implements Application.Quit
            CloseCurrentDatabase()
            SyncLock Running
                Running.Remove(Me)
            End SyncLock
        End Sub

        ''' <summary>Paths written with backslashes name the same file here.</summary>
        Friend Shared Function LocalPath(p As String) As String
            If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
            Return p
        End Function
    End Class

    Public Class DoCmd
        Private ReadOnly _app As ApplicationClass

        Friend Sub New(app As ApplicationClass)
            _app = app
        End Sub

        ''' <summary>Whether confirmation messages are shown; this stand-in shows none either way.</summary>
        Public Property Warnings As Boolean = True

        Public Sub SetWarnings(WarningsOn As Object)
            Warnings = CBool(WarningsOn)
        End Sub

        ''' <summary>Writes the report ObjectName to OutputFile as a PDF listing the rows of its record source.</summary>
        Public Sub OutputTo(ObjectType As AcOutputObjectType, Optional ObjectName As Object = Nothing,
                            Optional OutputFormat As Object = Nothing, Optional OutputFile As Object = Nothing)
            If _app.Connection Is Nothing Then Throw New InvalidOperationException("There is no current database.")
            Dim report As String = CStr(ObjectName)
            Dim source As String = RecordSource(report)
            Dim columns As New List(Of String)
            Dim rows As New List(Of String())
            Using cmd As New SqliteCommand("SELECT * FROM """ & source.Replace("""", """""") & """", _app.Connection)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To rd.FieldCount - 1
                        columns.Add(rd.GetName(i))
                    Next
                    While rd.Read()
                        Dim cells(rd.FieldCount - 1) As String
                        For i As Integer = 0 To rd.FieldCount - 1
                            cells(i) = CellText(rd.GetValue(i))
                        Next
                        rows.Add(cells)
                    End While
                End Using
            End Using
            PlainPdf.Write(ApplicationClass.LocalPath(CStr(OutputFile)), report, columns, rows)
        End Sub

        ''' <summary>The table or view the report lists: from ReportSources when it names one, else the report's own name.</summary>
        Private Function RecordSource(report As String) As String
            Using cmd As New SqliteCommand("SELECT count(*) FROM sqlite_master WHERE type = 'table' AND name = 'ReportSources'", _app.Connection)
                If CLng(cmd.ExecuteScalar()) = 0 Then Return report
            End Using
            Using cmd As New SqliteCommand("SELECT RecordSource FROM ReportSources WHERE ReportName = @name", _app.Connection)
                cmd.Parameters.AddWithValue("@name", report)
                Dim v As Object = cmd.ExecuteScalar()
                If v Is Nothing OrElse IsDBNull(v) OrElse CStr(v) = "" Then Return report
                Return CStr(v)
            End Using
        End Function

        Private Shared Function CellText(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                Return Convert.ToDouble(v).ToString("0.###", Globalization.CultureInfo.InvariantCulture)
            End If
            If TypeOf v Is Byte() Then Return "(" & CType(v, Byte()).Length & " bytes)"
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace

' Imported by the add-in (cPerfilesL.Enums.vb); nothing of it is used.
Namespace Microsoft.Office.Interop.Access.Dao
End Namespace
