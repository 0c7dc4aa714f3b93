Option Compare Text

Imports System.Runtime.InteropServices

''' <summary>
''' Runs what a SQLBuilder builds on one ADODB connection, opened by the constructor from the
''' connection string (a Jet string names the project's .mdb; "Provider=SQLOLEDB" a server). A
''' failed connection throws from the constructor, so the table classes keep vsql as Nothing.
''' </summary>
Public Class SQLManager

    Private m_sConnString As String
    Private m_oConnection As ADODB.Connection
    Private m_bInTransaction As Boolean = False

    Public Sub New(ByVal sConnString As String)
        m_sConnString = sConnString
        OpenConnection()
    End Sub

    Private Sub OpenConnection()
        m_oConnection = New ADODB.Connection
        m_oConnection.Open(m_sConnString)
    End Sub

    ''' <summary>A closed connection is opened again for the next statement.</summary>
    Private Function GetConnection() As ADODB.Connection
        If m_oConnection Is Nothing Then OpenConnection()
        Return m_oConnection
    End Function

    Private Function NewCommand(ByVal sSQL As String, ByVal lParameters As ArrayList) As ADODB.Command
        Dim oCmd As New ADODB.Command
        oCmd.ActiveConnection = GetConnection()
        oCmd.CommandText = sSQL
        If lParameters IsNot Nothing Then
            For Each oParam As ADODB.Parameter In lParameters
                oCmd.Parameters.Append(oParam)
            Next
        End If
        Return oCmd
    End Function

    ''' <summary>
    ''' Runs the builder's select and returns a DataSet with one table, named sTableName, whose
    ''' columns are the fields of the select (typed as the database gives them) and whose rows are
    ''' its records; Null comes as DBNull.
    ''' </summary>
    Public Function getDataSet(ByVal bSQL As SQLBuilder, ByVal sTableName As String) As DataSet
        Dim oCmd As ADODB.Command = NewCommand(bSQL.SQL, bSQL.Parameters)
        Dim rs As ADODB.Recordset = oCmd.Execute()
        Dim ds As New DataSet
        Dim dt As DataTable = ds.Tables.Add(Trim(sTableName))
        For i As Integer = 0 To rs.Fields.Count - 1
            dt.Columns.Add(rs.Fields(i).Name, ColumnType(rs.Fields(i).Type))
        Next
        While Not rs.EOF
            Dim row As DataRow = dt.NewRow
            For i As Integer = 0 To rs.Fields.Count - 1
                row(i) = rs.Fields(i).Value
            Next
            dt.Rows.Add(row)
            rs.MoveNext()
        End While
        rs.Close()
        Return ds
    End Function

    Private Function ColumnType(ByVal eType As ADODB.DataTypeEnum) As Type
        Select Case eType
            Case ADODB.DataTypeEnum.adSmallInt : Return GetType(Short)
            Case ADODB.DataTypeEnum.adInteger : Return GetType(Integer)
            Case ADODB.DataTypeEnum.adBigInt : Return GetType(Long)
            Case ADODB.DataTypeEnum.adDouble : Return GetType(Double)
            Case ADODB.DataTypeEnum.adDate : Return GetType(Date)
            Case ADODB.DataTypeEnum.adBoolean : Return GetType(Boolean)
            Case ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adVarWChar : Return GetType(String)
            Case Else : Return GetType(Object)
        End Select
    End Function

    ''' <summary>Runs the builder's insert, delete or update.</summary>
    Public Sub executeSQL(ByVal bSQL As SQLBuilder)
        NewCommand(bSQL.SQL, bSQL.Parameters).Execute()
    End Sub

    ''' <summary>
    ''' Calls a stored procedure with the parameters and returns the value of its output
    ''' parameter (Nothing when it has none).
    ''' </summary>
    Public Function ExecuteProcedure(ByVal sProcedure As String, ByVal lParameters As ArrayList) As Object
        Dim oCmd As ADODB.Command = NewCommand(sProcedure, lParameters)
        oCmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        oCmd.Execute()
        For i As Integer = 0 To oCmd.Parameters.Count - 1
            If oCmd.Parameters(i).Direction = ADODB.ParameterDirectionEnum.adParamOutput Then Return oCmd.Parameters(i).Value
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts a transaction: the statements up to commitTransaction or rollbackTransaction count
    ''' together. The connection keeps its own isolation, whatever level is asked.
    ''' </summary>
    Public Sub useTransaction(ByVal eIsolation As IsolationLevel)
        GetConnection().BeginTrans()
        m_bInTransaction = True
    End Sub

    Public Sub commitTransaction()
        m_oConnection.CommitTrans()
        m_bInTransaction = False
    End Sub

    ''' <summary>Undoes the open transaction; with none open (already committed, or the connection
    ''' closed) there is nothing to undo.</summary>
    Public Sub rollbackTransaction()
        If Not m_bInTransaction OrElse m_oConnection Is Nothing Then Return
        m_oConnection.RollbackTrans()
        m_bInTransaction = False
    End Sub

    ''' <summary>Closes the connection; a transaction still open is undone. A second call does nothing.</summary>
    Public Sub closeConnection()
        If m_oConnection Is Nothing Then Return
        m_oConnection.Close()
        If Marshal.IsComObject(m_oConnection) Then Marshal.FinalReleaseComObject(m_oConnection)
        m_oConnection = Nothing
        m_bInTransaction = False
    End Sub

End Class
