Option Compare Text

Imports ESRI.ArcGIS.Geometry

' The consolidation of the lateral mesh: it inserts pipes in the network model (cProjecte,
' modGIS_Editor), so it is apart from the drawing.
Partial Public Class frmRI_Malla

    ''' <summary>
    ''' Inserts the drawn laterals in the plot's network as pipes (tagged "MALLA"), joining them
    ''' where they meet the network, and clears the drawing.
    ''' </summary>
    Public Sub ConsolidarMallas()
        If m_lLaterales.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim oProjecte As New cProjecte(g_oGlobals.sConnString, m_sRed, g_oGlobals, cProjecte.Tabla.topologia, False, False, False, True, False, Nothing, False, False)
            Dim n As Integer = 0
            For Each pLateral As IPolyline In m_lLaterales
                Dim lNodes As List(Of cNodos) = Nothing
                If InsertarTramoV2RI(pLateral, oProjecte, True, lNodes, "MALLA") Then n += 1
            Next
            BorraMalla()
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
            lblParcela.Text = n & " laterales insertados"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdConsolidar_Click(sender As Object, e As EventArgs) Handles cmdConsolidar.Click
        ConsolidarMallas()
    End Sub

End Class
