Option Compare Text

''' <summary>
''' Irrigation pattern (Patrones_Reg): allocation, irrigation hours and days, system flow and the
''' heights and losses that make the pressure an outlet needs. Plots point at it by ID_HID.
''' </summary>
Public Class cPatronesReg
    Private bSQL As SQLBuilder
    Private vsql As SQLManager

    Public Property OBJECTID As Long
    Public Property ID_REG As Integer
    Public Property ID_DOT As Integer
    Public Property Mes As Integer
    Public Property CFC As Double
    Public Property HRiego As Double
    Public Property DRiego As Double
    Public Property PercPerdPar As Double
    Public Property PEmisor As Double
    Public Property HEmisor As Double
    Public Property PerdFiltroCP As Double
    Public Property PerdVHV As Double
    Public Property HReserva As Double
    Public Property PerdFiltro As Double
    Public Property ErrTopo As Double
    Public Property IncArea As Double
    Public Property QCoberturaTotal As Double
    Public Property tipo As String
    Public Property oDotacio As cDotaciones
    ''' <summary>Id the plots use for the pattern (ID_REG).</summary>
    Public Property ID_HID As Integer
        Get
            Return ID_REG
        End Get
        Set(value As Integer)
            ID_REG = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed head the outlet needs above the ground: emitter pressure and height, the losses of
    ''' filters and valves, the levelling error and the reserve.
    ''' </summary>
    Public ReadOnly Property GetPatronHFija As Double
        Get
            Return PEmisor + HEmisor + PerdFiltroCP + PerdVHV + PerdFiltro + ErrTopo + HReserva
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal sConnString As String)
        bSQL = NewSQLBuilder(sConnString)
        Try
            vsql = New SQLManager(sConnString)
        Catch ex As Exception
            MsgBox("Error creating connection object PatronesReg: " & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>Every pattern, each linked to its allocation (lDotacions, by ID_DOT).</summary>
    Public Function GetListOfPatronsReg(ByVal lDotacions As List(Of cDotaciones)) As List(Of cPatronesReg)
        Dim lRet As New List(Of cPatronesReg)
        Dim oRows As DataRowCollection = GetTablaRows(bSQL, vsql, "Patrones_Reg")
        If oRows Is Nothing Then Return lRet
        For Each oRow As DataRow In oRows
            Dim o As New cPatronesReg
            With o
                .OBJECTID = DRVal(oRow, "OBJECTID", 0)
                .ID_REG = DRVal(oRow, "ID_REG", -1)
                .ID_DOT = DRVal(oRow, "ID_Dot", -1)
                .Mes = DRVal(oRow, "Mes", 0)
                .CFC = DRVal(oRow, "CFC", 1)
                .HRiego = DRVal(oRow, "HRiego", 0)
                .DRiego = DRVal(oRow, "DRiego", 0)
                .PEmisor = DRVal(oRow, "PEmisor", 0)
                .HEmisor = DRVal(oRow, "HEmisor", 0)
                .PerdFiltroCP = DRVal(oRow, "PerdFiltroCP", 0)
                .PerdVHV = DRVal(oRow, "PerdVHV", 0)
                .PerdFiltro = DRVal(oRow, "PerdFiltro", 0)
                .ErrTopo = DRVal(oRow, "ErrTopo", 0)
                .PercPerdPar = DRVal(oRow, "PercPerdPar", 0)
                .IncArea = DRVal(oRow, "IncArea", 0)
                .QCoberturaTotal = DRVal(oRow, "QCoberturaTotal", 0)
                .HReserva = DRVal(oRow, "HReserva", 0)
                .tipo = DRVal(oRow, "Tipo", "")
                If lDotacions IsNot Nothing Then
                    Dim iDot As Integer = .ID_DOT
                    .oDotacio = lDotacions.Find(Function(w) w.ID_HID = iDot)
                End If
            End With
            lRet.Add(o)
        Next
        Return lRet
    End Function

    Public Sub Dispose()
        If vsql IsNot Nothing Then vsql.closeConnection()
        vsql = Nothing
    End Sub

End Class
