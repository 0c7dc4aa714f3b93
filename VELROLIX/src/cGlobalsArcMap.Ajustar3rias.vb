' Checks the tertiary axes (Ejes_3rias) of one network against parcels and acometida lines, then
' copies their geometry onto arcs of type 'T' and moves the related nodes; it also shifts
' banderola nodes onto the ends of Ejes_ZM axes. Ajustar3rias runs two passes. The first walks the
' features marked Rega='SI' and reverses any axis whose end lies nearer an Ejes_Acometidas line.
' It also checks both ends against parcel codes and fills three dictionaries keyed by Explotacio
' and by its 7-character agrupació prefix, which the second pass reads while it updates arcs.
' InvertirGeometriaSegunFlujo and EnsureZAwareAndAssignZ serve the first pass, and
' ConvertPolyline3DTo2D serves the second.
Option Compare Text

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI

Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' Returns False when the user cancels a dialog or an Explotacio value is malformed, and True
    ''' after the arcs are updated. Reversed axes are stored during the check pass, before the user
    ''' is asked to continue, so cancelling at the summary dialog leaves those reversals saved.
    ''' </summary>
    Public Function Ajustar3rias(aRed As String) As Boolean

        Dim bRes As Boolean

        Dim oFeatClass As IFeatureClass
        Dim oFeature As IFeature
        Dim oLine As IPolyline


        Dim oFeatCursor As IFeatureCursor
        Dim oQueryFilter As IQueryFilter
        Dim oUpdateFilter As IQueryFilter
        Dim iCount As Integer

        ' Maps Explotacio to the end point and to the polyline of its axis. The first feature with
        ' a given code wins, and a repeated code only raises a message.
        Dim lDicExploPoint As New Dictionary(Of String, IPoint)
        Dim lDicExploGeometry As New Dictionary(Of String, IGeometry)
        ' Maps the agrupació (the first 7 characters of Explotacio) to the start point of the
        ' first axis seen with that prefix. The second pass removes each entry once it has been
        ' used.
        Dim lDicAgrupIniPoint As New Dictionary(Of String, IPoint)

        Dim sExplotacio As String
        Dim sColgantAgrupacio As String
        Dim sIniPoint As IPoint
        Dim sEndPoint As IPoint

        ' sErrorInici collects axes whose end parcel code disagrees or is missing, and sErrorFinal
        ' collects axes whose start parcel grouping disagrees or is missing. Each failure appends
        ' one line carrying the OID.
        Dim sErrorInici As String = "Verificar final o codio explotacio de Ejes_3ria de:"  'Final de Codi Explotacio invàlid o significat
        Dim sErrorFinal As String = "Verificar inicio de Ejes_3ria de:" 'Inicial de Agrupació no correspon al Final del Codi Explotació
        Dim sErrorInvertida As String = ""
        Dim ErrorFound As Boolean = False
        Dim lres As MsgBoxResult

        Dim sLayer As String
        Dim pNewPoint As IPoint
        Dim oGraphicElement As IElement

        oFeatClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ejes_3rias", True)
        ' Adds a 2-character text field Rega when it is absent, so that the where clause below can
        ' filter on it. Rows without the value 'SI' are never visited.
        If oFeatClass.FindField("Rega") = -1 Then
            AddFieldToTable(oFeatClass, "Rega", esriFieldType.esriFieldTypeString, 2)
        End If

        lres = MsgBox("No olvide informar el campo [Rega] de la capa Ejes_3rias con valores 'SI' o 'NO'!" & vbCrLf & "Solo se ajustarán las 3rias marcadas con [REGA]='SI'." &
                      "Desea continuar?", MsgBoxStyle.OkCancel, "SIGOPRAM")
        If lres = MsgBoxResult.Cancel Then Return False

        oQueryFilter = New QueryFilter
        ' Only features of this network with Rega exactly 'SI' are read. Their count sets the
        ' range of the progress bar.
        oQueryFilter.WhereClause = "Red='" & aRed & "' and Rega='SI'"

        iCount = oFeatClass.FeatureCount(oQueryFilter)

        oFeatCursor = oFeatClass.Search(oQueryFilter, False)
        oFeature = oFeatCursor.NextFeature

        g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Verificando Terciarias", 0, iCount, 1, True)
        g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
        g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)

        Do While Not oFeature Is Nothing

            sLayer = oFeature.Value(oFeature.Fields.FindField("Layer")) & ""

            sExplotacio = oFeature.Value(oFeature.Fields.FindField("Explotacio")) & ""
            ' Explotacio must be 11 characters long with ':' as its 8th character, e.g.
            ' '1234567:001' passes and '1234567001' fails. The first bad feature aborts the whole
            ' run after the cursor is released and the progress bar hidden.
            If Not (Len(sExplotacio) = 11 And InStr(sExplotacio, ":") = 8) Then
                MsgBox("Capa Ejes_3rias con campo [Explotacio] invalido!" & vbCrLf & "Elemento OID= " & oFeature.OID, MsgBoxStyle.Critical, "SIGOPRAM")
                If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCursor)
                g_oGlobalsArcGis.oStatusBar.HideProgressBar()
                Return False
            End If

            If Not Len(sExplotacio) = 11 Then
                sColgantAgrupacio = ""
                sExplotacio = ""
            Else
                ' The agrupació key is the 7 characters before the colon, e.g. '1234567:001' gives
                ' '1234567'.
                sColgantAgrupacio = Microsoft.VisualBasic.Left(sExplotacio, 7)
            End If

            oLine = EnsureZValues(oFeature.Shape)
            sIniPoint = g_oGlobalsArcGis.GetPointFromPolyLine(oLine, 0)
            sEndPoint = g_oGlobalsArcGis.GetPointFromPolyLine(oLine, -1)

            'Determinar si Eje de 3ria invertido
            'Lo hacemos aqui

            If InvertirGeometriaSegunFlujo(oLine, aRed, "Ejes_Acometidas", 1, pNewPoint) Then
                ' When the end lies nearer an Ejes_Acometidas line (snap tolerance 1), the axis is
                ' reversed so that it starts at the acometida. Its new first vertex is replaced by
                ' the snapped point, which is also marked on the map, and the feature is stored at
                ' once. The OID is listed as corrected, but a reversal does not by itself set
                ' ErrorFound.
                sErrorInvertida = sErrorInvertida & vbCrLf & " OID= " & oFeature.OID & " Agrup: " & sColgantAgrupacio
                oLine.ReverseOrientation()
                If Not pNewPoint Is Nothing Then
                    Dim ppc As IPointCollection = oLine
                    ModGIS_S.AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pNewPoint, System.Drawing.Color.DodgerBlue, System.Drawing.Color.DodgerBlue, oGraphicElement, Nothing, "", True, 3, 5)
                    ppc.UpdatePoint(0, pNewPoint)
                End If
                sIniPoint = g_oGlobalsArcGis.GetPointFromPolyLine(oLine, 0) 'punto I actualizado por si acaso ha sido movido por la invresion del eje
                sEndPoint = g_oGlobalsArcGis.GetPointFromPolyLine(oLine, -1)
                oFeature.Shape = oLine
                oFeature.Store()
            End If

            'verificar Final de a3ria, es decir, codigo explotacion...
            Dim pcs As IFeatureCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oParFClass, sEndPoint, "Red='" & aRed & "'", "", -1)
            ' Every parcel of the network found at the end point is compared with the axis code.
            Dim pF As IFeature = pcs.NextFeature
            Dim sErrorCode As String
            ' Keeps the message as it was before this feature's parcels. A parcel with the same
            ' code restores it and ErrorFound as they were.
            sErrorCode = sErrorInici
            Dim bErrorPrevio As Boolean = ErrorFound
            If Not pF Is Nothing Then
                Do While Not pF Is Nothing
                    'verificamos codigo explotacio parcela
                    Dim strExplot As String = pF.Value(pF.Fields.FindField("EXPLOTACIO"))
                    If sExplotacio = "" Then
                        sExplotacio = strExplot
                        sColgantAgrupacio = Microsoft.VisualBasic.Left(sExplotacio, 7)
                    ElseIf strExplot <> sExplotacio Then
                        'si existe una parcela de codiexplotacio<>de la eje => ERROR
                        sErrorInici = sErrorInici & vbCrLf & " OID= " & oFeature.OID & " Explot:" & sExplotacio & " Layer:" & sLayer & ")"
                        ErrorFound = True
                    Else
                        ' This rollback means a matching parcel undoes the mismatch lines this
                        ' feature added for parcels visited before it, while a mismatch found
                        ' after the match stays. For example, parcels [other, same] leave no
                        ' error, and [same, other] leave one.
                        sErrorInici = sErrorCode
                        ErrorFound = bErrorPrevio
                    End If
                    pF = pcs.NextFeature
                Loop
            Else
                ' No parcel at the end point counts as an error.
                ErrorFound = True
                sErrorInici = sErrorInici & vbCrLf & " OID= " & oFeature.OID & "Layer:" & sLayer & ")"
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(pcs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pcs)

            'Verificar inicio a3ria debe corresponder a agrupacion...
            pcs = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oParFClass, sIniPoint, "Red='" & aRed & "'", "", -1)
            pF = pcs.NextFeature
            ' Only the first parcel found at the start point is checked, and its AGRUPACIO must
            ' equal the 7-character prefix.
            If Not pF Is Nothing Then
                Dim strAgrup As String = pF.Value(pF.Fields.FindField("AGRUPACIO"))
                If strAgrup <> sColgantAgrupacio Then
                    sErrorFinal = sErrorFinal & vbCrLf & " OID= " & oFeature.OID & " Agrup:" & sColgantAgrupacio
                    ErrorFound = True
                End If
            Else
                'si no existe agrupacion
                sErrorFinal = sErrorFinal & vbCrLf & " OID= " & oFeature.OID & " Layer:" & sLayer & ")"
                ErrorFound = True
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(pcs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pcs)

            'Lo tenemos todo para poder proceder a mover banderolas y nodos
            If lDicExploPoint.ContainsKey(sExplotacio) = False Then
                lDicExploPoint.Add(sExplotacio, sEndPoint)
                lDicExploGeometry.Add(sExplotacio, oLine)
            Else
                MsgBox("Terciaria repetida: " & sExplotacio, MsgBoxStyle.Exclamation, "SIGOPRAM")
            End If
            ' Several axes can share one agrupació; only the first start point is kept, and no
            ' message is given.
            If lDicAgrupIniPoint.ContainsKey(sColgantAgrupacio) = False Then
                lDicAgrupIniPoint.Add(sColgantAgrupacio, sIniPoint)
            End If

            'end while
            oFeature = oFeatCursor.NextFeature

            g_oGlobalsArcGis.oStatusBar.StepProgressBar()
        Loop
        If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCursor)

        ' Reversals alone do not trigger this dialog. They are listed here only when a code check
        ' also failed, and they appear again in the final message.
        If ErrorFound = True Then
            lres = MsgBox("Se han detectado las siguientes posibles incoherencias en la capa Ejes_3rias:" &
                         "Geometrias Invertidas (Corregidas) " & vbCrLf & sErrorInvertida & vbCrLf & sErrorInici & vbCrLf & sErrorFinal & vbCrLf & "Desea continuar?", MsgBoxStyle.OkCancel, "SIGOPRAM")

            If lres = MsgBoxResult.Cancel Then
                Return False
            End If
        Else
            lres = MsgBox("NO se han detectado incoherencias en la capa Ejes_3rias. Desea continuar?", MsgBoxStyle.YesNo, "SIGOPRAM")

            If lres = MsgBoxResult.No Then
                Return False
            End If
        End If

        'Por cada eje de 3rias, la eje de su explotacion debería coincidir con el final
        'por cada eje, la Agrupición debería coincidir con el inicio.

        'Actualizar la geometria
        oFeatClass = g_oGlobalsArcGis.oArcFClass

        ' The second pass edits the arc class through an update cursor that selects Tipus='T'. The
        ' progress range is counted with the earlier query filter, reused here with only the Red
        ' condition.
        oUpdateFilter = New QueryFilter
        oUpdateFilter.WhereClause = "Tipus='T'"
        oQueryFilter.WhereClause = "Red='" & aRed & "'"

        iCount = oFeatClass.FeatureCount(oQueryFilter)

        oFeatCursor = oFeatClass.Update(oUpdateFilter, False)
        oFeature = oFeatCursor.NextFeature

        Dim oNod As New cNodos(g_oGlobals.sConnString)
        ' Nodes are loaded once and filtered by FlujoGravedadFilterForNodes. The parcels of this
        ' network link each arc's NFIN to an Explotacio.
        Dim lListOfNodes As List(Of cNodos) = oNod.GetListOfNodes("", False, Nothing).FindAll(AddressOf FlujoGravedadFilterForNodes)
        Dim oPar As New cParcelas(oGlobals.sGeoPath)
        Dim lListOfParcelas As List(Of cParcelas) = oPar.GetListOfParcelas(aRed, True, Nothing)

        g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Ajustando Terciarias", 0, iCount, 1, True)
        g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
        Do While Not oFeature Is Nothing
            g_oGlobalsArcGis.oStatusBar.StepProgressBar() 'Seguiment del proces

            'Per cada tram
            Dim strNFin As Object = oFeature.Value(oFeature.Fields.FindField("NFIN"))

            Dim drParcela As cParcelas
            ' An arc is adjusted only when its NFIN matches a parcel number and that parcel's
            ' Explotacio had an axis in the first pass. All other arcs are left untouched.
            drParcela = lListOfParcelas.Find(Function(x) x.NPARCELA = strNFin)

            If Not drParcela Is Nothing Then
                sExplotacio = drParcela.EXPLOTACIO
                ' TryGetValue sets oLine to Nothing when the key is missing, so the check below
                ' does not see the last axis left over from the first pass.
                lDicExploGeometry.TryGetValue(sExplotacio, oLine)
                If Not oLine Is Nothing Then
                    ' The arc receives an X/Y-only copy of the axis.
                    oFeature.Shape = ConvertPolyline3DTo2D(oLine)

                    Dim oNodo As cNodos
                    Dim oNewPoint As IPoint

                    'oNodo ha de ser la banderola (nodo inicial eje) con Explotacion=ExplotacioColgant
                    oNodo = lListOfNodes.Find(Function(x) x.Explotacio = drParcela.ExplotacioColgant)
                    'Es el punto donde ha de ir el nodo inicial.
                    lDicAgrupIniPoint.TryGetValue(drParcela.AGRUPACIO, oNewPoint)
                    ' The start node is moved only for the first arc of each agrupació, because
                    ' the entry is removed after use. Later arcs of the same group leave that node
                    ' where it is.
                    If Not oNewPoint Is Nothing Then
                        MoverNodo(oNodo, oNewPoint, True, True)
                        lDicAgrupIniPoint.Remove(drParcela.AGRUPACIO)
                    End If

                    ' The end node is the one whose Explotacio equals the parcel's. Its point is
                    ' not removed, so the node is moved again for every arc linked to the same
                    ' Explotacio.
                    oNodo = lListOfNodes.Find(Function(x) x.Explotacio = drParcela.EXPLOTACIO)
                    lDicExploPoint.TryGetValue(sExplotacio, oNewPoint)
                    If Not oNewPoint Is Nothing Then
                        MoverNodo(oNodo, oNewPoint, True, True)
                    End If
                    oFeature.Store()
                End If
            End If
            oFeature = oFeatCursor.NextFeature
        Loop
        If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCursor)

        ' The closing message repeats the list of reversed axes.
        MsgBox("Proceso de ajuste de terciarias completado! " & If(sErrorInvertida = "", "", " Se han invertido y/o movido nodo inicial de las acometidas: " & sErrorInvertida), MsgBoxStyle.OkOnly, "SIGOPRAM")

        g_oGlobalsArcGis.oStatusBar.HideProgressBar()


        bRes = True
        Return bRes
    End Function

    ''' <summary>
    ''' Builds a new polyline from the X and Y of each vertex in order, dropping Z, and an empty
    ''' input gives an empty line. Ajustar3rias applies it before writing axis geometry onto arcs.
    ''' </summary>
    Public Function ConvertPolyline3DTo2D(pLine3D As ESRI.ArcGIS.Geometry.IPolyline) As ESRI.ArcGIS.Geometry.IPolyline
        Dim pLine2D As ESRI.ArcGIS.Geometry.IPolyline
        pLine2D = New ESRI.ArcGIS.Geometry.Polyline()

        Dim pPointCollection3D As ESRI.ArcGIS.Geometry.IPointCollection
        pPointCollection3D = pLine3D
        Dim pPointCollection2D As ESRI.ArcGIS.Geometry.IPointCollection
        pPointCollection2D = pLine2D

        Dim i As Integer
        For i = 0 To pPointCollection3D.PointCount - 1
            Dim pPoint3D As ESRI.ArcGIS.Geometry.IPoint
            pPoint3D = pPointCollection3D.Point(i)

            'Create a new 2D point and set its coordinates
            Dim pPoint2D As ESRI.ArcGIS.Geometry.IPoint
            pPoint2D = New ESRI.ArcGIS.Geometry.Point()
            pPoint2D.PutCoords(pPoint3D.X, pPoint3D.Y)
            'Add the new point to the 2D PointCollection
            pPointCollection2D.AddPoint(pPoint2D)
        Next
        Return pLine2D
    End Function

    ''' <summary>
    ''' Asks for a maximum shift in metres (default 30) and stops silently on an empty, non-numeric
    ''' or negative answer. It then maps each Ejes_ZM idRamal of the network to the last vertex of
    ''' its line. Each filtered project node with that idRamal is moved onto the point when it is
    ''' closer than the limit.
    ''' </summary>
    Public Function AjustarBanderolas(aRed As String)

        Dim strLimit As String = InputBox("Introduzca límite máximo de desplazamento de seguridad (m)", "Desplazar Banderolas al final Ejes_ZM", "30")

        If strLimit = "" Then Exit Function

        If Not IsNumeric(strLimit) Then Exit Function
        Dim ProfundidadMax As Double = CDbl(strLimit)
        If ProfundidadMax < 0 Then Exit Function


        'Localizar el primer tramo de la capa Ejes_ZM con Red=aRed
        'Actualizar Geometria Banderola.
        Dim lLineInicials As New Dictionary(Of Integer, IPoint) 'idRamal-> Punto
        Dim fc As IFeatureClass
        Dim fCursor As IFeatureCursor
        Dim f As IFeature
        Dim oQueryFilter As IQueryFilter

        oQueryFilter = New QueryFilter
        oQueryFilter.WhereClause = "Red='" & aRed & "'"

        fc = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ejes_ZM", True)

        fCursor = fc.Search(oQueryFilter, False)
        f = fCursor.NextFeature
        Do While Not f Is Nothing
            Dim iIdRamal As Integer
            Dim pLine As IPolyline = f.ShapeCopy

            iIdRamal = f.Value(f.Fields.FindField("idRamal"))
            ' Keeps the last vertex of each line.
            Dim pInicial As IPoint = g_oGlobalsArcGis.GetPointFromPolyLine(pLine, -1)
            ' Dictionary.Add throws on a repeated key, so each Ejes_ZM feature of the network
            ' needs its own idRamal.
            lLineInicials.Add(iIdRamal, pInicial)
            f = fCursor.NextFeature()
        Loop

        'Por cada nodo, calculamos punto final y distancia
        'si inferior margen => desplazar
        Dim oProj As New cProjecte(g_oGlobals.sConnString, aRed, g_oGlobals, 4, True, False, False, True, False, Nothing, False, False)
        Dim lNodesElems As List(Of cNodos)

        lNodesElems = oProj.lNodes.FindAll(AddressOf FlujoGravedadFilterForNodes)

        For Each oNod As cNodos In lNodesElems
            Dim pFinal As IPoint
            lLineInicials.TryGetValue(oNod.idRamal, pFinal)
            If Not pFinal Is Nothing Then
                'Distancia Inicial - Final 
                Dim dist As Double = Math.Sqrt((pFinal.X - oNod.X) ^ 2 + (pFinal.Y - oNod.Y) ^ 2)
                If dist < ProfundidadMax Then
                    'desplazar
                    MoverNodo(oNod, pFinal, True, False)
                Else
                    MsgBox("Desplazamieto de banderola anulado por seguridad en el eje: " & oNod.idRamal, , "Desplazamiento de Banderolas")
                End If
            End If

        Next

        If System.Runtime.InteropServices.Marshal.IsComObject(fCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(fCursor)
    End Function

    ''' <summary>
    ''' Makes point Z-aware and gives it referencePoint's Z, turning NaN into 0. It does nothing
    ''' when either argument is Nothing. When both arguments are the same point, only the Z-aware
    ''' flag and the NaN replacement have any effect.
    ''' </summary>
    Public Sub EnsureZAwareAndAssignZ(point As IPoint, referencePoint As IPoint)
        If point Is Nothing OrElse referencePoint Is Nothing Then
            Return
        End If

        Dim zAware As IZAware = CType(point, IZAware)
        If Not zAware.ZAware Then
            zAware.ZAware = True
        End If

        point.Z = referencePoint.Z

        If Double.IsNaN(point.Z) Then
            point.Z = 0
        End If
    End Sub


    ''' <summary>
    ''' Returns True when the axis end lies nearer than its start to a ClassUpStream line. Through
    ''' newPIInicial it returns the snapped point on that line for the winning end, which is the
    ''' start when the axis is not reversed.
    ''' </summary>
    Public Function InvertirGeometriaSegunFlujo(ByVal pLineEsc As IPolyline, ByVal aRed As String, ClassUpStream As String, toleranciaSNap As Double, Optional ByRef newPIInicial As IPoint = Nothing) As Boolean

        Dim sIniPoint As IPoint = g_oGlobalsArcGis.GetPointFromPolyLine(pLineEsc, 0)
        Dim sEndPoint As IPoint = g_oGlobalsArcGis.GetPointFromPolyLine(pLineEsc, -1)

        Dim itemCount As Integer = -1
        Dim pF As IFeatureCursor

        pF = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oEjesMFClass, sIniPoint, "Red='" & aRed & "'", "", itemCount)
        If System.Runtime.InteropServices.Marshal.IsComObject(pF) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pF)
        Dim bInverted As Boolean

        If itemCount > 0 Then
            'Inicio en eje de conjuntos
            bInverted = False
        End If
        'Vemos si final pertenece a eje de Conjuntos
        itemCount = -1
        pF = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oEjesMFClass, sEndPoint, "Red='" & aRed & "'", "", itemCount)
        If itemCount > 0 Then
            bInverted = True
        End If
        If System.Runtime.InteropServices.Marshal.IsComObject(pF) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pF)

        ' An end with no snapped point gets a distance of 99999, so the other end wins whenever it
        ' has a point.
        Dim pIniColgante As IPoint = GetClosestPointOnNearestPolyline(sIniPoint, ClassUpStream, toleranciaSNap, -1)
        Dim disIniToUp As Double
        If Not pIniColgante Is Nothing Then
            EnsureZAwareAndAssignZ(pIniColgante, sIniPoint)
            disIniToUp = GetDistance(sIniPoint, pIniColgante)
            pIniColgante.Z = sIniPoint.Z
        Else
            disIniToUp = 99999 'contador mazimo
        End If
        Dim pFinColgante As IPoint = GetClosestPointOnNearestPolyline(sEndPoint, ClassUpStream, toleranciaSNap, -1)
        Dim disFinToUp As Double
        If Not pFinColgante Is Nothing Then
            EnsureZAwareAndAssignZ(pFinColgante, sEndPoint)
            disFinToUp = GetDistance(sEndPoint, pFinColgante)
            pFinColgante.Z = sEndPoint.Z
        Else
            disFinToUp = 99999
        End If


        ' The result and newPIInicial are set by this comparison alone. For example, start 99999
        ' and end 0.4 gives True with the end's point. Equal distances, including both 99999, give
        ' False with the start's point, which is Nothing when neither end snapped.
        If disIniToUp > disFinToUp Then
            'Seria el Fin el que habria que mover al lado Iniicial
            'SI INVERSION
            newPIInicial = pFinColgante
            EnsureZAwareAndAssignZ(newPIInicial, pFinColgante)

            bInverted = True
        Else
            newPIInicial = pIniColgante
            EnsureZAwareAndAssignZ(newPIInicial, pIniColgante)

            bInverted = False
            'NO INVERSION
        End If

        'in newPIInicial tenemos el nodo mas cerca del contribuyente

        Return bInverted

    End Function

End Class
