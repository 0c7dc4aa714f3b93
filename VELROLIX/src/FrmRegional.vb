Option Compare Text

Imports System.IO
Imports System.Text

''' <summary>
''' Editor of the regional texts of a form (opened by a double-click on the catalogue forms): one
''' row per text, the form's caption (key "FORM") and each named control that shows a text (key
''' "FORM.CONTROL"). "Guardar" keeps the edited texts in g_oRegional, writes them to the texts file
''' of the language (Datos\Regional\&lt;idioma&gt;.txt) and applies them to the form at once.
''' </summary>
Public Class FrmRegional

    ''' <summary>Name of the form whose texts are edited (the key prefix).</summary>
    Public m_FormName As String
    ''' <summary>The form whose texts are edited.</summary>
    Public m_theForm As System.Windows.Forms.Form
    ' The texts shown at load, so only the edited ones are written.
    Private m_dOriginal As New Dictionary(Of String, String)

    Private Sub FrmRegional_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If m_theForm Is Nothing Then Exit Sub
        If m_FormName Is Nothing OrElse m_FormName = "" Then m_FormName = m_theForm.Name
        Me.Text = Me.Text & " " & m_FormName
        dgvTextos.Rows.Clear()
        dgvTextos.Rows.Add(UCase(m_FormName), m_theForm.Text)
        AddControlRows(m_theForm)
        For Each oRow As DataGridViewRow In dgvTextos.Rows
            m_dOriginal(CStr(oRow.Cells(0).Value)) = CStr(oRow.Cells(1).Value)
        Next
    End Sub

    Private Sub AddControlRows(ByVal oParent As System.Windows.Forms.Control)
        For Each oCtl As System.Windows.Forms.Control In oParent.Controls
            ' Only controls that show a text of their own: labels, buttons, check boxes, frames, tabs...
            If oCtl.Name <> "" AndAlso oCtl.Text <> "" AndAlso Not TypeOf oCtl Is TextBoxBase AndAlso Not TypeOf oCtl Is ComboBox _
                AndAlso Not TypeOf oCtl Is DataGridView Then
                dgvTextos.Rows.Add(UCase(m_FormName & "." & oCtl.Name), oCtl.Text)
            End If
            If oCtl.HasChildren Then AddControlRows(oCtl)
        Next
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        Dim dTextos As New Dictionary(Of String, String)
        For Each oRow As DataGridViewRow In dgvTextos.Rows
            Dim sClave As String = CStr(oRow.Cells(0).Value)
            If sClave Is Nothing OrElse sClave = "" Then Continue For
            Dim sTexto As String = If(oRow.Cells(1).Value Is Nothing, "", CStr(oRow.Cells(1).Value))
            If m_dOriginal.ContainsKey(sClave) AndAlso m_dOriginal(sClave) = sTexto Then Continue For
            dTextos(sClave) = sTexto
        Next
        If dTextos.Count = 0 Then Me.Close() : Exit Sub
        Try
            For Each kv In dTextos
                g_oRegional.dControlTextDic(kv.Key) = kv.Value
            Next
            GuardaFichero(dTextos)
            If m_theForm IsNot Nothing Then g_oRegional.UpdateControlText(m_FormName, m_theForm)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the lines of the edited keys in the texts file (same "KEY=Text" format, "\n" for
    ''' a line break) and appends the keys it did not hold.
    ''' </summary>
    Private Sub GuardaFichero(ByVal dTextos As Dictionary(Of String, String))
        Dim sFile As String = Path.Combine(Path.Combine(g_oGlobals.sDatosPath, "Regional"), g_oRegional.sIdioma & ".txt")
        Dim lLineas As New List(Of String)
        If File.Exists(sFile) Then lLineas.AddRange(File.ReadAllLines(sFile, Encoding.UTF8))
        Dim dPendientes As New Dictionary(Of String, String)(dTextos, StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To lLineas.Count - 1
            Dim s As String = lLineas(i)
            If s.TrimStart.StartsWith("#") Then Continue For
            Dim j As Integer = s.IndexOf("="c)
            If j <= 0 Then Continue For
            Dim sClave As String = UCase(s.Substring(0, j).Trim)
            If dPendientes.ContainsKey(sClave) Then
                lLineas(i) = sClave & "=" & dPendientes(sClave).Replace(vbCrLf, "\n").Replace(vbLf, "\n")
                dPendientes.Remove(sClave)
            End If
        Next
        For Each kv In dPendientes
            lLineas.Add(kv.Key & "=" & kv.Value.Replace(vbCrLf, "\n").Replace(vbLf, "\n"))
        Next
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        File.WriteAllLines(sFile, lLineas, New UTF8Encoding(False))
    End Sub

End Class
