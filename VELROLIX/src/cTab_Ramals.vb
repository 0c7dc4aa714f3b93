' Reads, deletes and inserts rows of the TAB_Ramals table, with one class serving both as a row
' record and as the data-access object that fills such records. The constructor that takes a
' connection string chooses an SQLBuilder mode (1 when the string contains Provider=SQLOLEDB,
' otherwise 2) and opens an SQLManager; every query method depends on those two objects.
' GetListOfRamlas maps each selected row into a new instance. DeleteSAllRecords clears one
' network's rows. SaveAll inserts a list, taking object ids from a stored procedure in mode 1 or
' from the table's maximum otherwise. Dispose closes the shared connection.
Option Compare Text

Imports System.Data.OleDb

Public Class cTab_Ramals
        Implements IDisposable

    Public Property OBJECTID As Long
    Public Property Red As String
    Public Property clave_obra As String = ""
    Public Property pkini As Double = 0
    Public Property contratista As String = ""
    Public Property IDRamalglobal As String = ""
    ''' <summary>
    ''' Declared without a type, so it holds Object and keeps the Ramal_Obra value as the data
    ''' provider returns it; NomRamal_Explota below works the same way.
    ''' </summary>
    Public Property NomRamal_obra
    Public Property NomRamal_Explota
    Public Property Projecte As String = "NO"
    Public Property Obra As String = "NO"

    Public IDRamal As Integer

    Public NomRamal As String

    Public bIsRamal3ria As Boolean = False
    ''' <summary>
    ''' iNodeId of the branch's first (root) node.
    ''' </summary>
    Public Property rootNodeId As Integer

    ''' <summary>
    ''' Each data method rebuilds its statement in this shared builder before executing it, and
    ''' SaveAll reads its _tipoBD to pick the id strategy.
    ''' </summary>
    Private bSQL As SQLBuilder

    Public vsql As SQLManager



    ''' <summary>
    ''' For example, NomRamal "R1" with IDRamal 7 gives "R1 (7)".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return NomRamal & " (" & IDRamal & ")"
    End Function

    ''' <summary>
    ''' GetListOfRamlas creates its row objects with this constructor, which leaves bSQL and vsql as
    ''' Nothing, so those instances cannot run the data methods.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal pRutaObres As String)
        Dim sConnString = pRutaObres
        ' The test ignores case, so any spelling of Provider=SQLOLEDB selects mode 1.
        If InStr(UCase(sConnString), UCase("Provider=SQLOLEDB"), vbTextCompare) > 0 Then
            bSQL = New SQLBuilder(1)
        Else
            bSQL = New SQLBuilder(2)
        End If

        ' If creation fails, a message is shown and vsql stays Nothing, so later queries fail
        ' inside their own Try blocks.
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MessageBox.Show("Error creating connection object Toma: " & ex.Message & ex.StackTrace, "SIGOPRAM ")
        End Try

    End Sub

    Public Function GetListOfRamlas(ByVal aRed As String) As List(Of cTab_Ramals)
        Dim lRamals = New List(Of cTab_Ramals)
        Dim oRama As cTab_Ramals
        Dim vFields As String
        Dim vCriteria As ArrayList = New ArrayList
        Dim sWhere As String

        ' An empty aRed gives no filter and returns every row; single quotes are doubled so the
        ' name cannot end the SQL literal.
        If aRed <> "" Then
            sWhere = "Red='" & Replace(aRed, "'", "''") & "'"
        Else
            sWhere = String.Empty
        End If
        vFields = "*"

        lRamals.Clear()

        bSQL.buildSelectSQL(vFields, " TAB_Ramals ", sWhere, vCriteria)
        Try
            Dim cdts As DataSet = vsql.getDataSet(bSQL, " TAB_Ramals ")
            ' Zero rows leave the list empty, not Nothing.
            If cdts.Tables(0).Rows.Count > 0 Then
                For i As Short = 0 To cdts.Tables(0).Rows.Count - 1
                    oRama = New cTab_Ramals

                    ' OBJECTID is read without a DBNull check, so a null there throws and ends up
                    ' in the Catch below.
                    oRama.OBJECTID = cdts.Tables(0).Rows(i)("OBJECTID")

                    ' A DBNull column leaves the property at its default, so Projecte stays "NO"
                    ' and pkini stays 0.
                    If Not cdts.Tables(0).Rows(i)("Red").GetType.ToString = "System.DBNull" Then
                        oRama.Red = cdts.Tables(0).Rows(i)("Red")
                    End If

                    If Not cdts.Tables(0).Rows(i)("IDRamal").GetType.ToString = "System.DBNull" Then
                        oRama.IDRamal = cdts.Tables(0).Rows(i)("IDRamal")
                    End If

                    If Not cdts.Tables(0).Rows(i)("Ramal").GetType.ToString = "System.DBNull" Then
                        oRama.NomRamal = cdts.Tables(0).Rows(i)("Ramal")
                    End If

                    If Not cdts.Tables(0).Rows(i)("clave_obra").GetType.ToString = "System.DBNull" Then
                        oRama.clave_obra = cdts.Tables(0).Rows(i)("clave_obra")
                    End If

                    If Not cdts.Tables(0).Rows(i)("pkini").GetType.ToString = "System.DBNull" Then
                        oRama.pkini = cdts.Tables(0).Rows(i)("pkini")
                    End If

                    If Not cdts.Tables(0).Rows(i)("contratista").GetType.ToString = "System.DBNull" Then
                        oRama.contratista = cdts.Tables(0).Rows(i)("contratista")
                    End If

                    If Not cdts.Tables(0).Rows(i)("Ramal_Obra").GetType.ToString = "System.DBNull" Then
                        oRama.NomRamal_obra = cdts.Tables(0).Rows(i)("Ramal_Obra")
                    End If

                    If Not cdts.Tables(0).Rows(i)("Ramal_Explota").GetType.ToString = "System.DBNull" Then
                        oRama.NomRamal_Explota = cdts.Tables(0).Rows(i)("Ramal_Explota")
                    End If

                    If Not cdts.Tables(0).Rows(i)("Projecte").GetType.ToString = "System.DBNull" Then
                        oRama.Projecte = cdts.Tables(0).Rows(i)("Projecte")
                    End If

                    If Not cdts.Tables(0).Rows(i)("Obra").GetType.ToString = "System.DBNull" Then
                        oRama.Obra = cdts.Tables(0).Rows(i)("Obra")
                    End If

                    ' rootNodeId is the only column checked with Columns.Contains, so tables
                    ' without it still load, while any other missing column throws.
                    If cdts.Tables(0).Columns.Contains("rootNodeId") AndAlso Not cdts.Tables(0).Rows(i)("rootNodeId").GetType.ToString = "System.DBNull" Then
                        oRama.rootNodeId = cdts.Tables(0).Rows(i)("rootNodeId")
                    End If

                    lRamals.Add(oRama)

                Next
            Else
                oRama = Nothing
            End If
            cdts.Dispose()

        Catch ex As Exception

            ' On any error the whole result becomes Nothing rather than a partial list, so callers
            ' must test for Nothing.
            oRama = Nothing
            lRamals = Nothing

            MessageBox.Show("Could not recover Tab_Ramals " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return lRamals
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per detectar crides redundants

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' The connection is closed whatever the value of disposing, and disposedValue stops a
            ' second close.
            If vsql IsNot Nothing Then
                vsql.closeConnection()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' Aquest codi, que des d'aquí és al subprocediment Dispose(), s'afegeix per implementar correctament el patró descartable IDisposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No canviïs aquest codi: ficau el codi de neteja en el subprocediment Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Returns True unless building or running the delete throws; a Red value with no matching rows
    ''' still counts as success.
    ''' </summary>
    Public Function DeleteSAllRecords(ByVal aRed As String) As Boolean
        DeleteSAllRecords = True
        Dim vCriteria As New ArrayList
        Try
            Dim sTable As String = "TAB_RAMALS"
            bSQL.buildDeleteSQL(sTable, "Red='" & Replace(aRed, "'", "''") & "'", vCriteria)
            vsql.executeSQL(bSQL)
        Catch ex As Exception
            MessageBox.Show("Error al eliminar patrones de demanda", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            DeleteSAllRecords = False
        End Try

    End Function

    ''' <summary>
    ''' Calls dbo.GETOBJECTID with the table name and owner "DBO". The third parameter passes True
    ''' where the inputs pass False, and its result is converted to Long. -1 signals failure, and
    ''' SaveAll checks for it.
    ''' </summary>
    Public Function GetNextObjectID(ByVal sTabName As String) As Long
        Dim vParameter As New ArrayList
        vParameter.Add(bSQL.createSQLParameter("@sTaula", OleDbType.VarChar, sTabName, False))
        vParameter.Add(bSQL.createSQLParameter("@sPropietari", OleDbType.VarChar, "DBO", False))
        vParameter.Add(bSQL.createSQLParameter("@OBJECTID", OleDbType.Integer, Nothing, True))
        Try
            Dim oReturn = vsql.ExecuteProcedure("dbo.GETOBJECTID", vParameter)
            GetNextObjectID = CLng(oReturn)
        Catch ex As Exception
            MessageBox.Show(" No es pot recuperar el següent objectid de '" & sTabName & "'", "JALVOTRO", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GetNextObjectID = -1
        End Try
    End Function

    ''' <summary>
    ''' If the query throws, the Catch ignores it and the function returns 0. An empty table makes
    ''' Max return DBNull, whose conversion throws, so numbering starts at 1.
    ''' </summary>
    Private Function GetMaxOID() As Integer
        Dim vFields As String = "Max(ObjectID)"
        Dim vCriteria As ArrayList = New ArrayList
        Dim sWhere As String = ""
        bSQL.buildSelectSQL(vFields, " TAB_Ramals ", sWhere, vCriteria)
        Try
            Dim cdts As DataSet = vsql.getDataSet(bSQL, " TAB_Ramlas ")
            Dim maxOID As Integer = cdts.Tables(0).Rows(0)(0)
            GetMaxOID = maxOID
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Only objectid, Red, IDRamal and Ramal are written. The other properties are not inserted,
    ''' and empty strings are left out of the column list.
    ''' </summary>
    Public Function SaveAll(ByVal lTabRamals As List(Of cTab_Ramals)) As Boolean
        Dim vCriteria As New ArrayList
        Dim vValues As New ArrayList
        SaveAll = True
        Dim oid As Integer
        Try
            ' The maximum is read once before the loop and then increased locally. With a maximum
            ' of 12, three items get 13, 14 and 15. Mode 1 ignores this value.
            oid = GetMaxOID() + 1
            For Each item In lTabRamals
                vValues.Clear()
                vCriteria.Clear()
                If bSQL._tipoBD = 1 Then
                    vCriteria.Add("objectid")
                    Dim nextObjID As Long = GetNextObjectID("TAB_Ramals")
                    ' Stopping here keeps the rows already inserted in this call.
                    If nextObjID = -1 Then
                        SaveAll = False
                        Exit Function
                    End If
                    vValues.Add(nextObjID)
                Else
                    vCriteria.Add("objectid")
                    vValues.Add(oid)
                    oid = oid + 1
                End If
                If Not String.IsNullOrEmpty(item.Red) Then
                    vCriteria.Add("Red")
                    vValues.Add(item.Red)
                End If
                ' IDRamal is an Integer, so it is converted to text first. Even 0 becomes "0",
                ' which is not empty, so IDRamal is always written.
                If Not String.IsNullOrEmpty(item.IDRamal) Then
                    vCriteria.Add("IDRamal")
                    vValues.Add(item.IDRamal)
                End If
                If Not String.IsNullOrEmpty(item.NomRamal) Then
                    vCriteria.Add("Ramal")
                    vValues.Add(item.NomRamal)
                End If


                bSQL.buildInsertSQL("TAB_Ramals", vCriteria, vValues)
                vsql.executeSQL(bSQL)

            Next
        Catch ex As Exception
            ' An exception stops the loop at the failing item, and earlier inserts stay in the
            ' table.
            MessageBox.Show("No s'ha pogut afegir en TAB_RAMALS: " & ex.Message, "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            SaveAll = False
        End Try
    End Function
End Class
