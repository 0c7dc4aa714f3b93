Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Information of an intake (TOM node) clicked with the node/arc information tool: its design
''' pressures, holding data, plots and coordinates. "Guardar" writes the edited values back to the
''' node ("Actualizar PMin" first copies the automatic PMin into PMin); "Mover Toma" moves the node
''' to the X and Y typed.
''' </summary>
Public Class frmSetPmin

    ''' <summary>
    ''' The node last passed to FillForm. Guardar and Mover Toma write back to it, and both do
    ''' nothing while it is Nothing.
    ''' </summary>
    Private m_pFeature As IFeature

    ''' <summary>Shows the node's fields; the form is reused for the next click.</summary>
    Public Sub FillForm(ByVal pFeat As IFeature)
        ' The node is stored before the Nothing check. A Nothing feature therefore clears the
        ' target, while the text boxes keep the previous node's values.
        m_pFeature = pFeat
        If pFeat Is Nothing Then Exit Sub
        cbxToma.Text = GetFieldText(pFeat, "IDNode")
        lblRed.Text = GetFieldText(pFeat, "RED")
        txtLabel.Text = GetFieldText(pFeat, "label")
        ' Design pressures
        txtPmin.Text = FormatNum(GetFieldText(pFeat, "PMin"))
        txtPest.Text = FormatNum(GetFieldText(pFeat, "Nod_PEstatica"))
        txtPDin.Text = FormatNum(GetFieldText(pFeat, "Nod_PDinamica"))
        txtPminAuto.Text = FormatNum(GetFieldText(pFeat, "PMinH"))
        txtH.Text = FormatNum(GetFieldText(pFeat, "HRiego"))
        txtdZ.Text = FormatNum(GetFieldText(pFeat, "dH"))
        ' Holding data
        txtNExplot.Text = GetFieldText(pFeat, "Explotacio")
        txtAgrup.Text = GetFieldText(pFeat, "AGRUPACIO")
        txtIDReg.Text = GetFieldText(pFeat, "ID_REG")
        txtTurno.Text = GetFieldText(pFeat, "turno")
        txtDN.Text = GetFieldText(pFeat, "DN")
        txtEN_Status.Text = GetFieldText(pFeat, "EN_STATUS")
        ' The flow is shown as read and also times 3.6, the litres-per-second to
        ' cubic-metres-per-hour factor: 2.5 shows as 2.5 and 9.
        Dim dQ As Double = GetFieldDouble(pFeat, "TUB_Q")
        txtQls.Text = CStr(Math.Round(dQ, 2))
        txtQm3h.Text = CStr(Math.Round(dQ * 3.6, 2))
        ' Net area of the plots served by the intake
        Dim dArea As Double = AreaParcelas(GetFieldText(pFeat, "IDNode"), GetFieldText(pFeat, "RED"))
        txtANetaM.Text = CStr(Math.Round(dArea, 1))
        txtANeta.Text = CStr(Math.Round(dArea / 10000, 4))
        ' Coordinates
        Dim pPoint As IPoint = TryCast(pFeat.Shape, IPoint)
        ' Only a point shape fills X and Y. Otherwise these boxes keep whatever the previous node
        ' left in them.
        If pPoint IsNot Nothing Then
            txtX.Text = CStr(Math.Round(pPoint.X, 3))
            txtY.Text = CStr(Math.Round(pPoint.Y, 3))
            If chkCenterMap.Checked Then
                ' A failure to centre the map is only traced, so the rest of the form still fills.
                Try
                    CenterMapToPoint(pPoint.X, pPoint.Y, True, True, cbxToma.Text, System.Drawing.Color.Red, System.Drawing.Color.Red, 6)
                Catch ex As Exception
                    Trace.WriteLine(ex.Message, "frmSetPmin.FillForm")
                End Try
            End If
        End If
        txtZ.Text = FormatNum(GetFieldText(pFeat, "Z"))
    End Sub

    ''' <summary>Area (m2) of the plots whose IDNode is this intake.</summary>
    Private Function AreaParcelas(ByVal sIDNode As String, ByVal sRed As String) As Double
        ' Without the plot feature class or a node ID, the area is 0 and no query runs.
        If g_ParFClass Is Nothing Or sIDNode = "" Then Return 0
        Dim pQF As IQueryFilter = New QueryFilterClass
        ' Single quotes are doubled so an ID containing a quote stays inside the SQL literal. The
        ' network condition is added only when the node has one.
        pQF.WhereClause = "IDNode='" & Replace(sIDNode, "'", "''") & "'"
        If sRed <> "" Then pQF.WhereClause &= " AND RED='" & Replace(sRed, "'", "''") & "'"
        Dim dArea As Double = 0
        Dim pCursor As IFeatureCursor = g_ParFClass.Search(pQF, False)
        Dim pFeat As IFeature = pCursor.NextFeature
        Do While pFeat IsNot Nothing
            ' The stored Shape_Area is used first. A zero falls back to the polygon's computed
            ' area, so plots without that field still count.
            Dim d As Double = GetFieldDouble(pFeat, "Shape_Area")
            If d = 0 AndAlso TypeOf pFeat.Shape Is IArea Then d = CType(pFeat.Shape, IArea).Area
            dArea += d
            pFeat = pCursor.NextFeature
        Loop
        Return dArea
    End Function

    Private Sub frmSetPmin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If m_pFeature Is Nothing Then Exit Sub
        Try
            ' With the box checked and an automatic value present, the automatic PMin replaces the
            ' typed one before it is written, so the screen shows what gets stored.
            If chkUpdatePminToPminAuto.Checked AndAlso txtPminAuto.Text <> "" Then txtPmin.Text = txtPminAuto.Text
            ' Only these fields are written back. The other pressures, the flow and the area are
            ' display only. Store below commits all of them together, and any exception shows a
            ' message instead.
            SetFieldText(m_pFeature, "PMin", txtPmin.Text)
            SetFieldText(m_pFeature, "label", txtLabel.Text)
            SetFieldText(m_pFeature, "Explotacio", txtNExplot.Text)
            SetFieldText(m_pFeature, "AGRUPACIO", txtAgrup.Text)
            SetFieldText(m_pFeature, "ID_REG", txtIDReg.Text)
            SetFieldText(m_pFeature, "turno", txtTurno.Text)
            SetFieldText(m_pFeature, "DN", txtDN.Text)
            SetFieldText(m_pFeature, "EN_STATUS", txtEN_Status.Text)
            SetFieldText(m_pFeature, "Z", txtZ.Text)
            m_pFeature.Store()
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    Private Sub cmdMove_Click(sender As Object, e As EventArgs) Handles cmdMove.Click
        If m_pFeature Is Nothing Then Exit Sub
        Dim dX, dY As Double
        ' Both parses use the current culture, and either one failing stops the move before the
        ' feature is touched.
        If Not Double.TryParse(txtX.Text, dX) Or Not Double.TryParse(txtY.Text, dY) Then
            MsgBox("Coordenadas no válidas", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Exit Sub
        End If
        Try
            Dim pOld As IPoint = TryCast(m_pFeature.Shape, IPoint)
            Dim pPoint As IPoint = New PointClass
            pPoint.PutCoords(dX, dY)
            ' The new point takes the old point's Z awareness and Z value, so only X and Y change.
            If pOld IsNot Nothing Then
                CType(pPoint, IZAware).ZAware = CType(pOld, IZAware).ZAware
                pPoint.Z = pOld.Z
            End If
            m_pFeature.Shape = pPoint
            ' The X and Y fields are set from the typed values so they match the new shape stored
            ' with them.
            SetFieldText(m_pFeature, "X", CStr(dX))
            SetFieldText(m_pFeature, "Y", CStr(dY))
            m_pFeature.Store()
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    Private Sub frmSetPmin_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The tool creates a new form on the next click.
        theSetPMinForm = Nothing
    End Sub

End Class
