Option Compare Text

''' <summary>Pipe catalogue row (TAB_Tuberias): reference, sizes, pressure class, roughness and cost.</summary>
Public Class cTuberias
    ''' <summary>
    ''' Builder passed with vsql to GetTablaRows; objects made with the parameterless constructor
    ''' carry neither.
    ''' </summary>
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property Referencia As String
    Public Property Material As String
    Public Property DN As String
    Public Property DInt As Double
    Public Property DExt As Double
    Public Property PN As Double
    Public Property PMaxima As Double
    Public Property C_HW As Double
    Public Property Rugosidad As Double
    Public Property Coste As Double

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The connection string is first run through ConnStringFromGeoPath, and the result feeds both
    ''' the builder and the manager. If SQLManager creation throws, a message box is shown instead
    ''' of an exception, and vsql stays Nothing.
    ''' </summary>
    Public Sub New(ByVal sConnString As String)
        sConnString = ConnStringFromGeoPath(sConnString)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object TAB_Tuberias: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>
    ''' Each read calls GetListTuberiesF, so every access builds a new list from the table.
    ''' </summary>
    Public ReadOnly Property GetListTuberies As List(Of cTuberias)
        Get
            Return GetListTuberiesF()
        End Get
    End Property

    Private Function GetListTuberiesF() As List(Of cTuberias)
        Dim lRet As New List(Of cTuberias)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "TAB_Tuberias")
        ' A missing row collection gives an empty list, not Nothing.
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            ' Row objects use the parameterless constructor, so they hold data only and have no
            ' connection of their own.
            Dim o As New cTuberias
            o.Referencia = DRVal(oRow, "Referencia", "")
            o.Material = DRVal(oRow, "Material", "")
            o.DN = DRVal(oRow, "DN", "")
            o.DInt = DRVal(oRow, "DInt", 0)
            o.DExt = DRVal(oRow, "DExt", 0)
            o.PN = DRVal(oRow, "PN", 0)
            o.PMaxima = DRVal(oRow, "PMaxima", 0)
            o.C_HW = DRVal(oRow, "Rugosidad", 150)
            o.Rugosidad = DRVal(oRow, "Rugosidad", 0)
            o.Coste = DRVal(oRow, "Coste", 0)
            lRet.Add(o)
        Next
        Return lRet
    End Function

    Public Sub Dispose()
        ' Since vsql is cleared afterwards, a second Dispose call skips the close.
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
