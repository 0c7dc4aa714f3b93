' Clicking a point in series 1 or 2 of the Q-H chart toggles a label showing its Q (X value) and H
' (Y value); a second click on the same point clears that label again.
Option Explicit On
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmENSimul
    Inherits System.Windows.Forms.Form

    Friend WithEvents MSChartQH As System.Windows.Forms.DataVisualization.Charting.Chart

    Private Sub MSChartQH_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Call the HitTest method using the X and Y coordinates of the mouse click.
        Dim objHitTestResult As HitTestResult = MSChartQH.HitTest(e.X, e.Y)
        ' The hit test runs outside this block, but any error raised while reading or setting the
        ' label is swallowed and the click is ignored.
        Try
            Dim CodeCha As Integer

            ' A click that is not on a data point gives an index of -1.
            If objHitTestResult.PointIndex >= 0 Then  's'il y a un point sélectionner
                CodeCha = MSChartQH.Series.IndexOf(objHitTestResult.Series.Name)
                If CodeCha = 1 Or CodeCha = 2 Then
                    If MSChartQH.Series.Item(CodeCha).Points.Item(objHitTestResult.PointIndex).Label = "" Then
                        ' The chart fills in the keywords with one decimal place, so a point at
                        ' X=12.34, Y=5.67 shows "Q= 12.3" and "H= 5.7" on two lines.
                        MSChartQH.Series.Item(CodeCha).Points.Item(objHitTestResult.PointIndex).Label = "Q= #VALX{N1}" & "\nH= #VAL{N1}"
                    Else
                        MSChartQH.Series.Item(CodeCha).Points.Item(objHitTestResult.PointIndex).Label = ""
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub MSChartQH_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
End Class
