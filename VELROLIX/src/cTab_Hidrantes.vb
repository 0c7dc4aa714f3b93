Option Compare Text

''' <summary>Hydrant catalogue (TAB_Hidrantes): neck diameter, number of outlets, flow range and price.</summary>
Public Class cTab_Hidrantes
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property sDNCuello As String
    Public Property Tipo As String
    Public Property NTomas As Integer
    Public Property QMin As Double
    Public Property QMax As Double
    Public Property Precio As Double

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The converted string feeds both bSQL and vsql. Only a failing SQLManager is caught, and it
    ''' leaves vsql Nothing with a message shown.
    ''' </summary>
    Public Sub New(ByVal sConnString As String)
        sConnString = ConnStringFromGeoPath(sConnString)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object TAB_Hidrantes: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    Public Function GetListOfTab_Hidrantes() As List(Of cTab_Hidrantes)
        Dim lRet As New List(Of cTab_Hidrantes)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "TAB_Hidrantes")
        ' Returns an empty list rather than Nothing when GetTablaRows gives Nothing.
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cTab_Hidrantes
            ' Column names differ from property names here (DN_CUELLO, Q_Min, Q_Max), so a rename
            ' on either side must keep these strings in step with the table.
            o.sDNCuello = DRVal(oRow, "DN_CUELLO", "")
            o.Tipo = DRVal(oRow, "Tipo", "")
            ' NTomas is given 99 as DRVal's last argument rather than 0.
            o.NTomas = DRVal(oRow, "NTomas", 99)
            o.QMin = DRVal(oRow, "Q_Min", 0)
            o.QMax = DRVal(oRow, "Q_Max", 0)
            o.Precio = DRVal(oRow, "Precio", 0)
            lRet.Add(o)
        Next
        Return lRet
    End Function

    ''' <summary>
    ''' This is a plain method, not IDisposable.Dispose, so a Using block does not call it; callers
    ''' must call it themselves.
    ''' </summary>
    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
