' Stand-in for the host library's catalog listing (part of ESRI.ArcGIS.Catalog): the names of the tables and feature
' classes of a geodatabase, which is a SQLite file (.mdb) or a folder (.gdb) holding one SQLite file.
Imports System.Collections.Generic
Imports System.IO
Imports Mono.Data.Sqlite

Namespace ESRI.ArcGIS.Catalog

    Public NotInheritable Class GeodatabaseTables

        Private Sub New()
        End Sub

        ''' <summary>The SQLite file of a geodatabase path, or Nothing when it is none.</summary>
        Public Shared Function SqliteFile(ByVal geodatabase As String) As String
            If String.IsNullOrEmpty(geodatabase) Then Return Nothing
            If File.Exists(geodatabase) Then Return If(IsSqlite(geodatabase), geodatabase, Nothing)
            If Directory.Exists(geodatabase) Then
                For Each f As String In Directory.GetFiles(geodatabase)
                    If IsSqlite(f) Then Return f
                Next
            End If
            Return Nothing
        End Function

        Private Shared Function IsSqlite(ByVal file As String) As Boolean
            Try
                Dim head(15) As Byte
                Using s As FileStream = System.IO.File.OpenRead(file)
                    If s.Read(head, 0, 16) < 16 Then Return False
                End Using
                Return System.Text.Encoding.ASCII.GetString(head, 0, 15) = "SQLite format 3"
            Catch
                Return False
            End Try
        End Function

        ''' <summary>The user tables of the geodatabase (not its own GDB_ tables), in name order; empty when the path is not one.</summary>
        Public Shared Function Names(ByVal geodatabase As String) As List(Of String)
            Return Query(geodatabase, Function(c, n) True)
        End Function

        ''' <summary>The tables that have a SHAPE column (feature classes).</summary>
        Public Shared Function FeatureClassNames(ByVal geodatabase As String) As List(Of String)
            Return Query(geodatabase, Function(c, n) HasShape(c, n))
        End Function

        ''' <summary>The tables without a SHAPE column.</summary>
        Public Shared Function TableNames(ByVal geodatabase As String) As List(Of String)
            Return Query(geodatabase, Function(c, n) Not HasShape(c, n))
        End Function

        Private Shared Function Query(ByVal geodatabase As String, ByVal keep As Func(Of SqliteConnection, String, Boolean)) As List(Of String)
            Dim result As New List(Of String)
            Dim db As String = SqliteFile(geodatabase)
            If db Is Nothing Then Return result
            Using c As New SqliteConnection("Data Source=" & db & ";Read Only=True")
                c.Open()
                Dim all As New List(Of String)
                Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\' AND name NOT LIKE 'GDB\_%' ESCAPE '\' ORDER BY name", c)
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        While r.Read()
                            all.Add(r.GetString(0))
                        End While
                    End Using
                End Using
                For Each n As String In all
                    If keep(c, n) Then result.Add(n)
                Next
            End Using
            Return result
        End Function

        Private Shared Function HasShape(ByVal c As SqliteConnection, ByVal table As String) As Boolean
            Using cmd As New SqliteCommand("PRAGMA table_info(""" & table.Replace("""", """""") & """)", c)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        If String.Equals(Convert.ToString(r("name")), "SHAPE", StringComparison.OrdinalIgnoreCase) Then Return True
                    End While
                End Using
            End Using
            Return False
        End Function
    End Class

End Namespace
