' Builds SDO output records from the project's arcs, nodes and ramal table, and writes service
' connections to the SDO geodatabase. creaTramosRamal walks each ramal from its banderola node and
' splits its arcs by pipe material. createList_SDO_TramosTuberia turns each group into a
' pipe-section record with merged geometry, and CreateList_SDO_PPI_MovTerras samples earthworks
' PPI points along those sections at a spacing set per pipe type. Connection records come from
' arcs of type "E" and go into "Acometidas_SDO" through oSDOFWS, so CreateSDOProjectFolder must
' have opened the workspace first. Option Compare Text makes every string "=" here
' case-insensitive, so TIPUS = "R" also matches "r".
Option Compare Text

Imports System.Drawing
Imports System.Math
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.SystemUI

Partial Public Class cSDO

    ''' <summary>
    ''' Places one sample point per DLPPI interval inside each tramo, centred in its interval, and
    ''' lets the last point absorb the remainder up to the tramo end. Any exception shows a message
    ''' and the function then returns Nothing rather than a partial list.
    ''' </summary>
    Private Function CreateList_SDO_PPI_MovTerras(lTramsTuberias As List(Of cSdo_TramosTuberia)) As List(Of cSdo_PPI_MovTerras)

        Try

            Dim lDensPPI = lDensidadPPIs

            Dim lPPIs As New List(Of cSdo_PPI_MovTerras)

            For Each oTramTub In lTramsTuberias

                ' A tramo whose IDRamal is not in lTab_Ramals leaves ramal as Nothing, so the
                ' later ramal accesses throw and end the whole list in the Catch.
                Dim ramal = oProjecte.lTab_Ramals.Find(Function(r) r.IDRamal = oTramTub.IDRamal)

                'Obtener la densidad de muestreo de la tuberia

                Dim oDensPPI = lDensidadPPIs.Find(Function(denss) denss.Material = oTramTub.Tipus_tuberial)
                ' A pipe type with no density entry is reported and its tramo gets no points; the
                ' other tramos are still processed.
                If oDensPPI Is Nothing Then
                    MsgBox("Atención! Tipo de tuberia '" & oTramTub.Tipus_tuberial & "' sin densidad de muestreo de PPI definido!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    Continue For
                End If

                'Bucle cada densidad de PPIs
                Dim dDLPPI As Double = oDensPPI.DLPPI

                Dim dHalfDLPPI As Double
                Dim dStartPK As Double
                ' A tramo shorter than the spacing gets one point at its middle, e.g. pki 0, pkf
                ' 30, DLPPI 100 gives half 15 and start 15. Otherwise the first point sits half a
                ' spacing in, e.g. pki 0, pkf 250 gives start 50 and half 50.
                If oTramTub.pkf - oTramTub.pki < dDLPPI Then
                    dHalfDLPPI = (oTramTub.pkf - oTramTub.pki) / 2
                    dStartPK = oTramTub.pki + dHalfDLPPI
                Else
                    dStartPK = oTramTub.pki + dDLPPI / 2
                    dHalfDLPPI = dDLPPI / 2
                End If
                ' Trace for pki 0, pkf 250, DLPPI 100: i runs 50, 150, 250. The first two give
                ' intervals 0–100 and 100–200. At 250 the last-point branch resizes the interval
                ' to 200–250, centred at 225. Because the last-point test fires only when the next
                ' step would pass pkf, the last point is always the final iteration.
                For i As Double = dStartPK To oTramTub.pkf Step dDLPPI

                    Dim dPK = i
                    Dim bLastPointPK As Boolean

                    'Averiguar si corresponde el ultimo PPI
                    If dPK + dHalfDLPPI > oTramTub.pkf Or oTramTub.pkf - (dPK + dHalfDLPPI) < dHalfDLPPI Then
                        bLastPointPK = True
                        Dim dSegPK = dPK - dHalfDLPPI
                        ' dHalfDLPPI is overwritten here and not restored, which is harmless only
                        ' because this is the final iteration. The loop counter i is unaffected
                        ' since dPK is a separate copy.
                        dHalfDLPPI = (oTramTub.pkf - dSegPK) / 2
                        dPK = oTramTub.pkf - dHalfDLPPI
                    Else
                        bLastPointPK = False
                    End If

                    Dim lArcos As List(Of cArcos)
                    ' Tertiary ramals are sampled along their "T" arcs and all other ramals along
                    ' their "R" arcs, matched by the ramal each arc affects.
                    If ramal.bIsRamal3ria Then
                        lArcos = oProjecte.lArcos.FindAll(Function(w) w.iRamalAfecta = oTramTub.IDRamal And w.TIPUS = "T")
                    Else
                        lArcos = oProjecte.lArcos.FindAll(Function(w) w.iRamalAfecta = oTramTub.IDRamal And w.TIPUS = "R")
                    End If

                    ' The first arc whose PK range contains the sample is used; a sample at a
                    ' shared boundary falls on whichever arc comes first in the list.
                    Dim oArco = lArcos.Find(Function(p) p.pki <= dPK And p.pkf >= dPK)
                    If Not oArco Is Nothing Then
                        Dim oPoint = oProjecte.GetPointFromRamalPK(oArco.lVertices, dPK)

                        Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point()
                        p.PutCoords(oPoint.X, oPoint.Y)

                        Dim oSDOPPI As New cSdo_PPI_MovTerras
                        oSDOPPI.Shape = p
                        oSDOPPI.IDRamal = oTramTub.IDRamal
                        oSDOPPI.clave_obra = getClave_Obra(oSDOPPI.IDRamal)
                        oSDOPPI.Ramal = ramal.NomRamal
                        oSDOPPI.Ramal_explotacio = ramal.NomRamal_Explota
                        oSDOPPI.red = Red
                        oSDOPPI.pk = dPK
                        ' pki keeps decimals, while pkf of a non-final point is rounded to a whole
                        ' unit. The final point takes the tramo's exact end, so consecutive
                        ' intervals meet at the rounded value.
                        oSDOPPI.pki = dPK - dHalfDLPPI

                        If bLastPointPK Then
                            oSDOPPI.pkf = oTramTub.pkf
                        Else
                            oSDOPPI.pkf = Round(dPK + dHalfDLPPI, 0)
                        End If
                        oSDOPPI.publicar = SetPublica(oSDOPPI.IDRamal, oSDOPPI.pk, TipoSDOElement.MovTerrasPPI)
                        oSDOPPI.contratista = ramal.contratista
                        oSDOPPI.TubMaterial = oTramTub.TubMaterial
                        oSDOPPI.Tipus_tuberial = oTramTub.Tipus_tuberial
                        oSDOPPI.DN = oTramTub.DN
                        lPPIs.Add(oSDOPPI)
                    Else
                        MsgBox("Error al crear punto MovTerras en ramal:" & ramal.NomRamal & "(" & ramal.IDRamal & ") en pk:" & dPK)
                    End If

                Next

            Next

            Return lPPIs

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Locates the stretch pk1–pk2 on the route of the given red and ramal using linear
    ''' referencing. The route is the feature of oEjesMFClass whose ObjectID equals the OID held in
    ''' lEjesZM. It returns Nothing when no axis matches or the locator throws.
    ''' </summary>
    Public Function GetEventGeometry(aRed As String, iRamal As Integer, pk1 As Double, pk2 As Double) As IGeometry
        Dim errorCode As esriLocatingError = Nothing

        Try

            'Buscar el RouteID
            Dim oEjeZM = lEjesZM.Find(Function(r) r.Red = aRed And r.IDRamal = iRamal)
            If oEjeZM Is Nothing Then Return Nothing
            Dim lngOIDEjeZM As Long = oEjeZM.OID

            'Crear LocationID
            Dim pLocID As IRouteLocation2 = New RouteMeasureLineLocation
            ' RouteID carries the OID because the locator below identifies routes by the
            ' "ObjectID" field; both must refer to the same value.
            pLocID.RouteID = lngOIDEjeZM

            'Crear RouteMeasureLineLocation
            Dim lineLoc As IRouteMeasureLineLocation = pLocID
            lineLoc.FromMeasure = pk1
            lineLoc.ToMeasure = pk2

            'Crear RouteLocatorName
            Dim pRLN As IRouteLocatorName = New RouteMeasureLocatorName

            Dim oFeatClass = ModVar.g_oGlobalsArcGis.oEjesMFClass

            pRLN.RouteFeatureClassName = DirectCast(oFeatClass, IDataset).FullName
            pRLN.RouteIDFieldName = "ObjectID"
            pRLN.RouteMeasureUnit = esriUnits.esriUnknownUnits

            'Abrir para obtener RouteLocator
            Dim pRLoc As IRouteLocator2 = DirectCast(pRLN, IName).Open

            Dim pPolyline As IGeometry = Nothing
            ' The located polyline comes back through the pPolyline argument; errorCode receives
            ' the locating status.
            pRLoc.GetRouteGeometry(pLocID, pPolyline, errorCode)
            Dim returnThis
            returnThis = pPolyline

            Return returnThis

        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Merges the parent-arc shapes of every node generated by the ramal, keeping only nodes not of
    ''' type "RES" whose parent arc is of type "R". The result is whatever MergeGeometries returns
    ''' for that list, or Nothing after an exception.
    ''' </summary>
    Public Function GetEventGeometry2(aRed As String, iRamal As Integer, pk1 As Double, pk2 As Double) As IGeometry

        Try

            'Buscar El nodo Banderola del ramal
            Dim lNodes = oProjecte.lNodes.FindAll(Function(n) n.idRamalGen = iRamal)

            Dim lGeometries As New List(Of IGeometry)

            For Each oNode In lNodes
                If Not oNode.TIPUS = "RES" And oNode.oArcPare.TIPUS = "R" Then
                    lGeometries.Add(oNode.oArcPare.shape)
                End If
            Next

            Dim oMergedGeo = g_oGlobalsArcGis.MergeGeometries(lGeometries)

            Return oMergedGeo

        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Merges the shapes of an already grouped list of arcs; createList_SDO_TramosTuberia passes
    ''' each material group here to get the section's event geometry.
    ''' </summary>
    Public Function GetEventGeometry2(lArcos As List(Of cArcos)) As IGeometry

        Try

            Dim lGeometries As New List(Of IGeometry)

            For Each oArco In lArcos
                lGeometries.Add(oArco.shape)
            Next

            Dim oMergedGeo = g_oGlobalsArcGis.MergeGeometries(lGeometries)

            Return oMergedGeo

        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' For each banderola node of the current Red, walks the chain from the node's parent arc to
    ''' the parent arc of each arc's first node, staying within the node's ramal. Consecutive "R" or
    ''' "T" arcs are grouped while their material is unchanged. For example, materials A, A, B
    ''' followed by an arc of another ramal give [[A, A], [B]].
    ''' </summary>
    Private Function creaTramosRamal() As List(Of List(Of cArcos))

        'Usamos el nodo Banderola para sacar los ramales terciarios

        Dim lNodesBanderola = oProjecte.lNodes.FindAll(Function(w) w.RED = Red And w.idRamalGen <> -1)

        Dim lReturn As New List(Of List(Of cArcos))

        For Each oNodoBand In lNodesBanderola

            Dim oArco = oNodoBand.oArcPare

            Dim lNewSDO As New List(Of cArcos)
            Dim sTypeMaterial As String

            Do Until oArco Is Nothing

                If oArco.iRamalId = oNodoBand.idRamalGen Then

                    ' Arcs of other types are stepped over without closing the current group, so
                    ' material runs continue across them.
                    If oArco.TIPUS = "R" Or oArco.TIPUS = "T" Then

                        If lNewSDO.Count = 0 Then
                            sTypeMaterial = oArco.TUB_Material
                            lNewSDO.Add(oArco)
                            oArco = oArco.lNodesArc(0).oArcPare
                        Else
                            ' A change of material closes the current group and starts a new one
                            ' with this arc.
                            If oArco.TUB_Material = sTypeMaterial Then

                                lNewSDO.Add(oArco)
                                oArco = oArco.lNodesArc(0).oArcPare
                            Else
                                lReturn.Add(lNewSDO)
                                lNewSDO = New List(Of cArcos)
                                sTypeMaterial = oArco.TUB_Material
                                lNewSDO.Add(oArco)
                                oArco = oArco.lNodesArc(0).oArcPare
                            End If
                        End If
                    Else
                        oArco = oArco.lNodesArc(0).oArcPare
                    End If

                Else

                    ' Leaving the ramal ends the walk and stores the current group even when it is
                    ' empty; callers skip empty groups.
                    lReturn.Add(lNewSDO)
                    Exit Do
                End If

                ' Reaching the end of the chain stores the last group once, since the loop exits
                ' on the next test.
                If oArco Is Nothing And lNewSDO.Count > 0 Then
                    lReturn.Add(lNewSDO)
                End If

            Loop

            ' The warning fires when the final group is empty, for example when the banderola's
            ' parent arc already belongs to another ramal.
            If lNewSDO.Count = 0 Then MsgBox("Alerta creando tramos tuberias del ramal del nodo banderola ID=" & oNodoBand.IDNode & ", IDRamal=" & oNodoBand.idRamalGen & " sin arcos", MsgBoxStyle.Exclamation, "SIGOPRAM")

        Next

        Return lReturn

    End Function

    ''' <summary>
    ''' Converts each material group into a pipe-section record with its PK range, centre, pipe
    ''' type, DN, merged geometry and ramal data. Only records with a four-character clave_obra are
    ''' returned, and an exception shows a message and returns Nothing.
    ''' </summary>
    Public Function createList_SDO_TramosTuberia() As List(Of cSdo_TramosTuberia)
        Try

            Dim lSDOTramosTuberia As New List(Of cSdo_TramosTuberia)

            Dim lTramsRamal = creaTramosRamal()

            For Each lThisTramosRamal In lTramsRamal

                Dim oSDOTramoTub As New cSdo_TramosTuberia

                If lThisTramosRamal.Count > 0 Then

                    Dim lPKs As New List(Of Double)
                    Dim lPKf As New List(Of Double)

                    For Each oArco In lThisTramosRamal
                        lPKs.Add(oArco.pki)
                        lPKf.Add(oArco.pkf)
                    Next

                    Dim pkf As Double = lPKs.Min()
                    Dim pki As Double = lPKf.Max()

                    Dim pkCenter As Double = (pkf + pki) / 2


                    With oSDOTramoTub
                        .IDRamal = lThisTramosRamal(0).iRamalId
                        .clave_obra = getClave_Obra(.IDRamal)
                        .red = Red
                        Dim ramal = oProjecte.lTab_Ramals.Find(Function(w) w.IDRamal = .IDRamal)
                        If Not ramal Is Nothing Then
                            .Ramal = ramal.NomRamal
                            .Ramal_explotacio = ramal.NomRamal_Explota
                        End If

                        .pki = pkf
                        .pkf = pki
                        .pkCenter = pkCenter
                        ' The group's material is taken from its first arc, which is valid because
                        ' creaTramosRamal puts only arcs of one material in a group.
                        .TubMaterial = lThisTramosRamal(0).TUB_Material
                        ' A missing material leaves Tipus_tuberial and DN unset but keeps the
                        ' record.
                        If .TubMaterial Is Nothing Then
                            MsgBox("Ramal=" & .IDRamal & " con arcos sin Tuberia definida!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                        Else

                            .Tipus_tuberial = getTipusTuberia(.TubMaterial)
                            .DN = getDNTuberia(.TubMaterial)

                        End If
                        Dim oEventGeo = GetEventGeometry2(lThisTramosRamal)
                        .eventGeo = oEventGeo

                        If Not ramal Is Nothing Then
                            .contratista = ramal.contratista
                            .projecte = ramal.Projecte
                            .obra = ramal.Obra
                        Else
                            ' A ramal missing from the table is logged to lErrors instead of a
                            ' message box, and the record keeps its empty ramal fields.
                            lErrors.Add("IdRamal=" & .IDRamal & " sim información en Tabala de Ramales")
                        End If

                        .publicar = SetPublica(.IDRamal, .pkCenter, TipoSDOElement.ColocaTuberiaPPI)

                    End With

                    ' Len of Nothing is 0, so records without clave_obra are dropped here as well.
                    If Len(oSDOTramoTub.clave_obra) = 4 Then
                        lSDOTramosTuberia.Add(oSDOTramoTub)
                    End If

                End If
            Next

            Return lSDOTramosTuberia

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Takes the text before the first "_" and converts it implicitly to Integer, so
    ''' "110_X(ABC-10)" gives 110. Without "_", Left receives a length of −1 and throws; a
    ''' non-numeric prefix throws on conversion.
    ''' </summary>
    Private Function getDNTuberia(tubMaterial As String) As Integer

        Dim iSeparator As Integer = InStr(tubMaterial, "_", CompareMethod.Text)

        Dim iDN As Integer = Left(tubMaterial, iSeparator - 1)

        Return iDN

    End Function

    ''' <summary>
    ''' Builds one connection record per arc of type "E" whose clave_obra is not "?". The PK comes
    ''' from the arc's first node, and agrupacio comes from the parcel referenced by iAdemParcela,
    ''' left unset when no parcel matches.
    ''' </summary>
    Public Function createList_SDO_Acometidas() As List(Of cSDO_Acometidas)

        Dim lOut As New List(Of cSDO_Acometidas)
        Dim oSDOAcometidas As cSDO_Acometidas

        Dim lAdem = oProjecte.lArcos.FindAll(Function(w) w.TIPUS = "E")

        For Each oAdem In lAdem

            Dim sClaveObra = getClave_Obra(oAdem.iRamalId)

            If sClaveObra <> "?" Then
                oSDOAcometidas = New cSDO_Acometidas
                oSDOAcometidas.Shape = oAdem.shape
                oSDOAcometidas.IDRamal = oAdem.iRamalId
                ' GetNomRamal returns the ramal name at index 0 and the operating name at index 1,
                ' and it is called once for each.
                oSDOAcometidas.Ramal = GetNomRamal(oSDOAcometidas.IDRamal)(0)
                oSDOAcometidas.Ramal_explotacio = GetNomRamal(oSDOAcometidas.IDRamal)(1)
                oSDOAcometidas.clave_obra = sClaveObra
                oSDOAcometidas.red = oAdem.RED
                oSDOAcometidas.pk = oAdem.lNodesArc(0).pK
                oSDOAcometidas.tub_Material = oAdem.TUB_Material
                Dim oParcela = oProjecte.lParceles.Find(Function(w) w.IDParcel = oAdem.iAdemParcela)
                If Not oParcela Is Nothing Then oSDOAcometidas.agrupacio = oParcela.AGRUPACIO

                oSDOAcometidas.contratista = oAdem.contratista
                oSDOAcometidas.projecte = oAdem.projecte
                oSDOAcometidas.obra = oAdem.obra

                oSDOAcometidas.publicar = SetPublica(oSDOAcometidas.IDRamal, oSDOAcometidas.pk, TipoSDOElement.Hidrantes)

                lOut.Add(oSDOAcometidas)

            End If

        Next

        Return lOut
    End Function

    ''' <summary>
    ''' Keeps connections whose ramal has an axis in lEjesZM and whose PK is at most the axis length
    ''' plus 1, then writes them. The axis is matched by IDRamal alone, and connections on ramals
    ''' without an axis are dropped without notice.
    ''' </summary>
    Public Sub appendFClass_Acometidas_SDO()

        Dim lAcometidasSDO = createList_SDO_Acometidas()
        If lAcometidasSDO Is Nothing Then
            MsgBox("Error creando PPIs de Acometidas!", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If

        Dim lAcomtsSDO As New List(Of cSDO_Acometidas)
        For Each oSDOOAcomts In lAcometidasSDO
            Dim oEjeZM = lEjesZM.Find(Function(w) w.IDRamal = oSDOOAcomts.IDRamal)
            If Not oEjeZM Is Nothing Then
                If oSDOOAcomts.pk <= oEjeZM.Shape_Length + 1 Then lAcomtsSDO.Add(oSDOOAcomts)
            End If
        Next

        appendFClass_Acometidas_SDO(lAcomtsSDO)

    End Sub

    ''' <summary>
    ''' Inserts every record through one reused buffer and one buffered insert cursor. Field indexes
    ''' are resolved by name through the dictionary, so a renamed or missing field stops the batch
    ''' in the Catch.
    ''' </summary>
    Public Sub appendFClass_Acometidas_SDO(l As List(Of cSDO_Acometidas))
        Dim oFC As IFeatureClass = Nothing
        Dim oFeatCursor As IFeatureCursor = Nothing

        Try

            oFC = oSDOFWS.OpenFeatureClass("Acometidas_SDO")

            Dim fldsIdxDict = GetFieldIndexDictionary(oFC, "*", True)

            Dim oFeatBuffer = oFC.CreateFeatureBuffer
            ' With buffering on, inserted rows may stay in memory until Flush, so the Flush after
            ' the loop is what commits them.
            oFeatCursor = oFC.Insert(True)

            For Each oAcometida In l

                oFeatBuffer.Shape = oAcometida.Shape
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "idramal", "")) = oAcometida.IDRamal
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "ramal", "")) = oAcometida.Ramal
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "ramal_explotacio", "")) = oAcometida.Ramal_explotacio
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "clave_obra", "")) = oAcometida.clave_obra
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "red", "")) = oAcometida.red
                ' PK is rounded to three decimals, and fecha_import is stamped with the current
                ' time of each row.
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "pk", "")) = Round(oAcometida.pk, 3)
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "tub_Material", "")) = oAcometida.tub_Material
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "agrupacio", "")) = oAcometida.agrupacio
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "fecha_import", "")) = Now
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "publicar", "")) = oAcometida.publicar

                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "contratista", "")) = oAcometida.contratista
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "projecte", "")) = oAcometida.projecte
                oFeatBuffer.Value(GetFieldIndexOrThrow(fldsIdxDict, "obra", "")) = oAcometida.obra

                oFeatCursor.InsertFeature(oFeatBuffer)

            Next

            oFeatCursor.Flush()

            ' The feature class and cursor are released on both the success and the error path, so
            ' no COM reference outlives the call.
            If Not oFC Is Nothing AndAlso Marshal.IsComObject(oFC) Then Marshal.FinalReleaseComObject(oFC)
            If Not oFeatCursor Is Nothing AndAlso Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If Not oFC Is Nothing AndAlso Marshal.IsComObject(oFC) Then Marshal.FinalReleaseComObject(oFC)
            If Not oFeatCursor Is Nothing AndAlso Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Returns the text between the first "(" and the first "-", so "110_X(ABC-10)" gives "ABC".
    ''' This needs "(" before "-"; otherwise Mid receives a negative length and throws.
    ''' </summary>
    Private Function getTipusTuberia(tubMaterial As String) As String

        Dim iStart As Integer = InStr(tubMaterial, "(", CompareMethod.Text)
        Dim iEnd As Integer = InStr(tubMaterial, "-", CompareMethod.Text)

        Return Mid(tubMaterial, iStart + 1, iEnd - iStart - 1)

    End Function

    ''' <summary>
    ''' Chooses the workspace factory from the last four characters of the path, uppercased: ".MDB"
    ''' opens an Access personal geodatabase and ".GDB" a file geodatabase. Any other ending, or an
    ''' exception, returns Nothing.
    ''' </summary>
    Private Function getWS(theGDBPath) As IFeatureWorkspace

        Dim sType As String = UCase(Right(theGDBPath, 4))

        Try

            If sType = ".MDB" Then
                Dim pWSF2 As IWorkspaceFactory2 = New AccessWorkspaceFactoryClass
                Dim pFWS As IFeatureWorkspace = pWSF2.OpenFromFile(theGDBPath, 0)
                Return pFWS
            ElseIf sType = ".GDB" Then
                Dim pWSF2 As IWorkspaceFactory2 = New FileGDBWorkspaceFactoryClass
                Dim pFWS As IFeatureWorkspace = pWSF2.OpenFromFile(theGDBPath, 0)
                Return pFWS
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Reports only whether sPathSDOgdb is a valid file geodatabase; a personal geodatabase at that
    ''' path counts as absent.
    ''' </summary>
    Public Function SDOExists() As Boolean

        Dim wsFactory As IWorkspaceFactory2 = New FileGDBWorkspaceFactoryClass
        If wsFactory.IsWorkspace(sPathSDOgdb) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Copies the template folder over the project's SDO folder, overwriting existing files. It
    ''' then opens the geodatabase, so oSDOFWS is set only after the copy has put the data in place.
    ''' </summary>
    Public Sub CreateSDOProjectFolder()

        My.Computer.FileSystem.CopyDirectory(sPathDatosSDOFolder, sPathSDOGeoFolder, True)

        oSDOFWS = getWS(sPathSDOgdb)

    End Sub

End Class
