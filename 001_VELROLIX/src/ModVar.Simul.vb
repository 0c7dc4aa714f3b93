Option Compare Text

' The current simulation check of the add-in's globals (the rest of ModVar is in ModVar.vb).
Partial Module ModVar

    ''' <summary>
    ''' True when a simulation is current: its folder (g_SimulPath\g_Simul) holds the project
    ''' geodatabase and its Nodos and Arcos classes are open (g_NodFClass, g_ArcFClass set from them).
    ''' With bMensaje a missing simulation is reported.
    ''' </summary>
    Public Function CheckCurrentSimul(ByVal bMensaje As Boolean) As Boolean
        If g_oGlobalsArcGis IsNot Nothing AndAlso g_Simul <> "" AndAlso
           IO.File.Exists(IO.Path.Combine(g_SimulPath, g_Simul, "geo.mdb")) AndAlso g_oGlobalsArcGis.GetProjectFClasses(False) Then
            g_NodFClass = g_oGlobalsArcGis.oNodFClass
            g_ArcFClass = g_oGlobalsArcGis.oArcFClass
            Return True
        End If
        If bMensaje Then MsgBox("No hay ninguna simulación abierta", MsgBoxStyle.Exclamation, "SIGOPRAM")
        Return False
    End Function

End Module
