''' <summary>
''' A form where committing a choice in cbxRed stores the network name in m_SelRed and filters at
''' once through FiltraRed2("Red", name, False). OK only closes the form, so the last committed
''' filter stays in place.
''' </summary>
Public Class frmSelectRed
    Public m_SelRed As String
    Private Sub cbxRed_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxRed.SelectedIndexChanged


    End Sub

    Private Sub cbxRed_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxRed.SelectionChangeCommitted

        m_SelRed = CStr(cbxRed.SelectedItem)
        g_oGlobalsArcGis.FiltraRed2("Red", m_SelRed, False)

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        Me.Close()

    End Sub
End Class
