Option Compare Text

Imports System.Drawing

''' <summary>
''' A pumping station (an EB node) for the network file: its pumps (TAB_NOD_EQUIPS rows of the node)
''' and the catalogue of pump curves (TAB_CURVAS with their points in TAB_CURVAS_XY): head curves
''' ("QH") have IDs below 1000, efficiency curves ("EF") 1000 and above.
''' </summary>
Public Class cEstacionBombeo2

    ''' <summary>A pump of the station.</summary>
    Public Class cENPump
        ''' <summary>Number of the pump in its station (the link is P&lt;node&gt;-&lt;N&gt;).</summary>
        Public N As Integer
        Public ID As String
        ''' <summary>Its head curve, from the catalogue.</summary>
        Public CurveQH As cENCurve
        ''' <summary>Relative speed.</summary>
        Public VelocitySetting As Double = 1
        ''' <summary>The pump runs while the flow into the station is above QStart and at most QStop (l/s).</summary>
        Public QStart As Double = -1
        Public QStop As Double = 999999999
    End Class

    ''' <summary>A curve of the catalogue.</summary>
    Public Class cENCurve
        ''' <summary>"QH" (flow-head) or "EF" (flow-efficiency).</summary>
        Public Tipo As String
        Public ID As Integer
        Public Nom As String
        Public XYList As New List(Of PointF)
    End Class

    Public oEBNodo As cNodos
    Public lPumps As New List(Of cENPump)
    Public lCatalogCurvas As New List(Of cENCurve)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The station of node oNodo with the pumps and curve catalogue of the geodatabase sGeoPath.
    ''' sinpEBFileFolder is the project's folder of station files; a file &lt;IDNode&gt;.txt there,
    ''' when present, gives per line "N QStart QStop Speed" for the pumps.
    ''' </summary>
    Public Sub New(ByVal oNodo As cNodos, ByVal sGeoPath As String, ByVal sinpEBFileFolder As String)
        oEBNodo = oNodo
        Dim sConn As String = ConnStringFromGeoPath(sGeoPath)
        Dim vsql As New SQLManager(sConn)
        Try
            Dim dicCurvas As New Dictionary(Of Integer, cENCurve)
            Dim oRows As DataRowCollection = GetTablaRows(NewSQLBuilder(sConn), vsql, "TAB_CURVAS")
            If oRows IsNot Nothing Then
                For Each oRow As DataRow In oRows
                    Dim iID As Integer = CInt(DRVal(oRow, "CURVA_ID", -1))
                    If iID < 0 Or dicCurvas.ContainsKey(iID) Then Continue For
                    Dim oC As New cENCurve With {.ID = iID, .Nom = CStr(DRVal(oRow, "NOM", "")), .Tipo = If(iID >= 1000, "EF", "QH")}
                    dicCurvas.Add(iID, oC)
                    lCatalogCurvas.Add(oC)
                Next
            End If
            oRows = GetTablaRows(NewSQLBuilder(sConn), vsql, "TAB_CURVAS_XY")
            If oRows IsNot Nothing Then
                For Each oRow As DataRow In oRows
                    Dim oC As cENCurve = Nothing
                    If dicCurvas.TryGetValue(CInt(DRVal(oRow, "CURVA_ID", -1)), oC) Then
                        oC.XYList.Add(New PointF(CSng(DRVal(oRow, "X", 0)), CSng(DRVal(oRow, "Y", 0))))
                    End If
                Next
                lCatalogCurvas.ForEach(Sub(c) c.XYList.Sort(Function(a, b) a.X.CompareTo(b.X)))
            End If
            oRows = GetTablaRows(NewSQLBuilder(sConn), vsql, "TAB_NOD_EQUIPS")
            If oRows IsNot Nothing Then
                For Each oRow As DataRow In oRows
                    If CStr(DRVal(oRow, "Node_ID", "")) <> oNodo.IDNode Then Continue For
                    If CStr(DRVal(oRow, "NOM", "")) = "VRP" Then Continue For
                    Dim oC As cENCurve = Nothing
                    If Not dicCurvas.TryGetValue(CInt(DRVal(oRow, "CURVA_ID", -1)), oC) Then Continue For
                    Dim iNum As Integer = CInt(DRVal(oRow, "N", lPumps.Count + 1))
                    lPumps.Add(New cENPump With {.N = iNum, .ID = "P" & oNodo.IDNode & "-" & iNum, .CurveQH = oC})
                Next
            End If
        Finally
            vsql.closeConnection()
        End Try
        If sinpEBFileFolder IsNot Nothing AndAlso IO.File.Exists(IO.Path.Combine(sinpEBFileFolder, oNodo.IDNode & ".txt")) Then
            For Each sLin As String In IO.File.ReadAllLines(IO.Path.Combine(sinpEBFileFolder, oNodo.IDNode & ".txt"))
                Dim s() As String = sLin.Split({" "c, vbTab(0), ";"c}, StringSplitOptions.RemoveEmptyEntries)
                If s.Length < 3 OrElse Not IsNumeric(s(0)) Then Continue For
                Dim oP As cENPump = lPumps.Find(Function(p) p.N = CInt(s(0)))
                If oP Is Nothing Then Continue For
                oP.QStart = Val(s(1))
                oP.QStop = Val(s(2))
                If s.Length > 3 Then oP.VelocitySetting = Val(s(3))
            Next
        End If
    End Sub

End Class
