' Reads, deletes and inserts rows of the TAB_Turnos_Balsas table, and each instance also serves as
' one row's values. An instance made with a connection string picks the SQL dialect from that
' string and opens an SQLManager. Each data method builds one statement into bSQL and hands it at
' once to vsql. On failure a method shows a message box and signals it through its result: Nothing
' for the list, False for deletes and saves, and -1 for identifiers. Dispose closes the
' connection.
Imports System.Windows.Forms

Public Class cTAB_Turnos_Balsas
    Implements IDisposable

    ''' <summary>
    ''' These members hold one row's column values. Instances returned by GetListOfElements carry
    ''' only these values and have no builder or manager, so data methods must be called on an
    ''' instance made with the connection-string constructor.
    ''' </summary>
    Public OBJECTID As Long
    Public Red As String
    Property Turno As Integer
    Property PMin As Double
    Property HMax As Double
    ''' <summary>
    ''' Every data method overwrites this builder with its own statement before executing it, so it
    ''' only ever holds the latest statement.
    ''' </summary>
    Dim bSQL As SQLBuilder
    Public vsql As SQLManager

    ''' <summary>
    ''' For example, Red "R1", Turno 2, PMin 3 and HMax 30 give "Red:R1 Turno:2 PMin=3 HMax=30".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Red:" & Red & " Turno:" & Turno & " PMin=" & PMin & " HMax=" & HMax
    End Function

    ''' <summary>
    ''' Leaves bSQL and vsql as Nothing, so instances made this way are only value holders.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The dialect is SQL Server only when "Provider=SQLOLEDB" appears anywhere in the string,
    ''' ignoring case; anything else is treated as Access. If the manager cannot be created, vsql
    ''' stays Nothing and the later data calls fail inside their own Try blocks.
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
    ''' Returns an empty list when the table has no rows, and Nothing after showing a message on any
    ''' error.
    ''' </summary>
    Public Function GetListOfElements() As List(Of cTAB_Turnos_Balsas)
        Dim pElement As cTAB_Turnos_Balsas
        Dim pPipeList As New List(Of cTAB_Turnos_Balsas)
        Dim Fields As String
        Dim listOfParams As New ArrayList
        Dim wc As String = String.Empty

        Fields = " OBJECTID, RED, Turno,  PMin, Hmax"
        pPipeList.Clear()
        Dim FromClaus As String = " TAB_Turnos_Balsas "
        ' With an empty where clause and no parameters, every row of the table is selected.
        bSQL.buildSelectSQL(Fields, FromClaus, wc, listOfParams)

        Try
            Dim results As DataSet = vsql.getDataSet(bSQL, " TAB_Turnos_Balsas ")
            If results.Tables(0).Rows.Count > 0 Then
                Dim ii As Short
                For ii = 0 To results.Tables(0).Rows.Count - 1
                    pElement = New cTAB_Turnos_Balsas
                    pElement.OBJECTID = results.Tables(0).Rows(ii)("OBJECTID")
                    ' A DBNull column is skipped and keeps its default, which is Nothing for Red
                    ' and 0 for the numbers, while OBJECTID is read without that check.
                    If results.Tables(0).Rows(ii)("Red").GetType().ToString <> "System.DBNull" Then pElement.Red = results.Tables(0).Rows(ii)("Red")
                    If results.Tables(0).Rows(ii)("Turno").GetType().ToString <> "System.DBNull" Then pElement.Turno = results.Tables(0).Rows(ii)("Turno")
                    If results.Tables(0).Rows(ii)("PMin").GetType().ToString <> "System.DBNull" Then pElement.PMin = results.Tables(0).Rows(ii)("PMin")
                    If results.Tables(0).Rows(ii)("HMax").GetType().ToString <> "System.DBNull" Then pElement.HMax = results.Tables(0).Rows(ii)("HMax")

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

            ' The connection is closed whatever the disposing flag is, and disposedValue makes
            ' this happen only on the first call.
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
    ''' Deletes the rows whose red equals aRed, doubling each quote first, so O'X becomes 'O''X'.
    ''' The result stays True unless an exception occurs.
    ''' </summary>
    Public Function DeleteSAllRecords(ByVal aRed As String) As Boolean
        DeleteSAllRecords = True

        Dim listOfParams As New ArrayList
        Try
            Dim tableList As String
            tableList = "TAB_Turnos_Balsas"
            bSQL.buildDeleteSQL(tableList, "red='" & Replace(aRed, "'", "''") & "'", listOfParams)
            vsql.executeSQL(bSQL)
        Catch ex As Exception
            MessageBox.Show("Error al eliminar TAB_Turnos_Balsas", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            DeleteSAllRecords = False
        End Try
    End Function

    ''' <summary>
    ''' Calls the stored procedure with the table name, the owner "DBO" and an output parameter,
    ''' then converts the returned object with CLng. It returns -1 after showing a message if
    ''' anything fails.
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
    ''' Inserts each element as its own row, in list order, and returns False on the first failure.
    ''' </summary>
    Public Function SaveAll(ByVal l As List(Of cTAB_Turnos_Balsas)) As Boolean
        SaveAll = True
        Dim listOfFields As New ArrayList
        Dim listOfValues As New ArrayList

        Try
            Dim j As Integer = 1
            For Each elem As cTAB_Turnos_Balsas In l

                listOfValues.Clear()
                listOfFields.Clear()

                ' On SQL Server each row gets a fresh objectid from the procedure. A -1 returns
                ' False at once, so rows inserted earlier stay and the remaining elements are
                ' skipped.
                If bSQL._tipoBD = TipoBaseDatos.SQLSERVER Then
                    listOfFields.Add("objectid")
                    Dim mObjid = GetNextObjectID("TAB_Turnos_Balsas")
                    If mObjid = -1 Then Return False
                    listOfValues.Add(mObjid)
                Else
                    'es Access
                End If

                If Not String.IsNullOrEmpty(elem.Red) Then
                    listOfFields.Add("Red")
                    listOfValues.Add(elem.Red)
                End If

                ' Turno, PMin and HMax are numbers converted to text for this test. The text is
                ' never empty, so these columns, zero values included, are always inserted.
                If Not String.IsNullOrEmpty(elem.Turno) Then
                    listOfFields.Add("Turno")
                    listOfValues.Add(elem.Turno)
                End If

                If Not String.IsNullOrEmpty(elem.PMin) Then
                    listOfFields.Add("PMin")
                    listOfValues.Add(elem.PMin)
                End If

                If Not String.IsNullOrEmpty(elem.HMax) Then
                    listOfFields.Add("HMax")
                    listOfValues.Add(elem.HMax)
                End If

                ' Fields and values stay aligned because each pair is added together.
                bSQL.buildInsertSQL("TAB_Turnos_Balsas", listOfFields, listOfValues)
                vsql.executeSQL(bSQL)

            Next
        Catch ex As Exception
            MessageBox.Show("No s'ha pogut afegir en TAB_Turnos_Balsas: " + ex.Message, "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            SaveAll = False
        End Try
    End Function

End Class
