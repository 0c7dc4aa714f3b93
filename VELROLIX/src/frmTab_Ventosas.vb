' Shows the valve table in an editable grid and writes the user's edits back to the database. Load
' and Cancel both read the list through cTab_ventosas and refill the grid with FillDGrid. Save
' copies every data row into new cTab_ventosas objects and passes them to SaveData. SaveData
' replaces the whole table in one transaction by deleting all rows and then inserting the list.
' Closing the form shows g_App again and clears the shared reference to this form.
Option Compare Text

Public Class frmTab_Ventosas

    ''' <summary>
    ''' Disposes the instance held in theTab_VentosasForm and then sets that reference to Nothing,
    ''' so the global no longer points at this form.
    ''' </summary>
    Private Sub frmTab_Ventosas_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        theTab_VentosasForm.Dispose()
        g_App.Visible = True
        theTab_VentosasForm = Nothing
    End Sub

    ''' <summary>
    ''' A left double-click opens FrmRegional as a modal dialog, passing this form's name and
    ''' instance, and disposes the dialog once it returns.
    ''' </summary>
    Private Sub Form(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
        If e.Button = MouseButtons.Left Then
            Dim formRegional As FrmRegional
            formRegional = New FrmRegional()
            formRegional.m_FormName = Name  ' the active form name
            formRegional.m_theForm = Me
            formRegional.ShowDialog(g_oGlobalsArcGis.ArcMapOwner)
            formRegional.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The form's control texts are updated before the data is read. The connection object is
    ''' disposed as soon as the list has been fetched.
    ''' </summary>
    Private Sub frmTab_Ventosas_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_oRegional.UpdateControlText("", Me)
        '' Cargamos los datos y los mostramos
        Dim lTabVentosass As List(Of cTab_ventosas)
        Dim oTabVentosas As cTab_ventosas = New cTab_ventosas(g_oGlobals.sConnString)
        lTabVentosass = oTabVentosas.GetListOfTab_Ventosas
        oTabVentosas.Dispose()
        FillDGrid(lTabVentosass)
    End Sub

    ''' <summary>
    ''' These column names must match the ones FillDGrid and cmdGuardar_Click use. ObjectID is
    ''' hidden but kept, so each row's id goes back to the database on save.
    ''' </summary>
    Public Sub ConfiGrid()
        With DataGridView1
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True
            .AllowUserToResizeColumns = True
            .Columns("ObjectID").Visible = False
            .Columns("DN").HeaderText = "DN"
            .Columns("QMin").HeaderText = "Q Min (m3/h)"
            .Columns("QMax").HeaderText = "Q Max (m3/h)"
            .Columns("Tipo").HeaderText = "(V)entosa, (A)ductor"

        End With
    End Sub
    ''' <summary>
    ''' Rows.Clear empties the grid first, so calling this again replaces the rows instead of adding
    ''' to them. The counter i indexes the row just added, so three items fill rows 0 to 2.
    ''' </summary>
    Private Sub FillDGrid(ByVal lTabVentosass As List(Of cTab_ventosas))
        With DataGridView1
            .Rows.Clear()
            Dim i As Integer = 0
            For Each oTabVentosas As cTab_ventosas In lTabVentosass
                .Rows.Add()
                .Rows(i).Cells("ObJectID").Value = oTabVentosas.OBJECTID
                .Rows(i).Cells("DN").Value = oTabVentosas.DVentosa
                .Rows(i).Cells("QMin").Value = oTabVentosas.Qmin
                .Rows(i).Cells("QMax").Value = oTabVentosas.QMax
                .Rows(i).Cells("Tipo").Value = oTabVentosas.Tipo
                i += 1
            Next
        End With
    End Sub

    ''' <summary>
    ''' Returns True only after the commit. A failed delete, a failed insert or an exception rolls
    ''' back, so the table keeps its earlier contents.
    ''' </summary>
    Private Function SaveData(ByVal lTabVentosass As List(Of cTab_ventosas)) As Boolean
        Dim oTabventosas As cTab_ventosas
        oTabventosas = New cTab_ventosas(g_oGlobals.sConnString)
        Try
            oTabventosas.vsql.useTransaction(IsolationLevel.Unspecified)
            If Not oTabventosas.DeleteSAllRecords Then
                oTabventosas.vsql.rollbackTransaction
                oTabventosas.vsql.closeConnection
                Return False
            End If
            If Not oTabventosas.SaveAll(lTabVentosass) Then
                oTabventosas.vsql.rollbackTransaction
                oTabventosas.vsql.closeConnection
                Return False
            End If
            oTabventosas.vsql.commitTransaction
            oTabventosas.vsql.closeConnection
            oTabventosas.Dispose
            Return True
        Catch ex As Exception
            oTabventosas.vsql.rollbackTransaction
            oTabventosas.vsql.closeConnection
            oTabventosas.Dispose
            Dim sMsg As String = ex.Message() + ex.StackTrace()
            MsgBox(sMsg)
            Return False
        End Try
    End Function

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        Try
            Dim lTabVentosass As List(Of cTab_ventosas) = New List(Of cTab_ventosas)
            With DataGridView1
                ' RowCount - 2 skips the trailing blank row the grid shows for adding new entries.
                ' Three data rows plus that blank row give RowCount 4, so i runs from 0 to 2.
                For i = 0 To (.RowCount - 2)
                    ' These objects get no connection string; here they only carry values to
                    ' SaveAll.
                    Dim oTabventosas As cTab_ventosas = New cTab_ventosas()
                    oTabventosas.OBJECTID = .Rows(i).Cells("ObJectID").Value
                    ' A decimal point is turned into the current culture's decimal separator, so
                    ' "2.5" and "2,5" are stored the same way where that separator is a comma.
                    oTabventosas.Qmin = Replace(CStr(.Rows(i).Cells("QMin").Value), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    oTabventosas.QMax = Replace(CStr(.Rows(i).Cells("QMax").Value), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    oTabventosas.DVentosa = CStr(.Rows(i).Cells("DN").Value)
                    oTabventosas.Tipo = CStr(.Rows(i).Cells("Tipo").Value)
                    lTabVentosass.Add(oTabventosas)
                Next
            End With
            SaveData(lTabVentosass)
        Catch ex As Exception
            Dim sMsg As String = ex.Message()
            MsgBox(sMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Throws away unsaved edits by reloading the rows from the database, as the Load handler does.
    ''' </summary>
    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        '' Cargamos los datos y los mostramos
        Dim lTabVentosass As List(Of cTab_ventosas)
        Dim oTabVentosas As cTab_ventosas = New cTab_ventosas(g_oGlobals.sConnString)
        lTabVentosass = oTabVentosas.GetListOfTab_Ventosas
        oTabVentosas.Dispose
        FillDGrid(lTabVentosass)
    End Sub
End Class
