Option Compare Text

''' <summary>Project-wide settings (MetaGeneral): head-loss formula ("H-W" or "D-W") and 3D lengths.</summary>
Public Class cMetaGeneral
    Public Property sHeadLossFormula As String = "H-W"
    Public Property bUse3DLength As Boolean

    ''' <summary>Reads the first row of Meta_General of the geodatabase sGeoPath; the defaults stay when it has none.</summary>
    Public Sub New(ByVal sGeoPath As String)
        Dim sConn As String = ConnStringFromGeoPath(sGeoPath)
        Try
            Dim vsql As New SQLManager(sConn)
            Dim oRows As DataRowCollection = GetTablaRows(NewSQLBuilder(sConn), vsql, "MetaGeneral")
            If oRows IsNot Nothing AndAlso oRows.Count > 0 Then
                sHeadLossFormula = DRVal(oRows(0), "HeadLossFormula", sHeadLossFormula)
                bUse3DLength = CInt(DRVal(oRows(0), "Use3DLength", 0)) <> 0
            End If
            vsql.closeConnection()
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "cMetaGeneral")
        End Try
    End Sub
End Class
