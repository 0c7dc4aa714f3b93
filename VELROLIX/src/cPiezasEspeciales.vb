Option Compare Text

''' <summary>
''' Special fitting of a network (PiezasEspeciales layer, read as a table): where it sits (X, Y,
''' branch and PK), the node or arc it belongs to, and its label on the profile.
''' </summary>
Partial Public Class cPiezasEspeciales
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property X As Double
    Public Property Y As Double
    Public Property Pk As Double
    Public Property iRamal As Integer = -1
    Public Property sIDNode As String = ""
    Public Property sIDArc As String = ""
    Public Property sTipoPE As String
    Public Property RED As String
    Public Property sLabelPerfil As String
    Public Property plotInPerfil As Boolean = True
    Public Property bDerivacioHidrante As Boolean

    Public Sub New()

    End Sub

    Public Sub New(ByVal sConnString As String)
        sConnString = ConnStringFromGeoPath(sConnString)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object PiezasEspeciales: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>The fittings of network sRed (all when sRed is empty); Nothing when the table cannot be read.</summary>
    Public Function GetListOfPE(ByVal sRed As String) As List(Of cPiezasEspeciales)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "PiezasEspeciales")
        If oRows Is Nothing Then Return Nothing
        Dim lRet As New List(Of cPiezasEspeciales)
        For Each oRow As DataRow In oRows
            Dim o As New cPiezasEspeciales
            o.X = DRVal(oRow, "X", 0)
            o.Y = DRVal(oRow, "Y", 0)
            o.Pk = DRVal(oRow, "PK", 0)
            o.iRamal = DRVal(oRow, "IDRamal", -1)
            o.sIDNode = CStr(DRVal(oRow, "IDNode", ""))
            o.sIDArc = CStr(DRVal(oRow, "IDArc", ""))
            o.sTipoPE = DRVal(oRow, "Tipo", "")
            o.RED = DRVal(oRow, "RED", "")
            If sRed = "" Or o.RED = sRed Then lRet.Add(o)
        Next
        Return lRet
    End Function

    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
