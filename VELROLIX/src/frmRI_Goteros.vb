Option Compare Text

''' <summary>
''' Dripper line form (a lateral of drippers: emitter model, spacing, pressures, flows). No command
''' of this version opens it; it keeps only what its Designer needs: the regional texts on load.
''' </summary>
Public Class frmRI_Goteros

    Private Sub frmRI_Goteros_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If g_oRegional IsNot Nothing Then g_oRegional.UpdateControlText("", Me)
    End Sub

End Class
