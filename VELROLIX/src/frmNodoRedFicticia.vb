Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' A node of a fictitious network (Tipus RED, the connection to another network) clicked with the
''' node/arc information tool: its id and set-point pressure; "Guardar" writes the pressure back
''' to the node.
''' </summary>
Public Class frmNodoRedFicticia

    Private m_sIDNode As String
    Private m_sRed As String
    Private m_iOID As Integer = -1

    ''' <summary>
    ''' Shows node sIDNode with pressure dPmin. sRed names its network ("" for the network of the
    ''' last click) and iOID its OBJECTID (-1: found by IDNode).
    ''' </summary>
    Public Sub FillFormNodoRedFicticia(ByVal sIDNode As String, ByVal dPmin As Double, ByVal sRed As String, ByVal iOID As Integer)
        m_sIDNode = sIDNode
        m_sRed = If(sRed = "", g_ClickRed, sRed)
        m_iOID = iOID
        txtIDNode.Text = sIDNode
        txtPmin.Text = CStr(Math.Round(dPmin, 2))
    End Sub

    Private Sub frmNodoRedFicticia_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
    End Sub

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        Try
            Dim pFeat As IFeature
            If m_iOID >= 0 Then
                pFeat = g_NodFClass.GetFeature(m_iOID)
            Else
                pFeat = GetNodeFeature(m_sIDNode, m_sRed)
            End If
            If pFeat Is Nothing Then
                MsgBox("No se ha encontrado el nodo " & m_sIDNode, MsgBoxStyle.Exclamation, "SIGOPRAM")
                Exit Sub
            End If
            If Not SetFieldText(pFeat, "PMin", txtPmin.Text) Then
                MsgBox("Valor no válido", MsgBoxStyle.Exclamation, "SIGOPRAM")
                Exit Sub
            End If
            pFeat.Store()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    Private Sub cmdCerrar_Click(sender As Object, e As EventArgs) Handles cmdCerrar.Click
        Me.Close()
    End Sub

    Private Sub frmNodoRedFicticia_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        theNodoRedFicticiaForm = Nothing
    End Sub

End Class
