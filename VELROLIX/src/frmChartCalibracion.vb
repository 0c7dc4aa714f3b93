''' <summary>
''' Form whose closing disposes the instance held in theChartCalibracionForm and then clears that
''' reference to Nothing; its Load handler does nothing.
''' </summary>
Public Class frmChartCalibracion

    Private Sub frmChartCalibracion_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        theChartCalibracionForm.Dispose()
        theChartCalibracionForm = Nothing
    End Sub

    Private Sub frmChartCalibracion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
