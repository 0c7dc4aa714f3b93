Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Network selector of the toolbar (theRedesListCtrl). cbxSimuls lists the networks of the open
''' project (Meta.nomRed); the commands read the selected one. Changing the selection tells the
''' open forms through cGlobalEvents.CambiaRedEvent (ctlRedesList.Events.vb).
''' </summary>
Partial Public Class ctlRedesList
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents cbxSimuls As System.Windows.Forms.ComboBox

    Public Sub New()
        cbxSimuls = New System.Windows.Forms.ComboBox
        cbxSimuls.Name = "cbxSimuls"
        cbxSimuls.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbxSimuls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Name = "ctlRedesList"
        Me.Size = New System.Drawing.Size(160, 24)
        Me.Controls.Add(cbxSimuls)
    End Sub

    ''' <summary>
    ''' Reloads the list from the project's Meta table. The selected network stays selected when
    ''' it is still there; otherwise the first network is selected.
    ''' </summary>
    Public Sub RefreshRedes()
        Dim sSelected As String = cbxSimuls.Text
        Dim lRedes As New List(Of String)
        If Not g_oGlobalsArcGis Is Nothing Then
            If g_oGlobalsArcGis.oWorkspace Is Nothing Then g_oGlobalsArcGis.GetProjectFClasses(False)
            If Not g_oGlobalsArcGis.oWorkspace Is Nothing Then lRedes = GetRedesFromMeta(g_oGlobalsArcGis.oWorkspace)
        End If

        cbxSimuls.BeginUpdate()
        cbxSimuls.Items.Clear()
        For Each sRed As String In lRedes
            cbxSimuls.Items.Add(sRed)
        Next
        cbxSimuls.EndUpdate()
        If lRedes.Count = 0 Then Exit Sub
        Dim i As Integer = cbxSimuls.Items.IndexOf(sSelected)
        cbxSimuls.SelectedIndex = IIf(i >= 0, i, 0)
    End Sub

    ''' <summary>Distinct network names (Meta.nomRed) in alphabetical order.</summary>
    Public Shared Function GetRedesFromMeta(ByVal oWorkspace As IWorkspace) As List(Of String)
        Dim lRedes As New List(Of String)
        Dim oTable As ITable
        Try
            oTable = CType(oWorkspace, IFeatureWorkspace).OpenTable("Meta")
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "RefreshRedes")
            Return lRedes
        End Try
        Dim iField As Integer = oTable.FindField("nomRed")
        If iField < 0 Then Return lRedes
        Dim oCursor As ICursor = oTable.Search(Nothing, False)
        Dim oRow As IRow = oCursor.NextRow
        Do While Not oRow Is Nothing
            Dim v As Object = oRow.Value(iField)
            If Not IsDBNull(v) AndAlso Not v Is Nothing AndAlso CStr(v) <> "" AndAlso Not lRedes.Contains(CStr(v)) Then lRedes.Add(CStr(v))
            oRow = oCursor.NextRow
        Loop
        lRedes.Sort(StringComparer.OrdinalIgnoreCase)
        Return lRedes
    End Function

End Class
