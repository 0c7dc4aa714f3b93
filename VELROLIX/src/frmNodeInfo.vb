Option Compare Text

''' <summary>
''' Mode of the node/arc information tool: "Información" (chkAt) opens the form of the clicked
''' node; "Perfil" (chkPer) takes two node clicks and opens their profile chart. The two modes
''' exclude each other; choosing "Perfil" starts a new profile.
''' </summary>
Public Class frmNodeInfo

    Private Sub frmNodeInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
    End Sub

    Private Sub chkAt_CheckedChanged(sender As Object, e As EventArgs) Handles chkAt.CheckedChanged
        If chkAt.Checked Then chkPer.Checked = False
    End Sub

    Private Sub chkPer_CheckedChanged(sender As Object, e As EventArgs) Handles chkPer.CheckedChanged
        If chkPer.Checked Then
            chkAt.Checked = False
            ' The next node click is the start of a new profile.
            g_theIniPerfilNode = ""
            lblPerfil.Text = "Pulse el nodo inicial y el final"
        Else
            lblPerfil.Text = ""
        End If
    End Sub

    Private Sub frmNodeInfo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The tool reads the mode on every click and shows this form again when activated, so
        ' closing it by hand only hides it.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
