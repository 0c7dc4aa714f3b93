Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Information of a pipe (arc) clicked with the node/arc information tool: type, material,
''' length, flow, velocity, head losses, and the elevations and pressures of its end nodes.
''' "Guardar" writes the edited values (label, material, velocity limits, EN_STATUS) back to the arc.
''' </summary>
Public Class frmTuberiasInfo

    Private m_pFeature As IFeature

    ''' <summary>Shows the arc's fields and those of its end nodes; the form is reused for the next click.</summary>
    Public Sub FillArcInfoForm(ByVal pFeat As IFeature)
        m_pFeature = pFeat
        If pFeat Is Nothing Then Exit Sub
        cbxArcos.Text = GetFieldText(pFeat, "IDArc")
        txtTIPUS.Text = GetFieldText(pFeat, "TIPUS")
        txtLabel.Text = GetFieldText(pFeat, "label")
        cbxMaterial.Text = GetFieldText(pFeat, "TUB_MATERIAL")
        txtVMax.Text = GetFieldText(pFeat, "Vmax")
        txtVmin.Text = GetFieldText(pFeat, "VMin")
        cbxEN_Status.Text = GetFieldText(pFeat, "EN_STATUS")
        ' Length: the 3D length when stored, else the length of the line.
        Dim dL As Double = GetFieldDouble(pFeat, "Length_3D")
        If dL = 0 Then dL = GetFieldDouble(pFeat, "Shape_Length")
        If dL = 0 AndAlso TypeOf pFeat.Shape Is ICurve Then dL = CType(pFeat.Shape, ICurve).Length
        txtL.Text = CStr(Math.Round(dL, 2))
        ' Flow (l/s) and velocity
        Dim dQ As Double = GetFieldDouble(pFeat, "TUB_Q")
        txtQ.Text = CStr(Math.Round(dQ, 2))
        txtQm3h.Text = CStr(Math.Round(dQ * 3.6, 2))
        txtV.Text = FormatNum(GetFieldText(pFeat, "TUB_Velocidad"))
        ' Head losses
        Dim dJL As Double = GetFieldDouble(pFeat, "TUB_PerContinuas")
        txtJL.Text = CStr(Math.Round(dJL, 3))
        txtJ.Text = If(dL > 0, CStr(Math.Round(dJL / dL, 5)), "")
        txtDHs.Text = FormatNum(GetFieldText(pFeat, "TUB_PerSingulares"), 3)
        txtDHTotal.Text = FormatNum(GetFieldText(pFeat, "TUB_Pertotales"), 3)
        txtPEstMax.Text = FormatNum(GetFieldText(pFeat, "TUB_PEstatica"))
        ' End nodes
        Dim sRed As String = GetFieldText(pFeat, "RED")
        txtNINI.Text = GetFieldText(pFeat, "NINI")
        txtNFin.Text = GetFieldText(pFeat, "NFin")
        Dim pIni As IFeature = GetNodeFeature(txtNINI.Text, sRed)
        Dim pFin As IFeature = GetNodeFeature(txtNFin.Text, sRed)
        txtZini.Text = FormatNum(GetFieldText(pIni, "Z"))
        txtZFin.Text = FormatNum(GetFieldText(pFin, "Z"))
        txtPestIni.Text = FormatNum(GetFieldText(pIni, "Nod_PEstatica"))
        txtPest.Text = FormatNum(GetFieldText(pFin, "Nod_PEstatica"))
        txtPDinIni.Text = FormatNum(GetFieldText(pIni, "Nod_PDinamica"))
        txtPDinFin.Text = FormatNum(GetFieldText(pFin, "Nod_PDinamica"))
        If chkCenterMap.Checked AndAlso pFeat.Shape IsNot Nothing Then
            Try
                Dim oEnv As IEnvelope = pFeat.Shape.Envelope
                CenterMapToPoint((oEnv.XMin + oEnv.XMax) / 2, (oEnv.YMin + oEnv.YMax) / 2, False, False, "", System.Drawing.Color.Red, System.Drawing.Color.Red, 6)
            Catch ex As Exception
                Trace.WriteLine(ex.Message, "frmTuberiasInfo.FillArcInfoForm")
            End Try
        End If
    End Sub

    Private Sub frmTuberiasInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
        If cbxEN_Status.Items.Count = 0 Then cbxEN_Status.Items.AddRange(New Object() {"0", "1", "-1", "-2"})
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If m_pFeature Is Nothing Then Exit Sub
        Try
            SetFieldText(m_pFeature, "label", txtLabel.Text)
            SetFieldText(m_pFeature, "TUB_MATERIAL", cbxMaterial.Text)
            SetFieldText(m_pFeature, "Vmax", txtVMax.Text)
            SetFieldText(m_pFeature, "VMin", txtVmin.Text)
            SetFieldText(m_pFeature, "EN_STATUS", cbxEN_Status.Text)
            m_pFeature.Store()
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    Private Sub frmTuberiasInfo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The tool creates a new form on the next click.
        theTuberiasInfoForm = Nothing
    End Sub

End Class
