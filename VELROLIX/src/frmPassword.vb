' Lets a user change a password: the old entry must match m_sOldPW, the two new entries must agree
' and be at least four characters, and the result goes to g_oLicense for the licensed user. Text
' comparison mode makes every = check here ignore case.
Option Compare Text

Public Class frmPassword
    Public m_sOldPW As String
    Dim sNewPW As String
    Public m_sUsuari As String
    Private Sub frmPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtOLDPW.UseSystemPasswordChar = True
        Me.txtNewPW1.UseSystemPasswordChar = True
        Me.txtNewPW2.UseSystemPasswordChar = True
    End Sub

    Private Sub txtNewPW2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNewPW2.TextChanged

    End Sub

    Private Sub cmdSetPW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetPW.Click

        If txtOLDPW.Text = m_sOldPW Then
            ' Both new entries must match and be four or more characters, so "abc" is refused and
            ' "abcd" passes.
            If txtNewPW1.Text = txtNewPW2.Text And Len(txtNewPW1.Text) >= 4 Then
                sNewPW = txtNewPW1.Text
                g_oLicense.SetNewPassWord(g_oLicense.oGlobals.sLicUser, sNewPW)
            Else
                MsgBox("Defina nueva contraseña!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                If theMetaSIGOPRAMform IsNot Nothing Then theMetaSIGOPRAMform.txtPW.Text = sNewPW
            End If
        Else
            MsgBox("Contraseña incorrecta!", MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If
    End Sub
    Private Sub chkVerPW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVerPW.CheckedChanged
        ' Only the new-password boxes are unmasked, and the old-password box stays hidden.
        If chkVerPW.Checked Then
            Me.txtNewPW1.UseSystemPasswordChar = False
            Me.txtNewPW2.UseSystemPasswordChar = False
        Else
            Me.txtNewPW1.UseSystemPasswordChar = True
            Me.txtNewPW2.UseSystemPasswordChar = True
        End If
    End Sub


End Class
