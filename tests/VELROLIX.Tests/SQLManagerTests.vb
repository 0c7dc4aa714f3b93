Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit

Public Class SQLManagerTests

    ''' <summary>A new .mdb (a SQLite file) with one table, and its Jet connection string.</summary>
    Private Function NewDb() As String
        ' A fresh GUID in the name gives each test its own file under the temp folder.
        Dim sPath = Path.Combine(Path.GetTempPath(), "sqlm_" & Guid.NewGuid().ToString("N") & ".mdb")
        Using c As New SqliteConnection("Data Source=" & sPath)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = "CREATE TABLE TAB_Ventosas (OBJECTID INTEGER PRIMARY KEY, DVentosa TEXT, QinMin_m3h DOUBLE, QinMax_m3h DOUBLE, Tipo TEXT)"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' SQLManager gets a Jet provider string that points at this SQLite file.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath
    End Function

    Private Sub Insert(vsql As SQLManager, b As SQLBuilder, oid As Integer, d As String)
        ' Only three columns are inserted, so QinMin_m3h and Tipo stay NULL for the DBNull check
        ' below.
        b.buildInsertSQL("TAB_Ventosas", New ArrayList From {"objectid", "DVentosa", "QinMax_m3h"}, New ArrayList From {oid, d, 2.5})
        vsql.executeSQL(b)
    End Sub

    <Fact>
    Public Sub Saved_rows_load_back_with_their_types()
        Dim vsql As New SQLManager(NewDb())
        Dim b As New SQLBuilder(TipoBaseDatos.ACCESS)
        Insert(vsql, b, 1, "2")
        ' The quote in "O'3" travels as a parameter value, while the filter below must double it
        ' inside the literal.
        Insert(vsql, b, 2, "O'3")
        b.buildSelectSQL(" OBJECTID, DVentosa, QinMin_m3h, QinMax_m3h ", " TAB_Ventosas ", "DVentosa='O''3'", New ArrayList)
        ' The padded table name comes back trimmed as the DataTable name.
        Dim ds = vsql.getDataSet(b, " TAB_Ventosas ")
        vsql.closeConnection()
        Assert.Equal("TAB_Ventosas", ds.Tables(0).TableName)
        Assert.Equal(1, ds.Tables(0).Rows.Count)
        Dim r = ds.Tables(0).Rows(0)
        Assert.Equal(2, r("OBJECTID"))
        Assert.Equal(2.5, r("QinMax_m3h"))
        ' The omitted column reads as DBNull, not as a default value.
        Assert.IsType(Of DBNull)(r("QinMin_m3h"))
    End Sub

    <Fact>
    Public Sub Rollback_undoes_the_transaction()
        Dim vsql As New SQLManager(NewDb())
        Dim b As New SQLBuilder(2)
        ' This row is written before the transaction starts, so the rollback cannot remove it.
        Insert(vsql, b, 1, "2")
        vsql.useTransaction(IsolationLevel.Unspecified)
        b.buildDeleteSQL("TAB_Ventosas", Nothing, New ArrayList)
        vsql.executeSQL(b)
        vsql.rollbackTransaction()
        b.buildSelectSQL("Max(OBJECTID)", "TAB_Ventosas", "", New ArrayList)
        ' Max(OBJECTID) is 1 only if the row deleted inside the transaction was restored; an
        ' emptied table would give NULL.
        Assert.Equal(1, vsql.getDataSet(b, "TAB_Ventosas").Tables(0).Rows(0)(0))
        vsql.closeConnection()
    End Sub

    <Fact>
    Public Sub Sql_server_string_fails_to_connect()
        ' The constructor itself throws, before any query is run.
        Assert.ThrowsAny(Of Exception)(Function() New SQLManager("Provider=SQLOLEDB;Data Source=127.0.0.1;Initial Catalog=x"))
    End Sub

End Class
