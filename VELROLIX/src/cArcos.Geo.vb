Option Compare Text

Imports System.Linq
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' Loading of the arcs from the Arcos feature class.
Partial Public Class cArcos
    Private m_sGeoPath As String

    Public Property shape As IGeometry

    Public Sub New(ByVal sGeoPath As String)
        m_sGeoPath = sGeoPath
    End Sub

    ''' <summary>The arc of one feature, its vertices taken from the shape (PK from pki along the plan length).</summary>
    Private Shared Function ArcoFromFeature(ByVal oFeat As IFeature) As cArcos
        Dim o As New cArcos
        With o
            .OBJECTID = FVal(oFeat, "OBJECTID", 0)
            .IDArc = CStr(FVal(oFeat, "IDArc", ""))
            .NINI = CStr(FVal(oFeat, "NINI", ""))
            .NFIN = CStr(FVal(oFeat, "NFIN", ""))
            .TIPUS = FVal(oFeat, "TIPUS", "R")
            .RED = FVal(oFeat, "RED", "?")
            .SUB_RED = FVal(oFeat, "SUB_RED", "")
            .CONECT = FVal(oFeat, "CONECT", "")
            .iRamalId = FVal(oFeat, "IDRamal", -1)
            .TUB_Material = FVal(oFeat, "TUB_MATERIAL", "")
            .TUB_DN = CStr(FVal(oFeat, "DN", ""))
            .TUB_DInt = FVal(oFeat, "TUB_DINT", 0)
            .TUB_DExt = FVal(oFeat, "TUB_DEXT", 0)
            .TUB_PN = FVal(oFeat, "PN", 0)
            .TUB_Q = FVal(oFeat, "TUB_Q", 0)
            .TUB_Rugosidad = FVal(oFeat, "TUB_Rugosidad", 0)
            .TUB_PEstatica = FVal(oFeat, "TUB_PEstatica", 0)
            .TUB_SubPEstatica = FVal(oFeat, "TUB_SubPEstatica", 0)
            Dim vQ As Object = FVal(oFeat, "Q_User", Nothing)
            If vQ IsNot Nothing Then .Q_User = CDbl(vQ)
            .EN_Status = CStr(FVal(oFeat, "EN_Status", ""))
            .VMin = FVal(oFeat, "VMin", 0)
            .VMax = FVal(oFeat, "VMax", 0)
            .SP_User = FVal(oFeat, "SP_User", 0)
            .AGRUPACIO = CStr(FVal(oFeat, "AGRUPACIO", ""))
            .contratista = FVal(oFeat, "contratista", "")
            .projecte = FVal(oFeat, "projecte", "")
            .obra = FVal(oFeat, "obra", "")
            .estat = FVal(oFeat, "estat", "")
            .ID_Seccion = FVal(oFeat, "ID_Seccion", -1)
            .Orden = FVal(oFeat, "Orden", 0)
            .IDNode1 = CStr(FVal(oFeat, "IDNode1", ""))
            .IDParcela = CStr(FVal(oFeat, "IDParcela", ""))
            .EMI_NLineas = FVal(oFeat, "EMI_NLineas", 1)
            .pki = FVal(oFeat, "pk_ini", FVal(oFeat, "pki", 0))
            .pkf = FVal(oFeat, "pk_fin", FVal(oFeat, "pkf", 0))
            .L = FVal(oFeat, "L", -1)
            .R = FVal(oFeat, "R", -1)
            .sGUID = FVal(oFeat, "sGUID", "")
            .shape = oFeat.Shape
            .SetVerticesFromShape()
            .dLongitud3D = FVal(oFeat, "Length_3D", .dLongitud3D)
        End With
        Return o
    End Function

    ''' <summary>
    ''' lVertices from the shape's points, in order, with their PK counted from pki along the plan
    ''' length; dLongitud is the plan length and dLongitud3D the length with heights.
    ''' </summary>
    Public Sub SetVerticesFromShape()
        lVertices = New List(Of cArcosVertices)
        Dim oPC As IPointCollection = TryCast(shape, IPointCollection)
        If oPC Is Nothing Then Exit Sub
        Dim d2 As Double = 0, d3 As Double = 0
        For i As Integer = 0 To oPC.PointCount - 1
            Dim p As IPoint = oPC.Point(i)
            Dim z As Double = If(Double.IsNaN(p.Z), 0, p.Z)
            If i > 0 Then
                Dim a As cArcosVertices = lVertices(i - 1)
                Dim dd As Double = Math.Sqrt((p.X - a.X) ^ 2 + (p.Y - a.Y) ^ 2)
                d2 += dd
                d3 += Math.Sqrt(dd ^ 2 + (z - a.Z) ^ 2)
            End If
            Dim oV As New cArcosVertices
            oV.oArco = Me
            oV.IDArc = IDArc
            oV.X = p.X
            oV.Y = p.Y
            oV.Z = z
            oV.iRamal = iRamalId
            oV.IDRamal = iRamalId
            oV.pkIn = pki + d2
            oV.Tipo = cArcosVertices.TipoVertice.SinClasificar
            lVertices.Add(oV)
        Next
        dLongitud = d2
        dLongitud3D = d3
        For i As Integer = 1 To lVertices.Count - 1
            lVertices(i - 1).Rumbo1Rad = Math.Atan2(lVertices(i).Y - lVertices(i - 1).Y, lVertices(i).X - lVertices(i - 1).X)
        Next
        If lVertices.Count > 1 Then lVertices.Last.Rumbo1Rad = lVertices(lVertices.Count - 2).Rumbo1Rad
        lVertices.ForEach(Sub(w) w.pkFi = pki + d2)
    End Sub

    ''' <summary>
    ''' Puts the vertices in the arc's direction (from NINI to NFIN) when the shape was drawn the
    ''' other way, and counts their PK again from pki.
    ''' </summary>
    Public Sub OrientaVertices()
        If lVertices.Count < 2 Then Exit Sub
        Dim n0 As cNodos = lNodesArc(0), n1 As cNodos = lNodesArc(1)
        Dim a As cArcosVertices = lVertices.First, b As cArcosVertices = lVertices.Last
        Dim D = Function(v As cArcosVertices, n As cNodos) Math.Sqrt((v.X - n.X) ^ 2 + (v.Y - n.Y) ^ 2)
        If D(a, n1) + D(b, n0) >= D(a, n0) + D(b, n1) Then Exit Sub
        lVertices.Reverse()
        Dim dAcum As Double = 0
        For i As Integer = 0 To lVertices.Count - 1
            If i > 0 Then dAcum += Math.Sqrt((lVertices(i).X - lVertices(i - 1).X) ^ 2 + (lVertices(i).Y - lVertices(i - 1).Y) ^ 2)
            lVertices(i).pkIn = pki + dAcum
        Next
        For i As Integer = 0 To lVertices.Count - 2
            lVertices(i).Rumbo1Rad = Math.Atan2(lVertices(i + 1).Y - lVertices(i).Y, lVertices(i + 1).X - lVertices(i).X)
        Next
        lVertices.Last.Rumbo1Rad = lVertices(lVertices.Count - 2).Rumbo1Rad
    End Sub

    Private Function ReadArcos(ByVal sRed As String) As List(Of cArcos)
        Dim lRet As New List(Of cArcos)
        Dim oFC As IFeatureClass = OpenRedFClass(m_sGeoPath, "Arcos")
        If oFC Is Nothing Then Return lRet
        Dim oCur As IFeatureCursor = oFC.Search(Nothing, False)
        Dim oFeat As IFeature = oCur.NextFeature
        While oFeat IsNot Nothing
            Dim o As cArcos = ArcoFromFeature(oFeat)
            If sRed = "" OrElse o.RED = sRed Then lRet.Add(o)
            oFeat = oCur.NextFeature
        End While
        Return lRet
    End Function

    ''' <summary>
    ''' The arcs of network sRed (every network when bTodasRedes and not bOnlySelectedRed, or sRed
    ''' is empty), each with its end nodes from dicNodos (lNodesArc(0) = NINI, (1) = NFIN). An arc
    ''' whose end node is not in dicNodos is marked bValidat = False and sets bFoundErrors.
    ''' dicArcos, when given, is refilled by IDArc. sWhere is an extra filter on TIPUS (empty: all).
    ''' </summary>
    Public Function GetListOfArcs(ByVal dicNodos As Dictionary(Of String, cNodos), ByVal sRed As String, ByVal bTodasRedes As Boolean,
                                  ByRef dicArcos As Dictionary(Of String, cArcos), ByRef bFoundErrors As Boolean,
                                  ByVal bOnlySelectedRed As Boolean, ByVal sTipus As String) As List(Of cArcos)
        Dim sFiltro As String = sRed
        If bTodasRedes And Not bOnlySelectedRed Then sFiltro = ""
        Dim lRet As List(Of cArcos) = ReadArcos(sFiltro)
        If sTipus <> "" Then lRet = lRet.FindAll(Function(w) w.TIPUS = sTipus)
        bFoundErrors = False
        If dicArcos IsNot Nothing Then dicArcos.Clear()
        For Each o As cArcos In lRet
            Dim n0 As cNodos = Nothing, n1 As cNodos = Nothing
            If dicNodos IsNot Nothing Then
                dicNodos.TryGetValue(o.NINI, n0)
                dicNodos.TryGetValue(o.NFIN, n1)
            End If
            o.lNodesArc = New List(Of cNodos) From {n0, n1}
            If n0 Is Nothing Or n1 Is Nothing Then
                o.bValidat = False
                bFoundErrors = True
            Else
                o.OrientaVertices()
            End If
            If dicArcos IsNot Nothing AndAlso Not dicArcos.ContainsKey(o.IDArc) Then dicArcos.Add(o.IDArc, o)
        Next
        Return lRet
    End Function

    ''' <summary>Reloads the stored pipe attributes (not the topology) of the arcs of lArcos of network sRed.</summary>
    Public Sub GetAtributos(ByVal lArcos As List(Of cArcos), ByVal sRed As String)
        Dim dic As New Dictionary(Of String, cArcos)
        For Each o As cArcos In ReadArcos(sRed)
            If Not dic.ContainsKey(o.IDArc) Then dic.Add(o.IDArc, o)
        Next
        For Each o As cArcos In lArcos
            Dim n As cArcos = Nothing
            If Not dic.TryGetValue(o.IDArc, n) Then Continue For
            o.TUB_Material = n.TUB_Material : o.TUB_DN = n.TUB_DN : o.TUB_DInt = n.TUB_DInt : o.TUB_DExt = n.TUB_DExt
            o.TUB_PN = n.TUB_PN : o.TUB_Q = n.TUB_Q : o.TUB_Rugosidad = n.TUB_Rugosidad : o.Q_User = n.Q_User
            o.EN_Status = n.EN_Status : o.VMin = n.VMin : o.VMax = n.VMax : o.SP_User = n.SP_User
        Next
    End Sub

End Class
