Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Creates the PK (chainage) layer of a network: a tick of the pk feature class every "Intervalo"
''' metres along each branch (TAB_Ramals), from the branch start PK to its end, labelled with its PK
''' (CrearCapaPk). With "Borrar" set, the network's old pks go first.
''' </summary>
Public Class frmCreaPK

    Private Sub frmCreaPK_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            g_oRegional.UpdateControlText("", Me)
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "frmCreaPK_Load")
        End Try
        ' The networks of the project, the one selected on the toolbar first.
        Try
            Dim lRedes As List(Of String) = ctlRedesList.GetRedesFromMeta(g_oGlobalsArcGis.GetWorkspace(g_oGlobals.sGeoPath))
            cbxRed.DataSource = lRedes
            Dim sRed As String = ""
            If theRedesListCtrl IsNot Nothing Then sRed = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls)
            If lRedes.Contains(sRed) Then cbxRed.SelectedItem = sRed
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "frmCreaPK_Load")
        End Try
    End Sub

    Private Sub cmdCerrar_Click(sender As Object, e As EventArgs) Handles cmdCerrar.Click
        Me.Close()
    End Sub

    Private Sub frmCreaPK_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        theFrmCreapKForm = Nothing
    End Sub

    Private Sub cmdCrear_Click(sender As Object, e As EventArgs) Handles cmdCrear.Click
        Dim sRed As String = CStr(cbxRed.SelectedItem)
        If sRed Is Nothing OrElse sRed = "" Then
            MsgBox("Seleccione una red", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Exit Sub
        End If
        Dim dIntervalo As Double
        ' The ticks go every whole metre (CInt, as CrearCapaPk takes them): an interval not whole, or under 1, is refused.
        If Not Double.TryParse(txtIntervalo.Text.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dIntervalo) OrElse dIntervalo < 1 OrElse dIntervalo <> Math.Round(dIntervalo) Then
            MsgBox("Intervalo no válido", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim n As Integer = CreaPKs(sRed, dIntervalo, chkBorrar.Checked)
            lblEstado.Text = n & " pks creados"
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>Writes the pk ticks of network sRed every dIntervalo metres; returns how many the network has.</summary>
    Public Function CreaPKs(ByVal sRed As String, ByVal dIntervalo As Double, ByVal bBorrar As Boolean) As Integer
        Dim oProjecte As New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, cProjecte.Tabla.topologia, True, False, False, True, False, Nothing, False, False)
        Dim pFClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "pk", True)
        If pFClass Is Nothing Then Return 0

        If bBorrar Then
            Dim pQF As IQueryFilter = New QueryFilterClass
            pQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
            Dim pUpd As IFeatureCursor = pFClass.Update(pQF, False)
            Dim pF As IFeature = pUpd.NextFeature
            Do While pF IsNot Nothing
                pUpd.DeleteFeature()
                pF = pUpd.NextFeature
            Loop
        End If

        ' The ticks and labels of each branch as the branch table's PK recount writes them (CrearCapaPk).
        g_oGlobalsArcGis.CrearCapaPk(oProjecte, sRed, oProjecte.lTab_Ramals, CInt(dIntervalo), g_PKMajTickdL, g_PKMinTickL, g_PKMajTickL, True)
        Dim pQFRed As IQueryFilter = New QueryFilterClass
        pQFRed.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
        Return pFClass.FeatureCount(pQFRed)
    End Function

End Class
