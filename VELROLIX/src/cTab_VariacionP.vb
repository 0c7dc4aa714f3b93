Option Compare Text

''' <summary>
''' Correction of the opening probability by the number of outlets (TAB_VariacionP): between
''' NTomasMin and NTomasMax outlets the probability is multiplied by Factor.
''' </summary>
Public Class cTab_VariacionP
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property RED As String
    Public Property NTomasMin As Integer
    Public Property NTomasMax As Integer
    Public Property Factor As Double = 1

    Public Sub New()

    End Sub

    Public Sub New(ByVal sConnString As String)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object VariacionP: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>The rows of network aRed (all rows when aRed is empty).</summary>
    Public Function GetList_TabVariacionP(ByVal aRed As String) As List(Of cTab_VariacionP)
        Dim lRet As New List(Of cTab_VariacionP)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "TAB_VariacionP")
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cTab_VariacionP
            o.RED = DRVal(oRow, "RED", "")
            o.NTomasMin = DRVal(oRow, "NTomasMin", 0)
            o.NTomasMax = DRVal(oRow, "NTomasMax", Integer.MaxValue)
            o.Factor = DRVal(oRow, "Factor", 1)
            If aRed = "" Or o.RED = aRed Then lRet.Add(o)
        Next
        Return lRet
    End Function

    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
