' Holds the energy cost parameters, loads them from the geodatabase table Tab_Energia, and saves
' them back to it. GetTabEnergia reads the table through a cursor and returns a new instance built
' from its rows. GuardarConfiguracion replaces the whole table with one row holding the current
' field values. Text comparisons in this file ignore case.
Option Compare Text
Imports ESRI.ArcGIS.Geodatabase

Public Class cTab_Energia
    ''' <summary>
    ''' -1 marks a value that was never loaded. Reading a null column leaves the default in place,
    ''' so -1 can also mean that the stored value was null.
    ''' </summary>
    Public AnosAmort As Double = -1
    Public interes As Double = -1
    Public Eficiencia As Double = -1
    Public CosteEBKW As Double = -1
    Public CosteEnergia As Double = -1
    Public FCosteGlobal As Double = 1
    Public PINDisponible As Double = 0

    ''' <summary>
    ''' The result is a new object, and Me is left unchanged, so callers must use the return value.
    ''' The function returns Nothing if an error occurs or the table has no rows.
    ''' </summary>
    Public Function GetTabEnergia() As VELROLIX.cTab_Energia
        Dim oTab_Energia As cTab_Energia
        Dim cursor As ICursor = Nothing
        Try


            cursor = g_oGlobalsArcGis.getTabCursorFromGeodatabase2(g_oGlobals.sGeoPath, "Tab_Energia", "", "")
            Dim fila As IRow
            fila = cursor.NextRow()

            ' Each row replaces the object built from the row before it. If the table has more
            ' than one row, only the last row read is returned.
            Do Until fila Is Nothing
                oTab_Energia = New cTab_Energia
                ' Null columns are skipped so that CDbl never receives DBNull.
                If fila.Value(fila.Fields.FindField("AnosAmort")).GetType().ToString() <> "System.DBNull" Then
                    oTab_Energia.AnosAmort = CDbl(fila.Value(fila.Fields.FindField("AnosAmort")))
                End If
                If fila.Value(fila.Fields.FindField("interes")).GetType().ToString() <> "System.DBNull" Then
                    oTab_Energia.interes = CDbl(fila.Value(fila.Fields.FindField("interes")))
                End If
                If fila.Value(fila.Fields.FindField("Eficiencia")).GetType().ToString() <> "System.DBNull" Then
                    oTab_Energia.Eficiencia = CDbl(fila.Value(fila.Fields.FindField("Eficiencia")))
                End If
                If fila.Value(fila.Fields.FindField("CosteEBKW")).GetType().ToString() <> "System.DBNull" Then
                    oTab_Energia.CosteEBKW = CDbl(fila.Value(fila.Fields.FindField("CosteEBKW")))
                End If
                If fila.Value(fila.Fields.FindField("CosteEnergia")).GetType().ToString() <> "System.DBNull" Then
                    oTab_Energia.CosteEnergia = CDbl(fila.Value(fila.Fields.FindField("CosteEnergia")))

                End If
                If fila.Value(fila.Fields.FindField("FCosteGlobal")).GetType().ToString() <> "System.DBNull" Then
                    oTab_Energia.FCosteGlobal = CDbl(fila.Value(fila.Fields.FindField("FCosteGlobal")))

                End If
                If fila.Value(fila.Fields.FindField("PINDisponible")).GetType().ToString() <> "System.DBNull" Then
                    oTab_Energia.PINDisponible = CDbl(fila.Value(fila.Fields.FindField("PINDisponible")))

                End If
                fila = cursor.NextRow()
            Loop
            ' Releases the COM cursor after reading. The catch block repeats this because an
            ' exception skips this line.
            If Runtime.InteropServices.Marshal.IsComObject(cursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(cursor)
        Catch ex As Exception
            If cursor IsNot Nothing Then
                If Runtime.InteropServices.Marshal.IsComObject(cursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(cursor)
            End If
            oTab_Energia = Nothing
            MessageBox.Show("Could not recover the Tab_Energia data: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try
        Return oTab_Energia
    End Function

    Public Sub GuardarConfiguracion()
        ' The table is emptied first so that it holds only the row written below.
        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * from TAB_Energia")
        Dim unTable As ITable
        unTable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobals.sGeoPath, "TAB_Energia")
        Dim unrow As IRow
        Dim unCursor As ICursor = unTable.Insert(True)
        unrow = unTable.CreateRow
        ' Fields that were never loaded are stored as their defaults, for example -1 rather than
        ' null.
        unrow.Value(unrow.Fields.FindField("AnosAmort")) = Me.AnosAmort
        unrow.Value(unrow.Fields.FindField("interes")) = Me.interes
        unrow.Value(unrow.Fields.FindField("Eficiencia")) = Me.Eficiencia
        unrow.Value(unrow.Fields.FindField("CosteEBKW")) = Me.CosteEBKW
        unrow.Value(unrow.Fields.FindField("CosteEnergia")) = Me.CosteEnergia
        unrow.Value(unrow.Fields.FindField("FCosteGlobal")) = Me.FCosteGlobal
        unrow.Value(unrow.Fields.FindField("PINDisponible")) = Me.PINDisponible
        unrow.Store()
        If Runtime.InteropServices.Marshal.IsComObject(unCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(unCursor)

    End Sub
End Class
