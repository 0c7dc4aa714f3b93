' Loads the rows returned by cTab_Desagues.GetListOfTab_Desagues into DataGridView1 when the form
' opens and again on Cancel, so Cancel throws away unsaved grid edits by reloading. Save reads the
' grid rows back into a new list of cTab_Desagues and passes the whole list to Guardar in one
' call, showing any exception message in a box. Closing the form disposes it, clears the shared
' theTab_DesaguesForm variable and makes g_App visible again. A left double-click opens
' FrmRegional as a modal dialog for this form.
Option Compare Text

Public Class FrmTab_Desagues

    Private Sub FrmTab_Desagues_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' ---------------------------------------
        g_oRegional.UpdateControlText("", Me)
        ' ---------------------------------------

        ' ---- BLOQUE CÓDIGO OBLIGATORIO ----

        Dim lTabDesagues As List(Of cTab_Desagues)
        Dim ClTabDesagues As New cTab_Desagues
        lTabDesagues = ClTabDesagues.GetListOfTab_Desagues()
        FillDGrid(lTabDesagues)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch, and clearing first stops repeated loads from adding
    ''' duplicate rows. The counter i holds the index of the row just added, so each object fills
    ''' its own row with ID, DN and both diameter values.
    ''' </summary>
    Private Sub FillDGrid(ByVal lTabDesagues As List(Of cTab_Desagues))
        With DataGridView1
            .Rows.Clear()
            Dim i As Integer = 0
            For Each obj As cTab_Desagues In lTabDesagues
                .Rows.Add()
                .Rows(i).Cells("ID").Value = obj.ID
                .Rows(i).Cells("DN").Value = obj.DN
                .Rows(i).Cells("Tub_DintMin").Value = obj.Tub_DintMin
                .Rows(i).Cells("Tub_DintMax").Value = obj.Tub_DintMax
                i += 1
            Next
        End With
    End Sub
    ''' <summary>
    ''' Turns on adding, deleting and resizing, hides the ID column and sets the header captions the
    ''' user sees.
    ''' </summary>
    Public Sub ConfiGrid()
        With DataGridView1
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True
            .AllowUserToResizeColumns = True
            .Columns("ID").Visible = False
            .Columns("DN").HeaderText = "DN "" "
            .Columns("Tub_DintMin").HeaderText = "DintMin"
            .Columns("Tub_DintMax").HeaderText = "Dint. Tuberia (mm)"
        End With
    End Sub

    ''' <summary>
    ''' The form is disposed before the shared variable is set to Nothing, so theTab_DesaguesForm no
    ''' longer points at the disposed form.
    ''' </summary>
    Private Sub FrmTab_Desagues_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        theTab_DesaguesForm.Dispose()
        g_App.Visible = True
        theTab_DesaguesForm = Nothing
    End Sub

    Private Sub Form(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
        ' ---------------------------------------
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' Only a left double-click gets here. FrmRegional receives this form's name and instance,
        ' is shown modally with ArcMap's window as owner, and is disposed once it closes.
        Dim frm As New FrmRegional
        frm.m_FormName = Me.Name
        frm.m_theForm = Me
        frm.ShowDialog(g_oGlobalsArcGis.ArcMapOwner)
        frm.Dispose()
        ' ---------------------------------------
    End Sub

    Private Sub cmdCancelar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.Click
        Dim lTabDesagues As List(Of cTab_Desagues)
        Dim ClTabDesagues As New cTab_Desagues
        lTabDesagues = ClTabDesagues.GetListOfTab_Desagues()
        FillDGrid(lTabDesagues)
    End Sub

    Private Sub cmdGuardar_Click(sender As System.Object, e As System.EventArgs) Handles cmdGuardar.Click
        Try
            Dim l_items As New List(Of cTab_Desagues)
            ' recorro el grid recogiendo 
            With DataGridView1

                ' Skips the last row, which is the empty new-row placeholder the grid shows when
                ' adding rows is allowed. For example, 3 data rows give RowCount 4, and j runs
                ' from 0 to 2.
                For j = 0 To .RowCount - 2
                    Dim reg As New cTab_Desagues
                    ' An ID cell left as Nothing converts to 0 through CLng.
                    reg.ID = CLng(.Rows(j).Cells("ID").Value)
                    ' The dot becomes the current culture's decimal separator before CDbl parses,
                    ' e.g. "52.4" becomes "52,4" where that separator is a comma. An empty cell makes CDbl throw.
                    reg.Tub_DintMax = CDbl(Replace(CStr(.Rows(j).Cells("Tub_DintMax").Value), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                    reg.DN = CStr(.Rows(j).Cells("DN").Value)
                    l_items.Add(reg)
                Next
            End With

            ' All rows go to Guardar together. Any conversion or save error falls into the Catch,
            ' which only shows its message and leaves the grid as edited.
            Dim oclass As New cTab_Desagues
            oclass.Guardar(l_items)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
