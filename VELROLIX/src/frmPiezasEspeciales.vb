Option Compare Text

''' <summary>
''' Special pieces (bends, tees, reductions...) of the networks chosen in the control panel
''' (m_lRedes): type, node, arc, branch and PK of each, as the network's special-pieces list gives them.
''' </summary>
Public Class frmPiezasEspeciales

    ''' <summary>Names of the networks to list, filled by the caller before showing.</summary>
    Public m_lRedes As New List(Of Object)

    Private Sub frmPiezasEspeciales_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
        lblRedes.Text = String.Join(", ", m_lRedes.Select(Function(o) CStr(o)))
        dgvPiezas.Rows.Clear()
        Dim oPE As New cPiezasEspeciales(g_oGlobals.sConnString)
        Try
            For Each oRed As Object In m_lRedes
                Dim lPE As List(Of cPiezasEspeciales) = oPE.GetListOfPE(CStr(oRed))
                If lPE Is Nothing Then Continue For
                For Each p As cPiezasEspeciales In lPE
                    dgvPiezas.Rows.Add(p.RED, p.sTipoPE, p.sIDNode, p.sIDArc, If(p.iRamal < 0, "", CStr(p.iRamal)), Math.Round(p.Pk, 2))
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        Finally
            oPE.Dispose()
        End Try
    End Sub

    Private Sub cmdCerrar_Click(sender As Object, e As EventArgs) Handles cmdCerrar.Click
        Me.Close()
    End Sub

End Class
