Option Compare Text

''' <summary>Metadata of each network (Meta table): its kind, design criteria and pressure limits.</summary>
Public Class cMeta
    ''' <summary>
    ''' Only the connection-string constructor sets bSQL and vsql. The row objects returned by
    ''' GetListOfMeta have neither.
    ''' </summary>
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property nomRed As String
    Public Property eTipo_Red As enumTipo_Reg
    Public Property bUsaVarp As Boolean
    Public Property ClementToma As Integer
    Public Property dPercentPerdSing As Double
    Public Property spAplica As Integer
    ''' <summary>False when the Meta table could not be read.</summary>
    Public Property bValidat As Boolean = True
    Public Property DeltaN As Double
    Public Property DeltaH As Double
    Public Property PMinH As Double
    Public Property PMinN As Double
    Public Property Vmin As Double
    Public Property Vmax As Double
    Public Property LMinZanja As Double

    ''' <summary>Same values as cProjecte.Tipo_Reg and ModVar.TipoProj (Meta.Tipo_red).</summary>
    Public Enum enumTipo_Reg
        ''' <summary>
        ''' These integers are what Tipo_red stores. GetListOfMeta assigns CInt of the column
        ''' straight to the enum, so any other integer is kept as an unnamed value.
        ''' </summary>
        Reg_Demanda = 0
        Reg_Turnos = 1
        Reg_Interior = 2
    End Enum

    Public Sub New()

    End Sub

    Public Sub New(ByVal sConnString As String)
        bSQL = NewSQLBuilder(sConnString)
        ' bSQL is built before this Try, so a failed connection still leaves the builder set.
        ' bValidat turns False and a message is shown, but no exception leaves the constructor.
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            bValidat = False
            MsgBox("Error creating connection object Meta: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    Public Function GetListOfMeta() As List(Of cMeta)
        Dim lRet As New List(Of cMeta)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "Meta")
        ' An unreadable table marks the loader itself invalid, not any returned row, and gives an
        ' empty list.
        If oRows Is Nothing Then
            bValidat = False
            Return lRet
        End If
        For Each oRow As DataRow In oRows
            Dim o As New cMeta
            ' The inner DRVal is the default, so the RED column is used when nomRed is missing or
            ' null, and "" when both are.
            o.nomRed = DRVal(oRow, "nomRed", DRVal(oRow, "RED", ""))
            o.eTipo_Red = CInt(DRVal(oRow, "Tipo_red", 0))
            ' Any nonzero UsaVarP counts as true, for example 1 or -1.
            o.bUsaVarp = CInt(DRVal(oRow, "UsaVarP", 0)) <> 0
            o.ClementToma = DRVal(oRow, "ClementToma", 0)
            o.dPercentPerdSing = DRVal(oRow, "PercentPerdSing", 0)
            o.spAplica = DRVal(oRow, "SPAplica", 0)
            o.DeltaN = DRVal(oRow, "DeltaN", 0)
            o.DeltaH = DRVal(oRow, "DeltaH", 0)
            o.PMinH = DRVal(oRow, "PMinH", 0)
            o.PMinN = DRVal(oRow, "PMinN", 0)
            o.Vmin = DRVal(oRow, "VMin", 0)
            o.Vmax = DRVal(oRow, "VMax", 0)
            o.LMinZanja = DRVal(oRow, "LMinZanja", 0)
            lRet.Add(o)
        Next
        Return lRet
    End Function

    ''' <summary>
    ''' The null check makes a second call harmless. Afterwards vsql is Nothing.
    ''' </summary>
    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
