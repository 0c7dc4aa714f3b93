Option Compare Text

' The network-in-memory entry points of the add-in's globals (the rest of ModVar is in ModVar.vb).
Partial Module ModVar

    ''' <summary>
    ''' Puts network sRed of the project geodatabase in memory for the sizing and pressure
    ''' routines: the project's Nodos and Arcos classes (g_NodFClass, g_ArcFClass), the pipe range
    ''' and head-loss formula (ModOptimizacion), the nodes and, with bTopologia, the topology.
    ''' oStatusBar, when given, shows what is being read.
    ''' </summary>
    Public Sub NetToMemory(ByVal sRed As String, ByVal bTopologia As Boolean, ByVal oStatusBar As Object)
        If Not oStatusBar Is Nothing Then oStatusBar.Message(0) = "Red " & sRed & " en memoria..."
        If Not g_oGlobalsArcGis Is Nothing AndAlso g_oGlobalsArcGis.GetProjectFClasses(False) Then
            g_NodFClass = g_oGlobalsArcGis.oNodFClass
            g_ArcFClass = g_oGlobalsArcGis.oArcFClass
            If g_GeoPath Is Nothing Then g_GeoPath = g_oGlobals.sGeoPath
        End If
        ModOptimizacion.CargaGamaTuberias(sRed)
        ModVar_NetWorkAnalysis.NetNodesToMemory(sRed, False)
        If bTopologia Then ModVar_NetWorkAnalysis.NetTopoToMemory(sRed, True)
    End Sub

    ''' <summary>
    ''' Kind of network sRed (Meta.Tipo_red); Reg_Demanda when it has none. With bMensaje an
    ''' unknown value is reported.
    ''' </summary>
    Public Function GetTipoProj(ByVal sRed As String, ByVal bMensaje As Boolean) As TipoProj
        Dim iTipo As Integer = CInt(ModF.GetMetaRedInfo(UCase("Tipo_red"), sRed, True))
        If Not [Enum].IsDefined(GetType(TipoProj), iTipo) Then
            If bMensaje Then MsgBox("Red " & sRed & ": Tipo_red " & iTipo & " desconocido", MsgBoxStyle.Exclamation, "SIGOPRAM")
            iTipo = TipoProj.Reg_Demanda
        End If
        Return CType(iTipo, TipoProj)
    End Function

End Module
