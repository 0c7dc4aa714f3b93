' Holds one set of settings for the Tab_PerfilesConfig table, keyed by the Red value, and moves it
' between objects and the geodatabase. Both constructors fill every numeric and Boolean property
' with the same defaults. GetListOfElements reads all table rows into new objects, and each
' non-null column overwrites the matching default. GuardarConfiguracion deletes any rows with this
' object's Red value and then inserts the current property values as a new row. Both methods use
' the global g_oGlobals.sGeoPath and g_oGlobalsArcGis helpers rather than anything stored on the
' instance, so the global path must be set before either is called. Option Compare Text makes
' string comparisons in this file case-insensitive, including the DBNull type-name checks.
Option Compare Text

Public Class cTab_PerfilesConfig

    Private Property sGeoPath As String
    ''' <summary>
    ''' Key of a stored configuration. Saving removes every row whose Red column equals this value
    ''' before inserting, so saving the same Red twice replaces the row instead of adding a second
    ''' one.
    ''' </summary>
    Public Property Red As String
    Public Property ProfTubMin As Double
    Public Property ProfTubMax As Double
    Public Property dAngVentosas As Double
    Public Property BoxTuberiasH As Double
    Public Property BoxCaualesH As Double
    Public Property BoxPendientesH As Double
    Public Property BoxTerrenoH As Double
    Public Property BoxBaseRasaH As Double
    Public Property BoxEscavacionH As Double
    Public Property BoxRecobrimentoH As Double
    Public Property dGapGuitarraEjeX As Double
    Public Property dDistaciaTitulosBarras As Double
    Public Property SeparaVPerfils As Double
    Public Property SeparaHHojas As Double
    Public Property FactorY As Double
    Public Property divideHojas As Boolean
    Public Property ZAxisLengthMax As Double
    Public Property ZAxisMinorMultiples As Double
    Public Property ZAxisMajorMultiples As Double
    Public Property LongitudHojaPK As Double
    Public Property dLRadioVentosa As Double
    Public Property PlotOrigenTotsPerfilsX As Double
    Public Property PlotOrigenTotsPerfilsy As Double
    Public Property DIntReduccionQ As Double
    Public Property FReduccionCaudal As Double
    Public Property DistMinDesagues As Double
    Public Property DistMinVentosas As Double
    Public Property TubPendienteMin As Double
    ''' <summary>
    ''' Read from and written to the column named MDT, not a column named sMDT.
    ''' </summary>
    Public Property sMDT As String
    ''' <summary>
    ''' Not filled by GetListOfElements and not written by GuardarConfiguracion, so it is never
    ''' persisted by this class.
    ''' </summary>
    Public Property oMDT_ As ESRI.ArcGIS.DataSourcesRaster.IRaster2
    Public Property deltaPksBox As Double

    ''' <summary>
    ''' These defaults are what a loaded object keeps for any column that is DBNull, because
    ''' GetListOfElements builds each element through this constructor and only overwrites non-null
    ''' fields. For example, a row with FactorY null and LongitudHojaPK 800 gives FactorY 4 and
    ''' LongitudHojaPK 800. Red and sMDT have no default and stay Nothing.
    ''' </summary>
    Public Sub New()
        ProfTubMin = 1.5
        ProfTubMax = 5
        dAngVentosas = 15
        BoxTuberiasH = 20
        BoxCaualesH = 20
        BoxPendientesH = 20
        BoxTerrenoH = 40
        BoxBaseRasaH = 40
        BoxEscavacionH = 40
        BoxRecobrimentoH = 40
        dGapGuitarraEjeX = 30
        dDistaciaTitulosBarras = 50
        SeparaVPerfils = 1500
        SeparaHHojas = 500
        FactorY = 4
        divideHojas = False
        ZAxisLengthMax = 100
        ZAxisMinorMultiples = 10
        ZAxisMajorMultiples = 50
        LongitudHojaPK = 600
        dLRadioVentosa = 200
        PlotOrigenTotsPerfilsX = 0
        PlotOrigenTotsPerfilsy = 0
        DIntReduccionQ = 500
        FReduccionCaudal = 0.5
        DistMinDesagues = 200
        DistMinVentosas = 200
        TubPendienteMin = 0.01
        deltaPksBox = 50
    End Sub

    ''' <summary>
    ''' Sets the same defaults as the parameterless constructor, then also stores the path. A
    ''' changed default has to be changed in both constructors, or objects built by the two
    ''' constructors will differ.
    ''' </summary>
    Public Sub New(ByVal theGeoPath As String)
        ProfTubMin = 1.5
        ProfTubMax = 5
        dAngVentosas = 15
        BoxTuberiasH = 20
        BoxCaualesH = 20
        BoxPendientesH = 20
        BoxTerrenoH = 40
        BoxBaseRasaH = 40
        BoxEscavacionH = 40
        BoxRecobrimentoH = 40
        dGapGuitarraEjeX = 30
        dDistaciaTitulosBarras = 50
        SeparaVPerfils = 1500
        SeparaHHojas = 500
        FactorY = 4
        divideHojas = False
        ZAxisLengthMax = 100
        ZAxisMinorMultiples = 10
        ZAxisMajorMultiples = 50
        LongitudHojaPK = 600
        dLRadioVentosa = 200
        PlotOrigenTotsPerfilsX = 0
        PlotOrigenTotsPerfilsy = 0
        DIntReduccionQ = 500
        FReduccionCaudal = 0.5
        DistMinDesagues = 200
        DistMinVentosas = 200
        TubPendienteMin = 0.01
        deltaPksBox = 50
        Me.sGeoPath = theGeoPath
    End Sub


    ''' <summary>
    ''' Returns one object per table row, in cursor order. An empty table gives an empty list. Any
    ''' exception shows a message box and returns Nothing instead of a list, so callers must test
    ''' for Nothing as well as for Count = 0. Elements already read before the failure are
    ''' discarded.
    ''' </summary>
    Public Function GetListOfElements() As List(Of cTab_PerfilesConfig)
        Dim oElement As cTab_PerfilesConfig
        Dim lstElements As New List(Of cTab_PerfilesConfig)

        Dim oCursor As ESRI.ArcGIS.Geodatabase.ICursor = Nothing
        Try
            ' The cursor covers the whole table. Its location comes from the global path, not from
            ' this instance's sGeoPath.
            oCursor = g_oGlobalsArcGis.getTabCursorFromGeodatabase2(g_oGlobals.sGeoPath, "Tab_PerfilesConfig", "", "")
            Dim oRow As ESRI.ArcGIS.Geodatabase.IRow = oCursor.NextRow

            lstElements.Clear()
            Do While Not oRow Is Nothing
                ' A fresh object per row starts every field from the defaults, so a null in one
                ' row never carries over a value from the previous row.
                oElement = New cTab_PerfilesConfig
                ' Every field below follows the same pattern: look up the column index by name,
                ' skip the assignment when the value's runtime type is DBNull, and otherwise
                ' convert it with CType into the property's type.
                If ((oRow.Value(oRow.Fields.FindField("red"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.Red = CType(oRow.Value(oRow.Fields.FindField("red")), String)
                End If
                If ((oRow.Value(oRow.Fields.FindField("ProfTubMin"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.ProfTubMin = CType(oRow.Value(oRow.Fields.FindField("ProfTubMin")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("ProfTubMax"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.ProfTubMax = CType(oRow.Value(oRow.Fields.FindField("ProfTubMax")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("dAngVentosas"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.dAngVentosas = CType(oRow.Value(oRow.Fields.FindField("dAngVentosas")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("BoxTuberiasH"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.BoxTuberiasH = CType(oRow.Value(oRow.Fields.FindField("BoxTuberiasH")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("BoxCaualesH"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.BoxCaualesH = CType(oRow.Value(oRow.Fields.FindField("BoxCaualesH")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("BoxPendientesH"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.BoxPendientesH = CType(oRow.Value(oRow.Fields.FindField("BoxPendientesH")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("BoxTerrenoH"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.BoxTerrenoH = CType(oRow.Value(oRow.Fields.FindField("BoxTerrenoH")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("BoxBaseRasaH"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.BoxBaseRasaH = CType(oRow.Value(oRow.Fields.FindField("BoxBaseRasaH")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("BoxEscavacionH"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.BoxEscavacionH = CType(oRow.Value(oRow.Fields.FindField("BoxEscavacionH")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("BoxRecobrimentoH"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.BoxRecobrimentoH = CType(oRow.Value(oRow.Fields.FindField("BoxRecobrimentoH")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("dGapGuitarraEjeX"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.dGapGuitarraEjeX = CType(oRow.Value(oRow.Fields.FindField("dGapGuitarraEjeX")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("dDistaciaTitulosBarras"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.dDistaciaTitulosBarras = CType(oRow.Value(oRow.Fields.FindField("dDistaciaTitulosBarras")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("SeparaVPerfils"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.SeparaVPerfils = CType(oRow.Value(oRow.Fields.FindField("SeparaVPerfils")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("SeparaHHojas"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.SeparaHHojas = CType(oRow.Value(oRow.Fields.FindField("SeparaHHojas")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("FactorY"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.FactorY = CType(oRow.Value(oRow.Fields.FindField("FactorY")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("divideHojas"))).GetType().ToString() <> "System.DBNull") Then
                    ' Converted to Boolean, so the stored column value must be convertible by
                    ' CType, such as a number or True/False text.
                    oElement.divideHojas = CType(oRow.Value(oRow.Fields.FindField("divideHojas")), Boolean)
                End If
                If ((oRow.Value(oRow.Fields.FindField("ZAxisLengthMax"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.ZAxisLengthMax = CType(oRow.Value(oRow.Fields.FindField("ZAxisLengthMax")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("ZAxisMajorMultiples"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.ZAxisMajorMultiples = CType(oRow.Value(oRow.Fields.FindField("ZAxisMajorMultiples")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("ZAxisMinorMultiples"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.ZAxisMinorMultiples = CType(oRow.Value(oRow.Fields.FindField("ZAxisMinorMultiples")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("LongitudHojaPK"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.LongitudHojaPK = CType(oRow.Value(oRow.Fields.FindField("LongitudHojaPK")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("dLRadioVentosa"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.dLRadioVentosa = CType(oRow.Value(oRow.Fields.FindField("dLRadioVentosa")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("PlotOrigenTotsPerfilsX"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.PlotOrigenTotsPerfilsX = CType(oRow.Value(oRow.Fields.FindField("PlotOrigenTotsPerfilsX")), Double)
                End If
                ' The column is named PlotOrigenTotsPerfilsY with an upper-case Y, while the
                ' property ends in a lower-case y. Only the string literal is used for the field
                ' lookup.
                If ((oRow.Value(oRow.Fields.FindField("PlotOrigenTotsPerfilsY"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.PlotOrigenTotsPerfilsy = CType(oRow.Value(oRow.Fields.FindField("PlotOrigenTotsPerfilsY")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("DIntReduccionQ"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.DIntReduccionQ = CType(oRow.Value(oRow.Fields.FindField("DIntReduccionQ")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("FReduccionCaudal"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.FReduccionCaudal = CType(oRow.Value(oRow.Fields.FindField("FReduccionCaudal")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("DistMinDesagues"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.DistMinDesagues = CType(oRow.Value(oRow.Fields.FindField("DistMinDesagues")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("DistMinVentosas"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.DistMinVentosas = CType(oRow.Value(oRow.Fields.FindField("DistMinVentosas")), Double)
                End If
                If ((oRow.Value(oRow.Fields.FindField("TubPendienteMin"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.TubPendienteMin = CType(oRow.Value(oRow.Fields.FindField("TubPendienteMin")), Double)
                End If
                ' Column MDT feeds the sMDT property. The MDT value on the row can be used later
                ' to set oMDT_.
                If ((oRow.Value(oRow.Fields.FindField("MDT"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.sMDT = CType(oRow.Value(oRow.Fields.FindField("MDT")), String)
                End If
                If ((oRow.Value(oRow.Fields.FindField("deltaPksBox"))).GetType().ToString() <> "System.DBNull") Then
                    oElement.deltaPksBox = CType(oRow.Value(oRow.Fields.FindField("deltaPksBox")), Double)
                End If
                ' The next row is fetched before the current element is added. The loop ends when
                ' NextRow returns Nothing, so the last element is still added once.
                oRow = oCursor.NextRow
                lstElements.Add(oElement)
            Loop

            ' The cursor is a COM object and holds a reference on the table until it is released.
            ' If the loop throws, the catch block releases it instead.
            If Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)
        Catch ex As Exception
            ' The cursor can still be Nothing if the helper threw before returning one, so it is
            ' only released when it was actually obtained.
            If oCursor IsNot Nothing Then
                If Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)
            End If
            ' Setting the list to Nothing makes the function's result Nothing on every error path,
            ' instead of returning a partly filled list.
            oElement = Nothing
            lstElements = Nothing

            MessageBox.Show("Could not recover the Tab_PerfilesConfig list: " + ex.Message + ex.StackTrace, "SIGOPRAM")
        End Try

        ' Reached on both the success path and the error path. It returns either the filled list
        ' or Nothing.
        GetListOfElements = lstElements
    End Function

    ''' <summary>
    ''' Writes the current object as the single stored row for its Red value. The method has no
    ''' error handling, so any exception goes to the caller. If the insert fails after the DELETE
    ''' has run, the earlier row for this Red is already gone.
    ''' </summary>
    Public Sub GuardarConfiguracion()
        ' Single quotes in Red are doubled so the value stays inside the SQL string literal. For
        ' example, a'b becomes 'a''b' in the WHERE clause. Running this delete first keeps at most
        ' one row per Red from repeated saves.
        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * from TAB_PerfilesConfig Where Red='" & Replace(Red, "'", "''") & "'")
        Dim oTabla As ESRI.ArcGIS.Geodatabase.ITable
        ' The table is opened from the global geodatabase path, the same one GetListOfElements
        ' reads from.
        oTabla = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobals.sGeoPath, "TAB_PerfilesConfig")
        Dim oCursor As ESRI.ArcGIS.Geodatabase.ICursor
        Dim oRow As ESRI.ArcGIS.Geodatabase.IRow
        ' The row below is created and written through CreateRow and Store. The cursor opened here
        ' is only released at the end of the method.
        oCursor = oTabla.Insert(True)
        oRow = oTabla.CreateRow
        ' Each value is assigned by looking up its column name, so the table must have a column
        ' for every property written below.
        oRow.Value(oRow.Fields.FindField("Red")) = Red
        oRow.Value(oRow.Fields.FindField("ProfTubMin")) = ProfTubMin
        oRow.Value(oRow.Fields.FindField("ProfTubMax")) = ProfTubMax
        oRow.Value(oRow.Fields.FindField("dAngVentosas")) = dAngVentosas
        oRow.Value(oRow.Fields.FindField("BoxTuberiasH")) = BoxTuberiasH
        oRow.Value(oRow.Fields.FindField("BoxCaualesH")) = BoxCaualesH
        oRow.Value(oRow.Fields.FindField("BoxPendientesH")) = BoxPendientesH
        oRow.Value(oRow.Fields.FindField("BoxTerrenoH")) = BoxTerrenoH
        oRow.Value(oRow.Fields.FindField("BoxBaseRasaH")) = BoxBaseRasaH
        oRow.Value(oRow.Fields.FindField("BoxEscavacionH")) = BoxEscavacionH
        oRow.Value(oRow.Fields.FindField("BoxRecobrimentoH")) = BoxRecobrimentoH
        oRow.Value(oRow.Fields.FindField("dGapGuitarraEjeX")) = dGapGuitarraEjeX
        oRow.Value(oRow.Fields.FindField("dDistaciaTitulosBarras")) = dDistaciaTitulosBarras
        oRow.Value(oRow.Fields.FindField("SeparaVPerfils")) = SeparaVPerfils
        oRow.Value(oRow.Fields.FindField("SeparaHHojas")) = SeparaHHojas
        oRow.Value(oRow.Fields.FindField("FactorY")) = FactorY
        oRow.Value(oRow.Fields.FindField("divideHojas")) = divideHojas
        oRow.Value(oRow.Fields.FindField("ZAxisLengthMax")) = ZAxisLengthMax
        oRow.Value(oRow.Fields.FindField("ZAxisMajorMultiples")) = ZAxisMajorMultiples
        oRow.Value(oRow.Fields.FindField("ZAxisMinorMultiples")) = ZAxisMinorMultiples
        oRow.Value(oRow.Fields.FindField("LongitudHojaPK")) = LongitudHojaPK
        oRow.Value(oRow.Fields.FindField("dLRadioVentosa")) = dLRadioVentosa
        oRow.Value(oRow.Fields.FindField("PlotOrigenTotsPerfilsX")) = PlotOrigenTotsPerfilsX
        ' The lower-case y property is written to the upper-case Y column, mirroring the read in
        ' GetListOfElements.
        oRow.Value(oRow.Fields.FindField("PlotOrigenTotsPerfilsY")) = PlotOrigenTotsPerfilsy
        oRow.Value(oRow.Fields.FindField("DIntReduccionQ")) = DIntReduccionQ
        oRow.Value(oRow.Fields.FindField("FReduccionCaudal")) = FReduccionCaudal
        oRow.Value(oRow.Fields.FindField("DistMinDesagues")) = DistMinDesagues
        oRow.Value(oRow.Fields.FindField("DistMinVentosas")) = DistMinVentosas
        oRow.Value(oRow.Fields.FindField("TubPendienteMin")) = TubPendienteMin
        oRow.Value(oRow.Fields.FindField("deltaPksBox")) = deltaPksBox
        ' MDT receives sMDT. oMDT_ is not saved.
        oRow.Value(oRow.Fields.FindField("MDT")) = sMDT
        ' Store commits the new row with all the values set above in one write.
        oRow.Store()
        ' Releases the COM cursor so it stops holding a reference on the table. The release only
        ' happens when every earlier step succeeded.
        If Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)

    End Sub
End Class
