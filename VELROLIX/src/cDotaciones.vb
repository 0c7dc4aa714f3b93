Option Compare Text

''' <summary>Monthly water allocation in m3/ha (TAB_Dotaciones, one row per allocation id ID_HID).</summary>
Public Class cDotaciones
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property ID_HID As Integer
    Public Property M1 As Double
    Public Property M2 As Double
    Public Property M3 As Double
    Public Property M4 As Double
    Public Property M5 As Double
    Public Property M6 As Double
    Public Property M7 As Double
    Public Property M8 As Double
    Public Property M9 As Double
    Public Property M10 As Double
    Public Property M11 As Double
    Public Property M12 As Double

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The connection is made here only, so instances from the parameterless constructor, like the
    ''' rows built by GetListOfDotacions, hold no connection. If the SQLManager cannot be created, a
    ''' message is shown and vsql stays Nothing while bSQL is still set.
    ''' </summary>
    Public Sub New(ByVal sConnString As String)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object Dotaciones: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>Allocation of month iMes (1 to 12); month 0 gives the largest month.</summary>
    Public Function GetDotMes(ByVal iMes As Integer) As Double
        ' Index iMes-1 maps months to the array, e.g. iMes 3 gives a(2), which is M3.
        Dim a() As Double = {M1, M2, M3, M4, M5, M6, M7, M8, M9, M10, M11, M12}
        If iMes >= 1 And iMes <= 12 Then Return a(iMes - 1)
        ' Any month outside 1 to 12, not only 0, gives the largest of the twelve values.
        Return a.Max
    End Function

    Public Function GetListOfDotacions() As List(Of cDotaciones)
        Dim lRet As New List(Of cDotaciones)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "TAB_Dotaciones")
        ' No table rows give an empty list, not Nothing.
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cDotaciones
            ' A missing ID_HID becomes -1 and a missing month becomes 0.
            o.ID_HID = DRVal(oRow, "ID_HID", -1)
            o.M1 = DRVal(oRow, "M1", 0) : o.M2 = DRVal(oRow, "M2", 0) : o.M3 = DRVal(oRow, "M3", 0)
            o.M4 = DRVal(oRow, "M4", 0) : o.M5 = DRVal(oRow, "M5", 0) : o.M6 = DRVal(oRow, "M6", 0)
            o.M7 = DRVal(oRow, "M7", 0) : o.M8 = DRVal(oRow, "M8", 0) : o.M9 = DRVal(oRow, "M9", 0)
            o.M10 = DRVal(oRow, "M10", 0) : o.M11 = DRVal(oRow, "M11", 0) : o.M12 = DRVal(oRow, "M12", 0)
            lRet.Add(o)
        Next
        Return lRet
    End Function

    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        ' A second call does nothing, since vsql is then Nothing.
        vsql = Nothing
    End Sub

End Class
