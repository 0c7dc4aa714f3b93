Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Helpers of the information forms of the node/arc tool (frmSetPmin, frmTuberiasInfo, frmEB,
''' frmVRP, frmNodeInfo2, frmBalsas, frmInfoHid, frmNodoRedFicticia): read a field of a row as
''' text, write a text back in the field's own type, and show or save a row as a grid of fields;
''' and, for the catalogue grids (frmTab_Goteros, frmTuberias), end Mono's new-row mode after a rebind.
''' </summary>
Module ModInfoForms

    ''' <summary>The field's value as text; "" when the row lacks the field or holds a null.</summary>
    Public Function GetFieldText(ByVal oRow As IRowBuffer, ByVal sField As String) As String
        If oRow Is Nothing Then Return ""
        Dim i As Integer = oRow.Fields.FindField(sField)
        If i < 0 Then Return ""
        Dim v As Object = oRow.Value(i)
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return CStr(v)
    End Function

    ''' <summary>The field's value as a number (0 when missing, null or not a number).</summary>
    Public Function GetFieldDouble(ByVal oRow As IRowBuffer, ByVal sField As String) As Double
        Dim s As String = GetFieldText(oRow, sField)
        Dim d As Double
        If s <> "" AndAlso Double.TryParse(s, d) Then Return d
        If s <> "" AndAlso Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
        Return 0
    End Function

    ''' <summary>
    ''' Writes a text into the field, converted to the field's type ("" writes a null). A missing
    ''' field or the shape, OID or a text that is no number for a numeric field are left alone;
    ''' returns whether the value was written.
    ''' </summary>
    Public Function SetFieldText(ByVal oRow As IRowBuffer, ByVal sField As String, ByVal sText As String) As Boolean
        If oRow Is Nothing Then Return False
        Dim i As Integer = oRow.Fields.FindField(sField)
        If i < 0 Then Return False
        Dim oField As IField = oRow.Fields.Field(i)
        If sText Is Nothing Then sText = ""
        Select Case oField.Type
            Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeGeometry, esriFieldType.esriFieldTypeBlob
                Return False
            Case esriFieldType.esriFieldTypeString
                oRow.Value(i) = sText
            Case Else
                If sText.Trim = "" Then
                    oRow.Value(i) = DBNull.Value
                ElseIf oField.Type = esriFieldType.esriFieldTypeDate Then
                    Dim dt As Date
                    If Not Date.TryParse(sText, dt) Then Return False
                    oRow.Value(i) = dt
                Else
                    Dim d As Double
                    If Not Double.TryParse(sText, d) AndAlso Not Double.TryParse(sText, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return False
                    If oField.Type = esriFieldType.esriFieldTypeInteger Or oField.Type = esriFieldType.esriFieldTypeSmallInteger Then
                        oRow.Value(i) = CInt(Math.Round(d))
                    Else
                        oRow.Value(i) = d
                    End If
                End If
        End Select
        Return True
    End Function

    ''' <summary>Fills a two-column grid (field, value) with the row's fields, the shape left out.</summary>
    Public Sub FillFieldsGrid(ByVal dgv As DataGridView, ByVal oRow As IRowBuffer)
        dgv.Rows.Clear()
        If oRow Is Nothing Then Exit Sub
        For i As Integer = 0 To oRow.Fields.FieldCount - 1
            Dim oField As IField = oRow.Fields.Field(i)
            If oField.Type = esriFieldType.esriFieldTypeGeometry Or oField.Type = esriFieldType.esriFieldTypeBlob Then Continue For
            Dim n As Integer = dgv.Rows.Add(oField.Name, GetFieldText(oRow, oField.Name))
            dgv.Rows(n).Cells(0).ReadOnly = True
            dgv.Rows(n).Cells(1).ReadOnly = (oField.Type = esriFieldType.esriFieldTypeOID)
        Next
    End Sub

    ''' <summary>Writes the edited values of the grid back to the row and stores it.</summary>
    Public Sub SaveFieldsGrid(ByVal dgv As DataGridView, ByVal oRow As IRow)
        If oRow Is Nothing Then Exit Sub
        For Each r As DataGridViewRow In dgv.Rows
            Dim sField As String = CStr(r.Cells(0).Value)
            If sField Is Nothing OrElse sField = "" Then Continue For
            Dim sNew As String = If(r.Cells(1).Value Is Nothing, "", CStr(r.Cells(1).Value))
            If sNew <> GetFieldText(oRow, sField) Then SetFieldText(oRow, sField, sNew)
        Next
        oRow.Store()
    End Sub

    ''' <summary>
    ''' Mono's grid keeps its new-row mode (entered when Tab or Return leaves the last row) across a new data
    ''' source and takes the source's last row for its new row (a reload by Cancelar showed the last row empty,
    ''' and a Guardar then deleted it): an edit cancelled on the last row while binding ends that mode.
    ''' </summary>
    Public Sub EndGridNewRowMode(ByVal dgv As DataGridView)
        If dgv.RowCount = 0 Then Return
        dgv.CurrentCell = dgv.Rows(dgv.RowCount - 1).Cells(0)
        dgv.CancelEdit()
        dgv.BindingContext(dgv.DataSource).Position = 0
    End Sub

    ''' <summary>
    ''' Mono's grid, clicked into its new row, has the list add its row after it moved there; a Tab before any typing
    ''' cancels that row and goes on with a cell of it (ArgumentOutOfRange, the host ended): on a mouse down over the
    ''' new row the list adds it first.
    ''' </summary>
    Public Sub AddGridNewRowOnClick(ByVal dgv As DataGridView, ByVal e As MouseEventArgs)
        If dgv.HitTest(e.X, e.Y).RowIndex = dgv.NewRowIndex Then dgv.BindingContext(dgv.DataSource).AddNew()
    End Sub

    ''' <summary>The node of the legacy nodes class (g_NodFClass) with this IDNode; Nothing if none.</summary>
    Public Function GetNodeFeature(ByVal sIDNode As String, Optional ByVal sRed As String = "") As IFeature
        If g_NodFClass Is Nothing Or sIDNode Is Nothing Then Return Nothing
        Dim pQF As IQueryFilter = New QueryFilterClass
        pQF.WhereClause = "IDNode='" & Replace(sIDNode, "'", "''") & "'"
        If sRed <> "" Then pQF.WhereClause &= " AND RED='" & Replace(sRed, "'", "''") & "'"
        Dim pCursor As IFeatureCursor = g_NodFClass.Search(pQF, False)
        Return pCursor.NextFeature
    End Function

    ''' <summary>Number as the info forms show it (rounded to the given decimals); "" for "".</summary>
    Public Function FormatNum(ByVal s As String, Optional ByVal iDec As Integer = 2) As String
        Dim d As Double
        If s Is Nothing OrElse s = "" OrElse Not Double.TryParse(s, d) Then Return If(s, "")
        Return CStr(Math.Round(d, iDec))
    End Function

End Module
