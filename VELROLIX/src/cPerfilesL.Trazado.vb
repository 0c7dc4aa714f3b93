' Builds the longitudinal profile of one pipe branch. It collects the terrain vertices along the
' branch in chainage (pk) order, fits a pipe polyline that stays between minimum and maximum cover
' by inserting vertices one at a time, finds points and bounding vertices by pk, turns vertex
' lists into plot-space ESRI polylines, and prepares valves and special pieces for drawing.
' GetMDTArcosVertices fills lMDTVertices, and the three tracing methods read that list, so it must
' run first. Each tracing method leaves its result in lTuberiaAV. Option Compare Text makes every
' string equality test here case-insensitive, including branch ids, TIPUS codes and node types.
Option Compare Text
Imports System.Drawing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Partial Public Class cPerfilesL

    ''' <summary>
    ''' Returns a new vertex at chainage aPK by linear interpolation between the two vertices of
    ''' lPervilAV that bracket it. X, Y and Z are interpolated, and the remaining attributes are
    ''' inherited from the start vertex. The list must be in ascending pkIn order.
    ''' </summary>
    Public Function GetMapPointFromPerfilPK(lPervilAV As List(Of cArcosVertices), aPK As Double) As cArcosVertices

        ' The last vertex gives the end chainage, so an empty list throws here. Values past the
        ' end are clamped, but values before the first pk are not.
        Dim PKFin As Double = lPervilAV(lPervilAV.Count - 1).pkIn
        If aPK > PKFin Then aPK = PKFin 'si supera el pk final, forzamos que el pk final sea el final de la línea
        'diferencia por exceso de decimales. limitamos 3 decimales
        For n = 0 To lPervilAV.Count - 2
            'limitamos a 3 decimales
            Dim AVini As cArcosVertices = lPervilAV(n)
            Dim AVFin As cArcosVertices = lPervilAV(n + 1)
            ' Both sides are rounded to 3 decimals, so a pk that differs from a vertex pk only
            ' beyond the third decimal still matches. The first matching segment wins. If no
            ' segment matches, for example when aPK is below the first pk, the loop ends and the
            ' function returns Nothing.
            If Math.Round(AVini.pkIn, 3) <= Math.Round(aPK, 3) And Math.Round(AVFin.pkIn, 3) >= Math.Round(aPK, 3) Then
                Dim AVi As cArcosVertices
                Dim dIncPK As Double = aPK - AVini.pkIn
                'tenemos dos puntos (ver esquema en hoja anotaciones) donde
                'P0 es el punto inicial (AVini)
                'P1 es el punto final (AVFin)
                'sabemos el incremento de pk respecto el punto inicial (AVini)
                'para obtener la x' e y' sumamos a sus cordenadas el incremento
                'd'esta forma: Si AVini tiene las coordenadas x0 e y0, el punto resultante tendra las coordenadas 
                'x' = x0 + inc x / inc PK * inc PK
                'y' = y0 + inc Y / inc PK * inc PK
                Dim IncX As Double = (AVFin.X - AVini.X) / (AVFin.pkIn - AVini.pkIn) 'incremento x en funcion de pk
                Dim IncY As Double = (AVFin.Y - AVini.Y) / (AVFin.pkIn - AVini.pkIn) 'incremento y en funcion de pk
                ' Worked example: AVini at pk 100 with X 0, AVFin at pk 150 with X 50, aPK 120.
                ' IncX = 50/50 = 1, dIncPK = 20, so nx = 0 + 1*20 = 20.
                Dim nx As Double = AVini.X + IncX * dIncPK
                Dim ny As Double = AVini.Y + IncY * dIncPK
                Dim IDArc As String = AVini.IDArc

                '<add dm="5/12/2013" detectem que el punt és un acuerdo, encara que es calculi la Z interpolant
                'no esta en bdd i cal identificar que es acuerdo tb per assignar els rams i fer els canvis de color.
                'Si es punt inicial i final tots dos tenen el mateix IDAcuerdo, vol dir que estem incsertant un nou
                'punt al destre d'un acuerdo (el punt nou no esta a la bdd, de moment!).
                AVi = New cArcosVertices With {.X = nx, .Y = ny, .IDArc = IDArc, .iRamal = AVini.iRamal, .OffsetXPk = AVini.OffsetXPk, .OffsetYZ = AVini.OffsetYZ, .OffsetYZFactor = AVini.OffsetYZFactor, .pkIn = aPK}
                ' Z is interpolated with the same slope-times-offset rule as X and Y. pkIn keeps
                ' the unrounded aPK.
                AVi.Z = AVini.Z + ((AVFin.Z - AVini.Z) / (AVFin.pkIn - AVini.pkIn)) * dIncPK
                ' IDAcuerdo is copied only when both ends share it, so a point between a curve
                ' vertex and a plain vertex gets no curve id.
                If AVFin.IDAcuerdo = AVini.IDAcuerdo Then AVi.IDAcuerdo = AVini.IDAcuerdo
                ' If the segment spans two arcs, the point takes the start arc only when it sits
                ' exactly on the start vertex. Otherwise the arc is looked up on the branch at aPK
                ' through oProjecte.
                If AVFin.IDArc = AVini.IDArc Then
                    AVi.IDArc = AVini.IDArc
                Else
                    If AVini.pkIn = aPK Then
                        AVi.IDArc = AVini.IDArc
                    Else
                        ' Only the IDArc of the returned vertex is used. The rest of the
                        ' interpolated point is kept.
                        Dim AVfin_kk As cArcosVertices = oProjecte.GetPointFromRamalPK(AVini.iRamal, aPK)
                        AVi.IDArc = AVfin_kk.IDArc
                    End If
                End If
                ' The densified flag is inherited only when both ends agree; otherwise it keeps
                ' its default.
                If AVFin.isDensificado = AVini.isDensificado Then AVi.isDensificado = AVini.isDensificado
                '</add>
                Return AVi
            End If
        Next

    End Function


    ''' <summary>
    ''' Returns the two vertices bracketing aPK, using the same 3-decimal match as
    ''' GetMapPointFromPerfilPK. No clamping is done, so a pk outside the list returns Nothing. At
    ''' an exact interior vertex pk, the segment ending at that vertex is returned, because it is
    ''' found first.
    ''' </summary>
    Public Function GetBoundaryAv1Av2fromPK(lAV As List(Of cArcosVertices), aPK As Double) As List(Of cArcosVertices)
        For n = 0 To lAV.Count - 2
            Dim AVini As cArcosVertices = lAV(n)
            Dim AVFin As cArcosVertices = lAV(n + 1)
            If Math.Round(AVini.pkIn, 3) <= Math.Round(aPK, 3) And Math.Round(AVFin.pkIn, 3) >= Math.Round(aPK, 3) Then
                Dim lAvs As New List(Of cArcosVertices)
                lAvs.Add(AVini)
                lAvs.Add(AVFin)
                Return lAvs
            End If
        Next
    End Function

    ''' <summary>
    ''' Converts vertices into a 2D profile polyline in plot units. X is the pk relative to
    ''' pkIniramal, shifted by OrigenX. Y is the chosen height (aProp) plus dZ, minus MinZvalue,
    ''' scaled by FactorExagera and shifted by OrigenY. When bColocaAcuerdos is set, densified
    ''' vertices are not plotted one by one; each vertical curve is replaced by a single circular
    ''' arc.
    ''' </summary>
    Public Function GetPolylinePerfilFromPoints(lArcosVertices As List(Of cArcosVertices), aProp As AVProperty, Optional dZ As Double = 0, Optional OrigenX As Double = 0, Optional OrigenY As Double = 0, Optional MinZvalue As Integer = 0, Optional FactorExagera As Double = 1, Optional bColocaAcuerdos As Boolean = False) As IPolyline
        Dim pColl As IPointCollection4 = New Polyline
        Dim pPoint As IPoint
        ' codeAcuerdo holds the last curve drawn, so only the first densified vertex of each curve
        ' produces an arc.
        Dim codeAcuerdo As Integer = -1
        Dim CodeHoja As Integer = -1
        ' iIniRamal is the index of the current vertex in lArcosVertices. It is advanced once per
        ' vertex at the end of the loop.
        Dim iIniRamal As Integer = 0
        For Each AV In lArcosVertices
            ' A vertex is plotted as a point when it isn't densified, or when curves are not
            ' requested at all.
            If Not (AV.isDensificado) Or Not bColocaAcuerdos Then
                pPoint = New ESRI.ArcGIS.Geometry.Point
                ' Example: pk 250, pkIniramal 200, OrigenX 10 give X = 60.
                pPoint.X = OrigenX + AV.pkIn - pkIniramal
                Dim aZ As Double
                If aProp = AVProperty.Z Then aZ = AV.Z
                If aProp = AVProperty.PiezoDinamica Then aZ = AV.PiezoDin
                If aProp = AVProperty.PiezoEstatica Then aZ = AV.PiezoEst
                If aProp = AVProperty.Zuser Then aZ = AV.ZUser
                If aProp = AVProperty.PiezoSubEstatica Then aZ = AV.PiezoSubEst

                ' Example: Z 105, dZ 0, MinZvalue 100, FactorExagera 10, OrigenY 0 give Y =
                ' (105+0-100)*10 = 50.
                pPoint.Y = OrigenY + (aZ + dZ - MinZvalue) * FactorExagera
                pPoint.Z = 0
                pPoint.M = 0
                pColl.AddPoint(pPoint)
            Else
                ' Later densified vertices with the same IDAcuerdo fall through and add nothing,
                ' because the arc already spans them.
                If Not (codeAcuerdo = AV.IDAcuerdo) Then
                    Dim AVini As cArcosVertices
                    Dim iPtsAcu As Integer
                    Dim AVFin As cArcosVertices
                    'Tratamiento del primer punto del acuerdo
                    If iIniRamal = 0 Then
                        AVini = lArcosVertices(iIniRamal)
                        ' The curve length is counted with the vertex's own IsAcuerdoValue
                        ' predicate, and that count locates the curve's last vertex AVFin.
                        iPtsAcu = lArcosVertices.FindAll(AddressOf AV.IsAcuerdoValue).Count
                        AVFin = lArcosVertices(iIniRamal + iPtsAcu - 1)
                        pPoint = New ESRI.ArcGIS.Geometry.PointClass
                        pPoint.X = OrigenX + AV.pkIn - pkIniramal
                        Dim aZ As Double

                        If aProp = AVProperty.Z Then aZ = AV.Z
                        If aProp = AVProperty.PiezoDinamica Then aZ = AV.PiezoDin
                        If aProp = AVProperty.PiezoEstatica Then aZ = AV.PiezoEst
                        If aProp = AVProperty.Zuser Then aZ = AV.ZUser
                        If aProp = AVProperty.PiezoSubEstatica Then aZ = AV.PiezoSubEst

                        pPoint.Y = OrigenY + (aZ + dZ - MinZvalue) * FactorExagera
                        pPoint.Z = 0
                        pPoint.M = 0
                    Else
                        ' The preceding vertex counts as the curve start here, so AVFin is offset
                        ' by one fewer than in the first-vertex case.
                        AVini = lArcosVertices(iIniRamal - 1)
                        iPtsAcu = lArcosVertices.FindAll(AddressOf AV.IsAcuerdoValue).Count
                        AVFin = lArcosVertices(iIniRamal - 1 + iPtsAcu)
                    End If

                    ' The stored curve geometry for this IDAcuerdo is taken from lAcuerdos. Only
                    ' its centre point is used below.
                    Dim pCurve As ICurve = lAcuerdos.Find(AddressOf AV.IsAcuerdoCurve).Curve
                    Dim pPas As IPoint = New ESRI.ArcGIS.Geometry.PointClass
                    Dim pFinal As IPoint = New ESRI.ArcGIS.Geometry.PointClass
                    Dim pCentre As IPoint = New ESRI.ArcGIS.Geometry.PointClass
                    'RECORDEM Que els canvis del perfil -Y son +'s

                    pPas = pPoint

                    ' The arc end is placed at AVFin's plot position. Its height always uses
                    ' AVFin.Z, whatever aProp is.
                    Dim OrX As Double = OrigenX + AVFin.pkIn - pkIniramal
                    Dim OrY As Double = OrigenY + (AVFin.Z + dZ - MinZvalue) * FactorExagera
                    ' dY is the gap between AVFin's stored plot Y (YPerfilPlot) and its recomputed
                    ' Y. The stored centre is moved down by dY and right by OrigenX to match this
                    ' plot.
                    Dim dY As Double = AVFin.YPerfilPlot - OrY


                    pFinal.PutCoords(OrX, OrY)

                    pCentre.PutCoords(DirectCast(pCurve, ICircularArc).CenterPoint.X + OrigenX, DirectCast(pCurve, ICircularArc).CenterPoint.Y - dY)
                    Dim pCurva As ICircularArc = New CircularArc
                    ' Draws a red marker at the unshifted stored centre through ModGIS_S.
                    ModGIS_S.AddPointGraphicToMap(DirectCast(pCurve, ICircularArc).CenterPoint, Color.Red, 10, 0, 0, "")
                    ' A centre below the start point means the curve bulges upward, so the arc
                    ' runs clockwise. Otherwise it runs counterclockwise.
                    If pCentre.Y < pPas.Y Then
                        DirectCast(pCurva, ICircularArc).PutCoords(pCentre, pPas, pFinal, esriArcOrientation.esriArcClockwise)
                    Else
                        DirectCast(pCurva, ICircularArc).PutCoords(pCentre, pPas, pFinal, esriArcOrientation.esriArcCounterClockwise)
                    End If

                    ' The arc is appended as a segment of the same polyline, so it continues from
                    ' the last plotted point.
                    Dim pSegColl As ISegmentCollection = pColl
                    pSegColl.AddSegment(pCurva)
                    codeAcuerdo = AV.IDAcuerdo
                    CodeHoja = AV.Hoja
                End If
            End If
            iIniRamal += 1
        Next
        Return pColl
    End Function


    ''' <summary>
    ''' Prepares the sectioning valves of branch aRamlid for the profile. Each valve gets an
    ''' application point at its X, Y and a Z interpolated from its pk, plus a label with its DN.
    ''' The filtered list is then stored in lValvulasSeccionament.
    ''' </summary>
    Friend Sub PreparaSeccionaments(lVS As List(Of cSeccionament), aRamlid As String)

        Dim bEmitirMsg As Boolean = True
        ' With Option Compare Text, the branch id match ignores case.
        For Each oVS In lVS.FindAll(Function(f) f.IDRamal = aRamlid)
            Dim pPA As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.PointClass
            pPA.X = oVS.X
            pPA.Y = oVS.Y
            pPA.Z = InterpolaZporPK2(oVS.pk)
            oVS.oPuntoAplicacion = pPA
            oVS.sLabelPerfil = "Sec. DN:" & oVS.DN & " mm"
            ' A valve tied to a node that the project doesn't know triggers one warning for the
            ' whole call; bEmitirMsg is cleared after the first one.
            If oVS.IDNode <> "" Then
                Dim oNodo As cNodos = oProjecte.GetNodo(oVS.IDNode)
                If Not oNodo Is Nothing Then
                    Dim sLabel As String = oVS.sLabelPerfil
                Else
                    If bEmitirMsg Then
                        MsgBox("Error ubicando válvula de seccionamiento sobre el perfil!" & vbNewLine &
                           "Seccionamiento asociada a un nodo desconocido (IDNode='" & oVS.IDNode & "'." & vbNewLine &
                           "Verifique la capa de Seccionamientos", MsgBoxStyle.Exclamation, "SIGOPRAM")
                        bEmitirMsg = False
                    End If
                End If
            End If
        Next
        lValvulasSeccionament = lVS.FindAll(Function(f) f.IDRamal = aRamlid)
    End Sub

    ''' <summary>
    ''' Prepares the special pieces of branch aRamlid for the profile. Each piece gets an
    ''' application point at its X, Y and pk-interpolated Z, and a label that starts as its type.
    ''' The label is refined from the piece's node, and pieces on emitter or drip nodes or on arcs
    ''' of type "L" are hidden. The filtered list is kept in lPiezasEspeciales.
    ''' </summary>
    Friend Sub PreparaPE(lPE As List(Of cPiezasEspeciales), aRamlid As Integer)
        Try
            For Each oPE In lPE.FindAll(Function(f) f.iRamal = aRamlid)
                ' bEmitirMsg is declared inside the loop, so the unknown-node and unknown-arc
                ' warnings can appear once per piece.
                Dim bEmitirMsg As Boolean = True
                Dim pPA As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.PointClass
                pPA.X = oPE.X
                pPA.Y = oPE.Y
                pPA.Z = InterpolaZporPK2(oPE.Pk)
                oPE.oPuntoAplicacion = pPA
                oPE.sLabelPerfil = oPE.sTipoPE
                If oPE.sIDNode <> "" Then
                    Dim oNodo As cNodos = oProjecte.GetNodo(oPE.sIDNode)
                    If Not oNodo Is Nothing Then
                        Dim sLabel As String = oPE.sLabelPerfil
                        ' Only child arcs leaving this node (IDNode1 equal to the node) are
                        ' examined. If several match, the last one decides the label.
                        Dim larcsFills As List(Of cArcos) = oNodo.lArcsFills.FindAll(Function(f) f.IDNode1 = oNodo.IDNode)
                        '<add dm="22/12/2016" Els acumuladors presenten doble PE
                        For Each arcsFill In larcsFills
                            ' Type "E" labels the piece as a hydrant with the parcel's AGRUPACIO,
                            ' or "?" when the parcel is missing, and flags it as a hydrant
                            ' branch-off.
                            If arcsFill.TIPUS = "E" Then
                                Dim ola As cParcelas = oProjecte.lParceles.Find(Function(f) f.ID = arcsFill.IDParcela)
                                sLabel = "Hidrante" & vbNewLine & If(ola Is Nothing, "?", ola.AGRUPACIO)
                                oPE.bDerivacioHidrante = True
                            ElseIf arcsFill.TIPUS = "R" Then
                                ' Type "R" relabels the piece with the name of the other branch. A
                                ' child on this same branch leaves the label unchanged.
                                If arcsFill.iRamalId <> aRamlid Then
                                    Dim oRamal As cTab_Ramals = oProjecte.lTab_Ramals.Find(Function(f) f.IDRamal = arcsFill.iRamalId)
                                    Dim sNomRamal As String = ""
                                    If Not oRamal Is Nothing Then sNomRamal = oRamal.NomRamal Else sNomRamal = "?"
                                    sLabel = "Ramal '" & sNomRamal & "'"
                                End If
                            End If
                        Next
                        oPE.sLabelPerfil = sLabel
                        ' The node type test is case-insensitive under Option Compare Text.
                        If oNodo.TIPUS = "EMI" Or oNodo.TIPUS = "GOT" Then ' Si tipo nodo Emisario o Gota malla no se imprime despiese para no impactar ....
                            oPE.plotInPerfil = False
                        End If
                    Else
                        If bEmitirMsg Then
                            MsgBox("Error ubicando piezas especiales sobre el perfil!" & vbNewLine &
                         "Pieza Especial asociada a un nodo desconocido (IDNode='" & oPE.sIDNode & "'." & vbNewLine &
                         "Verifique la capa de piezas especiales", MsgBoxStyle.Exclamation, "SIGOPRAM")
                        End If
                    End If
                End If
                If oPE.sIDArc <> "" Then
                    Dim oArco As cArcos = oProjecte.GetArco(oPE.sIDArc)
                    If Not oArco Is Nothing Then
                        ' A piece on an arc of type "L" is hidden from the profile even when its
                        ' node set a label.
                        If oArco.TIPUS = "L" Then
                            oPE.plotInPerfil = False
                        End If
                    Else
                        If bEmitirMsg Then
                            MsgBox("Error ubicando piezas especiales sobre el perfil!" & vbNewLine &
                         "Pieza Especial asociada a un arco desconocido (IDArc='" & oPE.sIDArc & "'." & vbNewLine &
                         "Verifique la capa de piezas especiales", MsgBoxStyle.Exclamation, "SIGOPRAM")
                            bEmitirMsg = False
                        End If
                    End If
                End If
            Next
            ' Reached only if no exception occurred. After a failure, the message shows the error
            ' and its stack trace, and lPiezasEspeciales keeps its previous value.
            lPiezasEspeciales = lPE.FindAll(Function(f) f.iRamal = aRamlid)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shorthand overload: draws the Z values with origin 0, no shift, no Z offset and factor 1.
    ''' The flag chooses whether curves become circular arcs.
    ''' </summary>
    Public Function GetPolylinePerfilFromPoints(lArcosVertices As List(Of cArcosVertices), aProp As AVProperty, bColocaSegmentosCirculares As Boolean) As IPolyline
        Return GetPolylinePerfilFromPoints(lArcosVertices, AVProperty.Z, 0, 0, 0, 0, 1, bColocaSegmentosCirculares)
    End Function

    ''' <summary>
    ''' Fits a pipe polyline to the terrain vertices in lMDTVertices. It starts with a straight line
    ''' between the first and last terrain vertices, set at mid-depth. Each pass finds the terrain
    ''' vertex where the pipe most violates the cover band and inserts a mid-depth vertex there,
    ''' until no vertex violates it. The result is stored in lTuberiaAV.
    ''' </summary>
    Public Function TrazaPoligonaltuberia2_() As List(Of cArcosVertices)
        Dim oAV As cArcosVertices, oAVNuevo As cArcosVertices
        Dim lPoligonal As List(Of cArcosVertices)
        Dim dProfMin As Double = ProfTubMin
        Dim dProfMax As Double = ProfTubMax
        Dim lMDT As List(Of cArcosVertices) = lMDTVertices
        lPoligonal = New List(Of cArcosVertices)
        'primer vertice
        oAV = lMDT(0)
        oAVNuevo = New cArcosVertices
        oAVNuevo.pkIn = oAV.pkIn
        oAVNuevo.X = oAV.X
        oAVNuevo.Y = oAV.Y
        ' Mid-depth is the terrain minus the average of ProfTubMin and ProfTubMax. Example:
        ' terrain 100, depths 1 and 2 give 100-1-0.5 = 98.5.
        oAVNuevo.Z = oAV.Z - dProfMin - (dProfMax - dProfMin) / 2
        oAVNuevo.IDArc = oAV.IDArc
        oAVNuevo.oArco = oAV.oArco
        oAVNuevo.iRamal = oAV.iRamal
        oAVNuevo.Tipo = cArcosVertices.TipoVertice.SinClasificar
        lPoligonal.Add(oAVNuevo)
        'ultimo vertice
        oAV = lMDT(lMDT.Count - 1)
        oAVNuevo = New cArcosVertices
        oAVNuevo.pkIn = oAV.pkIn
        oAVNuevo.X = oAV.X
        oAVNuevo.Y = oAV.Y
        oAVNuevo.Z = oAV.Z - dProfMin - (dProfMax - dProfMin) / 2
        oAVNuevo.IDArc = oAV.IDArc
        oAVNuevo.oArco = oAV.oArco
        oAVNuevo.iRamal = oAV.iRamal
        oAVNuevo.Tipo = cArcosVertices.TipoVertice.SinClasificar
        lPoligonal.Add(oAVNuevo)
        Dim lAux As New List(Of cArcosVertices)
        Dim dDif As Double, dDifMax As Double
        Dim bContinuar As Boolean = True
        Dim iCont As Integer = 1
        Dim lPKsProcesados As New List(Of Double)
        Dim oArcoAux As New cArcos
        Dim oArcoRef As cArcos
        Do While bContinuar
            dDifMax = 0
            For Each oAV In lMDT
                iCont += 1
                ' Pks already used for an inserted vertex, rounded to 0.1, are skipped. Each pass
                ' therefore consumes one new pk, and the loop ends after at most one pass per
                ' distinct pk.
                If Not lPKsProcesados.Contains(Math.Round(oAV.pkIn, 1)) Then
                    Dim oZ As Object = InterpolaZporPK(lPoligonal, oAV.pkIn)
                    ' Vertices where interpolation on the current polyline yields -9999 are not
                    ' checked.
                    If oZ <> -9999 Then
                        Dim dCotaMin As Double = oAV.Z - dProfMin
                        Dim dCotaMax As Double = oAV.Z - dProfMax
                        ' Example: terrain 100, min depth 1, max depth 2. A pipe at 99.4 is 0.4
                        ' too shallow; a pipe at 97.7 is 0.3 too deep. Any height between 98 and
                        ' 99 gives no violation.
                        If oZ > oAV.Z - dProfMin Then
                            dDif = oZ - (oAV.Z - dProfMin)
                        ElseIf oZ < oAV.Z - dProfMax Then
                            dDif = (oAV.Z - dProfMax) - oZ
                        End If
                        If dDif > dDifMax Then
                            oArcoAux = New cArcos
                            oArcoAux = oArcoRef
                            oAVNuevo = New cArcosVertices
                            oAVNuevo.pkIn = oAV.pkIn
                            oAVNuevo.X = oAV.X
                            oAVNuevo.Y = oAV.Y
                            oAVNuevo.Z = oAV.Z - dProfMin - (dProfMax - dProfMin) / 2
                            oAVNuevo.IDArc = oAV.IDArc
                            oAVNuevo.oArco = oAV.oArco
                            oAVNuevo.iRamal = oAV.iRamal
                            oAVNuevo.Tipo = cArcosVertices.TipoVertice.SinClasificar
                            dDifMax = dDif
                        End If
                        ' dDif is reset so that a vertex inside the band can't reuse the previous
                        ' vertex's violation.
                        dDif = 0
                    End If
                End If
            Next
            If dDifMax > 0 Then
                ' Only the single worst vertex of the pass is inserted, so the polyline grows by
                ' one vertex per pass.
                InsertArcoVerticePorPK(lPoligonal, oAVNuevo, 3, cArcosVertices.TipoVertice.SinClasificar)
                lPKsProcesados.Add(Math.Round(oAVNuevo.pkIn, 1))
                bContinuar = True
            Else
                bContinuar = False
            End If
        Loop
        lTuberiaAV = lPoligonal
        Return lPoligonal
    End Function

    ''' <summary>
    ''' Same refinement as TrazaPoligonaltuberia2_, but it uses the pipe's outer diameter (TUB_DExt
    ''' divided by 1000). The top of the pipe is kept below the minimum cover, and the bottom above
    ''' the maximum depth.
    ''' </summary>
    Public Function TrazaPoligonaltuberia3(dToleranciasuperior As Double) As List(Of cArcosVertices)
        Dim oAV As cArcosVertices, oAVNuevo As cArcosVertices
        Dim lPoligonal As List(Of cArcosVertices)
        Dim dProfMin As Double = ProfTubMin
        Dim dProfMax As Double = ProfTubMax
        Dim lMDT As List(Of cArcosVertices) = lMDTVertices
        lPoligonal = New List(Of cArcosVertices)
        'primer vertice
        oAV = lMDT(0)
        oAVNuevo = New cArcosVertices
        oAVNuevo.IDArc = oAV.IDArc
        oAVNuevo.iRamal = oAV.iRamal
        oAVNuevo.pkIn = oAV.pkIn
        oAVNuevo.X = oAV.X
        oAVNuevo.Y = oAV.Y
        Dim oArco As New cArcos
        oArco = oAV.oArco
        ' The start and end vertices read oArco from the terrain vertex, so a vertex with no arc
        ' fails here.
        Dim dDiametro As Double = oArco.TUB_DExt / 1000
        If dDiametro = 0 Then
            oAVNuevo.Z = oAV.Z - dProfMin - (dProfMax - dProfMin) / 2
        Else
            ' Example: terrain 100, min depth 1, diameter 200/1000 = 0.2, tolerance 0.1 give
            ' 100-1-0.2-0.1 = 98.7, which puts the pipe top at 98.9. A zero diameter falls back to
            ' mid-depth.
            oAVNuevo.Z = oAV.Z - dProfMin - dDiametro - dToleranciasuperior
        End If
        oAVNuevo.Tipo = cArcosVertices.TipoVertice.SinClasificar
        oAVNuevo.oArco = oArco
        lPoligonal.Add(oAVNuevo)
        'ultimo vertice
        oAV = lMDT(lMDT.Count - 1)
        oAVNuevo = New cArcosVertices
        oAVNuevo.IDArc = oAV.IDArc
        oAVNuevo.iRamal = oAV.iRamal
        oAVNuevo.pkIn = oAV.pkIn
        oAVNuevo.X = oAV.X
        oAVNuevo.Y = oAV.Y
        oArco = New cArcos
        oArco = oAV.oArco
        dDiametro = oArco.TUB_DExt / 1000
        If dDiametro = 0 Then
            oAVNuevo.Z = oAV.Z - dProfMin - (dProfMax - dProfMin) / 2
        Else
            oAVNuevo.Z = oAV.Z - dProfMin - dDiametro - dToleranciasuperior
        End If
        oAVNuevo.Tipo = cArcosVertices.TipoVertice.SinClasificar
        oAVNuevo.oArco = oArco
        lPoligonal.Add(oAVNuevo)
        Dim lAux As New List(Of cArcosVertices)
        Dim dDif As Double, dDifMax As Double
        Dim bContinuar As Boolean = True
        Dim iCont As Integer = 1
        Dim lPKsProcesados As New List(Of Double)
        Do While bContinuar
            dDifMax = 0
            For Each oAV In lMDT
                iCont += 1
                If Not lPKsProcesados.Contains(Math.Round(oAV.pkIn, 1)) Then
                    Dim dZ As Double = InterpolaZporPK(lPoligonal, oAV.pkIn)
                    ' The pipe top is the interpolated bottom plus the diameter. The top is tested
                    ' against minimum cover and the bottom against maximum depth.
                    Dim dZSup As Double = dZ + oAV.oArco.TUB_DExt / 1000
                    If Not (dZ = -9999) Then
                        Dim dCotaMin As Double = oAV.Z - dProfMin
                        Dim dCotaMax As Double = oAV.Z - dProfMax
                        If dZSup > oAV.Z - dProfMin Then
                            dDif = dZSup - (oAV.Z - dProfMin)
                        ElseIf dZ < oAV.Z - dProfMax Then
                            dDif = oAV.Z - dProfMax - dZ
                        End If
                        If dDif > dDifMax Then
                            oAVNuevo = New cArcosVertices
                            oAVNuevo.pkIn = oAV.pkIn
                            oAVNuevo.X = oAV.X
                            oAVNuevo.Y = oAV.Y
                            dDiametro = oAV.oArco.TUB_DExt / 1000
                            If dDiametro = 0 Then
                                oAVNuevo.Z = oAV.Z - dProfMin - (dProfMax - dProfMin) / 2
                            Else
                                oAVNuevo.Z = oAV.Z - dProfMin - dDiametro - dToleranciasuperior
                            End If
                            oAVNuevo.IDArc = oAV.IDArc
                            oAVNuevo.oArco = oAV.oArco
                            oAVNuevo.iRamal = oAV.iRamal
                            dDifMax = dDif
                        End If
                        dDif = 0
                    End If
                End If
            Next
            If dDifMax > 0 Then
                InsertArcoVerticePorPK(lPoligonal, oAVNuevo, 3, cArcosVertices.TipoVertice.SinClasificar)
                lPKsProcesados.Add(Math.Round(oAVNuevo.pkIn, 1))
                bContinuar = True
            Else
                bContinuar = False
            End If
        Loop
        lTuberiaAV = lPoligonal
        Return lPoligonal
    End Function

    ''' <summary>
    ''' Gathers the terrain vertices of one branch in chainage order. It stores the list in
    ''' lMDTVertices, which the tracing methods read, and returns that same list object.
    ''' </summary>
    Public Function GetMDTArcosVertices(aRamal As cTab_Ramals, dL As Double) As List(Of cArcosVertices)
        Dim sIDRamal As String = CStr(aRamal.IDRamal)
        ' Called before the arcs are read, with the project, oMDT, the step dL and the branch id
        ' as text.
        oGAM.GetArcosVertices_MDT(oProjecte, oMDT, dL, "", sIDRamal)
        Dim lResultado As List(Of cArcosVertices)
        Dim lArcosRamal As List(Of cArcos)
        If Not aRamal.bIsRamal3ria Then
            ' Arcs are matched by comparing the branch id as text.
            lArcosRamal = oProjecte.lArcos.FindAll(Function(f) CStr(f.iRamalId) = sIDRamal)
        Else
            lArcosRamal = oProjecte.lArcos.FindAll(Function(f) CStr(f.iRamalId) = sIDRamal)
        End If
        Dim iVertice As Integer = 0
        Dim lVerticesOrdenados As List(Of cArcosVertices), lVerticesMDT As List(Of cArcosVertices)
        For Each oArco As cArcos In lArcosRamal
            oArco.InformaVertices(iVertice)
        Next
        lVerticesOrdenados = New List(Of cArcosVertices)
        ' Vertices are concatenated arc by arc in ascending pki order. The result is only as
        ' ordered as each arc's own lVertices list.
        For Each oArco As cArcos In lArcosRamal.OrderBy(Function(w) w.pki)
            lVerticesOrdenados.AddRange(oArco.lVertices)
        Next
        lVerticesMDT = lVerticesOrdenados
        ' Every vertex takes this profile's OffsetYZFactor before the list is shared.
        lVerticesMDT.ForEach(Sub(av) av.OffsetYZFactor = OffsetYZFactor)
        lMDTVertices = lVerticesMDT
        lResultado = lVerticesMDT
        Return lResultado
    End Function

    ''' <summary>
    ''' Applies the tracing refinement of TrazaPoligonaltuberia3 to an existing pipe polyline
    ''' instead of starting from a two-vertex line. Vertices are inserted into the caller's list,
    ''' and that same list is stored in lTuberiaAV and returned. lMDTVertices must already be
    ''' filled.
    ''' </summary>
    Public Function CorrigeTrazaPoligonal(ByRef lPoligonalAV As List(Of cArcosVertices), dToleranciasuperior As Double) As List(Of cArcosVertices)
        Dim oAV As cArcosVertices, oAVNuevo As cArcosVertices
        Dim dProfMin As Double = ProfTubMin
        Dim dProfMax As Double = ProfTubMax
        Dim lMDT As List(Of cArcosVertices) = lMDTVertices
        Dim dDiametro As Double
        Dim lAux As New List(Of cArcosVertices)
        Dim dDif As Double, dDifMax As Double
        Dim bContinuar As Boolean = True
        Dim iCont As Integer = 1
        Dim lPKsProcesados As New List(Of Double)
        Do While bContinuar
            dDifMax = 0
            For Each oAV In lMDT
                iCont += 1
                ' The processed-pk list starts empty, so any terrain pk may receive a vertex once
                ' during this call.
                If Not lPKsProcesados.Contains(Math.Round(oAV.pkIn, 1)) Then
                    Dim dZ As Double = InterpolaZporPK(lPoligonalAV, oAV.pkIn)
                    Dim dZSup As Double = dZ + oAV.oArco.TUB_DExt / 1000
                    If Not (dZ = -9999) Then
                        Dim dCotaMin As Double = oAV.Z - dProfMin
                        Dim dCotaMax As Double = oAV.Z - dProfMax
                        If dZSup > oAV.Z - dProfMin Then
                            dDif = dZSup - (oAV.Z - dProfMin)
                        ElseIf dZ < oAV.Z - dProfMax Then
                            dDif = oAV.Z - dProfMax - dZ
                        End If
                        If dDif > dDifMax Then
                            oAVNuevo = New cArcosVertices
                            oAVNuevo.pkIn = oAV.pkIn
                            oAVNuevo.X = oAV.X
                            oAVNuevo.Y = oAV.Y
                            dDiametro = oAV.oArco.TUB_DExt / 1000
                            If dDiametro = 0 Then
                                oAVNuevo.Z = oAV.Z - dProfMin - (dProfMax - dProfMin) / 2
                            Else
                                ' New vertices use the same diameter-and-tolerance depth as
                                ' TrazaPoligonaltuberia3, with mid-depth when the diameter is
                                ' zero.
                                oAVNuevo.Z = oAV.Z - dProfMin - dDiametro - dToleranciasuperior
                            End If
                            oAVNuevo.IDArc = oAV.IDArc
                            oAVNuevo.oArco = oAV.oArco
                            oAVNuevo.iRamal = oAV.iRamal
                            oAVNuevo.Tipo = cArcosVertices.TipoVertice.SinClasificar
                            dDifMax = dDif
                        End If
                        dDif = 0
                    End If
                End If
            Next
            If dDifMax > 0 Then
                InsertArcoVerticePorPK(lPoligonalAV, oAVNuevo, 3, cArcosVertices.TipoVertice.SinClasificar)
                lPKsProcesados.Add(Math.Round(oAVNuevo.pkIn, 1))
                bContinuar = True
            Else
                bContinuar = False
            End If
        Loop
        lTuberiaAV = lPoligonalAV
        Return lPoligonalAV
    End Function

End Class
