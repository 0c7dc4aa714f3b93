Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit

Public Class SchemaTests

    ''' <summary>Each shipped schema makes a SQLite file whose every table is keyed by OBJECTID.</summary>
    <Theory>
    <InlineData("Datos/DefSimul/geo.sql", "TAB_Ramals")>
    <InlineData("Datos/SDO/SDO.sql", "Ventosas_SDO")>
    Public Sub Schema_makes_tables_keyed_by_OBJECTID(sFile As String, sTable As String)
        ' Schema files are found under the test binary's base directory.
        Dim sSql = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sFile))
        Using c As New SqliteConnection("Data Source=:memory:")
            c.Open()
            Using cmd = c.CreateCommand()
                ' The whole schema script runs as one command.
                cmd.CommandText = sSql
                cmd.ExecuteNonQuery()
                cmd.CommandText = "SELECT count(*) FROM sqlite_master m WHERE type='table' AND NOT EXISTS (SELECT 1 FROM pragma_table_info(m.name) WHERE name='OBJECTID' AND pk=1)"
                ' SQLite counts come back as Int64, hence 0L.
                Assert.Equal(0L, cmd.ExecuteScalar())
                ' Then checks that the table named for this schema exists.
                cmd.CommandText = "SELECT count(*) FROM sqlite_master WHERE name='" & sTable & "'"
                Assert.Equal(1L, cmd.ExecuteScalar())
            End Using
        End Using
    End Sub

End Class
