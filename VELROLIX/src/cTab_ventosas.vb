' Reads, replaces and inserts the rows of the TAB_VENTOSAS table, and each instance also serves as
' one row's values. An instance made with a connection string picks the SQL dialect from that
' string and opens an SQLManager. GetListOfTab_Ventosas maps the Qin columns onto Qmin and QMax.
' DeleteSAllRecords builds a delete with no condition. SaveAll then inserts a list, drawing
' identifiers from a stored procedure on SQL Server or from a running counter on Access. Failures
' show a message box and return Nothing, False or -1.
Imports System.Windows.Forms

Public Class cTab_ventosas
    Implements IDisposable

    Property OBJECTID As Long
    Property DVentosa As String
    Property Qmin As Double
    Property QMax As Double
    ''' <summary>
    ''' New instances default to "V", and a row read with a DBNull Tipo keeps that default.
    ''' </summary>
    Property Tipo As String = "V"

    ''' <summary>
    ''' Each data method rebuilds this statement and passes it straight to vsql, so only the latest
    ''' statement is kept.
    ''' </summary>
    Dim bSQL As SQLBuilder
    Public vsql As SQLManager

    ''' <summary>
    ''' Returns DVentosa followed by a single double-quote character, so "80" shows as 80".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DVentosa & """"
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' SQL Server is chosen only when "Provider=SQLOLEDB" appears in the string, ignoring case, and
    ''' Access otherwise. If the manager fails, vsql stays Nothing and later calls fail inside their
    ''' own error handling.
    ''' </summary>
    Public Sub New(pRutaObres As String)
        Dim strConnection As String = pRutaObres
        If InStr(UCase(strConnection), UCase("Provider=SQLOLEDB"), CompareMethod.Text) > 0 Then
            bSQL = New SQLBuilder(TipoBaseDatos.SQLSERVER)
        Else
            bSQL = New SQLBuilder(TipoBaseDatos.ACCESS)
        End If
        Try
            vsql = New SQLManager(strConnection)
        Catch ex As Exception
            MessageBox.Show("Error creating connection objects Ventosas: " + ex.Message + ex.StackTrace, "SIGOPRAM ")
        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty list for an empty table, and Nothing after a message on any error.
    ''' </summary>
    Public Function GetListOfTab_Ventosas() As List(Of cTab_ventosas)

        Dim pElement As cTab_ventosas
        Dim pPipeList As New List(Of cTab_ventosas)
        Dim Fields As String
        Dim listOfParams As New ArrayList
        Dim wc As String = String.Empty

        Fields = " OBJECTID, DVentosa, QinMin_m3h,  QinMax_m3h, TIpo"
        pPipeList.Clear()
        Dim FromClaus As String = " TAB_VENTOSAS "
        ' The empty where clause selects every row.
        bSQL.buildSelectSQL(Fields, FromClaus, wc, listOfParams)

        Try
            Dim results As DataSet = vsql.getDataSet(bSQL, " TAB_VENTOSAS ")
            If results.Tables(0).Rows.Count > 0 Then
                Dim ii As Short
                For ii = 0 To results.Tables(0).Rows.Count - 1
                    pElement = New cTab_ventosas
                    pElement.OBJECTID = results.Tables(0).Rows(ii)("OBJECTID")
                    If results.Tables(0).Rows(ii)("DVentosa").GetType().ToString <> "System.DBNull" Then pElement.DVentosa = results.Tables(0).Rows(ii)("DVentosa")
                    ' QinMin_m3h fills Qmin and QinMax_m3h fills QMax. A DBNull column is skipped
                    ' and keeps its default, while OBJECTID is read without that check.
                    If results.Tables(0).Rows(ii)("QinMin_m3h").GetType().ToString <> "System.DBNull" Then pElement.Qmin = results.Tables(0).Rows(ii)("QinMin_m3h")
                    If results.Tables(0).Rows(ii)("QinMax_m3h").GetType().ToString <> "System.DBNull" Then pElement.QMax = results.Tables(0).Rows(ii)("QinMax_m3h")
                    If results.Tables(0).Rows(ii)("Tipo").GetType().ToString <> "System.DBNull" Then pElement.Tipo = results.Tables(0).Rows(ii)("Tipo")

                    pPipeList.Add(pElement)
                Next
            Else
                pElement = Nothing
            End If
            results.Dispose()
        Catch ex As Exception
            pElement = Nothing
            pPipeList = Nothing
            MessageBox.Show("Could not recover the pipes catalog: " + ex.Message + ex.StackTrace, "SIGOPRAM")
        End Try
        Return pPipeList

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' Closes the connection regardless of the disposing flag, and only on the first call.
            If vsql IsNot Nothing Then vsql.closeConnection()

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Passes Nothing as the condition, so the builder gets no row filter. The result stays True
    ''' unless an exception occurs.
    ''' </summary>
    Public Function DeleteSAllRecords() As Boolean
        DeleteSAllRecords = True
        Dim listOfParams As New ArrayList
        Try
            Dim tableList As String
            tableList = "TAB_VENTOSAS"
            bSQL.buildDeleteSQL(tableList, Nothing, listOfParams)
            vsql.executeSQL(bSQL)
        Catch ex As Exception
            MessageBox.Show("Error al eliminar TAB_Ventosas", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            DeleteSAllRecords = False
        End Try
    End Function


    ''' <summary>
    ''' Calls the stored procedure with the table name, the owner "DBO" and an output parameter,
    ''' then converts the returned object with CLng. It returns -1 after a message if anything
    ''' fails.
    ''' </summary>
    Public Function GetNextObjectID(ByVal sTabName As String) As Long
        Dim listOfParams As New ArrayList
        Dim newOBJECTID As Long

        listOfParams.Add(bSQL.createSQLParameter("@sTaula", OleDb.OleDbType.VarChar, sTabName, False))
        listOfParams.Add(bSQL.createSQLParameter("@sPropietari", OleDb.OleDbType.VarChar, "DBO", False))
        listOfParams.Add(bSQL.createSQLParameter("@OBJECTID", OleDb.OleDbType.Integer, Nothing, True))
        Try
            Dim j As Object

            j = vsql.ExecuteProcedure("dbo.GETOBJECTID", listOfParams)
            newOBJECTID = CLng(j)
        Catch ex As Exception
            MessageBox.Show(" No es pot recuperar el següent objectid de '" + sTabName + "'", "JALVOTRO", MessageBoxButtons.OK, MessageBoxIcon.Information)
            newOBJECTID = -1
        End Try
        Return newOBJECTID
    End Function
    ''' <summary>
    ''' Inserts each element as its own row in list order, returning False on the first failure;
    ''' rows already inserted are not undone here.
    ''' </summary>
    Public Function SaveAll(ByVal l As List(Of cTab_ventosas)) As Boolean
        SaveAll = True
        Dim listOfFields As New ArrayList
        Dim listOfValues As New ArrayList

        Try
            Dim j As Integer = 1
            For Each elem As cTab_ventosas In l

                listOfValues.Clear()
                listOfFields.Clear()

                ' On SQL Server a -1 from the procedure stops the loop and returns False.
                If bSQL._tipoBD = TipoBaseDatos.SQLSERVER Then
                    listOfFields.Add("objectid")
                    Dim mObjid = GetNextObjectID("TAB_Ventosas")
                    If mObjid = -1 Then Return False
                    listOfValues.Add(mObjid)
                Else
                    'es Access
                    listOfFields.Add("objectid")
                    listOfValues.Add(j)
                    j = j + 1
                End If

                ' Qmin and QMax are numbers converted to text for this test, so they are never
                ' empty and are always inserted, even when they are 0.
                If Not String.IsNullOrEmpty(elem.QMax) Then
                    listOfFields.Add("QinMax_m3h")
                    listOfValues.Add(elem.QMax)
                End If
                If Not String.IsNullOrEmpty(elem.Qmin) Then
                    listOfFields.Add("QinMin_m3h")
                    listOfValues.Add(elem.Qmin)
                End If

                ' DVentosa and Tipo are left out of the insert when they are Nothing or empty.
                If Not String.IsNullOrEmpty(elem.DVentosa) Then
                    listOfFields.Add("DVentosa")
                    listOfValues.Add(elem.DVentosa)
                End If
                If Not String.IsNullOrEmpty(elem.Tipo) Then
                    listOfFields.Add("Tipo")
                    listOfValues.Add(elem.Tipo)
                End If

                ' Each field is added together with its value, so the two lists stay aligned.
                bSQL.buildInsertSQL("TAB_VENTOSAS", listOfFields, listOfValues)
                vsql.executeSQL(bSQL)

            Next
        Catch ex As Exception
            MessageBox.Show("No s'ha pogut afegir en TAB_VENTOSAS: " + ex.Message, "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            SaveAll = False
        End Try
    End Function

End Class
