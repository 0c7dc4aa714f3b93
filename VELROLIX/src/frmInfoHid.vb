Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Information of a hydrant (HID node) clicked with the node/arc information tool: the plots of
''' its grouping (Parcelas.AGRUPACIO = the hydrant's id) with their holding, shift, area and set-point
''' pressure, and the totals.
''' </summary>
Public Class frmInfoHid

    ''' <summary>Shows the plots served by hydrant grouping sIDHid.</summary>
    Public Sub FillForm(ByVal sIDHid As String)
        lblID.Text = "Hidrante " & sIDHid
        dgvParcelas.Rows.Clear()
        If g_ParFClass Is Nothing Then Exit Sub
        Dim pQF As IQueryFilter = New QueryFilterClass
        pQF.WhereClause = "AGRUPACIO='" & Replace(sIDHid, "'", "''") & "'"
        Dim pCursor As IFeatureCursor = g_ParFClass.Search(pQF, False)
        Dim pFeat As IFeature = pCursor.NextFeature
        Dim n As Integer = 0
        Dim dSup As Double = 0
        Do While pFeat IsNot Nothing
            ' Area in hectares, from the stored area or the polygon itself.
            Dim dHa As Double = GetFieldDouble(pFeat, "Shape_Area")
            If dHa = 0 AndAlso TypeOf pFeat.Shape Is ESRI.ArcGIS.Geometry.IArea Then dHa = CType(pFeat.Shape, ESRI.ArcGIS.Geometry.IArea).Area
            dHa = dHa / 10000
            dgvParcelas.Rows.Add(GetFieldText(pFeat, "ID_PAR"), GetFieldText(pFeat, "Explotacio"), GetFieldText(pFeat, "turno"),
                                 Math.Round(dHa, 4), FormatNum(GetFieldText(pFeat, "PMin")))
            n += 1
            dSup += dHa
            pFeat = pCursor.NextFeature
        Loop
        lblTotal.Text = n & " parcelas, " & Math.Round(dSup, 4) & " ha"
    End Sub

    Private Sub frmInfoHid_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
    End Sub

    Private Sub cmdCerrar_Click(sender As Object, e As EventArgs) Handles cmdCerrar.Click
        Me.Close()
    End Sub

    Private Sub frmInfoHid_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        theInfoHidForm = Nothing
    End Sub

End Class
