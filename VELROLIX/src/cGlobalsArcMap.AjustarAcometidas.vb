Option Compare Text

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports System.Data.OleDb
Imports System.Drawing
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog

Partial Public Class cGlobalsArcMap

#Region "Acometidas"
    ''' <summary>
    ''' Ajusta acometidas, (se mueve la acometida del nodo final de Ejes_acometida si la 
    ''' acometida de la parcela es diferente a la del eje)
    ''' </summary>
    Function AjustarAcometidas(aRed As String) As Boolean
        'OBTIENE el punto más cercano del nodo inicial de ejes a las tuberias
        Dim oArcEje As IFeatureClass
        ' Connection lines of this network are checked and corrected in two phases. Phase 1 stores
        ' its reversals and snaps feature by feature, outside any transaction. Phase 2 moves the
        ' connection arcs inside one transaction.
        Dim oFeatCur As IFeatureCursor
        Dim oFeat As IFeature
        Dim dist As Double
        ''Creamos la consulta para obtener las tuberias de la red de calculo.
        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE Ejes_Acometidas INNER JOIN Hidrantes On Ejes_Acometidas.Agrupacio = Hidrantes.AGRUPACIO Set Ejes_Acometidas.Red = [Hidrantes].[RED];")
        Dim oQueryFilter As IQueryFilter
        oQueryFilter = New QueryFilter
        ' Single quotes are doubled so a network name containing an apostrophe still forms a valid
        ' SQL literal.
        oQueryFilter.WhereClause = "Red='" & Replace(aRed, "'", "''") & "'"
        Dim lEjesZM As New List(Of IPolyline)
        ' The network's axes are loaded once as shape copies from a non-recycling cursor. The snap
        ' step later searches this list in memory.
        oArcEje = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ejes_ZM", True)
        oFeatCur = oArcEje.Search(oQueryFilter, False)
        oFeat = oFeatCur.NextFeature
        While Not oFeat Is Nothing
            lEjesZM.Add(oFeat.ShapeCopy)
            oFeat = oFeatCur.NextFeature
        End While
        If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCur) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCur)
        ' This project reflects the data before any phase-1 edit. In phase 1 it is used only for
        ' GetClosestNode.
        Dim clsProyecteZM As New cProjecte(g_oGlobals.sConnString, aRed, g_oGlobals, 4, True, False, False, True, False, Nothing, False, False)

        Dim dFinsIni As New Dictionary(Of String, IGeometry)  'Se almacena geometría <-> Agrupacio
        Dim dIniFinEjeNoAcomet As New Dictionary(Of String, IPoint) 'Se almacena punto <-> Agrupacio
        Dim sACom As String
        Dim mensajeInicio = "Verificar inicio de acometida de Ejes_Acometidas de:"
        Dim mensajeFinal = "Verificar final Ejes_Acometidas de:"
        Dim mensajeInvert As String = ""
        Dim mensajeError As Boolean = False
        oArcEje = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ejes_Acometidas", True)
        ' The count uses the same filter as the cursor below, so the progress bar total matches
        ' the features visited.
        Dim iNumFeat = oArcEje.FeatureCount(oQueryFilter)
        'Mostramos una barra de progreso para el procedimiento
        g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Verificando Acometidas en Ejes_Acometidas", 0, iNumFeat, 1, True)
        g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
        g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)
        oFeatCur = oArcEje.Search(oQueryFilter, False)
        oFeat = oFeatCur.NextFeature
        Dim puntInvert As IPoint
        Dim puntMinimo As IPoint
        While Not oFeat Is Nothing
            Dim oPolyline As New Polyline
            sACom = "" & oFeat.Value(oFeat.Fields.FindField("Agrupacio"))
            If sACom = "P13H094" Then
                MsgBox("PARA")
            End If
            oPolyline = oFeat.Shape
            'Validamos el identificador de la acom.
            If Len(sACom) <> 7 Then 'Si las acometidas no tienen 7 caracteres--> Error crítico
                MsgBox("Capa Ejes_Acometidas con campo [Agrupacio] invalido!" & vbNewLine & "Elemento OID= " & CStr(oFeat.OID), MsgBoxStyle.Critical, "SIGOPRAM")
                If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCur) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCur)
                g_oGlobalsArcGis.oStatusBar.HideProgressBar()
                g_oGlobalsArcGis.oStatusBar.HideProgressAnimation()
                Return False
            End If
            Dim pFinPolyLineACome As IPoint
            Dim pIniPolyLineACome As IPoint
            ' Vertex 0 is read into pFinPolyLineACome and the last vertex into pIniPolyLineACome.
            ' The rest of the loop keeps that sense: vertex 0 is snapped, and the other end is
            ' matched to a parcel.
            pFinPolyLineACome = g_oGlobalsArcGis.GetPointFromPolyLine(oPolyline, 0)
            pIniPolyLineACome = g_oGlobalsArcGis.GetPointFromPolyLine(oPolyline, -1)
            ' When the line runs against the flow of Ejes_ZM it is reversed. If puntInvert is
            ' returned, the new vertex 0 is replaced by it.
            If InvertirGeometriaSegunFlujo(oPolyline, aRed, "Ejes_ZM", 1, puntInvert) Then
                mensajeInvert += vbNewLine & " OID= " & oFeat.OID & " Agrup:" & sACom
                Dim oCurve As ICurve = oPolyline
                oCurve.ReverseOrientation()
                If Not puntInvert Is Nothing Then
                    Dim oPoli As IPolycurve = oPolyline
                    Dim oElementoInvert As IElement
                    AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, puntInvert, Color.DodgerBlue, Color.DodgerBlue, oElementoInvert, Nothing, "", True, 3, 5)
                    Dim iPointCollection3 As IPointCollection = oPoli
                    iPointCollection3.UpdatePoint(0, puntInvert)
                End If
                ' Reversal swaps the ends, so both points are read again; otherwise the snap below
                ' would use the old start.
                pFinPolyLineACome = g_oGlobalsArcGis.GetPointFromPolyLine(oPolyline, 0)
                pIniPolyLineACome = g_oGlobalsArcGis.GetPointFromPolyLine(oPolyline, -1)
                oFeat.Shape = oPolyline
                oFeat.Store()
            End If
            '------------------------------------------------------------------------
            'Obtenemos la coordenada Z del primer vertice de la acometida. Solo la coordenada Z
            Dim pointCol As IPointCollection = oPolyline
            ' Z is taken from vertex 0 after any reversal and is kept when snapping, because the
            ' node and axis candidates carry only X and Y.
            Dim point As IPoint = pointCol.Point(0)
            Dim z As Double = point.Z
            'Obtenemos el punto más cercano del nodo inicial de ejes a las tuberias.
            Dim oNod As cNodos = clsProyecteZM.GetClosestNode(pFinPolyLineACome.X, pFinPolyLineACome.Y, "NOD", dist)
            ' A NOD node closer than 0.3 takes priority over snapping to an axis.
            If dist < 0.3 Then
                puntMinimo = New PointClass()
                'Si encontro un punto lo unimos con las coordenadas Z del primer vertice de la acom.
                puntMinimo.X = oNod.X
                puntMinimo.Y = oNod.Y
                puntMinimo.Z = z
                'Actualizamos el punto en el poligono y actualizamos la geometria.
                Dim p As IGeometry = oPolyline
                Dim c As IPointCollection = p
                c.UpdatePoint(0, puntMinimo)
                oPolyline = p
                oFeat.Shape = oPolyline
                oFeat.Store()
            Else
                'Obtenemos el punto mas cercano a la Ejes_ZM, lo unimos con las coordenadas Z y lo actualizamos en el vertice inicial.
                puntMinimo = New PointClass()
                'Obtenemos las polilineas mas cercanas al punto.
                Dim distanciaMinima As Double
                GetClosestPolylineFromPoint(pFinPolyLineACome, lEjesZM, distanciaMinima, puntMinimo) 'Busca la polilinea de frontera mas cercana a la parcela.
                If Not puntMinimo Is Nothing Then puntMinimo.Z = z
                'Actualizamos el punto en las polilineas y actualizamos la geometria.
                If distanciaMinima <= 1 And distanciaMinima > 0 Then
                    Dim g As IGeometry = oPolyline
                    Dim c As IPointCollection = g
                    c.UpdatePoint(0, puntMinimo)
                    oPolyline = g
                    oFeat.Shape = oPolyline
                    oFeat.Store()
                End If
            End If
            ' This is vertex 0 after all adjustments, and it is the point checked against the arc
            ' layer below.
            Dim pFinPolyLine As IPoint = g_oGlobalsArcGis.GetPointFromPolyLine(oPolyline, 0)
            '--
            'Se comprueba que la arqueta inicial de la acometida sea identica a la final del eje.
            Dim IFeatureCursor As IFeatureCursor = SearchFeature(g_oGlobalsArcGis.oParFClass, pIniPolyLineACome, "Red='" & Replace(aRed, "'", "''") & "'", "", -1)
            Dim pIFeature5 As IFeature = IFeatureCursor.NextFeature
            If Not pIFeature5 Is Nothing Then
                Dim codAcome As String = pIFeature5.Value(pIFeature5.Fields.FindField("Agrupacio"))
                If codAcome <> sACom Then
                    g_oGlobalsArcGis.DrawElement(pIniPolyLineACome.X, pIniPolyLineACome.Y)
                    mensajeFinal &= vbNewLine & " OID= " & oFeat.OID & " Agrup:" & sACom
                    mensajeError = True
                End If

            End If
            'Verificamos si hay arquetas de inicio de las lineas.
            Dim IFeatureCursor6 As IFeatureCursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, pFinPolyLine, "Red='" & Replace(aRed, "'", "''") & "'", "", -1)
            Dim pIFeature6 As IFeature = IFeatureCursor6.NextFeature
            If pIFeature6 Is Nothing Then
                Dim elements As IElement
                AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, puntMinimo, Color.Red, Color.Red, elements, Nothing, "", True, 3, 5)
                mensajeInicio &= vbNewLine & " OID= " & oFeat.OID & " Agrup:" & sACom
                mensajeError = True
            End If

            'Liberamos memoria
            If System.Runtime.InteropServices.Marshal.IsComObject(IFeatureCursor6) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(IFeatureCursor6)
            If System.Runtime.InteropServices.Marshal.IsComObject(IFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(IFeatureCursor)

            ' A repeated Agrupacio only raises a warning. The first line seen is kept in both
            ' dictionaries, and later repeats are ignored in phase 2.
            If Not dIniFinEjeNoAcomet.ContainsKey(sACom) Then
                dIniFinEjeNoAcomet.Add(sACom, pIniPolyLineACome)
            Else
                MsgBox("Acometida repetida: " & sACom, MsgBoxStyle.Exclamation, "SIGOPRAM")
            End If
            If Not dFinsIni.ContainsKey(sACom) Then dFinsIni.Add(sACom, oPolyline) Else MsgBox("Acometida repetida: " & sACom, MsgBoxStyle.Exclamation, "SIGOPRAM")
            oFeat = oFeatCur.NextFeature
            g_oGlobalsArcGis.oStatusBar.ProgressBar.Message = "Verificando Ejes_Acometidas"
            g_oGlobalsArcGis.oStatusBar.StepProgressBar()
        End While
        If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCur) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCur)
        ' ENDWHILE
        If mensajeError Then
            ' Cancelling here returns before the transaction starts, so the phase-1 reversals and
            ' snaps remain stored.
            Dim oBtn = MsgBox("Se han detectado las siguientes posibles incoherencias en la capa Ejes_Acometidas:" & vbNewLine & "Geometrias Invertidas (Corregidas) " & vbNewLine & mensajeInvert & vbNewLine & mensajeInicio & vbNewLine & mensajeFinal & vbNewLine & "Desea continuar?", MsgBoxStyle.OkCancel, "SIGOPRAM")
            If oBtn = MsgBoxResult.Cancel Then
                Return False
            End If
        Else
            Dim oBtn = MsgBox("No se han detectado incoherencias en la capa Ejes_Acometidas. Desea continuar?", MsgBoxStyle.OkCancel, "SIGOPRAM")
            If oBtn = MsgBoxResult.Cancel Then
                Return False
            End If
        End If
        'FASE2
        Try
            ' Every phase-2 edit below is committed together or aborted together by the catch
            ' block.
            g_oGlobalsArcGis.oTransaction.StartTransaction()
            'Refrescamos el cProjecte para que se actualice la nueva posicion del nodo.
            'AHORA ENSE A EDITAR .ARCOS
            clsProyecteZM = New cProjecte(g_oGlobals.sConnString, aRed, g_oGlobals, 4, True, True, False, True, False, Nothing, False, False)
            Dim DictAcomArco As New Dictionary(Of String, cArcos)
            For Each sACom2 As String In dIniFinEjeNoAcomet.Keys
                ' Every Agrupacio collected above must have a parcel in this project. A missing
                ' one throws, which aborts the whole transaction.
                Dim clsParcela As cParcelas = clsProyecteZM.lParceles.Find(Function(objParcela) objParcela.AGRUPACIO = sACom2)
                Dim sArqueta As String = clsParcela.ID_ARQUETA
                Dim clsArco As cArcos = clsProyecteZM.lArcos.Find(Function(objArcos) objArcos.AGRUPACIO = sArqueta)
                DictAcomArco.Add(sACom2, clsArco)
            Next
            oArcEje = g_oGlobalsArcGis.oArcFClass
            Dim qfQFilt As New QueryFilterClass()
            qfQFilt.WhereClause = "Tipus='E'"
            oQueryFilter.WhereClause = "Red='" & Replace(aRed, "'", "''") & "'"
            iNumFeat = oArcEje.FeatureCount(oQueryFilter)
            ' The update cursor is not limited by network. Only arcs whose NFIN matches a parcel
            ' of this project, and whose Agrupacio has a line in dFinsIni, are edited.
            oFeatCur = oArcEje.Update(qfQFilt, False)
            oFeat = oFeatCur.NextFeature
            g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Ajustando Arcos Acometida", 0, iNumFeat, 1, True)
            g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
            While Not oFeat Is Nothing
                Dim IDARC As Object = oFeat.Value(oFeat.Fields.FindField("NFIN"))
                Dim clsParcela As cParcelas = clsProyecteZM.lParceles.Find(Function(objParcela) objParcela.ID_ARQUETA = IDARC)
                If Not clsParcela Is Nothing Then
                    sACom = clsParcela.AGRUPACIO
                    'pasar a 2D geometria
                    Dim oGeom As IGeometry = Nothing
                    dFinsIni.TryGetValue(sACom, oGeom)
                    If Not oGeom Is Nothing Then
                        'CASO QUE SI, MOVERLO
                        Dim polyln2d As IPolyline = ConvertPolyline3DTo2D(oGeom)
                        'Obtener DiametroTuberiaTramo
                        Dim coste As Double
                        ' The cost is turned into cost per unit length so it can be rescaled to
                        ' the new geometry. For example, 120 over a length of 40 gives 3 per unit,
                        ' and a new length of 35 gives 105. A null cost becomes 0, and 0 is
                        ' written back.
                        Dim tipoCosteObj As String = oFeat.Value(oFeat.Fields.FindField("TUB_Coste")).GetType.ToString
                        If tipoCosteObj <> "System.DBNull" Then

                            coste = oFeat.Value(oFeat.Fields.FindField("TUB_Coste")) / oFeat.Value(oFeat.Fields.FindField("Shape_Length"))

                        Else
                            coste = 0

                        End If
                        'Mover Nodo y actualizar coordenadas del arco.
                        Dim oNodo As cNodos = clsProyecteZM.GetNodo(clsParcela.ID_ARQUETA)
                        ' The arc now follows the connection line in 2D. Its start is the line's
                        ' vertex 0, and the parcel's node moves to the line's last vertex.
                        Dim oPtIniEje_Mod As IPoint = g_oGlobalsArcGis.GetPointFromPolyLine(polyln2d, 0)
                        Dim oPtFinEje As IPoint = g_oGlobalsArcGis.GetPointFromPolyLine(polyln2d, -1)
                        MoverNodo(oNodo, oPtFinEje, True, True)
                        oFeat.Shape = ConvertPolyline3DTo2D(polyln2d) 'se mueve la linea
                        'AHORA TOCA CREAR EL NODO INICIAL DEL ARCO EN SU POSICION ORIGINAL
                        'miramos si hay arquetas de inicio de las lineas
                        Dim IFeatureCursor As IFeatureCursor = SearchFeature(g_oGlobalsArcGis.oNodFClass, oPtIniEje_Mod, "Red='" & Replace(aRed, "'", "''") & "'", "", -1)
                        Dim IFeature3 As IFeature = IFeatureCursor.NextFeature
                        Dim sIDNOD As String
                        If IFeature3 Is Nothing Then
                            g_oGlobalsArcGis.DrawElement(oPtIniEje_Mod.X, oPtIniEje_Mod.Y)
                            Dim dRes As Dictionary(Of String, Object) = CreaNodo_(oPtIniEje_Mod, "NOD", Nothing, "", "", "", False, Nothing, True)
                            sIDNOD = dRes("NewIDNode")
                        Else
                            sIDNOD = IFeature3.Value(IFeature3.Fields.FindField("IDNode"))
                        End If
                        If System.Runtime.InteropServices.Marshal.IsComObject(IFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(IFeatureCursor)
                        'Modificar el nodo Inicial y el Coste.
                        oFeat.Value(oFeat.Fields.FindField("NINI")) = sIDNOD
                        oFeat.Value(oFeat.Fields.FindField("TUB_Coste")) = coste * polyln2d.Length
                        oFeat.Shape = polyln2d 'se mueve la linea
                        oFeat.Store()
                    End If
                End If
                oFeat = oFeatCur.NextFeature
                g_oGlobalsArcGis.oStatusBar.ProgressBar.Message = "Ajustando arcos acometidas"
                g_oGlobalsArcGis.oStatusBar.StepProgressBar()
            End While
            If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCur) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCur)
            ' The commit happens only after every arc has been processed, so a failure on any arc
            ' leaves none of them changed.
            g_oGlobalsArcGis.oTransaction.CommitTransaction()
            g_oGlobalsArcGis.oStatusBar.HideProgressBar()
            g_oGlobalsArcGis.oStatusBar.HideProgressAnimation()
            MsgBox("Proceso de ajuste de acometidas completado! " + If(mensajeInvert = "", "", " Se han invertido y/o movido nodo inicial de las acometidas: " & mensajeInvert), MsgBoxStyle.OkOnly, "SIGOPRAM")
            Return True

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            g_oGlobalsArcGis.oTransaction.AbortTransaction()
            g_oGlobalsArcGis.oStatusBar.HideProgressBar()
            g_oGlobalsArcGis.oStatusBar.HideProgressAnimation()
            MsgBox("Error al ajustar acometidas!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "SIGOPRAM")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Vertex 0 of each polyline in the layer, across all networks, is moved onto the nearest other
    ''' polyline within dTolerancia. Z is kept. Polylines with no neighbour in range are listed
    ''' instead of changed. Each feature triggers a full scan of the layer, so the cost grows with
    ''' the square of the feature count.
    ''' </summary>
    Sub AjustarInicio_Ejes_ZM(dTolerancia As Double)
        'Recorremos la Capa Ejes_ZM para hacer coincidir la primera coordenada de cada polyline lo más próximo posible a Tuberias_ZM

        Dim listaErrores As New List(Of Long)

        Dim queryfilter As IQueryFilter = New QueryFilter
        queryfilter.WhereClause = "1=1"
        Dim OEjeZM As IFeatureClass
        OEjeZM = g_oGlobalsArcGis.oEjesMFClass

        Dim FeatCur As IFeatureCursor = OEjeZM.Search(queryfilter, False)
        Dim oFeat As IFeature
        oFeat = FeatCur.NextFeature


        While Not oFeat Is Nothing

            Dim oFid As Long = oFeat.Value(oFeat.Fields.FindField("ObjectID"))
            Dim oInPoint As IPoint
            Dim oInPolyline As IPolyline

            oInPolyline = oFeat.ShapeCopy

            oInPoint = GetPointFromPolyLine(oInPolyline, 0)

            ' The feature's own OID is excluded; otherwise its start would always match itself at
            ' distance 0.
            Dim oOutPoint As IPoint = Me.GetClosestPointOnNearestPolyline(oInPoint, "Ejes_ZM", dTolerancia, oFid)

            If Not oOutPoint Is Nothing Then
                Dim distance As Double = GetDistance(oInPoint, oOutPoint)
                If distance <= dTolerancia Then
                    ' The returned point has only X and Y, so the original Z is passed in. A start
                    ' already lying on another line is stored again unchanged.
                    UpdatePolylineVertex(oFeat, 0, oOutPoint, oInPoint.Z)
                End If
            Else
                listaErrores.Add(oFid)
            End If

            oFeat = FeatCur.NextFeature
        End While
        If System.Runtime.InteropServices.Marshal.IsComObject(FeatCur) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(FeatCur)

        If listaErrores.Count > 0 Then
            Dim mensajeError As String = "Polilíneas con errores:" & vbNewLine
            For Each fid As Long In listaErrores
                mensajeError &= "Verifique inicio de polilínea FID: " & fid & vbNewLine
            Next
            MsgBox(mensajeError, MsgBoxStyle.Exclamation, "Errores encontrados")
        Else
            MsgBox("No se encontraron polilíneas con errores.", MsgBoxStyle.Information, "Sin errores")
        End If

    End Sub
    ''' <summary>
    ''' Returns the nearest point on any polyline of the named class within tolerance, or Nothing
    ''' when none is in range. Because the comparison is strict, a tie keeps the first feature
    ''' found.
    ''' </summary>
    Function GetClosestPointOnNearestPolyline(point As IPoint, featureClassName As String, tolerance As Double, ExceptFid As Long) As IPoint
        ' Obtiene la capa indicada desde la geodatabase
        Dim pFeatClass As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, featureClassName, True)

        ' Configurar el filtro para incluir todas las características excepto la indicada
        Dim pSpatialFilter As IQueryFilter = New QueryFilter
        pSpatialFilter.WhereClause = "ObjectID<>" & ExceptFid

        ' Crea un cursor para buscar características
        Dim pFeatCursor As IFeatureCursor = pFeatClass.Search(pSpatialFilter, False)
        Dim pFeature As IFeature = pFeatCursor.NextFeature
        Dim pClosestPoint As IPoint = Nothing
        Dim minDistance As Double = Double.MaxValue

        Do While Not pFeature Is Nothing
            ' Obtiene la polilínea actual
            Dim pPolyline As IPolyline = pFeature.ShapeCopy

            ' Calcula el punto más cercano en la polilínea actual
            Dim currentClosestPoint As IPoint = GetClosestPointOnPolyline(point, pPolyline)
            ' Calcula la distancia entre el punto original y el punto más cercano de la polilínea actual
            Dim distance As Double = GetDistance(point, currentClosestPoint)

            ' Actualiza el punto más cercano si encontramos uno más cercano dentro de la tolerancia
            If distance < minDistance AndAlso distance <= tolerance Then
                minDistance = distance
                pClosestPoint = currentClosestPoint
            End If

            pFeature = pFeatCursor.NextFeature
        Loop

        ' Liberar memoria
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)

        Return pClosestPoint
    End Function
    Function GetClosestPointOnPolyline(Frompoint As IPoint, aPpolyline As IPolyline) As IPoint
        ' With esriNoExtension the nearest point lies on the polyline itself, never on an
        ' extension of its end segments.
        Dim pProx As IProximityOperator = aPpolyline
        Dim NearestPoint As IPoint = pProx.ReturnNearestPoint(Frompoint, esriSegmentExtension.esriNoExtension)

        'optimiza
        Dim point2 As IPoint = New PointClass()
        ' Only X and Y are copied; callers supply Z themselves.
        point2.X = NearestPoint.X
        point2.Y = NearestPoint.Y

        Return point2
    End Function
    Function GetDistance(point1 As IPoint, point2 As IPoint) As Double
        Dim proximityOperator As IProximityOperator = TryCast(point1, IProximityOperator)
        Return proximityOperator.ReturnDistance(point2)
    End Function
    Sub UpdatePolylineVertex(feature As IFeature, vertexIndex As Integer, newPoint As IPoint, newPointZ As Double)

        Dim iPoliline As IPolyline = TryCast(feature.Shape, IPolyline)
        Dim oPointCollection As IPointCollection = TryCast(iPoliline, IPointCollection)
        ' This sets Z on the caller's point object as well.
        newPoint.Z = newPointZ ' Mantener la coordenada Z original
        oPointCollection.UpdatePoint(vertexIndex, newPoint)
        feature.Shape = iPoliline
        feature.Store()
    End Sub
    Function GetClosestPoint(aPoliline As IPolyline, point As IPoint, ByRef distanceFromPoint As Double, ByRef distanceAlong As Double) As IPoint
        Dim outputPoint As IPoint = New PointClass()
        ' distanceAlong is measured along the curve in map units, because asRatio is False.
        ' distanceFromPoint is the gap between the point and the curve.
        aPoliline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, point, False, outputPoint, distanceAlong, distanceFromPoint, False)
        Return outputPoint
    End Function
    ''' <summary>
    ''' Returns the nearest polyline, along with its distance and nearest point. For an empty list
    ''' it returns Nothing, with distanciaMinima left at Double.MaxValue and OutPoint left as
    ''' Nothing. A tie keeps the earlier polyline.
    ''' </summary>
    Function GetClosestPolylineFromPoint(punto As IPoint, lPolilineas As List(Of IPolyline), ByRef distanciaMinima As Double, ByRef OutPoint As IPoint) As IPolyline
        ' Configuramos la distancia minima
        distanciaMinima = Double.MaxValue
        'Creamos la variable que nos devolvera las polilineas mas cercanas.
        Dim iPolilineaMascerca As IPolyline = Nothing
        OutPoint = Nothing
        'Creamos un punto cercano no conectado en ningún sitio.
        Dim puntoMasCercano As IPoint
        For Each iPoliline As IPolyline In lPolilineas
            'Obtenemos el punto mas cercano de la polilinea.
            Dim oGeom As IGeometry = iPoliline
            If TypeOf oGeom Is IPolyline Then
                Dim polyline As IPolyline = TryCast(oGeom, IPolyline)
                Dim aPoint As IPoint
                Dim aDistance As Double
                Dim aDistance2 As Double
                'Idecemos el punto mas cercano en el punto mas cercano no conectado
                aPoint = New PointClass()
                polyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, punto, False, aPoint, aDistance, aDistance2, False)
                ' aDistance2 is the distance from the point to the curve; aDistance is the
                ' position along it.
                Dim distance As Double = aDistance2
                If distance < distanciaMinima Then
                    'Solo nos quedamos con el mas cercano.
                    distanciaMinima = distance
                    iPolilineaMascerca = New PolylineClass()
                    iPolilineaMascerca = iPoliline
                    puntoMasCercano = New PointClass()
                    puntoMasCercano = aPoint
                End If
            End If
        Next
        OutPoint = puntoMasCercano
        ' Devolverle el punto mas cercano a la polilinea
        Return iPolilineaMascerca
    End Function
#End Region

End Class
