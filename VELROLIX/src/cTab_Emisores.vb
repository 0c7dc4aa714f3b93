Option Compare Text

''' <summary>Emitter catalogue (TAB_Emisores): nominal flow and the coefficient and exponent of q = C * P ^ Exp.</summary>
Public Class cTab_Emisores
    ''' <summary>
    ''' Stays Nothing on instances made with New(); only the connection constructor sets it,
    ''' together with vsql.
    ''' </summary>
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property ID As Integer
    Public Property Modelo As String
    Public Property QnLH As Double
    Public Property C As Double
    Public Property Exp As Double

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The string goes through ConnStringFromGeoPath once, and the result feeds both bSQL and vsql.
    ''' Only the SQLManager step is inside Try: a failure there shows a message and leaves vsql
    ''' Nothing, while an exception from NewSQLBuilder reaches the caller.
    ''' </summary>
    Public Sub New(ByVal sConnString As String)
        sConnString = ConnStringFromGeoPath(sConnString)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object TAB_Emisores: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    Public Function GetListOfElements() As List(Of cTab_Emisores)
        Dim lRet As New List(Of cTab_Emisores)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "TAB_Emisores")
        ' A Nothing row set yields an empty list, never Nothing, so callers can loop without a
        ' check.
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cTab_Emisores
            o.ID = DRVal(oRow, "ID", -1)
            o.Modelo = DRVal(oRow, "Modelo", "")
            o.QnLH = DRVal(oRow, "QnLH", 0)
            o.C = DRVal(oRow, "C", 0)
            ' Exp is given 0.5 as DRVal's last argument, unlike the 0 used for QnLH and C.
            o.Exp = DRVal(oRow, "Exp", 0.5)
            lRet.Add(o)
        Next
        Return lRet
    End Function

    Public Sub Dispose()
        ' Setting vsql to Nothing after closing makes a second call do nothing.
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
