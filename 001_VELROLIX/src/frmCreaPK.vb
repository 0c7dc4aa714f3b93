Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Creates the PK (chainage) layer of a network: one point of the pk feature class every
''' "Intervalo" metres along each branch (TAB_Ramals), from the branch start PK to its end, at the
''' place the network's arcs give for that PK. With "Borrar" set, the network's old pks go first.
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
        If Not Double.TryParse(txtIntervalo.Text.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dIntervalo) OrElse dIntervalo <= 0 Then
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

    ''' <summary>Writes the pk points of network sRed every dIntervalo metres; returns how many.</summary>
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

        Dim n As Integer = 0
        Dim pCursor As IFeatureCursor = pFClass.Insert(True)
        Dim pBuffer As IFeatureBuffer = pFClass.CreateFeatureBuffer
        ' Each branch runs from the lowest start PK to the highest end PK of its arcs.
        For Each g In oProjecte.lArcos.Where(Function(w) w.RED = sRed And w.iRamalId > 0).GroupBy(Function(w) w.iRamalId)
            Dim dIni As Double = g.Min(Function(w) w.pki)
            Dim dFin As Double = g.Max(Function(w) w.pkf)
            Dim sRamal As String = ""
            Dim oTab As cTab_Ramals = Nothing
            If oProjecte.dicTabRamals IsNot Nothing AndAlso oProjecte.dicTabRamals.TryGetValue(CStr(g.Key), oTab) Then sRamal = oTab.NomRamal
            Dim dPk As Double = Math.Ceiling(dIni / dIntervalo - 0.000001) * dIntervalo
            Do While dPk <= dFin + 0.000001
                Dim oV As cArcosVertices = oProjecte.GetPointFromRamalPK(g.Key, dPk)
                If oV IsNot Nothing Then
                    Dim pPoint As IPoint = New PointClass
                    pPoint.PutCoords(oV.X, oV.Y)
                    pPoint.Z = oV.Z
                    CType(pPoint, IZAware).ZAware = True
                    pBuffer.Shape = pPoint
                    SetValue(pBuffer, "IDRamal", g.Key)
                    SetValue(pBuffer, "Ramal", sRamal)
                    SetValue(pBuffer, "RED", sRed)
                    SetValue(pBuffer, "pk", Math.Round(dPk, 3))
                    SetValue(pBuffer, "label", PKLabel(dPk))
                    SetValue(pBuffer, "Tipus", "PK")
                    pCursor.InsertFeature(pBuffer)
                    n += 1
                End If
                dPk += dIntervalo
            Loop
        Next
        pCursor.Flush()
        Return n
    End Function

    ''' <summary>The usual chainage text: 1250 m is "1+250".</summary>
    Public Shared Function PKLabel(ByVal dPk As Double) As String
        Dim km As Integer = CInt(Math.Floor(dPk / 1000))
        Return km & "+" & Format(dPk - km * 1000, "000")
    End Function

    Private Shared Sub SetValue(ByVal pBuffer As IFeatureBuffer, ByVal sField As String, ByVal oValue As Object)
        Dim i As Integer = pBuffer.Fields.FindField(sField)
        If i >= 0 Then pBuffer.Value(i) = oValue
    End Sub

End Class
