Option Compare Text

Partial Public Class ctlRedesList

    ''' <summary>A new selected network is announced to the forms that follow it.</summary>
    Private Sub cbxSimuls_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxSimuls.SelectedIndexChanged
        If cbxSimuls.SelectedIndex < 0 Then Exit Sub
        cGlobalEvents.CambiaRedEvent(Me, cbxSimuls.Text, "CambiaRed")
    End Sub

End Class
