' Places and clears the flag nodes that start network branches (idRamalGen), and moves or inserts
' equipment points along a branch at a chainage (PK) while keeping each one's linked Perfiles_pt
' profile point in step. FlagRamalSet and FlagRamalClear find the node feature under the click and
' take the cProjecte from gm_dicProjectes, or build a new one. They edit branch numbers in memory,
' reclassify branches from the flags, then save through NetClass_SaveTopologicalData2. A station
' move calls MoverEquipos, which spreads that station's equipment around the new PK through the PK
' overload of MovelElementoPerfilPlanta. AddElementoPerfilPlanta writes the profile point first so
' the plan feature can store its ID. Option Compare Text makes every string comparison here
' case-insensitive, for example "Desagues" against "DESAGUES".
Option Compare Text

Imports VELROLIX.cArcos
Imports VELROLIX.cGlobals
Imports VELROLIX.cGlobalsArcMap.tipoElementPerfilPlanta
Imports Newtonsoft

Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Runtime.InteropServices


Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.ADF.Converters
Imports ESRI.ArcGIS.GeoDatabaseExtensions


Partial Public Class cGlobalsArcMap


#Region "SERVIDUMBRE"
#End Region

#Region "PERFIL LONGITUDINAL"

#End Region

#Region "PERFIL de TIERRAS"
#End Region

#Region "TOPOLOGIA PERFIL PLANTA"
#End Region

#Region "TOPOLOGIA LONGITUDINAL"
#End Region

#Region "RED"

#Region "NODOS"
#End Region

#Region "RAMAL"
    ''' <summary>
    ''' Makes the node under aPt the flag that generates a branch number chosen by the user, shifts
    ''' clashing numbers upward, rebuilds branch membership and saves. Nothing happens when no node
    ''' feature is found at the point.
    ''' </summary>
    Public Sub FlagRamalSet(ByVal aPt As IPoint, ByVal tipoRamal As cGlobalsArcMap.TipoRamal)
        Dim oFeatCursor As IFeatureCursor
        Dim oFeature As IFeature

        ' Only the first node feature the cursor returns is used; the cursor is released at the
        ' end or before each early exit.
        oFeatCursor = SearchFeature(g_oGlobalsArcGis.oNodFClass, aPt, "", "", -1)
        oFeature = oFeatCursor.NextFeature
        If Not oFeature Is Nothing Then
            Dim NodTipus As String
            Dim ProjRed As String
            Dim ProjName As String
            Dim NodID As String
            Dim NodIDRamal As Integer
            NodTipus = oFeature.Value(oFeature.Fields.FindField("TIPUS"))
            ProjRed = oFeature.Value(oFeature.Fields.FindField("RED"))
            ProjName = ProjRed
            NodID = oFeature.Value(oFeature.Fields.FindField("IDNode"))
            ' A null IDRamal becomes -1, so a node with no branch never equals the chosen number
            ' in the renumbering test further down.
            If IsDBNull(oFeature.Value(oFeature.Fields.FindField("IDRamal"))) = False Then
                NodIDRamal = CDbl(oFeature.Value(oFeature.Fields.FindField("IDRamal")))
            Else
                NodIDRamal = -1
            End If
            Dim oProj As cProjecte
            ' TryGetValue leaves oProj as Nothing when the network is not cached; the project
            ' built in that case is not added to gm_dicProjectes here.
            gm_dicProjectes.TryGetValue(ProjRed, oProj)
            If oProj Is Nothing Then
                oProj = New cProjecte(oGlobals.sConnString, ProjRed, oGlobals, 2, True, False, False, True, False, Nothing, False, False)
            End If
            ' The largest idRamalGen among the nodes picked by FindNodoByNodID seeds the proposal;
            ' with no match the seed is 0.
            Dim l_SelectedNodes As List(Of cNodos) = oProj.lNodes.FindAll(AddressOf oProj.FindNodoByNodID)
            If l_SelectedNodes.Count > 0 Then
                Me.oMxDoc.FocusMap.ClearSelection()

                Me.oGlobals.dUltimoRamal = (l_SelectedNodes.Max(Function(W) W.idRamalGen))

            Else
                Me.oGlobals.dUltimoRamal = 0
            End If


            'Proponer ramal
            Dim m_LastRamalID As String
            ' Proposes the next multiple of ten strictly above the seed: 23 gives Int(2.3)*10+10 =
            ' 30, 30 gives 40 and 0 gives 10.
            m_LastRamalID = (Int(Me.oGlobals.dUltimoRamal / 10) * 10 + 10)
            ' A cancelled or non-numeric answer fails IsNumeric and ends the method without any
            ' change.
            m_LastRamalID = InputBox("Numero de ramal ", "SIGOPRAM", m_LastRamalID)
            If IsNumeric(m_LastRamalID) = False Then
                If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
                Exit Sub
            End If
            ' CInt rounds a decimal answer, so "12.6" becomes branch 13.
            Me.oGlobals.dUltimoRamal = CInt(m_LastRamalID)

            ' The event fires with the chosen number before the conflict check, so it is raised
            ' even if the user cancels the replacement below.
            cGlobalEvents.addFlagNode(Me, "Nuevo Flag Node", m_LastRamalID)

            Dim l_SelectedNodes2 As New List(Of cNodos)
            ' Finds flag nodes that already generate the chosen number; accepting the prompt sets
            ' their idRamalGen to -1 so the new flag takes the number over.
            l_SelectedNodes2 = oProj.lNodes.FindAll(Function(x) oProj.FindNodoByIdRamalGen(x) And x.idRamalGen = Me.oGlobals.dUltimoRamal)
            If l_SelectedNodes2.Count > 0 Then
                Dim Msg As MsgBoxResult
                Msg = MsgBox("Ya existe un nodo generador del IDramal  =" & Me.oGlobals.dUltimoRamal & "." & vbCrLf & "Quiere borrar el existente y sustituirlo por el nuevo?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                If Msg = MsgBoxResult.Cancel Then
                    If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
                    Exit Sub
                End If
                l_SelectedNodes2.ForEach(Sub(ns)
                                             ns.idRamalGen = -1
                                         End Sub)
            End If

            'Selecionamos todos los nodos que requieren ser renumerados con un ID mas alto
            Dim l_SelectedNodes3 As New List(Of cNodos)
            ' The shift runs only when the clicked node's own IDRamal differs from the chosen
            ' number.
            If NodIDRamal <> Me.oGlobals.dUltimoRamal Then
                Dim m_SelectedNodes3 As New List(Of cNodos)

                ' Collects a contiguous run of used numbers starting at the chosen one and stops
                ' at the first unused number. With the choice 30 and flags at 30, 31 and 33, the
                ' nodes at 30 and 31 are collected and 33 is left alone. If no node still holds
                ' 30, the run is empty.
                For dI As Integer = Me.oGlobals.dUltimoRamal To 99999
                    m_SelectedNodes3 = oProj.lNodes.FindAll(Function(x) x.idRamalGen = dI)
                    If m_SelectedNodes3.Count > 0 Then
                        l_SelectedNodes3.AddRange(m_SelectedNodes3)
                    Else
                        Exit For
                    End If
                Next

            End If

            'incremento +1 unidad de ID de los ramales que  hayan quedados por encima del ID insertado
            l_SelectedNodes3.ForEach(Sub(x)
                                         ' Continuing the example, 30 and 31 become 31 and 32,
                                         ' which frees 30 for the clicked node without creating
                                         ' duplicates.
                                         x.idRamalGen = x.idRamalGen + 1
                                     End Sub)

            ' For a secondary branch started on a "TOM" node, the flag moves to the upstream node
            ' of type "HID" returned by GetUpStringNodeType. And evaluates both operands here.
            If tipoRamal = cGlobalsArcMap.TipoRamal.RamalSecundaria And NodTipus = "TOM" Then
                NodID = oProj.GetUpStringNodeType(NodID, "HID", Nothing)
            End If
            Dim NodoPT As cNodos = oProj.GetNodo2(NodID)
            NodoPT.idRamalGen = Me.oGlobals.dUltimoRamal

            ' Rebuild order: clear iRamalId on the arcs matched by
            ' FindArcoRemovePertenenciaBanderola, then classify from every flag in ascending
            ' idRamalGen. Lower-numbered branches are therefore classified first.
            l_SelectedNodes = oProj.lNodes.FindAll(AddressOf oProj.FindNodoByIdRamalGen)
            oProj.lArcos.FindAll(AddressOf oProj.FindArcoRemovePertenenciaBanderola).ForEach(Sub(w) w.iRamalId = -1)
            l_SelectedNodes.OrderBy(Function(w) w.idRamalGen).ToList.ForEach(Sub(d) oProj.CalsificaRamalFromFlagNode(d, d.idRamalGen))


            ' The PK classification runs after the branch classification because it relies on the
            ' new memberships; the project is then written back.
            oProj.ClasificaNodosConRamalPks()
            NetClass_SaveTopologicalData2(oProj, ProjRed, False)

        End If

        If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)

    End Sub

    ''' <summary>
    ''' Removes the flag role from the node under aPt, resets the branch ids it produced,
    ''' reclassifies the remaining flags and saves.
    ''' </summary>
    Public Sub FlagRamalClear(ByVal aPt As Object)
        Dim oFeatCursor As IFeatureCursor
        Dim oFeature As IFeature

        oFeatCursor = SearchFeature(g_oGlobalsArcGis.oNodFClass, aPt, "", "", -1)
        oFeature = oFeatCursor.NextFeature
        If Not oFeature Is Nothing Then
            Dim NodTipus As String
            Dim ProjRed As String
            Dim ProjName As String
            Dim NodID As String
            Dim NodRamalID As Integer
            NodTipus = oFeature.Value(oFeature.Fields.FindField("TIPUS"))
            ProjRed = oFeature.Value(oFeature.Fields.FindField("RED"))
            ProjName = ProjRed
            NodID = oFeature.Value(oFeature.Fields.FindField("IDNode"))
            If IsDBNull(oFeature.Value(oFeature.Fields.FindField("IDRamal"))) = False Then
                NodRamalID = CInt(oFeature.Value(oFeature.Fields.FindField("IDRamal")))
            Else
                NodRamalID = -1
            End If
            Dim oProj As cProjecte
            gm_dicProjectes.TryGetValue(ProjRed, oProj)
            If oProj Is Nothing Then
                oProj = New cProjecte(oGlobals.sConnString, ProjRed, oGlobals, 2, True, False, False, True, False, Nothing, False, False)
            End If
            Dim nodo As cNodos = oProj.GetNodo2(NodID)
            ' Only a node with idRamalGen other than -1 counts as a flag; any other node just
            ' shows a warning.
            If nodo.idRamalGen <> -1 Then
                ' Nodes and arcs matched by the FindNodoByIdRamal and FindArcoByIdRamal predicates
                ' lose their branch id before the flag itself is cleared.
                oProj.lNodes.FindAll(AddressOf oProj.FindNodoByIdRamal).ForEach(Sub(x) x.idRamal = -1)
                oProj.lArcos.FindAll(AddressOf oProj.FindArcoByIdRamal).ForEach(Sub(x) x.iRamalId = -1)
                nodo.idRamalGen = -1
                'TambiÉn reiniciamos la condició de la banderola
                '------------------------
                oProj.lNodes.FindAll(AddressOf oProj.FindNodoById).ForEach(Sub(i)
                                                                               ' The lambda ignores its node and rebuilds every
                                                                               ' branch of ProjRed. The full reclassification
                                                                               ' therefore runs once per node matched by
                                                                               ' FindNodoById, and not at all if none match.
                                                                               oProj.CalsificaRamalsFromFlagNodes(ProjRed)
                                                                           End Sub)
                oProj.ClasificaNodosConRamalPks()


                NetClass_SaveTopologicalData2(oProj, ProjRed, False)
            Else
                MsgBox("Debe seleccionar un nodo 'banderola' ([idRamalGen]<>-1)", MsgBoxStyle.Exclamation, "SIGOPRAM")
            End If

        End If

        If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)

    End Sub

    ''' <summary>
    ''' Reads the UnionCambioArcoTramoRed flag of the first node whose ID_PtControl equals
    ''' idPtControl, and returns False when no node matches. The cursor is released on both paths
    ''' before returning.
    ''' </summary>
    Public Function UnionCambioArcoTramoRedExiste(idPtControl As String) As Boolean


        Dim oFeatCursor As IFeatureCursor
        Dim oFeature As IFeature

        oFeatCursor = SearchFeature(g_oGlobalsArcGis.oNodFClass, Nothing, "ID_PtControl", idPtControl)
        oFeature = oFeatCursor.NextFeature
        If Not oFeature Is Nothing Then
            Dim existeEspesorLisoCambio As Boolean
            existeEspesorLisoCambio = CBool(oFeature.Value(oFeature.Fields.FindField("UnionCambioArcoTramoRed")))
            If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
            Return existeEspesorLisoCambio
        Else
            If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
            Return False
        End If


    End Function

#End Region

#End Region

#Region "Rutinas solo de codificación"

    ''' <summary>
    ''' Re-centres a station's equipment after the station moves. It collects the OIDs of its
    ''' features in the four equipment classes, then places them one by one at PKs spread around apk
    ''' on branch finalIRamal.
    ''' </summary>
    Private Sub MoverEquipos(ByVal idEstacion As Integer, ByVal finalIRamal As Integer, ByVal aRed As String, ByVal apk As Double, ByVal oProj As cProjecte, ByVal TipusArc As String)
        Try
            Dim lstNombradoCapas As New List(Of String) From {"SECCIONAMIENTOS", "VENTOSAS", "DESAGUES", "ELEMENTOSGENERICOS"}
            Dim l_dicFeaturesCAtalogadaEquipos As New Dictionary(Of String, List(Of Integer))
            Dim IntR As Integer = 0
            For Each nomFC In lstNombradoCapas
                Dim oFClass As IFeatureClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, nomFC, True)
                Dim oFilter As IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
                ' Single quotes in the network name are doubled so the value stays one SQL string
                ' literal.
                oFilter.WhereClause = "IDEstacion=" & idEstacion & " and Red='" & Replace(aRed, "'", "''") & "'"

                Dim oFeatCursor As IFeatureCursor = oFClass.Search(oFilter, False)
                Dim oFeat As IFeature = oFeatCursor.NextFeature
                Dim l_ListaOids As New List(Of Integer)
                Do Until oFeat Is Nothing
                    l_ListaOids.Add(oFeat.OID)
                    oFeat = oFeatCursor.NextFeature
                Loop
                ' IntR is the total equipment count over all four classes; it sets the spacing
                ' step below.
                IntR += l_ListaOids.Count

                If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
                l_dicFeaturesCAtalogadaEquipos.Add(nomFC, l_ListaOids)
            Next

            ' The step between neighbours is dblLocalExirnso / IntR. With IntR = 4 the step is 0.5
            ' m.
            Dim dblLocalExirnso As Double = 2 'Metros de retranqueo a cada lado

            Dim CntRec As Integer = 0
            Dim CntRecPar As Integer = 1
            Dim CntRecImp As Integer = 1
            For Each kvp As KeyValuePair(Of String, List(Of Integer)) In l_dicFeaturesCAtalogadaEquipos
                For Each oID As Integer In kvp.Value

                    Dim dblDespPK As Double
                    ' The first record stays at apk. Later records alternate sides by
                    ' EsPar(CntRec): positive offsets use CntRecPar and negative ones use
                    ' CntRecImp. With a 0.5 m step, the k-th record on a side sits k × 0.5 m from
                    ' apk.
                    If CntRec = 0 Then
                        dblDespPK = 0
                    Else
                        If EsPar(CntRec) Then
                            dblDespPK = dblLocalExirnso / IntR * CntRecPar
                            CntRecPar += 1
                        Else
                            dblDespPK = -(dblLocalExirnso / IntR) * CntRecImp
                            CntRecImp += 1
                        End If
                    End If
                    CntRec += 1

                    'Para no solapar con el arco exterior
                    Dim tempPK = (apk + dblDespPK)
                    ' Clamps to PK 0 so equipment of a station near the branch start is not placed
                    ' before the start.
                    If tempPK < 0 Then tempPK = 0
                    ' The arc holding each shifted PK is looked up separately, so equipment can
                    ' land on a neighbouring arc of the same branch.
                    Dim finalArco As cArcos = oProj.GetArcoFromPK(finalIRamal, tempPK, oProj.sRED, TipusArc)
                    MovelElementoPerfilPlanta(kvp.Key, oID, finalIRamal, tempPK, oProj, finalArco.IDArc, oProj.sRED, finalIRamal)
                Next
            Next

        Catch ex As Exception
            ' Each move has already been stored, so equipment moved before an error keeps its new
            ' position.
            MsgBox("Error al centrar equipos de la estación ID=" & idEstacion _
                & vbCrLf _
                & ex.Message & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' PK overload: converts pk on branch IdRamal to a plan point using the TIPUS of arc
    ''' finalIDArc, then delegates to the point overload.
    ''' </summary>
    Friend Sub MovelElementoPerfilPlanta(ByVal m_SelectedFClass As String, ByVal m_SelectedFeatureOID As Long, ByVal IdRamal As Integer, ByVal pk As Double, ByVal oProj As cProjecte,
                                        ByVal finalIDArc As String, ByVal FinalRed As String, ByVal FinalIRamal As Integer)

        Dim Pt As IPoint
        Pt = GetPointFromRamalPK(IdRamal, pk, oProj, oProj.GetArco2(finalIDArc).TIPUS)

        MovelElementoPerfilPlanta(m_SelectedFClass, m_SelectedFeatureOID, Pt, oProj, finalIDArc, FinalRed, FinalIRamal)

    End Sub

    ''' <summary>
    ''' Moves one feature of class m_SelectedFClass to NewDestinationPT and rewrites its network
    ''' attributes. Equipment classes also update their linked profile point. A station also moves
    ''' its equipment.
    ''' </summary>
    Friend Sub MovelElementoPerfilPlanta(ByVal m_SelectedFClass As String, ByVal m_SelectedFeatureOID As Long, ByVal NewDestinationPT As IPoint, ByVal oProj As cProjecte,
                                        ByVal finalIDArc As String, ByVal FinalRed As String, ByVal FinalIRamal As Integer)

        If m_SelectedFClass = "DESAGUES" Or m_SelectedFClass = "VENTOSAS" Or m_SelectedFClass = "ELEMENTOSGENERICOS" Or m_SelectedFClass = "SECCIONAMIENTOS" _
         Or m_SelectedFClass = "MACIZOSV" Then

            Dim m_SelectedFeature As IFeature
            Dim oFClass As IFeatureClass
            oFClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, m_SelectedFClass, True)
            m_SelectedFeature = oFClass.GetFeature(CInt(m_SelectedFeatureOID))

            ' Set New SHape Y Values

            m_SelectedFeature.Shape = NewDestinationPT
            ' Seccionamientos carry no IDArc; AddElementoPerfilPlanta gives them an IDNode
            ' instead.
            If m_SelectedFClass <> "SECCIONAMIENTOS" Then
                m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("IDArc")) = finalIDArc
            End If
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("RED")) = FinalRed
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("IDRamal")) = FinalIRamal
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("x")) = NewDestinationPT.X
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("y")) = NewDestinationPT.Y

            ' z is sampled from the terrain raster at the new plan point. When a profile exists,
            ' the profile point below gets the pipe z instead.
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("z")) = GetPixelValue(Me.oMDT, NewDestinationPT, Me.oSRVector)


            ' The arc's vertices and segments are loaded for this branch before GetPk measures the
            ' new point on that arc. The station branch uses the same pairing.
            GetArcosVerticesSegments(oProj, Nothing, finalIDArc, CStr(FinalIRamal), True)


            Dim newPK As Double = oProj.GetArco2(finalIDArc).GetPk(NewDestinationPT.X, NewDestinationPT.Y)
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("PK")) = newPK

            ' ID_PerfilPT holds the ID of the Perfiles_pt point that AddElementoPerfilPlanta
            ' created with this feature; -1 means none was made.
            Dim ID_PerfilPT As Integer = CInt(m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("ID_PerfilPT")))
            m_SelectedFeature.Store()
            Dim IPerfileslGlobalTOM As Integer = ID_PerfilPT

            Dim oFClassTemp As IFeatureClass
            Dim oFeatCursorTemp As IFeatureCursor

            Dim oFilterTemp As IQueryFilter
            oFilterTemp = New ESRI.ArcGIS.Geodatabase.QueryFilter
            oFilterTemp.WhereClause = "ID = " & IPerfileslGlobalTOM
            oFClassTemp = Me.oPerfilPT
            oFeatCursorTemp = oFClassTemp.Search(oFilterTemp, False)
            Dim PerfFeature As IFeature
            PerfFeature = oFeatCursorTemp.NextFeature
            ' Only the first matching profile feature is kept, so the cursor can be released
            ' before it is used.
            If Marshal.IsComObject(oFeatCursorTemp) Then Marshal.FinalReleaseComObject(oFeatCursorTemp)
            If Not PerfFeature Is Nothing Then
                Dim oPerfil As New cPerfilesL(oProj)
                ' Vertices are reloaded for the whole branch, and the profile is re-read because
                ' the plan alignment may differ from the profile.
                GetArcosVerticesSegments(oProj, Nothing, "", CStr(FinalIRamal), False)
                Dim vertC As cArcosVertices = oProj.GetPointFromRamalPK(FinalIRamal, newPK)
                'LEE DE NUEVO EL PERFIL PQ LA PLANTA PUEDE SER DIFERENTE AL PERFIL
                oPerfil.GetPerfilTuberiaFromFeature(CStr(FinalIRamal), oProj.sRED, False)
                If oPerfil.IsEmpty = False Then
                    vertC = oProj.GetPointFromRamalPK(FinalIRamal, newPK)
                    ' With no vertex at newPK the method ends here; the plan feature is already
                    ' stored, but the profile point keeps its old place.
                    If vertC Is Nothing Then Exit Sub
                    ' The PK snaps to the vertex's pkIn, and the profile z is interpolated at that
                    ' PK.
                    newPK = vertC.pkIn

                    vertC.Z = oPerfil.InterpolaZporPK2(newPK)

                    Dim PtMove As IPoint
                    ' Linear interpolation between the two profile vertices around newPK. With
                    ' pkIn 100 and 150, XPerfilPlot 10 and 20, and newPK 120, x = 10 + (10/50)*20
                    ' = 14; y is found the same way.
                    Dim lstPoint As List(Of cArcosVertices) = oPerfil.GetBoundaryAv1Av2fromPK(oPerfil.lTuberiaAV, newPK)
                    'interpolamos las coordendas xPerfilSection e yPeerfilsection en 
                    Dim deltaXPlaneta As Double = lstPoint(1).XPerfilPlot - lstPoint(0).XPerfilPlot
                    Dim deltaYPlaneta As Double = lstPoint(1).YPerfilPlot - lstPoint(0).YPerfilPlot
                    Dim deltaPK As Double = lstPoint(1).pkIn - lstPoint(0).pkIn
                    Dim xPlaneta As Double = (lstPoint(0).XPerfilPlot + (deltaXPlaneta / deltaPK) * (newPK - lstPoint(0).pkIn))
                    Dim yPlaneta As Double = (lstPoint(0).YPerfilPlot + (deltaYPlaneta / deltaPK) * (newPK - lstPoint(0).pkIn))

                    PtMove = New ESRI.ArcGIS.Geometry.Point
                    PtMove.X = xPlaneta
                    PtMove.Y = yPlaneta
                    ' The shape takes profile-plot coordinates, while the x, y and z attributes
                    ' keep the plan position and pipe elevation.
                    PerfFeature.Shape = PtMove

                    PerfFeature.Value(PerfFeature.Fields.FindField("x")) = vertC.X
                    PerfFeature.Value(PerfFeature.Fields.FindField("y")) = vertC.Y
                    PerfFeature.Value(PerfFeature.Fields.FindField("z")) = vertC.Z
                    PerfFeature.Value(PerfFeature.Fields.FindField("pk")) = newPK
                    PerfFeature.Store()


                End If
            End If

        ElseIf m_SelectedFClass = "ESTACIONES" Then
            Dim m_SelectedFeature As IFeature
            Dim oFClass As IFeatureClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, m_SelectedFClass, True)
            Dim arc As cArcos = oProj.GetArco2(finalIDArc)
            ' The arc's first node supplies the branch and PK when the arc TIPUS is "D".
            Dim nod As cNodos = arc.lNodesArc.Item(0)

            m_SelectedFeature = oFClass.GetFeature(CInt(m_SelectedFeatureOID))
            m_SelectedFeature.Shape = NewDestinationPT

            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("RED")) = FinalRed
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("x")) = NewDestinationPT.X
            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("y")) = NewDestinationPT.Y
            Dim newPK As Double
            Dim arcIDRamal As Integer

            ' The station ID is read before storing and then selects the equipment that
            ' MoverEquipos moves.
            Dim IDEstacio As Integer = m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("ID"))

            ' A "D" arc copies the node's idRamal and pK. "R" and "T" arcs measure the PK at the
            ' new point. Any other TIPUS leaves newPK at 0 and IDRamal unchanged.
            If arc.TIPUS = "D" Then
                m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("IDRamal")) = nod.idRamal
                newPK = nod.pK
            ElseIf arc.TIPUS = "R" Or arc.TIPUS = "T" Then
                GetArcosVerticesSegments(oProj, Nothing, finalIDArc, CStr(FinalIRamal), True)
                newPK = arc.GetPk(NewDestinationPT.X, NewDestinationPT.Y)
            End If


            m_SelectedFeature.Value(m_SelectedFeature.Fields.FindField("PK")) = newPK

            m_SelectedFeature.Store()

            'Para un  trazado Real y Troncal movemos los elementos instalados:
            'Seccionamientos ; Desagues; Ventosas; SEncillos; macizosV; codos; etc

            If arc.TIPUS = "R" Then
                MoverEquipos(IDEstacio, FinalIRamal, FinalRed, newPK, oProj, arc.TIPUS)
            ElseIf arc.TIPUS = "T" Then 'trazado troncal
                MoverEquipos(IDEstacio, FinalIRamal, FinalRed, newPK, oProj, arc.TIPUS)
            ElseIf arc.TIPUS = "D" Then
                ' For a "D" arc the equipment is placed on "R" arcs of the branch.
                MoverEquipos(IDEstacio, FinalIRamal, FinalRed, newPK, oProj, "R")

            End If

        End If

    End Sub

#End Region

    '---------------------------------------------------------
    Public Sub AddElementoPerfilPlanta(ByVal m_oProjecte As cProjecte, ByVal oTabRamal As cTab_Ramals, ByVal aPK As Double, ByVal TipoElemento As tipoElementPerfilPlanta,
                                       Optional ByVal Prop1 As String = "Tipo",
                                       Optional ByVal Prop2 As String = "Label",
                                       Optional ByVal idSecNodo As String = "")
        ' Creates a new equipment point at aPK on branch oTabRamal. When the branch has a profile,
        ' a Perfiles_pt point is written first and its ID goes into the plan feature's
        ' ID_PerfilPT.
        Dim oFClass As IFeatureClass
        Dim oFeat As IFeature
        Dim feat_pt As ESRI.ArcGIS.Geometry.IPoint
        Dim PK As Double
        Dim IRamalGID As Integer
        Dim PerfilPT_ID As Long = -1

        Dim oProjecte As cProjecte
        Dim ortoPK As Double

        oProjecte = m_oProjecte
        ortoPK = aPK
        PK = aPK
        IRamalGID = oTabRamal.IDRamal

        GetArcosVerticesSegments(oProjecte, Nothing, "", CStr(IRamalGID), False)
        Dim newVert As cArcosVertices = oProjecte.GetPointFromRamalPK(IRamalGID, PK)
        ' A PK with no vertex on the branch creates nothing.
        If newVert Is Nothing Then Exit Sub



        Dim lPerfiles As New cPerfilesL(oProjecte)
        lPerfiles.GetPerfilTuberiaFromFeature(CStr(IRamalGID), oProjecte.sRED, False)

        If lPerfiles.IsEmpty = False Then
            'Añadir inserción del elemento en perfil longitudinal
            PK = newVert.pkIn
            newVert.Z = lPerfiles.InterpolaZporPK2(PK)
            oFClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_pt", True)
            oFeat = oFClass.CreateFeature
            'interpolamos las coordendas xPerfilSection e yPeerfilsection en 
            Dim lstPoint As List(Of cArcosVertices) = lPerfiles.GetBoundaryAv1Av2fromPK(lPerfiles.lTuberiaAV, PK)
            Dim deltaXPlaneta As Double = lstPoint.Item(1).XPerfilPlot - lstPoint.Item(0).XPerfilPlot
            Dim deltaYPlaneta As Double = lstPoint.Item(1).YPerfilPlot - lstPoint.Item(0).YPerfilPlot
            Dim deltaPK As Double = lstPoint.Item(1).pkIn - lstPoint.Item(0).pkIn
            Dim xPlaneta As Double = (lstPoint.Item(0).XPerfilPlot + (deltaXPlaneta / deltaPK) * (PK - lstPoint.Item(0).pkIn))
            Dim yPlaneta As Double = (lstPoint.Item(0).YPerfilPlot + (deltaYPlaneta / deltaPK) * (PK - lstPoint.Item(0).pkIn))
            feat_pt = New ESRI.ArcGIS.Geometry.PointClass
            feat_pt.X = xPlaneta
            feat_pt.Y = yPlaneta
            oFeat.Shape = feat_pt

            oFeat.Value(oFeat.Fields.FindField("IDRamal")) = IRamalGID
            oFeat.Value(oFeat.Fields.FindField("Ramal")) = oTabRamal.NomRamal


            ' This chain has no Seccionamiento case, so a profile point made for a seccionamiento
            ' gets no Layer or label.
            If TipoElemento = tipoElementPerfilPlanta.Desague Then
                oFeat.Value(oFeat.Fields.FindField("Layer")) = "Desagues"
                oFeat.Value(oFeat.Fields.FindField("label")) = "Desague"
            ElseIf TipoElemento = tipoElementPerfilPlanta.Ventosa Then
                oFeat.Value(oFeat.Fields.FindField("Layer")) = "Ventosas"
                oFeat.Value(oFeat.Fields.FindField("label")) = "Ventosa"
            ElseIf TipoElemento = tipoElementPerfilPlanta.ElementoGenerico Then
                oFeat.Value(oFeat.Fields.FindField("Layer")) = "ElementosGenericos"
                ' A String compared with Nothing is also true for "", so an empty or missing Prop1
                ' or Prop2 is stored as "".
                oFeat.Value(oFeat.Fields.FindField("Tipo")) = IIf(Prop1 = Nothing, "", Prop1)
                oFeat.Value(oFeat.Fields.FindField("label")) = IIf(Prop2 = Nothing, "", Prop2)
            ElseIf TipoElemento = tipoElementPerfilPlanta.MacizoV Then
                oFeat.Value(oFeat.Fields.FindField("Layer")) = "MacizosV"
                oFeat.Value(oFeat.Fields.FindField("label")) = "MacizosV"
            End If

            oFeat.Value(oFeat.Fields.FindField("Red")) = oProjecte.sRED
            oFeat.Value(oFeat.Fields.FindField("x")) = newVert.X
            oFeat.Value(oFeat.Fields.FindField("y")) = newVert.Y
            oFeat.Value(oFeat.Fields.FindField("z")) = newVert.Z
            oFeat.Value(oFeat.Fields.FindField("pk")) = PK
            oFeat.Value(oFeat.Fields.FindField("OffSetXPK")) = newVert.OffsetXPk
            oFeat.Value(oFeat.Fields.FindField("OffSetYZ")) = newVert.OffsetYZ
            oFeat.Value(oFeat.Fields.FindField("OffSetYZFactor")) = newVert.OffsetYZFactor

            'Obtención consecutivo
            Dim lID As String = New String("")
            ' The new profile ID is one more than the current maximum, for example 57 gives 58.
            PerfilPT_ID = GetMaxValue2(oFClass, "ID", lID) + 1
            oFeat.Value(oFeat.Fields.FindField("ID")) = PerfilPT_ID


            'Obtención ID del arco de la red al que pertence ese RAMAL


            If newVert.IDArc = "-1" Then
                Dim arc As cArcos
                arc = oProjecte.lArcos.Find(AddressOf oProjecte.FindArcoRamalTramoRed)
                newVert.IDArc = arc.IDArc
            End If
            oFeat.Value(oFeat.Fields.FindField("IDArc")) = newVert.IDArc
            oFeat.Store()
        End If


        If TipoElemento = cGlobalsArcMap.tipoElementPerfilPlanta.Desague Then
            oFClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Desagues", True)
        ElseIf TipoElemento = cGlobalsArcMap.tipoElementPerfilPlanta.Ventosa Then
            oFClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ventosas", True)
        ElseIf TipoElemento = cGlobalsArcMap.tipoElementPerfilPlanta.ElementoGenerico Then
            oFClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "ElementosGenericos", True)
        ElseIf TipoElemento = cGlobalsArcMap.tipoElementPerfilPlanta.Seccionamiento Then
            oFClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Seccionamientos", True)
        ElseIf TipoElemento = tipoElementPerfilPlanta.MacizoV Then
            oFClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "MacizosV", True)
        End If


        ' The plan feature is always created, whether or not a profile exists; its class comes
        ' from TipoElemento.
        oFeat = oFClass.CreateFeature
        feat_pt = New ESRI.ArcGIS.Geometry.PointClass
        feat_pt.X = newVert.X
        feat_pt.Y = newVert.Y
        oFeat.Shape = feat_pt
        oFeat.Value(oFeat.Fields.FindField("IDRamal")) = IRamalGID

        oFeat.Value(oFeat.Fields.FindField("Ramal")) = oTabRamal.NomRamal
        oFeat.Value(oFeat.Fields.FindField("Red")) = oProjecte.sRED
        oFeat.Value(oFeat.Fields.FindField("x")) = newVert.X
        oFeat.Value(oFeat.Fields.FindField("y")) = newVert.Y
        oFeat.Value(oFeat.Fields.FindField("pk")) = PK
        ' Seccionamientos are tied to the node idSecNodo; all other types are tied to the arc of
        ' the vertex.
        If TipoElemento <> cGlobalsArcMap.tipoElementPerfilPlanta.Seccionamiento Then
            oFeat.Value(oFeat.Fields.FindField("IDArc")) = newVert.IDArc
        Else
            oFeat.Value(oFeat.Fields.FindField("IDNode")) = idSecNodo
        End If

        ' Stays -1 when the branch has no profile, so a later move finds no linked profile point.
        oFeat.Value(oFeat.Fields.FindField("ID_PerfilPT")) = PerfilPT_ID
        ' Elevation comes from the pipe profile when there is one, otherwise from the terrain
        ' raster at the plan point.
        If lPerfiles.IsEmpty = False Then
            oFeat.Value(oFeat.Fields.FindField("z")) = newVert.Z
        Else
            oFeat.Value(oFeat.Fields.FindField("z")) = GetPixelValue(Me.oMDT, feat_pt, Me.oSRVector)
        End If
        If TipoElemento = cGlobalsArcMap.tipoElementPerfilPlanta.ElementoGenerico Then
            ' PROP1 is written as given; only PROP2 is normalised to "".
            oFeat.Value(oFeat.Fields.FindField("PROP1")) = Prop1
            oFeat.Value(oFeat.Fields.FindField("PROP2")) = IIf(Prop2 = Nothing, "", Prop2)
        End If

        oFeat.Store()
        Me.oMxDoc.ActiveView.Refresh()

    End Sub

End Class
