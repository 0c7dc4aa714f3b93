Option Compare Text

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Vertices and PKs of the network's arcs read again from the geodatabase, branch synchronisation,
''' finding a PK on the map, moving nodes and placing the layout elements on their arcs.
''' </summary>
Partial Public Class cGlobalsArcMap

    ''' <summary>Plan element classes placed on the arcs by PK.</summary>
    Private Shared ReadOnly m_lElementosPlanta As String() = {"Ventosas", "Desagues", "ElementosGenericos", "MacizosV", "Seccionamientos", "Estaciones"}

#Region "Vértices y PKs"

    ''' <summary>
    ''' Reads again the shapes of the project's arcs from Arcos (the arc sIDArc, else the arcs of branch
    ''' sIDRamal, else all; "X" or "" mean any) and rebuilds their vertices; with oMDT their heights
    ''' come from the terrain. Then the PKs of every branch are counted again
    ''' (cProjecte.ClasificaNodosConRamalPks), or, with bSoloArco, only the arc's own vertices from
    ''' its start PK.
    ''' </summary>
    Public Sub GetArcosVerticesSegments(ByVal oProj As cProjecte, Optional ByVal oMDT As IRaster2 = Nothing, Optional ByVal sIDArc As String = "",
                                        Optional ByVal sIDRamal As String = "", Optional ByVal bSoloArco As Boolean = False)
        If oProj Is Nothing OrElse oProj.lArcos Is Nothing Then Exit Sub
        If Not GetProjectFClasses(False) Then Exit Sub
        Dim lArcos As List(Of cArcos) = ArcosDe(oProj, sIDArc, sIDRamal)
        If lArcos.Count = 0 Then Exit Sub
        Dim dicArcos As New Dictionary(Of String, cArcos)(StringComparer.OrdinalIgnoreCase)
        For Each oArc As cArcos In lArcos
            If Not dicArcos.ContainsKey(oArc.IDArc) Then dicArcos.Add(oArc.IDArc, oArc)
        Next

        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "RED='" & Replace(oProj.sRED, "'", "''") & "'"
        Dim oCursor As IFeatureCursor = oArcFClass.Search(oQF, False)
        Dim iIDArc As Integer = oCursor.FindField("IDArc")
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oArc As cArcos = Nothing
            If dicArcos.TryGetValue(CStr(oFeature.Value(iIDArc)), oArc) Then
                oArc.shape = oFeature.ShapeCopy
                oArc.SetVerticesFromShape()
                oArc.pkf = oArc.pki + IIf(oProj.bUse3DLength, oArc.dLongitud3D, oArc.dLongitud)
                If Not oMDT Is Nothing Then
                    For Each oV As cArcosVertices In oArc.lVertices
                        Dim oPt As IPoint = New Point
                        oPt.PutCoords(oV.X, oV.Y)
                        Dim dZ As Double = MODGIS_F.GetPixelValue(oMDT, oPt, oSRVector)
                        If dZ <> -9999 Then oV.Z = dZ
                    Next
                End If
            End If
            oFeature = oCursor.NextFeature
        Loop
        If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)
        If Not bSoloArco Then oProj.ClasificaNodosConRamalPks()
    End Sub

    ''' <summary>The arcs of the project: the arc sIDArc, else those of branch sIDRamal, else all ("" or "X" mean any).</summary>
    Private Shared Function ArcosDe(ByVal oProj As cProjecte, ByVal sIDArc As String, ByVal sIDRamal As String) As List(Of cArcos)
        Dim bArc As Boolean = Not sIDArc Is Nothing AndAlso sIDArc <> "" AndAlso sIDArc <> "X"
        Dim bRamal As Boolean = Not sIDRamal Is Nothing AndAlso sIDRamal <> "" AndAlso sIDRamal <> "X"
        If bArc Then Return oProj.lArcos.FindAll(Function(w) w.IDArc = sIDArc)
        If bRamal Then Return oProj.lArcos.FindAll(Function(w) CStr(w.iRamalId) = sIDRamal)
        Return New List(Of cArcos)(oProj.lArcos)
    End Function

    ''' <summary>
    ''' The vertices of the branch's arcs (or of the arc sIDArc) every dL metres along them, the arc's
    ''' own vertices kept, with the terrain height (oMDT) as Z and their PK: the terrain under the pipe.
    ''' </summary>
    Public Sub GetArcosVertices_MDT(ByVal oProj As cProjecte, ByVal oMDT As IRaster2, ByVal dL As Double, ByVal sIDArc As String, ByVal sIDRamal As String)
        GetArcosVerticesSegments(oProj, Nothing, sIDArc, sIDRamal, False)
        If dL <= 0 Then dL = 1
        For Each oArc As cArcos In ArcosDe(oProj, sIDArc, sIDRamal)
            Dim lNew As New List(Of cArcosVertices)
            For i As Integer = 0 To oArc.lVertices.Count - 1
                Dim a As cArcosVertices = oArc.lVertices(i)
                lNew.Add(a)
                If i = oArc.lVertices.Count - 1 Then Exit For
                Dim b As cArcosVertices = oArc.lVertices(i + 1)
                Dim dPk As Double = (Math.Floor(a.pkIn / dL) + 1) * dL
                Do While dPk < b.pkIn - 0.001
                    Dim t As Double = (dPk - a.pkIn) / (b.pkIn - a.pkIn)
                    Dim oV As New cArcosVertices With {.X = a.X + t * (b.X - a.X), .Y = a.Y + t * (b.Y - a.Y), .Z = a.Z + t * (b.Z - a.Z),
                        .pkIn = dPk, .pkFi = a.pkFi, .oArco = oArc, .IDArc = oArc.IDArc, .iRamal = a.iRamal, .IDRamal = a.IDRamal,
                        .Rumbo1Rad = a.Rumbo1Rad}
                    lNew.Add(oV)
                    dPk += dL
                Loop
            Next
            If Not oMDT Is Nothing Then
                For Each oV As cArcosVertices In lNew
                    Dim oPt As IPoint = New Point
                    oPt.PutCoords(oV.X, oV.Y)
                    Dim dZ As Double = MODGIS_F.GetPixelValue(oMDT, oPt, oSRVector)
                    If dZ <> -9999 Then oV.Z = dZ
                Next
            End If
            oArc.lVertices = lNew
        Next
    End Sub

    ''' <summary>The map point at PK dPk of branch iIDRamal of network sRed (vertices read again first); Nothing when the branch does not reach it.</summary>
    Public Function GetPointFromRamalPK(ByVal iIDRamal As Integer, ByVal dPk As Double, ByVal oProj As cProjecte, ByVal sRed As String) As IPoint
        If oProj Is Nothing Then oProj = New cProjecte(oGlobals.sConnString, sRed, oGlobals)
        GetArcosVerticesSegments(oProj, Nothing, "", CStr(iIDRamal), False)
        Dim oV As cArcosVertices = oProj.GetPointFromRamalPK(iIDRamal, dPk)
        If oV Is Nothing Then Return Nothing
        Dim oPt As IPoint = New Point
        CType(oPt, IZAware).ZAware = True
        oPt.PutCoords(oV.X, oV.Y)
        oPt.Z = oV.Z
        Return oPt
    End Function

    ''' <summary>Centres the map on PK dPk of the branch and marks it with the branch name and PK; says so when the branch does not reach it.</summary>
    Public Sub BuscarPK(ByVal oProj As cProjecte, ByVal oTabRamal As cTab_Ramals, ByVal dPk As Double)
        If oTabRamal Is Nothing Then Exit Sub
        Dim oPt As IPoint = GetPointFromRamalPK(oTabRamal.IDRamal, dPk, oProj, oTabRamal.Red)
        If oPt Is Nothing Then
            MsgBox("El ramal " & oTabRamal.NomRamal & " no llega al PK " & ModF.FormatToPK(dPk), MsgBoxStyle.Information, "SIGOPRAM")
            Exit Sub
        End If
        ModGIS_S.CenterMapToPoint(oPt.X, oPt.Y, True, True, oTabRamal.NomRamal & vbCrLf & "pk: " & ModF.FormatToPK(dPk),
                                  System.Drawing.Color.Red, System.Drawing.Color.Red, 8)
    End Sub

#End Region

#Region "Ramales"

    ''' <summary>
    ''' Brings the network's arcs and nodes in line with its branch table: PKs counted again from each
    ''' branch's pkini (Arcos pki/pkf, Nodos PK) and each arc and node given its branch's name and
    ''' contractor; with bUpdateRamalID also the branch of each node (the one of the arc reaching
    ''' it). lIdRamalsNewPK lists the branches whose start changed (their PK layer is redone by the
    ''' caller). False, with a message, when a write fails.
    ''' </summary>
    Public Function SincronizaRamales(ByVal oProj As cProjecte, ByVal sRed As String, ByVal bUpdateRamalID As Boolean, ByVal lIdRamalsNewPK As List(Of Integer)) As Boolean
        Try
            If Not GetProjectFClasses(False) Then Return False
            GetArcosVerticesSegments(oProj, Nothing, "", "", False)
            Dim dicRamals As New Dictionary(Of Integer, cTab_Ramals)
            If Not oProj.lTab_Ramals Is Nothing Then
                For Each oTR As cTab_Ramals In oProj.lTab_Ramals
                    If Not dicRamals.ContainsKey(oTR.IDRamal) Then dicRamals.Add(oTR.IDRamal, oTR)
                Next
            End If

            Dim dicArcos As New Dictionary(Of String, cArcos)(StringComparer.OrdinalIgnoreCase)
            For Each oArc As cArcos In oProj.lArcos
                If Not dicArcos.ContainsKey(oArc.IDArc) Then dicArcos.Add(oArc.IDArc, oArc)
            Next
            Dim oQF As IQueryFilter = New QueryFilter
            oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
            Dim oCursor As IFeatureCursor = oArcFClass.Update(oQF, False)
            Dim oFeature As IFeature = oCursor.NextFeature
            Do While Not oFeature Is Nothing
                Dim oArc As cArcos = Nothing
                If dicArcos.TryGetValue(CStr(oFeature.Value(oFeature.Fields.FindField("IDArc"))), oArc) Then
                    SetField(oFeature, "pk_ini", Math.Round(oArc.pki, 3))
                    SetField(oFeature, "pk_fin", Math.Round(oArc.pkf, 3))
                    Dim oTR As cTab_Ramals = Nothing
                    If dicRamals.TryGetValue(oArc.iRamalId, oTR) Then
                        SetField(oFeature, "Ramal", oTR.NomRamal)
                        SetField(oFeature, "contratista", oTR.contratista)
                    End If
                    oCursor.UpdateFeature(oFeature)
                End If
                oFeature = oCursor.NextFeature
            Loop
            If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)

            Dim dicNodos As New Dictionary(Of String, cNodos)(StringComparer.OrdinalIgnoreCase)
            For Each oNod As cNodos In oProj.lNodes
                If Not dicNodos.ContainsKey(oNod.IDNode) Then dicNodos.Add(oNod.IDNode, oNod)
            Next
            oCursor = oNodFClass.Update(oQF, False)
            oFeature = oCursor.NextFeature
            Do While Not oFeature Is Nothing
                Dim oNod As cNodos = Nothing
                If dicNodos.TryGetValue(CStr(oFeature.Value(oFeature.Fields.FindField("IDNode"))), oNod) Then
                    SetField(oFeature, "PK", Math.Round(oNod.pK, 3))
                    If bUpdateRamalID And oNod.idRamal <> 0 Then SetField(oFeature, "IDRamal", oNod.idRamal)
                    Dim oTR As cTab_Ramals = Nothing
                    If dicRamals.TryGetValue(oNod.idRamal, oTR) Then
                        SetField(oFeature, "Ramal", oTR.NomRamal)
                        SetField(oFeature, "contratista", oTR.contratista)
                    End If
                    oCursor.UpdateFeature(oFeature)
                End If
                oFeature = oCursor.NextFeature
            Loop
            If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)
            Return True
        Catch ex As Exception
            MsgBox("Error al sincronizar los ramales de " & sRed & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Synchronises the branches of network sRed (oProj read when Nothing) in a transaction of its
    ''' own and redoes the PK layer of branch iIDRamal (-1: every branch).
    ''' </summary>
    Public Function SincronizaRamal(ByVal sRed As String, ByVal iIDRamal As Integer, ByVal oProj As cProjecte) As Boolean
        If oProj Is Nothing Then oProj = New cProjecte(oGlobals.sConnString, sRed, oGlobals)
        oTransaction.StartTransaction()
        If Not SincronizaRamales(oProj, sRed, False, New List(Of Integer)) Then
            oTransaction.AbortTransaction()
            Return False
        End If
        oTransaction.CommitTransaction()
        Dim lRamals As List(Of cTab_Ramals) = oProj.lTab_Ramals.FindAll(Function(w) iIDRamal = -1 OrElse w.IDRamal = iIDRamal)
        Return CrearCapaPk(oProj, sRed, lRamals, g_PKMinTickdL, g_PKMajTickdL, g_PKMinTickL, g_PKMajTickL, False)
    End Function

    ''' <summary>
    ''' Writes the branch names of the table (oProj.lTab_Ramals) to the arcs and nodes of network sRed
    ''' (field Ramal), for branch iIDRamal (-1: all); with bContratista also the contractor.
    ''' </summary>
    Public Sub UpdateRamalNames(ByVal oProj As cProjecte, ByVal sRed As String, ByVal bContratista As Boolean, ByVal iIDRamal As Integer)
        If Not GetProjectFClasses(False) OrElse oProj.lTab_Ramals Is Nothing Then Exit Sub
        For Each oTR As cTab_Ramals In oProj.lTab_Ramals.FindAll(Function(w) iIDRamal = -1 OrElse w.IDRamal = iIDRamal)
            Dim oQF As IQueryFilter = New QueryFilter
            oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "' AND IDRamal=" & oTR.IDRamal
            For Each oFClass As IFeatureClass In New IFeatureClass() {oArcFClass, oNodFClass}
                Dim oCursor As IFeatureCursor = oFClass.Update(oQF, False)
                Dim oFeature As IFeature = oCursor.NextFeature
                Do While Not oFeature Is Nothing
                    SetField(oFeature, "Ramal", oTR.NomRamal)
                    If bContratista Then SetField(oFeature, "contratista", oTR.contratista)
                    oCursor.UpdateFeature(oFeature)
                    oFeature = oCursor.NextFeature
                Loop
            Next
        Next
    End Sub

    ''' <summary>Writes the branch and PK of each node of the list to its feature in Nodos (network sRed).</summary>
    Public Sub Nodos_UpdateRamalPk(ByVal sRed As String, ByVal lNodes As List(Of cNodos))
        If Not GetProjectFClasses(False) OrElse lNodes Is Nothing Then Exit Sub
        Dim dicNodos As New Dictionary(Of String, cNodos)(StringComparer.OrdinalIgnoreCase)
        For Each oNod As cNodos In lNodes
            If Not dicNodos.ContainsKey(oNod.IDNode) Then dicNodos.Add(oNod.IDNode, oNod)
        Next
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
        Dim oCursor As IFeatureCursor = oNodFClass.Update(oQF, False)
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oNod As cNodos = Nothing
            If dicNodos.TryGetValue(CStr(oFeature.Value(oFeature.Fields.FindField("IDNode"))), oNod) Then
                SetField(oFeature, "IDRamal", oNod.idRamal)
                SetField(oFeature, "PK", Math.Round(oNod.pK, 3))
                oCursor.UpdateFeature(oFeature)
            End If
            oFeature = oCursor.NextFeature
        Loop
    End Sub

    ''' <summary>Selects in the map's Arcos layer the listed arcs (cArcos), added to the selection with bAnadir, else instead of it.</summary>
    Public Sub SelectArcos(ByVal lArcos As IEnumerable, ByVal bAnadir As Boolean)
        Dim oLayer As ESRI.ArcGIS.Carto.ILayer = MODGIS_F.GetFlayer("Arcos")
        If oLayer Is Nothing OrElse lArcos Is Nothing Then Exit Sub
        Dim lIDs As New List(Of String)
        For Each o As Object In lArcos
            Dim oArc As cArcos = TryCast(o, cArcos)
            If Not oArc Is Nothing Then lIDs.Add("'" & Replace(oArc.IDArc, "'", "''") & "'")
        Next
        If lIDs.Count = 0 Then Exit Sub
        MODGIS_F.SelectFeatureByAtribute(oMxDoc, oLayer, "IDArc IN (" & String.Join(",", lIDs) & ")",
            IIf(bAnadir, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultAdd, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew), True)
    End Sub

    Private Shared Sub SetField(ByVal oRow As IRowBuffer, ByVal sField As String, ByVal v As Object)
        Dim i As Integer = oRow.Fields.FindField(sField)
        If i >= 0 Then oRow.Value(i) = IIf(v Is Nothing, DBNull.Value, v)
    End Sub

#End Region

#Region "Nodos y elementos de planta"

    ''' <summary>
    ''' Moves the node to the point: its feature in Nodos (shape, X, Y, Z) and, with bMoverArcos, the
    ''' end of each arc that starts or ends at it. With bZdelMDT the height comes from the terrain
    ''' model; otherwise from the point when it has one.
    ''' </summary>
    Public Sub MoverNodo(ByVal oNodo As cNodos, ByVal oPoint As IPoint, ByVal bMoverArcos As Boolean, ByVal bZdelMDT As Boolean)
        If oNodo Is Nothing Or oPoint Is Nothing Then Exit Sub
        Dim dZ As Double = oPoint.Z
        If bZdelMDT AndAlso Not oMDT Is Nothing Then
            Dim dMDT As Double = MODGIS_F.GetPixelValue(oMDT, oPoint, oSRVector)
            If dMDT <> -9999 Then dZ = dMDT
        End If
        If Double.IsNaN(dZ) Then dZ = oNodo.Z
        Dim oNew As IPoint = New Point
        CType(oNew, IZAware).ZAware = True
        oNew.PutCoords(oPoint.X, oPoint.Y)
        oNew.Z = dZ

        Dim sID As String = Replace(oNodo.IDNode, "'", "''")
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "IDNode='" & sID & "'"
        Dim oCursor As IFeatureCursor = oNodFClass.Update(oQF, False)
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            oFeature.Shape = oNew
            SetField(oFeature, "X", oNew.X)
            SetField(oFeature, "Y", oNew.Y)
            SetField(oFeature, "Z", dZ)
            oCursor.UpdateFeature(oFeature)
            oFeature = oCursor.NextFeature
        Loop
        If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)
        oNodo.X = oNew.X
        oNodo.Y = oNew.Y
        oNodo.Z = dZ
        If Not bMoverArcos Then Exit Sub

        oQF.WhereClause = "NINI='" & sID & "' OR NFIN='" & sID & "'"
        oCursor = oArcFClass.Update(oQF, False)
        oFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oPC As IPointCollection = oFeature.ShapeCopy
            If oPC.PointCount > 0 Then
                If CStr(oFeature.Value(oFeature.Fields.FindField("NINI"))) = oNodo.IDNode Then oPC.UpdatePoint(0, oNew)
                If CStr(oFeature.Value(oFeature.Fields.FindField("NFIN"))) = oNodo.IDNode Then oPC.UpdatePoint(oPC.PointCount - 1, oNew)
                oFeature.Shape = oPC
                oCursor.UpdateFeature(oFeature)
            End If
            oFeature = oCursor.NextFeature
        Loop
        If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)
    End Sub

    ''' <summary>
    ''' Puts the plan elements of the network (air valves, drains, generic elements, thrust blocks,
    ''' sector valves, stations) of the listed branches back on their arcs: each goes to the nearest
    ''' point of its arc (IDArc, else the nearest arc of its branch) and takes that arc's branch and
    ''' the PK there.
    ''' </summary>
    Public Sub UpdatePksElementosPlanta(ByVal oProj As cProjecte, ByVal sRed As String, ByVal lTabRamals As List(Of cTab_Ramals))
        If lTabRamals Is Nothing Then Exit Sub
        Dim lIDs As New List(Of Integer)
        For Each oTR As cTab_Ramals In lTabRamals
            lIDs.Add(oTR.IDRamal)
        Next
        UpdatePksElementosPlanta(oProj, sRed, lIDs)
    End Sub

    ''' <summary>As the list form, for one branch.</summary>
    Public Sub UpdatePksElementosPlanta(ByVal oProj As cProjecte, ByVal sRed As String, ByVal iIDRamal As Integer)
        UpdatePksElementosPlanta(oProj, sRed, New List(Of Integer) From {iIDRamal})
    End Sub

    Private Sub UpdatePksElementosPlanta(ByVal oProj As cProjecte, ByVal sRed As String, ByVal lIDRamals As List(Of Integer))
        If Not GetProjectFClasses(False) Then Exit Sub
        GetArcosVerticesSegments(oProj, Nothing, "", "", False)
        For Each sClass As String In m_lElementosPlanta
            Dim oFClass As IFeatureClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, sClass, False)
            If oFClass Is Nothing Then Continue For
            Dim oQF As IQueryFilter = New QueryFilter
            oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
            Dim oCursor As IFeatureCursor = oFClass.Update(oQF, False)
            Dim iIDArc As Integer = oCursor.FindField("IDArc"), iIDRamal As Integer = oCursor.FindField("IDRamal")
            Dim oFeature As IFeature = oCursor.NextFeature
            Do While Not oFeature Is Nothing
                Dim oPt As IPoint = TryCast(oFeature.ShapeCopy, IPoint)
                Dim iRamal As Integer = -1
                If iIDRamal >= 0 AndAlso Not IsDBNull(oFeature.Value(iIDRamal)) Then iRamal = CInt(oFeature.Value(iIDRamal))
                If Not oPt Is Nothing AndAlso lIDRamals.Contains(iRamal) Then
                    Dim oArc As cArcos = Nothing
                    If iIDArc >= 0 AndAlso Not IsDBNull(oFeature.Value(iIDArc)) Then oArc = oProj.lArcos.Find(Function(w) w.IDArc = CStr(oFeature.Value(iIDArc)))
                    If oArc Is Nothing Then oArc = NearestArc(oProj.lArcos.FindAll(Function(w) w.iRamalId = iRamal), oPt)
                    If Not oArc Is Nothing AndAlso Not oArc.shape Is Nothing Then
                        Dim oOn As IPoint = CType(oArc.shape, IProximityOperator).ReturnNearestPoint(oPt, esriSegmentExtension.esriNoExtension)
                        oFeature.Shape = oOn
                        SetField(oFeature, "X", oOn.X)
                        SetField(oFeature, "Y", oOn.Y)
                        SetField(oFeature, "IDArc", oArc.IDArc)
                        SetField(oFeature, "IDRamal", oArc.iRamalId)
                        SetField(oFeature, "pk", Math.Round(oArc.GetPk(oOn.X, oOn.Y), 3))
                        Dim oTR As cTab_Ramals = Nothing
                        If Not oProj.dicTabRamals Is Nothing AndAlso oProj.dicTabRamals.TryGetValue(CStr(oArc.iRamalId), oTR) Then SetField(oFeature, "Ramal", oTR.NomRamal)
                        oCursor.UpdateFeature(oFeature)
                    End If
                End If
                oFeature = oCursor.NextFeature
            Loop
            If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)
        Next
    End Sub

    Private Shared Function NearestArc(ByVal lArcos As List(Of cArcos), ByVal oPt As IPoint) As cArcos
        Dim oBest As cArcos = Nothing, dBest As Double = Double.MaxValue
        For Each oArc As cArcos In lArcos
            If oArc.shape Is Nothing Then Continue For
            Dim d As Double = CType(oArc.shape, IProximityOperator).ReturnDistance(oPt)
            If d < dBest Then dBest = d : oBest = oArc
        Next
        Return oBest
    End Function

    ''' <summary>
    ''' Moves the equipment of network sRed (air valves, drains, sector valves, generic elements) that
    ''' lies within dRadio of a station onto that station's point, height and PK (the nearest one),
    ''' linking it to the station (IDEstacion).
    ''' </summary>
    Public Sub CentratEquiposenEstaciones(ByVal sRed As String, ByVal dRadio As Double)
        If Not GetProjectFClasses(False) OrElse oEstacionesFClass Is Nothing Then Exit Sub
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
        Dim lEstaciones As New List(Of KeyValuePair(Of IPoint, IFeature))
        Dim oCursor As IFeatureCursor = oEstacionesFClass.Search(oQF, False)
        Dim iID As Integer = oCursor.FindField("ID")
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oPt As IPoint = TryCast(oFeature.ShapeCopy, IPoint)
            If Not oPt Is Nothing Then lEstaciones.Add(New KeyValuePair(Of IPoint, IFeature)(oPt, oFeature))
            oFeature = oCursor.NextFeature
        Loop
        If lEstaciones.Count = 0 Then Exit Sub
        Dim nMovidos As Integer = 0
        For Each sClass As String In New String() {"Ventosas", "Desagues", "Seccionamientos", "ElementosGenericos"}
            Dim oFClass As IFeatureClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, sClass, False)
            If oFClass Is Nothing Then Continue For
            oCursor = oFClass.Update(oQF, False)
            oFeature = oCursor.NextFeature
            Do While Not oFeature Is Nothing
                Dim oPt As IPoint = TryCast(oFeature.ShapeCopy, IPoint)
                If Not oPt Is Nothing Then
                    Dim dBest As Double = Double.MaxValue, iBest As Integer = -1
                    For i As Integer = 0 To lEstaciones.Count - 1
                        Dim d As Double = GetPointsDistance(oPt, lEstaciones(i).Key)
                        If d < dBest Then dBest = d : iBest = i
                    Next
                    If iBest >= 0 AndAlso dBest <= dRadio Then
                        ' The element takes the station's place (with its height) and PK.
                        Dim oEst As IPoint = lEstaciones(iBest).Key, oEstFeat As IFeature = lEstaciones(iBest).Value
                        oFeature.Shape = oEstFeat.ShapeCopy
                        SetField(oFeature, "X", oEst.X)
                        SetField(oFeature, "Y", oEst.Y)
                        SetField(oFeature, "Z", oEst.Z)
                        SetField(oFeature, "pk", oEstFeat.Value(oEstFeat.Fields.FindField("pk")))
                        SetField(oFeature, "IDEstacion", IIf(iID >= 0, oEstFeat.Value(iID), oEstFeat.OID))
                        oCursor.UpdateFeature(oFeature)
                        nMovidos += 1
                    End If
                End If
                oFeature = oCursor.NextFeature
            Loop
            If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)
        Next
        If Not oStatusBar Is Nothing Then oStatusBar.Message(0) = nMovidos & " equipos centrados en estaciones"
    End Sub

#End Region

#Region "Ejes_ZM"

    ''' <summary>
    ''' Drops from each line of Ejes_ZM the vertices that lie within dTolerancia (3D, heights counted)
    ''' of the line joining the vertices kept around them (Douglas-Peucker); the ends always stay.
    ''' Says how many vertices were removed.
    ''' </summary>
    Public Sub GeneralizaEjesM(ByVal dTolerancia As Double)
        If Not GetProjectFClasses(False) OrElse oEjesMFClass Is Nothing Then Exit Sub
        Dim nQuitados As Integer = 0, nErrores As Integer = 0
        Dim oCursor As IFeatureCursor = oEjesMFClass.Update(Nothing, False)
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Try
                Dim oPC As IPointCollection = oFeature.ShapeCopy
                Dim n As Integer = oPC.PointCount
                If n > 2 Then
                    Dim bKeep(n - 1) As Boolean
                    bKeep(0) = True : bKeep(n - 1) = True
                    Simplifica3D(oPC, 0, n - 1, dTolerancia, bKeep)
                    Dim nQuitar As Integer = bKeep.Count(Function(b) Not b)
                    If nQuitar > 0 Then
                        For i As Integer = n - 2 To 1 Step -1
                            If Not bKeep(i) Then oPC.RemovePoints(i, 1)
                        Next
                        oFeature.Shape = oPC
                        oCursor.UpdateFeature(oFeature)
                        nQuitados += nQuitar
                    End If
                End If
            Catch ex As Exception
                nErrores += 1
                Trace.WriteLine("Ejes_ZM " & oFeature.OID & ": " & ex.Message, "GeneralizaEjesM")
            End Try
            oFeature = oCursor.NextFeature
        Loop
        If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)
        MsgBox("Vértices eliminados de Ejes_ZM: " & nQuitados & IIf(nErrores > 0, vbCrLf & "Ejes con error: " & nErrores, ""), MsgBoxStyle.Information, "SIGOPRAM")
    End Sub

    Private Shared Sub Simplifica3D(ByVal oPC As IPointCollection, ByVal i0 As Integer, ByVal i1 As Integer, ByVal dTol As Double, ByVal bKeep() As Boolean)
        If i1 - i0 < 2 Then Exit Sub
        Dim a As IPoint = oPC.Point(i0), b As IPoint = oPC.Point(i1)
        Dim dMax As Double = -1, iMax As Integer = -1
        For i As Integer = i0 + 1 To i1 - 1
            Dim d As Double = Distancia3DASegmento(oPC.Point(i), a, b)
            If d > dMax Then dMax = d : iMax = i
        Next
        If dMax <= dTol Then Exit Sub
        bKeep(iMax) = True
        Simplifica3D(oPC, i0, iMax, dTol, bKeep)
        Simplifica3D(oPC, iMax, i1, dTol, bKeep)
    End Sub

    Private Shared Function Distancia3DASegmento(ByVal p As IPoint, ByVal a As IPoint, ByVal b As IPoint) As Double
        Dim az As Double = IIf(Double.IsNaN(a.Z), 0, a.Z), bz As Double = IIf(Double.IsNaN(b.Z), 0, b.Z), pz As Double = IIf(Double.IsNaN(p.Z), 0, p.Z)
        Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y, dz As Double = bz - az
        Dim dL2 As Double = dx * dx + dy * dy + dz * dz
        Dim t As Double = 0
        If dL2 > 0 Then t = Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy + (pz - az) * dz) / dL2))
        Return Math.Sqrt((p.X - a.X - t * dx) ^ 2 + (p.Y - a.Y - t * dy) ^ 2 + (pz - az - t * dz) ^ 2)
    End Function

#End Region

End Class
