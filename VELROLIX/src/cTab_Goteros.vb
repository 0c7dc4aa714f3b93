Imports System.Windows.Forms

''' <summary>
''' One dripper of the TAB_Goteros catalogue, plus the data-access methods for that table.
''' Data-only instances from the parameterless constructor have no bSQL or vsql. Dint and
''' Rugosidad are kept in metres (the form shows millimetres).
''' </summary>
Public Class cTab_Goteros
    Implements IDisposable

    Property OBJECTID As Integer
    Property ID As Integer
    Property Fabricante As String
    Property Modelo As String
    Property Autocompensante As Boolean
    ''' <summary>Nominal flow, l/h.</summary>
    Property QnLH As Double
    Property Material As String
    Property Dint As Double
    Property Ks As Double
    Property DN As String
    Property PN As String
    Property PMin As Double
    Property PMax As Double
    Property C As Double
    Property Exp As Double
    Property Rugosidad As Double
    Property C_HW As Integer

    Dim bSQL As SQLBuilder
    Public vsql As SQLManager

    Public Overrides Function ToString() As String
        Return Fabricante & " " & Modelo & " (" & QnLH & " l/h)"
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' "Provider=SQLOLEDB" anywhere in the string, in any case, selects SQL Server, and anything
    ''' else is handled as Access. On failure the error is shown and vsql stays Nothing.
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
            MessageBox.Show("Error creating connection objects Goteros: " + ex.Message + ex.StackTrace, "SIGOPRAM ")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the catalogue ordered by ID. When the query fails the error is shown and the list
    ''' is empty, so the form still opens.
    ''' </summary>
    Public Function GetListOfTab_Goteros() As List(Of cTab_Goteros)
        Dim lGoteros As New List(Of cTab_Goteros)
        Dim listOfParams As New ArrayList

        bSQL.buildSelectSQL("*", " TAB_Goteros ", String.Empty, listOfParams)
        Try
            Dim results As DataSet = vsql.getDataSet(bSQL, " TAB_Goteros ")
            For Each oRow As DataRow In results.Tables(0).Rows
                Dim pElement As New cTab_Goteros
                pElement.OBJECTID = oRow("OBJECTID")
                ' A DBNull column leaves the property at its default: 0, False or Nothing.
                If Not IsDBNull(oRow("ID")) Then pElement.ID = oRow("ID")
                If Not IsDBNull(oRow("Fabricante")) Then pElement.Fabricante = oRow("Fabricante")
                If Not IsDBNull(oRow("Modelo")) Then pElement.Modelo = oRow("Modelo")
                If Not IsDBNull(oRow("Autocompensante")) Then pElement.Autocompensante = CBool(oRow("Autocompensante"))
                If Not IsDBNull(oRow("QnLH")) Then pElement.QnLH = oRow("QnLH")
                If Not IsDBNull(oRow("Material")) Then pElement.Material = oRow("Material")
                If Not IsDBNull(oRow("Dint")) Then pElement.Dint = oRow("Dint")
                If Not IsDBNull(oRow("Ks")) Then pElement.Ks = oRow("Ks")
                If Not IsDBNull(oRow("DN")) Then pElement.DN = CStr(oRow("DN"))
                If Not IsDBNull(oRow("PN")) Then pElement.PN = CStr(oRow("PN"))
                If Not IsDBNull(oRow("PMin")) Then pElement.PMin = oRow("PMin")
                If Not IsDBNull(oRow("PMax")) Then pElement.PMax = oRow("PMax")
                If Not IsDBNull(oRow("C")) Then pElement.C = oRow("C")
                If Not IsDBNull(oRow("Exp")) Then pElement.Exp = oRow("Exp")
                If Not IsDBNull(oRow("Rugosidad")) Then pElement.Rugosidad = oRow("Rugosidad")
                If Not IsDBNull(oRow("C_HW")) Then pElement.C_HW = oRow("C_HW")
                lGoteros.Add(pElement)
            Next
            results.Dispose()
        Catch ex As Exception
            lGoteros.Clear()
            MessageBox.Show("Could not recover the drippers catalog: " + ex.Message + ex.StackTrace, "SIGOPRAM")
        End Try
        Return lGoteros.OrderBy(Function(w) w.ID).ToList
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' Closes only once; data-only instances have no connection.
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
    ''' Empties the whole catalogue; the form writes it back with SaveAll in the same transaction.
    ''' </summary>
    Public Function DeleteSAllRecords() As Boolean
        DeleteSAllRecords = True
        Dim listOfParams As New ArrayList
        Try
            bSQL.buildDeleteSQL("TAB_Goteros", Nothing, listOfParams)
            vsql.executeSQL(bSQL)
        Catch ex As Exception
            MessageBox.Show("Error al eliminar TAB_Goteros", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            DeleteSAllRecords = False
        End Try
    End Function

    ''' <summary>
    ''' Gets the next id for sTabName from dbo.GETOBJECTID under owner DBO, read from the output
    ''' parameter. Returns -1 if the call fails.
    ''' </summary>
    Public Function GetNextObjectID(ByVal sTabName As String) As Long
        Dim listOfParams As New ArrayList
        listOfParams.Add(bSQL.createSQLParameter("@sTaula", OleDb.OleDbType.VarChar, sTabName, False))
        listOfParams.Add(bSQL.createSQLParameter("@sPropietari", OleDb.OleDbType.VarChar, "DBO", False))
        listOfParams.Add(bSQL.createSQLParameter("@OBJECTID", OleDb.OleDbType.Integer, Nothing, True))
        Try
            Return CLng(vsql.ExecuteProcedure("dbo.GETOBJECTID", listOfParams))
        Catch ex As Exception
            MessageBox.Show(" No es pot recuperar el següent objectid de '" + sTabName + "'", "JALVOTRO", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Runs one insert per dripper, every column written. On Access the OBJECTID the form gave is
    ''' kept; on SQL Server the stored procedure gives it. The first failure shows a message, stops
    ''' the loop and returns False (the form then rolls back).
    ''' </summary>
    Public Function SaveAll(ByVal l As List(Of cTab_Goteros)) As Boolean
        SaveAll = True
        Dim listOfFields As New ArrayList
        Dim listOfValues As New ArrayList
        Try
            For Each elem As cTab_Goteros In l
                listOfValues.Clear()
                listOfFields.Clear()

                listOfFields.Add("OBJECTID")
                If bSQL._tipoBD = TipoBaseDatos.SQLSERVER Then
                    Dim mObjid = GetNextObjectID("TAB_Goteros")
                    If mObjid = -1 Then Return False
                    listOfValues.Add(mObjid)
                Else
                    listOfValues.Add(elem.OBJECTID)
                End If
                listOfFields.Add("ID") : listOfValues.Add(elem.ID)
                listOfFields.Add("Fabricante") : listOfValues.Add(elem.Fabricante)
                listOfFields.Add("Modelo") : listOfValues.Add(elem.Modelo)
                listOfFields.Add("Autocompensante") : listOfValues.Add(CShort(If(elem.Autocompensante, 1, 0)))
                listOfFields.Add("QnLH") : listOfValues.Add(elem.QnLH)
                listOfFields.Add("Material") : listOfValues.Add(elem.Material)
                listOfFields.Add("Dint") : listOfValues.Add(elem.Dint)
                listOfFields.Add("Ks") : listOfValues.Add(elem.Ks)
                listOfFields.Add("DN") : listOfValues.Add(elem.DN)
                listOfFields.Add("PN") : listOfValues.Add(elem.PN)
                listOfFields.Add("PMin") : listOfValues.Add(elem.PMin)
                listOfFields.Add("PMax") : listOfValues.Add(elem.PMax)
                listOfFields.Add("C") : listOfValues.Add(elem.C)
                listOfFields.Add("Exp") : listOfValues.Add(elem.Exp)
                listOfFields.Add("Rugosidad") : listOfValues.Add(elem.Rugosidad)
                listOfFields.Add("C_HW") : listOfValues.Add(elem.C_HW)

                bSQL.buildInsertSQL("TAB_Goteros", listOfFields, listOfValues)
                vsql.executeSQL(bSQL)
            Next
        Catch ex As Exception
            MessageBox.Show("No s'ha pogut afegir en TAB_Goteros: " + ex.Message, "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            SaveAll = False
        End Try
    End Function

End Class
