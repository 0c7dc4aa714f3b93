' Builds and edits the pipe longitudinal profile of a branch as a list of cArcosVertices keyed by
' PK. The result is stored in lTuberiaAV, with a matching polyline in
' oBaseTuberiaPolylineNormalizada. The list is read either from the plotted Perfiles_lin 'Pipe'
' features or from the Ejes_ZM axis features. For Perfiles_lin, sheet offsets are removed and
' curves are densified and recorded in lAcuerdos; for Ejes_ZM, PK is accumulated from segment
' lengths. Both loaders order vertices by PK, tie each one to an arc of oProjecte and classify
' local highs and lows before publishing the result. The insertion helpers assume that PK order
' and renumber the sheet of later vertices after each insert, and Option Compare Text makes string
' comparisons such as IDArc against "-1" case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System
Imports System.Linq
Imports System.Drawing
Imports System.Runtime.InteropServices

Partial Public Class cPerfilesL

    ''' <summary>
    ''' Obtiene de las entidades Perfiles_lin las coordenads X,Y,Z (offsets aplicados)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetPerfilTuberiaFromFeature(ByVal aRamlId As String, ByVal aRed As String,
                                           ByVal bRemoveDuplicatePK As Boolean)
        ' The fields lTuberiaAV, oBaseTuberiaPolylineNormalizada, dMaxPK and IsEmpty are only
        ' assigned at the end, so a failure earlier shows the message and stack trace and leaves
        ' them as they were.
        Try
            Dim lArcosVertices As New List(Of cArcosVertices)
            ' This call runs before the arcs' lVertices are read below.
            g_oGlobalsArcGis.GetArcosVerticesSegments(oProjecte, Nothing, "", aRamlId, False)
            Dim lArcRam As List(Of cArcos)
            ' For a branch that isRamal3ria reports as tertiary, aRamlId is matched against IDArc
            ' rather than IDRamal.
            If oProjecte.isRamal3ria(aRamlId) Then
                lArcRam = oProjecte.lArcos.FindAll(Function(p) (p.IDArc = aRamlId))
            Else
                lArcRam = oProjecte.lArcos.FindAll(Function(p) (p.IDRamal = aRamlId))
            End If
            For Each oArc In lArcRam
                lArcosVertices.AddRange(oArc.lVertices)
            Next
            'Ordena por pk para que coincida el orden de la gemetria del arco con foco invertido
            lArcosVertices = lArcosVertices.OrderBy(Function(w) w.pkIn).ToList
            Dim qf As IQueryFilter = New QueryFilterClass
            Dim fcur As IFeatureCursor
            Dim oFeature As IFeature

            ' aRamlId is concatenated unquoted, so it must be numeric text; quotes in aRed are
            ' doubled to keep the SQL literal intact.
            qf.WhereClause = "IDRamal=" & aRamlId & " And Layer = 'Pipe' and Red='" & Replace(aRed, "'", "''") & "'"

            Dim oFClassPerfil = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_lin", True)
            ' An update cursor is opened, but the features are only read here; it is released
            ' after the loop.
            fcur = oFClassPerfil.Update(qf, False)
            oFeature = fcur.NextFeature

            Dim lPerfilVertices As New List(Of cArcosVertices)
            Dim iHoja As Integer = 0
            ' Each feature becomes one sheet (Hoja) in cursor order, so the last sheet index is
            ' the feature count minus one; with three features, sheets 0 and 1 end with a boundary
            ' vertex and sheet 2 does not.
            Dim intMaxHoja As Integer = oFClassPerfil.FeatureCount(qf) - 1
            Dim lPksIn As New List(Of Double)

            While (Not oFeature Is Nothing)
                'densifica el perfil
                Dim oPolyline As IPolyline = oFeature.Shape
                Dim lVerticesAcuerdos As List(Of cArcosVertices)
                ' Curves in the plotted line are densified, and their sample points are returned
                ' ByRef in lVerticesAcuerdos, which is used below to flag points lying on a curve.
                Dim oPolylinedensificado As Polyline = DensificaPolilineaEIdentificaAcuerdos(oPolyline, lVerticesAcuerdos)
                Dim oPc As IPointCollection = oPolylinedensificado
                For i = 0 To oPc.PointCount - 1
                    Dim oPolyPoint As IPoint = New ESRI.ArcGIS.Geometry.PointClass()
                    oPc.QueryPoint(i, oPolyPoint)

                    ' The three offsets are read for every point from the same feature, so all
                    ' points of a sheet share them.
                    Dim OffSetXpk As Double = oFeature.Value(oFeature.Fields.FindField("OffSetXpk"))
                    Dim dOffsetYZ As Double = oFeature.Value(oFeature.Fields.FindField("OffSetYZ"))
                    Dim dOffsetYZFactor As Double = oFeature.Value(oFeature.Fields.FindField("OffsetYZFactor"))
                    Dim oAV As New cArcosVertices
                    oAV.iRamal = CInt(aRamlId)
                    ' Undoes the sheet transform: X 1250, OffSetXpk 1000, Y 560, OffSetYZ 500 and
                    ' OffsetYZFactor 10 give PK 250 and Z 6.
                    oAV.pkIn = oPolyPoint.X - OffSetXpk
                    oAV.Z = (oPolyPoint.Y - dOffsetYZ) / dOffsetYZFactor
                    'Los puntos que forman para plotear el perfil no tienen definido IDArc ni oArcos
                    oAV.XPerfilPlot = oPolyPoint.X
                    oAV.YPerfilPlot = oPolyPoint.Y
                    oAV.OffsetXPk = OffSetXpk
                    oAV.OffsetYZ = dOffsetYZ
                    oAV.OffsetYZFactor = dOffsetYZFactor
                    oAV.Hoja = iHoja
                    oAV.Tipo = cArcosVertices.TipoVertice.SinClasificar
                    'Si es el ultimo de una hoja que no sea la ultima le asigna Tipo='Insert_Limite_Hoja"
                    If i = oPc.PointCount - 1 And iHoja < intMaxHoja Then
                        oAV.Tipo = cArcosVertices.TipoVertice.Insert_Limite_Hoja
                    End If
                    'si encuentra en el buffer de acuerdos
                    Dim oAR As cArcosVertices = lVerticesAcuerdos.Find(Function(w) w.isbufferAcuerdo(oPolyPoint))
                    If Not oAR Is Nothing Then
                        oAV.isDensificado = True
                        oAV.IDAcuerdo = oAR.IDAcuerdo
                    End If

                    'Le pone IDarc y Z desde la poligonal de la tuberia
                    Dim oANPointTuberia As cArcosVertices = GetMapPointFromPerfilPK(lArcosVertices, oAV.pkIn)
                    oAV.X = oANPointTuberia.X
                    oAV.Y = oANPointTuberia.Y
                    oAV.IDArc = oANPointTuberia.IDArc
                    If oAV.IDArc = "-1" Then ' Arcos de Ventosa coincidentes en pk
                        ' An arc id of "-1" is resolved to the arc whose last node sits at exactly
                        ' this PK and has isVent_First = 1.
                        Dim oArcT = oProjecte.lArcos.Find(Function(w) (w.lNodesArc.Last.pK = oAV.pkIn And w.lNodesArc.Last.isVent_First = 1))
                        oAV.IDArc = oArcT.IDArc
                    End If
                    Dim oArco As New cArcos
                    ' The arc object is attached only when GetArco finds it.
                    oArco = oProjecte.GetArco(oAV.IDArc)
                    If oArco Is Nothing Then
                        MsgBox("")
                    Else
                        oAV.oArco = oArco
                    End If
                    lPerfilVertices.Add(oAV)
                    lPksIn.Add(oAV.pkIn)
                Next
                oFeature = fcur.NextFeature
                iHoja = iHoja + 1
            End While
            If Marshal.IsComObject(fcur) Then Marshal.FinalReleaseComObject(fcur)
            'Ordena por PK para línea
            lPerfilVertices = lPerfilVertices.OrderBy(Function(w) w.pkIn).ToList
            ' After sorting, each run of equal PKs keeps only its first vertex; the index advances
            ' only when neighbours differ, so runs of three or more collapse too, and equality is
            ' exact.
            If bRemoveDuplicatePK Then
                Dim index As Integer = 0
                While index <= lPerfilVertices.Count - 2
                    If lPerfilVertices(index).pkIn = lPerfilVertices(index + 1).pkIn Then
                        lPerfilVertices.RemoveAt(index + 1)
                    Else
                        index = index + 1
                    End If
                End While
            End If
            ' Classification runs after sorting and de-duplication because it compares each vertex
            ' with its list neighbours.
            ClasificaPuntosAltosBajos(lPerfilVertices)
            Dim oPolylinePerfil As IPolyline = GetPolylinePerfilFromPoints(lPerfilVertices, AVProperty.Z, False)
            lTuberiaAV = lPerfilVertices
            oBaseTuberiaPolylineNormalizada = oPolylinePerfil
            ' dMaxPK is only updated when vertices exist; an empty result just sets IsEmpty.
            If lTuberiaAV.Count > 0 Then
                dMaxPK = lTuberiaAV.Max(Function(w) w.pkIn)
                IsEmpty = False
            Else
                IsEmpty = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' devuelve la geometria del Ejez M Feature
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTuberiaFeature(ByVal aRed As String, ByVal aIDRamal As Integer) As IGeometry
        ' Only the first matching feature's shape is returned, Nothing when none matches; after an
        ' error the message is shown and Nothing is returned, and the cursor is released in
        ' Finally on every path.
        Dim pFeatCursor As IFeatureCursor
        Try
            Dim qf As IQueryFilter = New QueryFilterClass
            qf.WhereClause = "IDRamal=" & aIDRamal & " And Red='" & Replace(aRed, "'", "''") & "' and Layer='Pipe'"
            Dim oFClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_Lin", True)
            pFeatCursor = oFClass.Search(qf, False)
            Dim peatureEZ As IFeature = pFeatCursor.NextFeature
            If peatureEZ Is Nothing Then
                Return Nothing
            Else
                Dim oPolylineEZ As IGeometry = peatureEZ.Shape
                Return oPolylineEZ
            End If
        Catch ex As Exception
            MsgBox("Error buscando la entidad 'Pipe' del pefil longitudinal del ramalID=" & aIDRamal, MsgBoxStyle.Exclamation, "SIGOPRAM")
        Finally
            If Marshal.IsComObject(pFeatCursor) Then Marshal.FinalReleaseComObject(pFeatCursor)
        End Try
    End Function


    ''' <summary>
    ''' LA LONGITUD DEL FEATURE EN 2D SIN PASAAR POR LAS PENDIENTES, SE OBTIENE.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculaTuberiaFeature2DLength(Optional ByVal pipeGeo As IGeometry = Nothing) As Double
        Try
            ' Without an argument, the geometry is fetched with this profile's Red and RamalID.
            If pipeGeo Is Nothing Then
                pipeGeo = GetTuberiaFeature(Me.Red, Me.RamalID)
            End If
            If Not pipeGeo Is Nothing Then
                Dim oENV = pipeGeo.Envelope
                ' X in the profile carries PK plus an offset, so the envelope width is the PK
                ' span: XMin 1000 and XMax 1850 give 850.
                Return oENV.XMax - oENV.XMin
            Else
                Return -1  'representa error
            End If
        Catch ex As Exception
            ' After an exception the function ends with the Double default 0, unlike the -1
            ' returned for a missing feature.
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Builds lTuberiaAV from the 3D branch axis in Ejes_ZM, returning False when no axis feature
    ''' exists or a vertex has no covering arc; bBaseTuberia states whether the axis Z is already
    ''' the pipe base.
    ''' </summary>
    Public Function GetPerfilTuberiaFromEjeZMFeature(ByVal aTabRam As cTab_Ramals, ByVal aRed As String,
                                                     ByVal bBaseTuberia As Boolean) As Boolean
        Try
            Dim oFClass As IFeatureClass
            Dim fcur As IFeatureCursor
            Dim oFeature As IFeature
            Dim qf As IQueryFilter = New QueryFilterClass
            qf.WhereClause = "IDRamal=" & aTabRam.IDRamal & " And Red='" & Replace(aRed, "'", "''") & "'"
            oFClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ejes_ZM", True)
            fcur = oFClass.Update(qf, False)
            oFeature = fcur.NextFeature
            Dim oPointC As IPointCollection
            Dim ListVertices As New List(Of cArcosVertices)
            ' PK starts at pkIniramal and keeps growing across all features, so several features
            ' are chained in cursor order as one axis.
            Dim lastPk As Double = pkIniramal
            If oFeature Is Nothing Then
                MsgBox("No se encontró Eje_ZM del Ramal " & aTabRam.NomRamal & "(" & aTabRam.IDRamal & ") ", MsgBoxStyle.Exclamation, "SIGOPRAM")
                Return False
            End If
            While Not oFeature Is Nothing
                Dim oPolyline As IPolyline = oFeature.Shape
                oPointC = oPolyline
                For i = 0 To oPointC.PointCount - 1
                    Dim firstpoint As IPoint
                    Dim secondpoint As IPoint
                    Dim oAV As cArcosVertices
                    ' From the second point on, PK grows by the length of the segment from the
                    ' previous point; the first point of each feature adds nothing, so a gap
                    ' between features is not counted.
                    If i > 0 Then
                        firstpoint = New ESRI.ArcGIS.Geometry.PointClass
                        oPointC.QueryPoint(i - 1, firstpoint)
                        secondpoint = New ESRI.ArcGIS.Geometry.PointClass
                        oPointC.QueryPoint(i, secondpoint)
                        Dim oLine As ILine = New LineClass
                        oLine.PutCoords(firstpoint, secondpoint)
                        lastPk = lastPk + oLine.Length
                    Else
                        secondpoint = New ESRI.ArcGIS.Geometry.PointClass
                        oPointC.QueryPoint(i, secondpoint)
                    End If
                    oAV = New cArcosVertices
                    oAV.iRamal = aTabRam.IDRamal
                    oAV.pkIn = lastPk
                    oAV.X = secondpoint.X
                    oAV.Y = secondpoint.Y
                    oAV.Z = secondpoint.Z
                    oAV.isBaseTuberia = bBaseTuberia
                    oAV.Tipo = cArcosVertices.TipoVertice.SinClasificar
                    ListVertices.Add(oAV)
                Next
                oFeature = fcur.NextFeature
            End While
            If Marshal.IsComObject(fcur) Then Marshal.FinalReleaseComObject(fcur)

            ' The branch end is taken as the largest arc pkf; an empty arc list makes Max throw,
            ' which ends in the handler with False.
            Dim oArcRamal = oProjecte.lArcos.FindAll(Function(w) (w.IDRamal = aTabRam.IDRamal))
            lastPk = oArcRamal.Max(Function(w) w.pkf)

            For Each oAV In ListVertices
                ' Vertices at or past the branch end are pulled just inside it because the lookup
                ' needs pki < PK <= pkf: with the end at 1250.0, a PK of 1250.4 becomes 1249.999.
                If oAV.pkIn >= lastPk Then
                    oAV.pkIn = Math.Round(lastPk, 5) - 0.001
                End If
                ' Since pki is exclusive, a vertex exactly at an arc start belongs to the previous
                ' arc, and a PK equal to the lowest pki matches no arc and ends with False.
                Dim oArco As cArcos = oArcRamal.Find(Function(w) (w.pki < oAV.pkIn And w.pkf >= oAV.pkIn))
                If Not oArco Is Nothing Then
                    Dim dDiam As Double = oArco.TUB_DExt
                    If Not bBaseTuberia Then
                        ' Without bBaseTuberia, TUB_DExt divided by 1000 is subtracted from Z;
                        ' TUB_DExt 400 lowers Z by 0.4.
                        oAV.Z = oAV.Z - dDiam / 1000
                    End If
                    oAV.oArco = oArco
                    oAV.IDArc = oArco.IDArc
                Else
                    MsgBox("No se encontró arco en PK = " & Math.Round(oAV.pkIn, 5) & " Ramal ID=  " & oAV.iRamal, , "SIGOPRAM")
                    Return False
                End If
            Next

            ClasificaPuntosAltosBajos(ListVertices)
            Dim Polyline As IPolyline = GetPolylinePerfilFromPoints(ListVertices, AVProperty.Z, False)
            ' The profile is also drawn on the map as a red line before being stored.
            g_oGlobalsArcGis.AddLineGraphicToMap(Polyline, Color.Red, 1, 0, 0, "")
            lTuberiaAV = ListVertices
            oBaseTuberiaPolylineNormalizada = Polyline
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            Return False
        End Try

    End Function

    ' Identifica maxims i minims locals
    Private Sub ClasificaPuntosAltosBajos(ByVal lPoligonalAV As List(Of cArcosVertices))
        ''set tipo de vertices Maximo_local = 2, Minimo_local = 3
        'identify maxims or minims locals
        For u = 1 To lPoligonalAV.Count - 2
            ' The loop runs from 1 to Count - 2, so the first and last vertices keep their Tipo,
            ' and lists shorter than three stay unchanged.
            Dim oAvPre As cArcosVertices = lPoligonalAV.Item(u - 1)
            Dim oAvSeg As cArcosVertices = lPoligonalAV.Item(u + 1)
            Dim oAV As cArcosVertices = lPoligonalAV.Item(u)

            'mantiene el tipo si nes
            If oAV.Tipo = cArcosVertices.TipoVertice.Insert_Limite_Hoja Then
                Continue For
            End If
            ' Comparisons are strict: Z values 10, 12, 11 make the middle vertex Máximo_Local,
            ' while 10, 12, 12 leave it SinClasificar, so flat tops are not marked.
            If oAV.Z > oAvPre.Z And oAV.Z > oAvSeg.Z Then
                oAV.Tipo = cArcosVertices.TipoVertice.Máximo_Local
            ElseIf oAV.Z < oAvPre.Z And oAV.Z < oAvSeg.Z Then
                oAV.Tipo = cArcosVertices.TipoVertice.Minimo_Local
            Else
                oAV.Tipo = cArcosVertices.TipoVertice.SinClasificar
            End If
        Next

    End Sub

    Public Function DensificaPolilineaEIdentificaAcuerdos(ByVal oPolyline As IPolyline,
                                                         ByRef lVerticesDensificados As List(Of cArcosVertices)) _
                                                            As Polyline
        Try

            ' The ByRef list is recreated on each call and holds only this polyline's curve
            ' samples, while lAcuerdos is appended to and keeps curves from earlier calls.
            lVerticesDensificados = New List(Of cArcosVertices)
            Dim oPolyline2 As New PolylineClass
            Dim id As Integer = 0
            'se evita que densifique los acuerdos
            Dim pc As ISegmentCollection = oPolyline
            Dim geomType As esriGeometryType
            ' Segments are copied point by point into a new polyline: the first segment adds both
            ' ends, and every later one adds only its end, since its start equals the previous
            ' end.
            For i = 0 To pc.SegmentCount - 1 'recorreo PC segments
                Dim iSegment As ISegment = pc.Segment(i)
                Dim updatedCount As Integer
                Dim pLines As ILine()
                Dim pLine As ILine
                Dim oAV As cArcosVertices

                geomType = iSegment.GeometryType
                ' Any non-line segment is treated as a curve; it is split into straight pieces
                ' with a 0.01 densify setting into a preallocated array of 10000 lines.
                If geomType <> esriGeometryType.esriGeometryLine Then
                    Dim pGeomEnv As IGeometryBridge = New GeometryEnvironmentClass()
                    ReDim pLines(9999)
                    pGeomEnv.Densify(iSegment, 0.01, updatedCount, pLines)
                    ' Each piece's end point becomes a vertex tagged with the current curve id;
                    ' when the curve is the first segment, its start point is added to the
                    ' polyline too.
                    For ipoint = 0 To updatedCount - 1
                        pLine = pLines(ipoint)
                        oAV = New cArcosVertices
                        oAV.XPerfilPlot = pLine.ToPoint.X
                        oAV.YPerfilPlot = pLine.ToPoint.Y
                        oAV.isDensificado = True
                        oAV.IDAcuerdo = id
                        If i = 0 Then
                            oPolyline2.AddPoint(pLine.FromPoint)
                            oPolyline2.AddPoint(pLine.ToPoint)
                            lVerticesDensificados.Add(oAV)
                        Else
                            oPolyline2.AddPoint(pLine.ToPoint)
                            lVerticesDensificados.Add(oAV)
                        End If
                    Next

                    'guarda el acuerdo
                    Dim oAcuerdo As New cAcuerdos
                    ' The segment is cast to ICircularArc for its centre, so a non-line segment
                    ' that is not a circular arc throws, and the handler returns Nothing.
                    Dim icurve As ICurve = iSegment
                    oAcuerdo.ID = id
                    oAcuerdo.Curve = icurve
                    oAcuerdo.oFromPoint = icurve.FromPoint
                    oAcuerdo.oToPoint = icurve.ToPoint
                    Dim iCircle As ICircularArc = icurve
                    oAcuerdo.oCentralPoint = iCircle.CenterPoint
                    Me.lAcuerdos.Add(oAcuerdo)
                    ' Curve ids restart at 0 on each call and count up in segment order, so they
                    ' are unique only within one polyline.
                    id = id + 1
                ElseIf geomType = esriGeometryType.esriGeometryLine Then
                    Dim iLineSeg As ILine = iSegment
                    If i = 0 Then
                        oPolyline2.AddPoint(iLineSeg.FromPoint)
                        oPolyline2.AddPoint(iLineSeg.ToPoint)
                    Else
                        oPolyline2.AddPoint(iLineSeg.ToPoint)
                    End If
                End If
            Next
            ' Every curve sample is drawn on the map as a red point graphic.
            For Each oAV In lVerticesDensificados
                Dim oPoint As ESRI.ArcGIS.Geometry.Point = New ESRI.ArcGIS.Geometry.PointClass
                oPoint.PutCoords(oAV.XPerfilPlot, oAV.YPerfilPlot)
                ModGIS_S.AddPointGraphicToMap(oPoint, Color.Red, 4, 0, 0, "")
            Next
            Return oPolyline2
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function


    ''' <summary>
    ''' Inserta un nuevo Arco-Vertice en el perfil General o longitudinal.
    ''' </summary>
    ''' <param name="lPervilAV">: lista del Perfil on-line general o longitudinal</param>
    ''' <param name="oAv">: punto a insertar</param>
    ''' <remarks></remarks>
    Public Sub InsertArcoVerticePorPK(ByRef lPervilAV As List(Of cArcosVertices), ByVal oAv As cArcosVertices,
                                      ByVal ToleranciaM As Double, ByVal Tipo As cArcosVertices.TipoVertice)
        ' Expects lPervilAV sorted by PK; the vertex goes after the first consecutive pair whose
        ' PKs, rounded to three decimals, bracket its PK, and nothing is inserted when no pair
        ' does, as with a PK beyond the last vertex.
        For z = 0 To lPervilAV.Count - 2
            Dim oAv_1 As cArcosVertices = lPervilAV.Item(z)
            Dim oAv_2 As cArcosVertices = lPervilAV.Item(z + 1)
            If Math.Round(oAv_1.pkIn, 3) <= Math.Round(oAv.pkIn, 3) And Math.Round(oAv_2.pkIn, 3) >= Math.Round(oAv.pkIn, 3) Then
                ' Piezometric values are copied from the preceding vertex, not interpolated.
                oAv.PiezoDin = oAv_1.PiezoDin
                oAv.PiezoEst = oAv_1.PiezoEst
                'Si la red être trenada el oArco de vertice anterior seria el de pk menor
                If Not oAv_1.oArco Is Nothing And Not oAv_2.oArco Is Nothing Then
                    ' When both neighbours carry arcs, the previous arc is kept if its second node
                    ' lies at or beyond the new PK, otherwise the next vertex's arc is used; in
                    ' any other case oArco stays as the caller set it.
                    If oAv_1.oArco.lNodesArc.Item(1).pK >= oAv.pkIn Then
                        oAv.oArco = oAv_1.oArco
                    Else
                        oAv.oArco = oAv_2.oArco
                    End If
                End If
                oAv.Tipo = Tipo
                lPervilAV.Insert(z + 1, oAv)
                'SI ENTRA EN UN ACUERDO ANTES DEL INSERT
                If lPervilAV.Item(z).IDAcuerdo = lPervilAV.Item(z + 2).IDAcuerdo And lPervilAV.Item(z).IDAcuerdo <> -1 Then
                    oAv.isDensificado = True
                    oAv.IDAcuerdo = lPervilAV.Item(z).IDAcuerdo
                End If
                'actualiza la hoja
                lPervilAV.FindAll(Function(w) (w.pkIn > oAv.pkIn)).ForEach(Sub(x) x.Hoja = x.Hoja + 1)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Actualiza la propiedad "Hoja" dela lista de Perfiles y aumenta el numero de cabeceras con el numero de hojas
    ''' </summary>
    ''' <param name="LLimiteHoja">: primer limiete de hoja</param>
    ''' <remarks></remarks>
    Private Sub DividePoligonalPorHojas(ByVal lpoligonalAv As List(Of cArcosVertices), _
                                        ByVal LLimiteHoja As Integer, _
                                        ByVal iRamalID As Integer)
        ' Max throws on an empty list, so at least one vertex is required.
        Dim dMaxPkRamal = lpoligonalAv.Max(Function(w) w.pkIn)
        ' Limits fall at LongitudHojaPK, twice that, and so on up to the largest PK: with 500 and
        ' a maximum of 1300, boundaries go in at 500 and 1000, and vertices past 1000 end with
        ' Hoja raised by two.
        LLimiteHoja = LongitudHojaPK
        While LLimiteHoja <= dMaxPkRamal
            ' Plan position comes from the polyline lookup, while Z is interpolated separately at
            ' the same PK.
            Dim oANPointTuberia As cArcosVertices = GetMapPointFromPerfilPK(lpoligonalAv, LLimiteHoja)
            Dim dZLimitePk As Double = InterpolaZporPK(lpoligonalAv, LLimiteHoja)

            Dim oAv As New cArcosVertices
            oAv.pkIn = LLimiteHoja
            oAv.X = oANPointTuberia.X
            oAv.Y = oANPointTuberia.Y
            oAv.Z = dZLimitePk
            oAv.IDArc = oANPointTuberia.IDArc
            oAv.iRamal = iRamalID
            InsertArcoVerticePorPK(lpoligonalAv, oAv, 0, cArcosVertices.TipoVertice.Insert_Limite_Hoja)
            LLimiteHoja = LLimiteHoja + LongitudHojaPK
        End While
    End Sub

    'Esta funcion obtiene los PKs que necesitas para realizar diferentes hojas, basandome en el RangeZpermitido de cada tramo.
    'Mediante esta funcion podremos hacer diferentes hojas midiendo los tramos en Z para abarcarlos dependido del rango que necesite abarcar.
    Private Function GetPksSubHojasEjeZ(ByVal pkIHoja As Double, ByVal pkFinHoja As Double, _
                                        ByVal RangeZpermitido As Integer) As List(Of Integer)
        ' Terrain vertices from lMDTVertices between the two PKs, inclusive, are scanned in list
        ' order.
        Dim lVert As List(Of cArcosVertices) = lMDTVertices.FindAll(Function(w) _
                                                                    w.pkIn >= pkIHoja _
                                                                    And w.pkIn <= pkFinHoja)
        Dim lVertTup As List(Of cArcosVertices) = lTuberiaAV.FindAll(Function(w) _
                                                                       w.pkIn >= pkIHoja _
                                                                        And w.pkIn <= pkFinHoja)
        Dim lPks As New List(Of Integer)
        Dim dMaxZ, dMinZ, dRangoZ As Double
        Dim lListZPunto As New List(Of Double)
        For Each oAV In lVert
            lListZPunto.Add(oAV.Z)
            dMaxZ = lListZPunto.Max()
            ' The range runs from the highest terrain Z down to the lowest terrain Z less
            ' ProfTubMax, and reaching RangeZpermitido - 10 records a cut and restarts
            ' accumulation. Z 100 then 130, ProfTubMax 5 and RangeZpermitido 40 give a range of 35
            ' against a threshold of 30, so the cut is at the second vertex.
            dMinZ = lListZPunto.Min() - Me.ProfTubMax
            dRangoZ = dMaxZ - dMinZ
            If dRangoZ >= RangeZpermitido - 10 Then
                ' The cut PK is floored to a multiple of ten, so 347.8 gives 340.
                Dim iPk As Integer = CInt(Int((oAV.pkIn / 10)) * 10)
                lPks.Add(iPk)
                lListZPunto.Clear()
            End If
        Next
        Return lPks
    End Function

    ''' <summary>
    ''' Crea un punto arcosvertice en el PK indicado, si no existe.
    ''' </summary>
    ''' <param name="lAV">lista de arcos vertices</param>
    ''' <param name="aPk">punto en el eje X para localizar en el mapa</param>
    ''' <remarks></remarks>
    Public Sub CreateVerticeInPK(ByVal lAV As List(Of cArcosVertices), ByVal aPk As Double, ByVal Tipo As cArcosVertices.TipoVertice)
        'crear el punto en el eje X con Y = Z elevacion de la cota
        Dim aAV_SubPipe As cArcosVertices = GetMapPointFromPerfilPK(lAV, aPk)
        ' The vertex built by GetMapPointFromPerfilPK for aPk is inserted with the given Tipo, so
        ' later vertices also move up one sheet.
        InsertArcoVerticePorPK(lAV, aAV_SubPipe, 0, Tipo)
    End Sub

End Class
