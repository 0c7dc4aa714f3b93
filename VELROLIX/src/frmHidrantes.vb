' Shows the TAB_Hidrantes table from the geodatabase in an editable grid and writes each changed
' cell straight back with SQL updates inside a workspace transaction. On load the form uses the
' shared workspace as its transaction object and fills the grid. CellEnter records a cell's value,
' and CellEndEdit compares it with the edited value, opening a transaction on the first real
' change. Button1 commits, Button2 aborts and reloads, and closing the form asks whether to commit
' a pending transaction before the shared form reference is disposed and cleared.
Imports ESRI.ArcGIS.Geodatabase
Public Class frmHidrantes
    ''' <summary>
    ''' The value on entry and the value after editing; an update is issued only when they differ.
    ''' </summary>
    Private m_InCellVal As String, m_OutCellVal As String
    Private m_Transaction As ITransactions
    Private Sub frmDNTomas_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_Transaction IsNot Nothing Then
            Dim resp As MsgBoxResult
            ' The prompt appears only when an edit has opened a transaction; otherwise the form
            ' just closes.
            If m_Transaction.InTransaction = True Then
                resp = MsgBox("Desea guardar cambios?", MsgBoxStyle.YesNo, "SIGOPRAM")
                If resp = MsgBoxResult.Yes Then
                    m_Transaction.CommitTransaction()
                Else
                    m_Transaction.AbortTransaction()
                End If
            End If
            theHidrantesForm.Dispose() : theHidrantesForm = Nothing
        Else
            theHidrantesForm.Dispose() : theHidrantesForm = Nothing
        End If
    End Sub

    Private Sub FillTabHidrantesForm()
        Dim lFields() As String
        Dim pCursor As ICursor = getTabCursorFromGeodatabase(g_GeoPath, "TAB_Hidrantes", "", False, "", "", "")
        Dim pRow As IRow = pCursor.NextRow()

        With DataGridView1
            ' The grid is cleared first so the counter i always equals the index of the row that
            ' Rows.Add just appended.
            .Rows.Clear()
            Dim i As Integer = 0
            Do While Not pRow Is Nothing
                lFields = Split("ObjectID,TIpo2,Precio,DN_CUELLO,Q_Min,Q_Max", ",")
                .Rows.Add()
                .Rows(i).Cells("ObjectID").Value = pRow.Value(pRow.Fields.FindField("ObjectID"))
                .Rows(i).Cells("TIpo2").Value = pRow.Value(pRow.Fields.FindField("Tipo2"))
                .Rows(i).Cells("Precio").Value = pRow.Value(pRow.Fields.FindField("Precio"))
                .Rows(i).Cells("DN_CUELLO").Value = pRow.Value(pRow.Fields.FindField("DN_CUELLO"))
                .Rows(i).Cells("Q_Min").Value = pRow.Value(pRow.Fields.FindField("Q_Min"))
                .Rows(i).Cells("Q_Max").Value = pRow.Value(pRow.Fields.FindField("Q_Max"))
                pRow = pCursor.NextRow()
                i = i + 1
            Loop
        End With
        ' The cursor is a COM object, so it is released explicitly once every row has been read.
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
    End Sub

    Private Sub frmDNTomas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The shared workspace is used through its ITransactions interface for commit and abort.
        m_Transaction = g_workspace
        FillTabHidrantesForm()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            m_Transaction.CommitTransaction()
        Catch ex As Exception
            ' A failed commit aborts the transaction, so every pending edit is discarded.
            m_Transaction.AbortTransaction()
            MsgBox(Err.Description)
            Exit Sub
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        m_Transaction.AbortTransaction()
        ' The grid is reloaded so it shows the stored values again after the abort.
        FillTabHidrantesForm()
    End Sub

    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        Dim filedName As String, rowObjectId As Long
        m_OutCellVal = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        If m_InCellVal <> m_OutCellVal Then
            ' The transaction is started on the first changed cell and stays open until it is
            ' committed or aborted.
            If Not m_Transaction.InTransaction Then m_Transaction.StartTransaction()
            rowObjectId = DataGridView1.Rows(e.RowIndex).Cells("OBJECTID").Value
            filedName = DataGridView1.Columns(e.ColumnIndex).Name
            ' TIPO2 and DN_CUELLO are written as quoted text with single quotes doubled. Other
            ' columns are written only when the value is numeric, using invariant formatting;
            ' under a comma-decimal culture, "3,5" becomes 3.5. Non-numeric text is not saved.
            If UCase(filedName) = "TIPO2" Or UCase(filedName) = "DN_CUELLO" Then
                g_workspace.ExecuteSQL("Update Tab_Hidrantes Set " & filedName & "='" & Replace(m_OutCellVal, "'", "''") & "' Where OBJECTID=" & rowObjectId)
            ElseIf IsNumeric(m_OutCellVal) Then
                g_workspace.ExecuteSQL("Update Tab_Hidrantes Set " & filedName & "=" & CDbl(m_OutCellVal).ToString(System.Globalization.CultureInfo.InvariantCulture) & " Where OBJECTID=" & rowObjectId)
            End If
        End If
    End Sub

    Private Sub DataGridView1_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        m_InCellVal = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub

    Private Sub DataGridView1_CellLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellLeave
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
End Class
