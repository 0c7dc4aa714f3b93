Option Compare Text
Imports System.Windows.Forms
Public Class frm_SeccionesTipo
    Private m_oSecTipo As cTab_SeccionesTipo
    Private m_lSecTipo As List(Of cTab_SeccionesTipo)
    Private m_bIsLoading As Boolean = True

    ''' <summary>
    ''' With an empty list, no row is selected and m_oSecTipo stays Nothing.
    ''' </summary>
    Private Sub frm_SeccionesTipo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sTmp As New cTab_SeccionesTipo
        m_lSecTipo = sTmp.GetListOfSeccionesTipo(True)
        If m_lSecTipo.Count > 0 Then
            FillDGrid(0)
        Else
            FillDGrid(-1)
        End If

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    ''' <summary>
    ''' This is the reverse of dIBUJA: values stored in metres are multiplied by 100 for the cm
    ''' boxes (BaseCama 0.1 shows as "10").
    ''' </summary>
    Private Sub FillForm(ByVal oSecTipo As cTab_SeccionesTipo)
        txtDN.Text = oSecTipo.DExt_mm
        txtProfTotal_Zanja.Text = oSecTipo.ProfTotal
        txtE1.Text = oSecTipo.BaseCama * 100
        txtd.Text = oSecTipo.SobreAnchoBase * 100
        txtAlfa.Text = oSecTipo.Alfa
        txtE2.Text = oSecTipo.Recobrimento * 100
        txtZH3.Text = oSecTipo.HCambioTalude
        txtTV.Text = oSecTipo.HTVegetal * 100
        txta.Text = oSecTipo.SobreAnchoTV * 100
        txtPend1.Text = oSecTipo.PendTalud1
        txtPend2.Text = oSecTipo.PendTalud2
        txtLTotalMax.Text = oSecTipo.LTotalMax
        txtZona1Extra.Text = oSecTipo.H1Extra * 100
        txtH3Corte.Text = oSecTipo.HCorteMat3
        ' A non-empty material list is read as having at least four entries.
        If oSecTipo.lMateriales.Count > 0 Then
            txtMat1.Text = oSecTipo.lMateriales(0)
            txtMat2.Text = oSecTipo.lMateriales(1)
            txtMat3.Text = oSecTipo.lMateriales(2)
            txtMat4.Text = oSecTipo.lMateriales(3)
        End If
        If oSecTipo.booH2Fija = True Then
            optH2Fija.Checked = True
            optHClave.Checked = False
        Else
            optH2Fija.Checked = False
            optHClave.Checked = True

        End If
        If oSecTipo.ComputaV0 = 1 Then
            chkVol0.CheckState = CheckState.Checked
        Else
            chkVol0.CheckState = CheckState.Unchecked
        End If
        If oSecTipo.ComputaV1 = 1 Then
            chkVol1.CheckState = CheckState.Checked
        Else
            chkVol1.CheckState = CheckState.Unchecked
        End If

        If oSecTipo.ComputaV2 = 1 Then
            chkVol2.CheckState = CheckState.Checked
        Else
            chkVol2.CheckState = CheckState.Unchecked
        End If

        If oSecTipo.ComputaV3 = 1 Then
            chkVol3.CheckState = CheckState.Checked
        Else
            chkVol3.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Drawing is skipped when there is no current type or it has no materials.
    ''' </summary>
    Private Sub cmdDibujar_Click(sender As Object, e As EventArgs) Handles cmdDibujar.Click

        If m_oSecTipo IsNot Nothing AndAlso m_oSecTipo.lMateriales.Count > 0 Then
            m_oSecTipo.CalcularSecTipo(m_oSecTipo, txtDN.Text, txtProfTotal_Zanja.Text, 0)
            m_oSecTipo.DibujaSeccionTipo(PictureBox1, False, m_oSecTipo.Nom & " DN: " & txtDN.Text)
        End If

    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If e.RowIndex < 0 Then Exit Sub
        m_oSecTipo = m_lSecTipo(e.RowIndex)
        FillForm(m_oSecTipo)
        If m_oSecTipo.lMateriales.Count > 0 Then
            m_oSecTipo.CalcularSecTipo(m_oSecTipo, txtDN.Text, txtProfTotal_Zanja.Text, 0)
            m_oSecTipo.DibujaSeccionTipo(PictureBox1, False, m_oSecTipo.Nom & " DN: " & txtDN.Text)
        End If

    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        Dim st As New cTab_SeccionesTipo(m_oSecTipo)
        ' The new type copies the current one (the defaults, with the four materials "0" that Guardar
        ' needs, when there is none) and takes the next ID after the largest in the list (1 in an
        ' empty list). Its name is left blank.
        If st.lMateriales.Count = 0 Then st.lMateriales.AddRange({"0", "0", "0", "0"})
        st.ID = If(m_lSecTipo.Count > 0, m_lSecTipo.Max(Function(w) w.ID), 0) + 1
        st.Nom = ""
        m_lSecTipo.Add(st)
        m_oSecTipo = st
        FillDGrid(m_lSecTipo.Count - 1)
    End Sub
    ''' <summary>
    ''' Raises m_bIsLoading while the grid is rebound. The source is cleared first so the grid picks
    ''' up items added to or removed from the list, and its position is refreshed (after a removal
    ''' Mono's grid took its current row past the list's end). The selected row becomes the current
    ''' one and its type is shown in the boxes and drawn. A selectedRow below 0 (an empty list)
    ''' leaves no current type.
    ''' </summary>
    Private Sub FillDGrid(ByVal selectedRow As Integer)
        m_bIsLoading = True
        DataGridView1.DataSource = Nothing
        CType(BindingContext(m_lSecTipo), CurrencyManager).Refresh()
        DataGridView1.DataSource = m_lSecTipo
        DataGridView1.Columns(0).Width = 20
        DataGridView1.Columns(1).Width = 180
        ' Mono's grid binds the columns of a List read-only; the name is typed in its cell.
        DataGridView1.Columns(1).ReadOnly = False
        If selectedRow >= 0 Then
            DataGridView1.CurrentCell = DataGridView1.Rows(selectedRow).Cells(0)
            DataGridView1.Rows(selectedRow).Selected = True
            m_oSecTipo = m_lSecTipo(selectedRow)
            FillForm(m_oSecTipo)
            cmdDibujar_Click(Nothing, Nothing)
        Else
            m_oSecTipo = Nothing
        End If
        m_bIsLoading = False
    End Sub
    Private Sub txtZH3_KeyUp(sender As Object, e As KeyEventArgs) Handles txtd.KeyUp, txtPend2.KeyUp, txtPend1.KeyUp, txtProfTotal_Zanja.KeyUp, txtTV.KeyUp, txtZH3.KeyUp, txtE1.KeyUp, txtE2.KeyUp, txtAlfa.KeyUp, txtDN.KeyUp, txta.KeyUp, txtH3Corte.KeyUp, txtLTotalMax.KeyUp, txtZona1Extra.KeyUp, txtMat1.KeyUp, txtMat2.KeyUp, txtMat3.KeyUp, txtMat4.KeyUp

        ' Empty boxes get a value before the redraw: the slope boxes get 10000, every other box
        ' gets 0.
        If sender.Name = "txtPend1" Or sender.Name = "txtPend2" Then
            If sender.text = "" Then sender.text = "10000"
        Else
            If sender.text = "" Then sender.text = "0"
        End If

        dIBUJA()
    End Sub
    ''' <summary>
    ''' Copies every box back into the current type and redraws it. Boxes labelled in cm are divided
    ''' by 100 to get metres (txtE1 "10" gives BaseCama 0.1). The others are taken as typed. Any
    ''' text that is not numeric becomes 0. With no current type (an empty list) it does nothing.
    ''' </summary>
    Private Sub dIBUJA()
        If m_oSecTipo Is Nothing Then Exit Sub
        m_oSecTipo.BaseCama = If(IsNumeric(txtE1.Text), txtE1.Text / 100, 0)
        m_oSecTipo.H1Extra = If(IsNumeric(txtZona1Extra.Text), txtZona1Extra.Text / 100, 0)
        m_oSecTipo.SobreAnchoBase = If(IsNumeric(txtd.Text), txtd.Text / 100, 0)
        m_oSecTipo.Alfa = If(IsNumeric(txtAlfa.Text), txtAlfa.Text, 0)
        m_oSecTipo.Recobrimento = If(IsNumeric(txtE2.Text), txtE2.Text / 100, 0)
        m_oSecTipo.HCambioTalude = If(IsNumeric(txtZH3.Text), txtZH3.Text, 0)
        m_oSecTipo.HTVegetal = If(IsNumeric(txtTV.Text), txtTV.Text / 100, 0)
        m_oSecTipo.SobreAnchoTV = If(IsNumeric(txta.Text), txta.Text / 100, 0)
        m_oSecTipo.PendTalud1 = If(IsNumeric(txtPend1.Text), txtPend1.Text, 0)
        m_oSecTipo.PendTalud2 = If(IsNumeric(txtPend2.Text), txtPend2.Text, 0)
        m_oSecTipo.DExt_mm = If(IsNumeric(txtDN.Text), txtDN.Text, 0)
        m_oSecTipo.ProfTotal = If(IsNumeric(txtProfTotal_Zanja.Text), txtProfTotal_Zanja.Text, 0)
        m_oSecTipo.LTotalMax = If(IsNumeric(txtLTotalMax.Text), txtLTotalMax.Text, 0)
        m_oSecTipo.HCorteMat3 = If(IsNumeric(txtH3Corte.Text), txtH3Corte.Text, 0)
        ' The list is rebuilt with exactly four entries, in the order Mat1 to Mat4, because
        ' FillForm reads indexes 0 to 3.
        m_oSecTipo.lMateriales.Clear()
        m_oSecTipo.lMateriales.Add(txtMat1.Text)
        m_oSecTipo.lMateriales.Add(txtMat2.Text)
        m_oSecTipo.lMateriales.Add(txtMat3.Text)
        m_oSecTipo.lMateriales.Add(txtMat4.Text)
        m_oSecTipo.ComputaV0 = If(chkVol0.Checked = True, 1, 0)
        m_oSecTipo.ComputaV1 = If(chkVol1.Checked = True, 1, 0)
        m_oSecTipo.ComputaV2 = If(chkVol2.Checked = True, 1, 0)
        m_oSecTipo.ComputaV3 = If(chkVol3.Checked = True, 1, 0)
        m_oSecTipo.CalcularSecTipo(m_oSecTipo, m_oSecTipo.DExt_mm, m_oSecTipo.ProfTotal, 0)
        m_oSecTipo.DibujaSeccionTipo(PictureBox1, False, m_oSecTipo.Nom & " DN: " & txtDN.Text)
    End Sub
    Private Sub txtZH3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPend1.KeyPress, txtPend2.KeyPress, txtProfTotal_Zanja.KeyPress, txtTV.KeyPress, txtZH3.KeyPress, txtE1.KeyPress, txtE2.KeyPress, txtAlfa.KeyPress, txtDN.KeyPress, txtd.KeyPress, txta.KeyPress, txtZona1Extra.KeyPress, txtMat1.KeyPress, txtMat2.KeyPress, txtMat3.KeyPress, txtMat4.KeyPress

        ' TrapKey decides whether the key is blocked. A '.' is turned into ',', and a comma is let
        ' through only if the box has no comma yet, matching values like "1,8".
        e.Handled = TrapKey(Asc(e.KeyChar), True)

        If e.KeyChar = "." Then e.KeyChar = ","
        Dim thisTextBox As TextBox = sender
        If (e.KeyChar = ",") And (thisTextBox.Text.IndexOf(",") = -1) Then
            e.Handled = False
        End If
        ' Enter moves focus to the next control instead of being typed.
        If e.KeyChar = ChrW(Keys.Enter) Then Me.GetNextControl(thisTextBox, True).Focus()

    End Sub


    ''' <summary>
    ''' Clears the form reference and shows g_App again.
    ''' </summary>
    Private Sub frm_SeccionesTipo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If theSeccionesTipoForm IsNot Nothing Then
            theSeccionesTipoForm.Dispose()
            theSeccionesTipoForm = Nothing
            g_App.Visible = True
        End If
    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemove.Click
        ' Removal is ignored while the grid is being rebound or when no cell is selected.
        If m_bIsLoading OrElse DataGridView1.SelectedCells.Count = 0 Then Exit Sub
        Dim i As Integer = DataGridView1.SelectedCells(0).RowIndex
        m_lSecTipo.RemoveAt(i)
        ' Keeps the same index selected, or the last row if the removed row was last (removing
        ' index 4 of 5 selects index 3). An emptied list gives -1, so nothing is selected.
        FillDGrid(Math.Min(i, m_lSecTipo.Count - 1))

    End Sub

    ''' <summary>
    ''' Reloads the list from its source, discarding unsaved edits, and selects the first row if any.
    ''' </summary>
    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        Dim sTmp As New cTab_SeccionesTipo
        m_lSecTipo = sTmp.GetListOfSeccionesTipo(True)
        FillDGrid(If(m_lSecTipo.Count > 0, 0, -1))
    End Sub

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        ' Saves the whole list, not just the selected type (an emptied list too, with no type selected).
        Dim sTmp As New cTab_SeccionesTipo
        sTmp.Guardar(m_lSecTipo)
    End Sub

    Private Sub frm_SeccionesTipo_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

    End Sub

    ''' <summary>
    ''' Each wheel notch steps the value by 0.01 for the depth and txtZH3 boxes, 0.1 for the slopes
    ''' and 1 for the rest (depth "3" scrolled up becomes 3.01); text that is not numeric counts as
    ''' 0. It then redraws.
    ''' </summary>
    Private Sub txtProfTotal_MouseWheel(sender As Object, e As MouseEventArgs) Handles txtd.MouseWheel, txtPend2.MouseWheel, txtPend1.MouseWheel, txtProfTotal_Zanja.MouseWheel, txtTV.MouseWheel, txtZH3.MouseWheel, txtE1.MouseWheel, txtE2.MouseWheel, txtAlfa.MouseWheel, txtDN.MouseWheel, txta.MouseWheel, txtH3Corte.MouseWheel, txtZona1Extra.MouseWheel


        Dim iVal As Double = If(IsNumeric(sender.Text), sender.Text, 0)
        Dim z As Double = 1

        If UCase(sender.name) = UCase("txtProfTotal_Zanja") Or UCase(sender.name) = UCase("txtZH3") Then
            z = 0.01
        ElseIf UCase(sender.name) = UCase("txtPend1") Or UCase(sender.name) = UCase("txtPend2") Then
            z = 0.1
        End If

        If e.Delta > 0 Then
            iVal += z
        Else
            iVal -= z
        End If
        sender.Text = iVal
        Call dIBUJA()
    End Sub

    Private Sub txtE1_TextChanged(sender As Object, e As EventArgs) Handles txtE1.TextChanged

    End Sub

    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click

    End Sub

    Private Sub txtZona1Extra_TextChanged(sender As Object, e As EventArgs) Handles txtZona1Extra.TextChanged

    End Sub

    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles Label11.Click

    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles txtMat3.TextChanged

    End Sub

    Private Sub txtMat1_TextChanged(sender As Object, e As EventArgs) Handles txtMat1.TextChanged

    End Sub

    ''' <summary>
    ''' Redraws at the new size using the values now in the boxes.
    ''' </summary>
    Private Sub frm_SeccionesTipo_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If m_oSecTipo Is Nothing Then Exit Sub
        m_oSecTipo.CalcularSecTipo(m_oSecTipo, txtDN.Text, txtProfTotal_Zanja.Text, 0)
        m_oSecTipo.DibujaSeccionTipo(PictureBox1, False, m_oSecTipo.Nom & " DN: " & txtDN.Text)
    End Sub

    Private Sub txtE2_TextChanged(sender As Object, e As EventArgs) Handles txtE2.TextChanged

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub

    Private Sub optHClave_CheckedChanged(sender As Object, e As EventArgs) Handles optHClave.CheckedChanged
        If m_oSecTipo IsNot Nothing Then
            m_oSecTipo.booH2Fija = False
            m_oSecTipo.CalcularSecTipo(m_oSecTipo, txtDN.Text, txtProfTotal_Zanja.Text, 0)
            m_oSecTipo.DibujaSeccionTipo(PictureBox1, False, m_oSecTipo.Nom & " DN: " & txtDN.Text)
        End If

    End Sub

    Private Sub optH2Fija_CheckedChanged(sender As Object, e As EventArgs) Handles optH2Fija.CheckedChanged
        If m_oSecTipo IsNot Nothing Then
            m_oSecTipo.booH2Fija = True
            m_oSecTipo.CalcularSecTipo(m_oSecTipo, txtDN.Text, txtProfTotal_Zanja.Text, 0)
            m_oSecTipo.DibujaSeccionTipo(PictureBox1, False, m_oSecTipo.Nom & " DN: " & txtDN.Text)
        End If

    End Sub

    ''' <summary>
    ''' Updates only the flag of the box that changed. Unlike the other handlers, it does not
    ''' redraw.
    ''' </summary>
    Private Sub chkVol1_CheckedChanged(sender As Object, e As EventArgs) Handles chkVol0.CheckedChanged, chkVol1.CheckedChanged, chkVol2.CheckedChanged, chkVol3.CheckedChanged
        If m_oSecTipo IsNot Nothing Then
            If UCase(sender.name) = UCase("chkVol0") Then
                m_oSecTipo.ComputaV0 = If(chkVol0.Checked = True, 1, 0)
            End If
            If UCase(sender.name) = UCase("chkVol1") Then
                m_oSecTipo.ComputaV1 = If(chkVol1.Checked = True, 1, 0)
            End If
            If UCase(sender.name) = UCase("chkVol2") Then
                m_oSecTipo.ComputaV2 = If(chkVol2.Checked = True, 1, 0)
            End If
            If UCase(sender.name) = UCase("chkVol3") Then
                m_oSecTipo.ComputaV3 = If(chkVol3.Checked = True, 1, 0)
            End If
        End If

    End Sub
End Class
