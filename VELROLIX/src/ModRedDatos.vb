Option Compare Text

''' <summary>
''' Reading helpers of the network model's tables: a whole table through SQLManager, and the
''' value of a column that may be missing or null.
''' </summary>
Module ModRedDatos

    ''' <summary>
    ''' Every row of sTable (SELECT *) through the given builder and manager; Nothing when the
    ''' table cannot be read. Filters are applied by the callers on the rows.
    ''' </summary>
    Public Function GetTablaRows(ByVal bSQL As SQLBuilder, ByVal vsql As SQLManager, ByVal sTable As String) As DataRowCollection
        If bSQL Is Nothing Or vsql Is Nothing Then Return Nothing
        Try
            bSQL.buildSelectSQL("*", " " & sTable & " ", String.Empty, New ArrayList)
            Dim cdts As DataSet = vsql.getDataSet(bSQL, " " & sTable & " ")
            Return cdts.Tables(0).Rows
        Catch ex As Exception
            Trace.WriteLine(sTable & ": " & ex.Message, "GetTablaRows")
            Return Nothing
        End Try
    End Function

    ''' <summary>The builder for a connection string: SQL Server for SQLOLEDB, Access otherwise.</summary>
    Public Function NewSQLBuilder(ByVal sConnString As String) As SQLBuilder
        If InStr(UCase(sConnString), UCase("Provider=SQLOLEDB"), vbTextCompare) > 0 Then
            Return New SQLBuilder(TipoBaseDatos.SQLSERVER)
        Else
            Return New SQLBuilder(TipoBaseDatos.ACCESS)
        End If
    End Function

    ''' <summary>Connection string of the tables of a geodatabase given by its path (a connection string is kept).</summary>
    Public Function ConnStringFromGeoPath(ByVal sGeoPath As String) As String
        If InStr(sGeoPath, "Provider=", vbTextCompare) > 0 Or InStr(sGeoPath, "Data Source=", vbTextCompare) > 0 Then Return sGeoPath
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sGeoPath
    End Function

    ''' <summary>The value of column sField, or vDefault when the row has no such column or it is null.</summary>
    Public Function DRVal(ByVal oRow As DataRow, ByVal sField As String, ByVal vDefault As Object) As Object
        If oRow Is Nothing OrElse Not oRow.Table.Columns.Contains(sField) Then Return vDefault
        Dim v As Object = oRow(sField)
        If v Is Nothing OrElse IsDBNull(v) Then Return vDefault
        Return v
    End Function

End Module
