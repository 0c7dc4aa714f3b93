' Stores a list of DN entries with inner-diameter bounds in the geodatabase table Tab_Desagues.
' Guardar replaces the whole table from a list, and GetListOfTab_Desagues reads every row back.
' Guardar ignores each item's Tub_DintMin and derives it from the previous item's Tub_DintMax
' after sorting. Both methods go through the shared g_oGlobalsArcGis and g_oGlobals objects,
' release the COM cursor explicitly, and show errors in a message box instead of throwing.
Option Compare Text
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Public Class cTab_Desagues
    Property ID As Long
    Property DN As String
    Property Tub_DintMax As Double
    Property Tub_DintMin As Double
    ''' <summary>
    ''' Deletes all rows and inserts one row per list item inside one transaction; any exception
    ''' aborts the transaction opened here.
    ''' </summary>
    Public Sub Guardar(l As List(Of cTab_Desagues))
        ' Sorting by Tub_DintMax makes the chained lower bounds ascend; only the local parameter
        ' is reassigned, so the caller's list keeps its order.
        l = l.OrderBy(Function(x) x.Tub_DintMax).ToList
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pRowbuffer As IRowBuffer
        Dim pTable As ITable
        Try
            g_oGlobalsArcGis.oTransaction.StartTransaction()
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from Tab_Desagues")
            pTable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobals.sGeoPath, "Tab_Desagues")
            pCursor = pTable.Insert(True)
            Dim min As Double = 0
            For Each o As cTab_Desagues In l
                pRowbuffer = pTable.CreateRowBuffer
                pRowbuffer.Value(pRowbuffer.Fields.FindField("ID")) = o.ID
                pRowbuffer.Value(pRowbuffer.Fields.FindField("DN")) = o.DN
                pRowbuffer.Value(pRowbuffer.Fields.FindField("Tub_DintMax")) = o.Tub_DintMax
                ' The lower bound is the previous item's maximum, and 0 for the first, so maxima
                ' 50, 80, 100 are stored as ranges 0–50, 50–80 and 80–100.
                pRowbuffer.Value(pRowbuffer.Fields.FindField("Tub_DintMin")) = min
                min = o.Tub_DintMax
                pCursor.InsertRow(pRowbuffer)
            Next
            g_oGlobalsArcGis.oTransaction.CommitTransaction()
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
        Catch ex As Exception
            ' The failure is only shown to the user, so the caller cannot tell that the save did
            ' not happen.
            g_oGlobalsArcGis.oTransaction.AbortTransaction()
            If Not pCursor Is Nothing Then
                If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
            End If
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one object per row; a DBNull column is skipped, leaving that property at its default.
    ''' </summary>
    Public Function GetListOfTab_Desagues() As List(Of cTab_Desagues)
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim oTub As cTab_Desagues
        Dim lDesagues As New List(Of cTab_Desagues)
        Try
            pCursor = g_oGlobalsArcGis.getTabCursorFromGeodatabase2(g_oGlobals.sGeoPath, "Tab_Desagues", "", "")
            pRow = pCursor.NextRow
            lDesagues.Clear()
            While Not pRow Is Nothing
                oTub = New cTab_Desagues()
                If pRow.Value(pRow.Fields.FindField("ID")).GetType.ToString <> "System.DBNull" Then
                    oTub.ID = pRow.Value(pRow.Fields.FindField("ID"))
                End If
                If pRow.Value(pRow.Fields.FindField("DN")).GetType.ToString <> "System.DBNull" Then
                    oTub.DN = pRow.Value(pRow.Fields.FindField("DN"))
                End If
                If pRow.Value(pRow.Fields.FindField("Tub_DintMax")).GetType.ToString <> "System.DBNull" Then
                    oTub.Tub_DintMax = pRow.Value(pRow.Fields.FindField("Tub_DintMax"))
                End If
                If pRow.Value(pRow.Fields.FindField("Tub_DintMin")).GetType.ToString <> "System.DBNull" Then
                    oTub.Tub_DintMin = pRow.Value(pRow.Fields.FindField("Tub_DintMin"))
                End If
                ' The next row is fetched before the current item is added, so an empty table
                ' returns an empty list.
                pRow = pCursor.NextRow
                lDesagues.Add(oTub)
            End While
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
        Catch ex As Exception
            If Not pCursor Is Nothing Then
                If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
            End If
            oTub = Nothing
            ' On any failure the function returns Nothing rather than a partial list, so callers
            ' must check for Nothing.
            lDesagues = Nothing
            MessageBox.Show("Could not recover the Tab_Desagues List: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return lDesagues
    End Function
End Class
