''' <summary>
''' Validation report: the caller writes the title into RichTextBox1 and the validator appends
''' its messages (cValidador.ShowWarnings); the form only shows them.
''' </summary>
Public Class frmSplashReport

    Private Sub cmdCerrar_Click(sender As Object, e As EventArgs) Handles cmdCerrar.Click
        Me.Close()
    End Sub

End Class
