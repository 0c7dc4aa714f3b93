''' <summary>
''' Progress window of long runs (the scenario simulator): the caller sets ProgressBar1's Maximum
''' and Value and Label1's text, refreshes it and closes it at the end.
''' </summary>
Public Class SplashProgress

    Private Sub SplashProgress_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The shared references are cleared so the next run creates a new window.
        If theProgressForm Is Me Then theProgressForm = Nothing
        If g_oGlobals IsNot Nothing AndAlso g_oGlobals.theProgressForm Is Me Then g_oGlobals.theProgressForm = Nothing
    End Sub

End Class
