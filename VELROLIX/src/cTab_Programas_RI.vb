' Reads the TAB_Programas_RI table and folds its rows into one object per ID and S/T type, each
' carrying the list of Turno values from the matching rows. It can also delete every row of one
' Red and fetch the next OBJECTID through a stored procedure. Only the connection-string
' constructor sets bSQL and vsql, and each data method needs both. Each method builds its
' statement into bSQL and then runs it through vsql straight away. Option Compare Text makes the
' string = tests in the grouping case-insensitive, so "s" matches "S".
Option Compare Text
Imports System.Data.OleDb
Imports System.Windows.Forms


Public Class cTab_Programas_RI

    Implements IDisposable

    Public OBJECTID As Long
    Public ID As String
    Public Property Nom As String
    Public Property Red As String
    ''' <summary>
    ''' Filled only on grouped entries. It is created with the object, so Count is 0 rather than
    ''' failing on an entry that got no turns.
    ''' </summary>
    Public Property lST As New List(Of Integer)

    ''' <summary>
    ''' Holds one row's Turno value until grouping copies it into lST. It stays 0 when the column is
    ''' null.
    ''' </summary>
    Private Property TempTurno As Integer

    Public Property S_T As String
    ''' <summary>
    ''' Holds the statement last built by buildSelectSQL or buildDeleteSQL, which the following vsql
    ''' call then executes.
    ''' </summary>
    Private bSQL As SQLBuilder
    Public vsql As SQLManager


    Public Overrides Function ToString() As String
        Return "Red:" + ID + " Nom:" + Nom + " Turnos=" + CStr(lST.Count)
    End Function

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    'ORACLE
    'costructor, based on the drainage lines path
    Public Sub New(pRutaObres As String)
       
        Dim sMyDB As String = pRutaObres
        ' The test ignores case, so "provider=sqloledb;..." also selects builder 1. Any other
        ' string, including an empty one, selects builder 2.
        If (InStr(UCase(sMyDB), UCase("Provider=SQLOLEDB")) > 0) Then
            bSQL = New SQLBuilder(1) ' for SQL SERVER
        Else
            bSQL = New SQLBuilder(2) ' ACCESS database
        End If

        'creates an instance of a sql manager..
        Try
            ' If this throws, the message is shown and vsql stays Nothing while bSQL is already
            ' set.
            vsql = New SQLManager(sMyDB)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show("Error creating connection objects TAB_Programas_RI: " + ex.Message + ex.StackTrace, "SIGOPRAM ")
            Exit Sub
        End Try

    End Sub

    Public Function GetListOfElements() As List(Of cTab_Programas_RI)


        Dim oListOfPrograms As New List(Of cTab_Programas_RI)

        Dim sColumnNames As String
        Dim m_OleDbParameterCollection As New ArrayList()
        Dim sFilter As String = String.Empty

        sColumnNames = " OBJECTID, ID, Nom, Turno, RED, S_T"


        Dim sTable As String = " TAB_Programas_RI "
        ' The empty filter selects every row of the table.
        bSQL.buildSelectSQL(sColumnNames, sTable, sFilter, m_OleDbParameterCollection)

        'creates a new obect list..
        Dim oListOfBD As New List(Of cTab_Programas_RI)
        oListOfBD.Clear()

        Dim oTabProgramas As cTab_Programas_RI
        Try

            Dim m_ds As DataSet = vsql.getDataSet(bSQL, sTable)

            'iterates on the registers
            If (m_ds.Tables(0).Rows.Count > 0) Then
                For i As Int16 = 0 To m_ds.Tables(0).Rows.Count - 1

                    oTabProgramas = New cTab_Programas_RI
                    oTabProgramas.OBJECTID = m_ds.Tables(0).Rows(i)("OBJECTID")

                    ' A null column leaves the field at its default: Nothing for strings, 0 for
                    ' TempTurno.
                    If m_ds.Tables(0).Rows(i)("ID").GetType().ToString <> "System.DBNull" Then
                        oTabProgramas.ID = m_ds.Tables(0).Rows(i)("ID")
                    End If

                    If m_ds.Tables(0).Rows(i)("NOM").GetType().ToString <> "System.DBNull" Then
                        oTabProgramas.Nom = m_ds.Tables(0).Rows(i)("NOM")
                    End If

                    If m_ds.Tables(0).Rows(i)("Turno").GetType().ToString <> "System.DBNull" Then
                        oTabProgramas.TempTurno = m_ds.Tables(0).Rows(i)("Turno")
                    End If

                    If m_ds.Tables(0).Rows(i)("RED").GetType().ToString <> "System.DBNull" Then
                        oTabProgramas.Red = m_ds.Tables(0).Rows(i)("Red")
                    End If

                    If m_ds.Tables(0).Rows(i)("S_T").GetType().ToString <> "System.DBNull" Then
                        oTabProgramas.S_T = m_ds.Tables(0).Rows(i)("S_T")
                    End If

                    oListOfBD.Add(oTabProgramas)
                Next

            Else
                oTabProgramas = Nothing
            End If


            'SORT BY ID
            oListOfBD = oListOfBD.OrderBy(Function(w) w.ID).ToList

            'RECORREMOS PER CADA DADA QUE CAL AFEGIR
            Dim lTipos As New List(Of String)
            lTipos.Add("S")
            lTipos.Add("T")
            ' Example rows (A,S,1), (A,T,2), (A,S,3). The S pass creates entry (A,S) with turns
            ' [1,3]; a T row finds no match and adds nothing to it. The T pass first adds an empty
            ' placeholder for the S row, then creates (A,T) with [2].
            For Each sTipos In lTipos

                For Each oTabProg In oListOfBD
                    'busca el elemento
                    Dim oTabProgramaToAdd As cTab_Programas_RI = oListOfPrograms.Find(Function(w) w.ID = oTabProg.ID And w.S_T = sTipos)
                    ' A row whose type differs from sTipos still adds a blank entry here. It also
                    ' does so for any S_T value other than S or T.
                    If oTabProgramaToAdd Is Nothing Then
                        oTabProgramaToAdd = New cTab_Programas_RI
                        oListOfPrograms.Add(oTabProgramaToAdd)
                    End If

                    ' Nom ends up as the Nom of the last matching row for that ID and type.
                    If oTabProg.S_T = sTipos Then
                        oTabProgramaToAdd.ID = oTabProg.ID
                        oTabProgramaToAdd.Nom = oTabProg.Nom
                        oTabProgramaToAdd.S_T = oTabProg.S_T
                        'AFEGIM EL TURNO
                        oTabProgramaToAdd.lST.Add(oTabProg.TempTurno)
                    End If

                Next

            Next

            m_ds.Dispose()

            'retornamos los elementos..
            oListOfPrograms = oListOfPrograms.FindAll(Function(w) w.lST.Count > 0)
            Return oListOfPrograms

        Catch ex As Exception

            oListOfPrograms = Nothing
            Windows.Forms.MessageBox.Show("Could not recover the Tab_Programas_RI: " + ex.Message + ex.StackTrace, "SIGOPRAM")

        End Try

        ' Reached only after an exception (shown above), so the caller gets an empty list rather
        ' than the ungrouped rows read before the failure.
        Return New List(Of cTab_Programas_RI)


    End Function

    'IMPLEMENTS DISPOSABLE...
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' The connection is closed whether or not disposing is True. disposedValue makes any
            ' later call a no-op.
            If Me.vsql IsNot Nothing Then Me.vsql.closeConnection()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    Public Function DeleteSAllRecords(aRed As String) As Boolean

        Dim blSuc As Boolean = True
        Dim m_OleDbParameterCollection As New ArrayList()

        Try

            Dim sTabla As String = "TAB_Programas_RI"
            ' Doubling single quotes keeps aRed inside the string literal, so the parameter
            ' collection stays empty. Every row whose red equals aRed is deleted.
            Dim SQLFilter As String = "red='" + Replace(aRed, "'", "''") + "'"
            bSQL.buildDeleteSQL(sTabla, SQLFilter, m_OleDbParameterCollection)

            vsql.executeSQL(bSQL)

        Catch ex As Exception
            MessageBox.Show("Error al eliminar TAB_Programas_RI", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Callers learn of a failure only through False, after the message box.
            blSuc = False
        End Try


        Return blSuc

    End Function

    ''Returns the next available objectid from a given table
    Public Function GetNextObjectID(sTabName As String) As Long

        Dim m_OleDbParameterCollection As New ArrayList()

        ' The procedure receives the table name and the fixed owner "DBO".
        m_OleDbParameterCollection.Add(bSQL.createSQLParameter("@sTaula", OleDbType.VarChar, sTabName, False))
        m_OleDbParameterCollection.Add(bSQL.createSQLParameter("@sPropietari", OleDbType.VarChar, "DBO", False))
        m_OleDbParameterCollection.Add(bSQL.createSQLParameter("@OBJECTID", OleDbType.Integer, Nothing, True))

        Try

            Dim result As Object = Me.vsql.ExecuteProcedure("dbo.GETOBJECTID", m_OleDbParameterCollection)
            ' Whatever ExecuteProcedure returns is converted with CLng. Any exception, including a
            ' failed conversion, yields -1 instead, so callers must check for it before using the
            ' value as an id.
            Return CLng(result)
        Catch ex As Exception
            MessageBox.Show(" No es pot recuperar el següent objectid de '" + sTabName + "'", "JALVOTRO", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return -1
        End Try

    End Function


End Class
