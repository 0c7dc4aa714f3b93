Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Information of a pumping station (EB) or equivalent-length node (LEQ) clicked with the node/arc information tool: its fields in a grid;
''' "Guardar" writes the edited values back to the feature. frmVRP, frmBalsas and
''' frmNodeInfo2 are this form under the names and fill methods the tool gives them.
''' </summary>
Public Class frmEB

    Private m_pFeature As IFeature

    ''' <summary>Shows the fields of the clicked node (the form is reused for the next click).</summary>
    Public Sub FillForm(ByVal pFeat As IFeature)
        m_pFeature = pFeat
        lblID.Text = GetFieldText(pFeat, "TIPUS") & " " & GetFieldText(pFeat, "IDNode") & "   (" & GetFieldText(pFeat, "RED") & ")"
        FillFieldsGrid(dgvAtributos, pFeat)
    End Sub

    Private Sub frmEB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
    End Sub

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        If m_pFeature Is Nothing Then Exit Sub
        Try
            dgvAtributos.EndEdit()
            SaveFieldsGrid(dgvAtributos, m_pFeature)
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    Private Sub cmdCerrar_Click(sender As Object, e As EventArgs) Handles cmdCerrar.Click
        Me.Close()
    End Sub

    Private Sub frmEB_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The tool creates a new form on the next click.
        ClearInstance()
    End Sub

    ''' <summary>Forgets the tool's instance of this form (each form that inherits it keeps its own).</summary>
    Protected Overridable Sub ClearInstance()
        theEBForm = Nothing
    End Sub

End Class
