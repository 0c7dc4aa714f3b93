Option Compare Text

''' <summary>Outlet catalogue (TAB_Tomas): outlet diameter and its flow range.</summary>
Public Class cTab_Tomas
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property DToma As String
    Public Property QMin As Double
    Public Property QMax As Double
    Public Property Precio As Double

    Public Sub New()

    End Sub

    Public Sub New(ByVal sConnString As String)
        ' ConnStringFromGeoPath rewrites the parameter before use. bSQL is built outside the Try
        ' and vsql inside it, so a connection failure shows a message and vsql stays Nothing.
        sConnString = ConnStringFromGeoPath(sConnString)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object TAB_Tomas: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    Public Function GetListOfTomas() As List(Of cTab_Tomas)
        Dim lRet As New List(Of cTab_Tomas)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "TAB_Tomas")
        ' An empty list, not Nothing, comes back when GetTablaRows gives Nothing.
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cTab_Tomas
            ' DToma stays a String, and the Q_Min and Q_Max columns fill QMin and QMax.
            o.DToma = DRVal(oRow, "DToma", "")
            o.QMin = DRVal(oRow, "Q_Min", 0)
            o.QMax = DRVal(oRow, "Q_Max", 0)
            o.Precio = DRVal(oRow, "Precio", 0)
            lRet.Add(o)
        Next
        Return lRet
    End Function

    ''' <summary>
    ''' Closes only when a connection was made; instances from New() or from GetListOfTomas have
    ''' none.
    ''' </summary>
    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
