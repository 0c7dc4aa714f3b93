Option Compare Text

Imports System.Linq

' Sizing of the hydrant a node feeds.
Partial Public Class cNodos

    ''' <summary>
    ''' Sizes the hydrant at this node of network sRed: each outlet below it takes its nominal flow
    ''' and the smallest catalogue outlet (oProjecte.lTab_Tomas) that carries it; the hydrant takes
    ''' the sum of the flows and the smallest catalogue hydrant (lTab_Hidrantes) with enough flow
    ''' and outlets, or the one of neck sDiamHid when given. Above PDinVHVLimit of static pressure
    ''' the excess is to be reduced (reduct_P). Nothing when the node has no outlets.
    ''' </summary>
    Public Function DimensionaHidrante(ByVal oProjecte As cProjecte, ByVal sRed As String, ByVal PDinVHVLimit As Double, ByVal sDiamHid As String) As cDimensionadoHidrante
        Dim lTom As List(Of cNodos) = lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM" And w.RED = sRed)
        If TIPUS = "TOM" Then lTom.Insert(0, Me)
        If lTom.Count = 0 Then Return Nothing
        Dim oRet As New cDimensionadoHidrante
        For Each oT As cNodos In lTom
            Dim oDT As New cDimensionadoHidrante.cDimensionaToma
            oDT.IDNode = oT.IDNode
            oDT.Qls = oT.Qn
            oDT.PDinHID = NOD_PDinamica
            oDT.PEstHID = NOD_PEstatica
            oDT.bcolocaToma = oT.Qn > 0
            If oProjecte.lTab_Tomas IsNot Nothing Then
                Dim q As Double = oT.Qn
                Dim oTT As cTab_Tomas = oProjecte.lTab_Tomas.FindAll(Function(w) w.QMax >= q).OrderBy(Function(w) w.QMax).FirstOrDefault
                If oTT IsNot Nothing Then oDT.DToma = oTT.DToma
            End If
            oRet.lDimesionaTomas.Add(oDT)
        Next
        oRet.NTomas = lTom.Count
        oRet.Qls = lTom.Sum(Function(w) w.Qn)
        If oProjecte.lTab_Hidrantes IsNot Nothing Then
            Dim dQ As Double = oRet.Qls, n As Integer = oRet.NTomas
            If sDiamHid IsNot Nothing AndAlso sDiamHid <> "" Then
                oRet.oTab_Hidrante = oProjecte.lTab_Hidrantes.Find(Function(w) w.sDNCuello = sDiamHid)
            Else
                oRet.oTab_Hidrante = oProjecte.lTab_Hidrantes.FindAll(Function(w) w.QMax >= dQ And w.NTomas >= n).OrderBy(Function(w) w.QMax).FirstOrDefault
            End If
        End If
        If oRet.oTab_Hidrante IsNot Nothing Then
            oRet.DNCuello = oRet.oTab_Hidrante.sDNCuello
            oRet.Tipo = oRet.oTab_Hidrante.Tipo
        Else
            oRet.DNCuello = sDiamHid
        End If
        oRet.reduct_P = Math.Max(0, NOD_PEstatica - PDinVHVLimit)
        If oRet.reduct_P > 0 Then oRet.Tipo2 = "VRP" Else oRet.Tipo2 = ""
        oRet.Tipo3 = If(oRet.NTomas > 1, "MULTIPLE", "SIMPLE")
        If PMin > 0 Then oRet.RelPestMinPTarat = NOD_PEstatica / PMin
        Return oRet
    End Function

End Class
