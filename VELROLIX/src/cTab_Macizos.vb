Option Compare Text

''' <summary>Thrust-block catalogue (TAB_Macizos): the block type for a range of concrete volume.</summary>
Public Class cTab_Macizos
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property Tipo As String
    Public Property VolMin As Double
    Public Property VolMax As Double

    Public Sub New()

    End Sub

    ''' <summary>
    ''' bSQL is built from the converted string outside the Try, so only a SQLManager failure is
    ''' reported, and it leaves vsql Nothing.
    ''' </summary>
    Public Sub New(ByVal sConnString As String)
        sConnString = ConnStringFromGeoPath(sConnString)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object TAB_Macizos: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>
    ''' Every read of this property runs a fresh query on TAB_Macizos and builds a new list, so read
    ''' it once into a variable when it is used more than once.
    ''' </summary>
    Public ReadOnly Property GetListOfMacizos As List(Of cTab_Macizos)
        Get
            Return GetListOfMacizosF()
        End Get
    End Property

    Private Function GetListOfMacizosF() As List(Of cTab_Macizos)
        Dim lRet As New List(Of cTab_Macizos)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "TAB_Macizos")
        ' No rows gives an empty list, not Nothing.
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cTab_Macizos
            o.Tipo = DRVal(oRow, "Tipo", "")
            o.VolMin = DRVal(oRow, "VolMin", 0)
            o.VolMax = DRVal(oRow, "VolMax", 0)
            lRet.Add(o)
        Next
        Return lRet
    End Function

    Public Sub Dispose()
        ' Closes only when a connection was made; the list items built by GetListOfMacizosF come
        ' from New() and have none.
        If vsql IsNot Nothing Then vsql.closeConnection()
        ' Clearing vsql makes a repeated call do nothing.
        vsql = Nothing
    End Sub

End Class
