Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Pipe sizing helpers: the range of pipes a network may use (TAB_TUBERIAS), the head loss of a
''' pipe by the formula the project's settings name (MetaGeneral.HeadLossFormula) and the writing
''' of the materials chosen by the optimiser back to the arcs.
''' </summary>
Module ModOptimizacion

    ''' <summary>
    ''' Pipes of the range by reference (TAB_TUBERIAS.Referencia): List(Of Object) {Referencia, DN,
    ''' DInt (mm), Coste (per m), roughness (H-W C, D-W mm, C-M n), fixed length of the optimiser's
    ''' unit (1000 m), PMaxima}.
    ''' </summary>
    Public g_DicGamaTuberias As New Dictionary(Of Object, Object)

    ''' <summary>Head-loss formula of the project ("H-W", "D-W" or "C-M"), from MetaGeneral.</summary>
    Public g_sHeadLossFormula As String = "H-W"

    ''' <summary>Length (m) of the optimiser's length unit: its variables are kilometres of pipe.</summary>
    Public Const LONGITUD_UNIDAD_LP As Double = 1000

    ''' <summary>
    ''' Head loss (m) of flow Q (m3/s) through iNumTuberias equal pipes in parallel of inner
    ''' diameter DInt (mm) and length L (m), by the formula sFormula (the project's one when not
    ''' given): Hazen-Williams h = 10.67 L (Q/n)^1.852 / (C^1.852 D^4.871); Darcy-Weisbach with the
    ''' Swamee-Jain friction factor; Chezy-Manning h = 10.29 n² L (Q/n)² / D^5.333 (D in m).
    ''' dRugosidad is the formula's coefficient; when not given, the same defaults as a pipe with no
    ''' material in the network file (C 140, 0.1 mm, n 0.011).
    ''' </summary>
    Public Function GetdH(ByVal Q As Double, ByVal DInt As Double, ByVal L As Double, ByVal iNumTuberias As Integer,
                          Optional ByVal dRugosidad As Double = -1, Optional ByVal sFormula As String = Nothing) As Double
        If sFormula Is Nothing OrElse sFormula = "" Then sFormula = g_sHeadLossFormula
        If iNumTuberias < 1 Then iNumTuberias = 1
        Dim dQTub As Double = Math.Abs(Q) / iNumTuberias
        Dim d As Double = DInt / 1000
        If dQTub = 0 Or L = 0 Then Return 0
        Select Case UCase(sFormula)
            Case "D-W"
                If dRugosidad < 0 Then dRugosidad = 0.1
                Dim dArea As Double = Math.PI * d ^ 2 / 4
                Dim dV As Double = dQTub / dArea
                Dim dRe As Double = dV * d / 0.000001003
                Dim f As Double
                If dRe < 2000 Then
                    f = 64 / dRe
                Else
                    f = 0.25 / Math.Log10(dRugosidad / 1000 / d / 3.7 + 5.74 / dRe ^ 0.9) ^ 2
                End If
                Return f * L / d * dV ^ 2 / (2 * 9.81)
            Case "C-M"
                If dRugosidad < 0 Then dRugosidad = 0.011
                Return 10.29 * dRugosidad ^ 2 * L * dQTub ^ 2 / d ^ 5.333
            Case Else
                If dRugosidad < 0 Then dRugosidad = 140
                Return 10.67 * L * dQTub ^ 1.852 / (dRugosidad ^ 1.852 * d ^ 4.871)
        End Select
    End Function

    ''' <summary>
    ''' Fills g_DicGamaTuberias with the pipes of TAB_TUBERIAS usable in network sRed (Utilisar not 0,
    ''' RED empty or sRed) and g_sHeadLossFormula with the project's formula.
    ''' </summary>
    Public Sub CargaGamaTuberias(ByVal sRed As String)
        g_DicGamaTuberias.Clear()
        If g_oGlobals IsNot Nothing AndAlso g_oGlobals.sGeoPath IsNot Nothing Then
            g_sHeadLossFormula = New cMetaGeneral(g_oGlobals.sGeoPath).sHeadLossFormula
        End If
        Dim oTab As ITable = Nothing
        Try
            If g_oGlobalsArcGis.oWorkspace Is Nothing Then g_oGlobalsArcGis.GetProjectFClasses(False)
            oTab = CType(g_oGlobalsArcGis.oWorkspace, IFeatureWorkspace).OpenTable("TAB_TUBERIAS")
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "CargaGamaTuberias")
            Exit Sub
        End Try
        Dim oCursor As ICursor = oTab.Search(Nothing, False)
        Dim oRow As IRow = oCursor.NextRow
        Do Until oRow Is Nothing
            Dim sRef As String = CStr(FieldVal(oRow, "Referencia", ""))
            Dim sRedTub As String = CStr(FieldVal(oRow, "RED", ""))
            If sRef <> "" And CInt(FieldVal(oRow, "Utilisar", 1)) <> 0 And (sRedTub = "" Or sRedTub = sRed) Then
                Dim dRug As Double = CDbl(FieldVal(oRow, "Rugosidad", -1.0))
                If dRug <= 0 Then dRug = -1
                g_DicGamaTuberias(sRef) = New List(Of Object) From {sRef,
                                                                    CDbl(FieldVal(oRow, "DN", 0.0)),
                                                                    CDbl(FieldVal(oRow, "Dint", 0.0)),
                                                                    CDbl(FieldVal(oRow, "Coste", 0.0)),
                                                                    dRug,
                                                                    LONGITUD_UNIDAD_LP,
                                                                    CDbl(FieldVal(oRow, "PMaxima", 0.0))}
            End If
            oRow = oCursor.NextRow
        Loop
    End Sub

    ''' <summary>
    ''' Writes the sizing of network aRed onto its arcs: for each arc of Dimensions (IDArc: OBJECTID
    ''' of the chosen TAB_TUBERIAS row) its material, DN and cost (Coste per metre times the arc
    ''' length), with bSoloSinMaterial only on arcs with no material yet. varNodes (IDNode: pressure)
    ''' goes to Nod_PDinamica and varTUB (IDArc: extra km the optimiser lengthened) is added to the
    ''' cost at the pipe's price. ImporteTotalObj returns the total cost written.
    ''' </summary>
    Public Sub WriteMaterialesFC(ByVal aRed As String, ByVal Dimensions As Dictionary(Of String, Integer), ByVal bSoloSinMaterial As Boolean,
                                 ByVal varNodes As Dictionary(Of String, Object), ByVal varTUB As Dictionary(Of String, Double),
                                 ByRef ImporteTotalObj As Double)
        ImporteTotalObj = 0
        If g_DicGamaTuberias.Count = 0 Then CargaGamaTuberias(aRed)
        ' The chosen pipes by OBJECTID of TAB_TUBERIAS.
        Dim dicPorOID As New Dictionary(Of Integer, List(Of Object))
        Dim oTab As ITable = CType(g_oGlobalsArcGis.oWorkspace, IFeatureWorkspace).OpenTable("TAB_TUBERIAS")
        Dim oCursorT As ICursor = oTab.Search(Nothing, False)
        Dim oRowT As IRow = oCursorT.NextRow
        Do Until oRowT Is Nothing
            Dim oGama As Object = Nothing
            If g_DicGamaTuberias.TryGetValue(CStr(FieldVal(oRowT, "Referencia", "")), oGama) Then dicPorOID(oRowT.OID) = oGama
            oRowT = oCursorT.NextRow
        Loop

        If Dimensions IsNot Nothing Then
            Dim oCursor As IFeatureCursor = NetArcFClass().Update(RedFilter(aRed), False)
            Dim oFeat As IFeature = oCursor.NextFeature
            Do Until oFeat Is Nothing
                Dim sArc As String = CStr(FieldVal(oFeat, "IDArc", ""))
                Dim iTub As Integer
                Dim lGama As List(Of Object) = Nothing
                If Dimensions.TryGetValue(sArc, iTub) AndAlso dicPorOID.TryGetValue(iTub, lGama) Then
                    If Not (bSoloSinMaterial And CStr(FieldVal(oFeat, "TUB_MATERIAL", "")) <> "") Then
                        Dim dLong As Double = CDbl(FieldVal(oFeat, "Length_3D", 0.0))
                        If dLong <= 0 AndAlso TypeOf oFeat.Shape Is ESRI.ArcGIS.Geometry.ICurve Then dLong = CType(oFeat.Shape, ESRI.ArcGIS.Geometry.ICurve).Length
                        Dim dCoste As Double = lGama(3) * dLong
                        Dim dExtra As Double
                        If varTUB IsNot Nothing AndAlso varTUB.TryGetValue(sArc, dExtra) Then dCoste += lGama(3) * dExtra * LONGITUD_UNIDAD_LP
                        oFeat.Value(oFeat.Fields.FindField("TUB_MATERIAL")) = lGama(0)
                        oFeat.Value(oFeat.Fields.FindField("DN")) = lGama(1)
                        oFeat.Value(oFeat.Fields.FindField("TUB_Coste")) = dCoste
                        oCursor.UpdateFeature(oFeat)
                        ImporteTotalObj += dCoste
                    End If
                End If
                oFeat = oCursor.NextFeature
            Loop
        End If

        If varNodes IsNot Nothing Then
            Dim oCursorN As IFeatureCursor = NetNodFClass().Update(RedFilter(aRed), False)
            Dim oNod As IFeature = oCursorN.NextFeature
            Do Until oNod Is Nothing
                Dim vP As Object = Nothing
                If varNodes.TryGetValue(CStr(FieldVal(oNod, "IDNode", "")), vP) AndAlso IsNumeric(vP) Then
                    oNod.Value(oNod.Fields.FindField("Nod_PDinamica")) = CDbl(vP)
                    oCursorN.UpdateFeature(oNod)
                End If
                oNod = oCursorN.NextFeature
            Loop
        End If
    End Sub

    ''' <summary>Filter of the features of network sRed.</summary>
    Friend Function RedFilter(ByVal sRed As String) As IQueryFilter
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
        Return oQF
    End Function

End Module
