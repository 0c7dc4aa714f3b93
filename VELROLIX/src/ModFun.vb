Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' General functions of the add-in.
''' </summary>
Module ModFun

    ''' <summary>
    ''' Demo-mode check of a network: True when its nodes (Nodos with RED = sRed) are no more
    ''' than g_oLicense.nMaxNodes. False, with a status bar message, when the network is larger
    ''' or the project's Nodos cannot be read.
    ''' </summary>
    Public Function CheckMododemo(ByVal sRed As String) As Boolean
        If Not g_oGlobalsArcGis.GetProjectFClasses(False) Then Return False
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
        Dim nNodos As Long = g_oGlobalsArcGis.oNodFClass.FeatureCount(oQF)
        If nNodos <= g_oLicense.nMaxNodes Then Return True
        If Not g_oGlobalsArcGis.oStatusBar Is Nothing Then
            g_oGlobalsArcGis.oStatusBar.Message(0) = g_oRegional.GetRegionalText("spmsg37", CStr(g_oLicense.nMaxNodes), "", "", "")
        End If
        Return False
    End Function

End Module
