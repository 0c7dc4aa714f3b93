Option Compare Text
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Public Class cPerfilesT

    Sub New()
        lLineaTerrenoPts = New List(Of ESRI.ArcGIS.Geometry.IPoint)
        Me.NDensidad = 4
    End Sub


    Public Property HZanja As Double
    Public Property IDRamal As Integer
    ''' <summary>
    ''' Absolute elevation of the trench bottom; local section Y = 0 sits here.
    ''' </summary>
    Public Property ZBaseZanja As Double

    Public Property PK As Double

    Public Property oSecTipo As cTab_SeccionesTipo
    Public Property oAVPerfilLong As cArcosVertices
    Public Property oAVPlanta As cArcosVertices

    ''' <summary>
    ''' X is the signed offset from the pipe axis in metres; Y is the absolute terrain height
    ''' read from the MDT.
    ''' </summary>
    Public Property lLineaTerrenoPts As List(Of ESRI.ArcGIS.Geometry.IPoint)
    Public Property ZMDTCentro As Double


    Public Property NDensidad As Integer  'numero de puntos que recogen el terreno Real a la izda y dcha del punto central que nos sirve como referencia para situar los PT
    Public Property Red As String

    'La sección será siempre igual y calculada con el diámetro más grande. Guardamos una variable por comodidad para almacenar la geometría polygón
    Public Property SeccionTranversalAmplia As ESRI.ArcGIS.Geometry.IGeometry
    'Id del tab_secciontipo
    Public Property ID_Seccion As Integer
    'PRoperties que se persisten en la geodatabase
    Public Property SExcavacion As Double
    Public Property SRelleno As Double
    Public Property VolExcavacion As Double
    Public Property VolRelleno As Double
    Public Property ZMin As Double
    Public Property ZMax As Double
    Public Property dPK As Double
    Public Property Ramal As String
    Public Property Orden As Integer
    Public Property Titulo As String
    Public Property AchorPoint As IPoint
    Public Property AnchorPerfilX As Integer
    Public Property AnchorPerfilY As Double
    Public Property AnchorPlantaX As Double
    Public Property AnchorPlantaY As Double
    'El MDT tanbien estará persistido en la geodatabase
    Public Property oMDT As ESRI.ArcGIS.DataSourcesRaster.IRaster2
    ''' <summary>
    ''' Shown in lists as "(IDRamal)  PK", e.g. "(3)  120.5".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "(" & Me.IDRamal & ")  " & Me.PK

    End Function
    ''' <summary>
    ''' Hpoints are centimetres with Y growing downward. This divides by 100, multiplies by
    ''' FEscala and flips Y; with FEscala = 1, PointF(150, -230) becomes (1.5, 2.3).
    ''' </summary>
    Public Function GetGeometryFromHPoints(ByVal aPointFArr As PointF(), ByVal FEscala As Double) As ESRI.ArcGIS.Geometry.IPolygon
        'Los puntos que vienen en centímetros. Los tenemos que pasar a metros y además cambiar el signo de la Y
        'Smarthpoints tiene la Y creciendo hacia abajo
        Dim Vertices As New List(Of IPoint)
        For iPt As Integer = 0 To aPointFArr.Count - 1
            Dim aPt As New ESRI.ArcGIS.Geometry.Point
            aPt.X = aPointFArr(iPt).X / 100 * FEscala
            aPt.Y = -aPointFArr(iPt).Y / 100 * FEscala
            Vertices.Add(aPt)
        Next
        Dim pGeometry As ESRI.ArcGIS.Geometry.IPolygon = CreatePolygonByPoints(Vertices, False)
        Return pGeometry
    End Function

    ''' <summary>
    ''' Each row holds one layer of one cross-section. Rows with the same PK are merged into one
    ''' cPerfilesT, and rows with the same IndexCamada into one cCamada of its oSecTipo. After
    ''' any error the result is Nothing, not an empty list.
    ''' </summary>
    Public Function GetListOfPerfilesT(ByVal aRed As String, ByVal IDRamal As Integer) As List(Of cPerfilesT)
        Dim oPerfT As cPerfilesT
        Dim oListPerfilesT As New List(Of cPerfilesT)
        Dim pFC As IFeatureCursor = Nothing
        Try
            Dim pQf As IQueryFilter = New QueryFilterClass
            ' Doubling apostrophes keeps a network name that contains quotes inside the SQL
            ' string literal.
            pQf.WhereClause = " RED = '" & Replace(aRed, "'", "''") & "' and IDRamal = " & IDRamal.ToString
            pFC = g_oGlobalsArcGis.oPerfilTrans.Search(pQf, False)
            Dim pF As IFeature = pFC.NextFeature
            oListPerfilesT.Clear()
            While Not pF Is Nothing
                'Ya tenemos el perfilPerfilT
                'asignamos las propiedades
                If pF.Value(pF.Fields.FindField("PK")).GetType.ToString <> "System.DBNull" Then Me.dPK = CDbl(pF.Value(pF.Fields.FindField("PK")))
                ' Me.dPK is used as scratch for the row's PK, so this instance's dPK ends up
                ' as the last row's PK. A row with a null PK reuses the previous row's value
                ' and merges into that section.
                oPerfT = oListPerfilesT.Find(Function(w) w.PK = Me.dPK)
                If oPerfT Is Nothing Then
                    oPerfT = New cPerfilesT
                    oPerfT.PK = Me.dPK
                    oListPerfilesT.Add(oPerfT)
                End If

                If pF.Value(pF.Fields.FindField("Red")).GetType.ToString <> "System.DBNull" Then oPerfT.Red = CStr(pF.Value(pF.Fields.FindField("Red")))
                If pF.Value(pF.Fields.FindField("IDRamal")).GetType.ToString <> "System.DBNull" Then oPerfT.IDRamal = CInt(pF.Value(pF.Fields.FindField("IDRamal")))
                If pF.Value(pF.Fields.FindField("Ramal")).GetType.ToString <> "System.DBNull" Then oPerfT.Ramal = CStr(pF.Value(pF.Fields.FindField("Ramal")))
                If pF.Value(pF.Fields.FindField("ID_Seccion")).GetType.ToString <> "System.DBNull" Then oPerfT.ID_Seccion = CInt(pF.Value(pF.Fields.FindField("ID_Seccion")))
                If pF.Value(pF.Fields.FindField("dPK")).GetType.ToString <> "System.DBNull" Then oPerfT.dPK = CDbl(pF.Value(pF.Fields.FindField("dPK")))
                If pF.Value(pF.Fields.FindField("AnchorPerfilX")).GetType.ToString <> "System.DBNull" Then oPerfT.AnchorPerfilX = CInt(pF.Value(pF.Fields.FindField("AnchorPerfilX")))
                If pF.Value(pF.Fields.FindField("AnchorPerfilY")).GetType.ToString <> "System.DBNull" Then oPerfT.AnchorPerfilY = CDbl(pF.Value(pF.Fields.FindField("AnchorPerfilY")))
                If pF.Value(pF.Fields.FindField("AnchorPlantaX")).GetType.ToString <> "System.DBNull" Then oPerfT.AnchorPlantaX = CDbl(pF.Value(pF.Fields.FindField("AnchorPlantaX")))
                If pF.Value(pF.Fields.FindField("AnchorPlantaY")).GetType.ToString <> "System.DBNull" Then oPerfT.AnchorPlantaY = CDbl(pF.Value(pF.Fields.FindField("AnchorPlantaY")))


                'Hay que agregar las propiedades a la sección Tipo
                Dim oSeccionTipo As cTab_SeccionesTipo
                If oPerfT.oSecTipo Is Nothing Then
                    oSeccionTipo = New cTab_SeccionesTipo
                    oPerfT.oSecTipo = oSeccionTipo
                    ' The section type takes the ID_Seccion of the first row read for that PK;
                    ' later rows for the same PK do not change it.
                    oPerfT.oSecTipo.ID = oPerfT.ID_Seccion
                Else
                    oSeccionTipo = oPerfT.oSecTipo
                End If

                ' VB keeps the value of a loop-local variable declared without an initializer
                ' from one iteration to the next, so a row with a null IndexCamada falls into
                ' the previous row's layer (layer 0 on the first row).
                Dim indexCamada As Integer
                If pF.Value(pF.Fields.FindField("IndexCamada")).GetType.ToString <> "System.DBNull" Then indexCamada = CInt(pF.Value(pF.Fields.FindField("IndexCamada")))

                Dim OCamada As cCamada = oSeccionTipo.lCamadas.Find(Function(w) w.index = indexCamada)

                If OCamada Is Nothing Then
                    OCamada = New cCamada
                    OCamada.index = indexCamada
                    oSeccionTipo.lCamadas.Add(OCamada)
                End If

                If pF.Value(pF.Fields.FindField("SExcavacion")).GetType.ToString <> "System.DBNull" Then OCamada.SExcavacion = CDbl(pF.Value(pF.Fields.FindField("SExcavacion")))
                If pF.Value(pF.Fields.FindField("SRelleno")).GetType.ToString <> "System.DBNull" Then OCamada.SRelleno = CDbl(pF.Value(pF.Fields.FindField("SRelleno")))
                If pF.Value(pF.Fields.FindField("ZMin")).GetType.ToString <> "System.DBNull" Then OCamada.ZMin = CDbl(pF.Value(pF.Fields.FindField("ZMin")))
                If pF.Value(pF.Fields.FindField("ZMax")).GetType.ToString <> "System.DBNull" Then OCamada.Zmax = CDbl(pF.Value(pF.Fields.FindField("ZMax")))
                If pF.Value(pF.Fields.FindField("VolExcavacion")).GetType.ToString <> "System.DBNull" Then OCamada.VolExcavacion = CDbl(pF.Value(pF.Fields.FindField("VolExcavacion")))
                If pF.Value(pF.Fields.FindField("VolRelleno")).GetType.ToString <> "System.DBNull" Then OCamada.VolRelleno = CDbl(pF.Value(pF.Fields.FindField("VolRelleno")))
                If pF.Value(pF.Fields.FindField("IDMaterial")).GetType.ToString <> "System.DBNull" Then OCamada.IDMaterial = CStr(pF.Value(pF.Fields.FindField("IDMaterial")))

                pF = pFC.NextFeature
            End While
            ' Releasing the cursor frees its COM reference at once instead of waiting for
            ' garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(pFC) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFC)
        Catch ex As Exception
            If pFC IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFC) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFC)
            oPerfT = Nothing
            oListPerfilesT = Nothing
            MessageBox.Show("Could not recover the PerfilesPT list: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return oListPerfilesT
    End Function

#Region "Geometrías"
    Public Sub SetGeometryFromHPoints(ByVal aCamada As cCamada, ByVal FEscala As Double)

        'Los puntos que vienen en centímetros. Los tenemos que pasar a metros y además cambiar el signo de la Y
        'Smarthpoints tiene la Y creciendo hacia abajo
        Dim aPointFArr As PointF() = aCamada.Hpoints
        Dim pGeometry As ESRI.ArcGIS.Geometry.IPolygon = GetGeometryFromHPoints(aPointFArr, FEscala)


        'En ocasiones no se forma un Polígono. En esos casos que no haya geometría
        Dim pArea As IArea = pGeometry
        ' CreatePolygonByPoints makes the orientation positive, so the area is never negative.
        ' Zero means the points enclose nothing; the layer is then left without geometry, and
        ' later loops skip it.
        If pArea.Area = 0 Then
            aCamada.pGeometry = Nothing
        Else
            aCamada.pGeometry = pGeometry
        End If

    End Sub
    ''' <summary>
    ''' Needs GetLineaTerrenoReal (at least 9 samples) and CalculaCamadaTVReal to have run
    ''' first. Local units are metres with Y = 0 at the trench base. Areas are computed in local
    ''' coordinates, then each geometry is moved by OffsetPlotX/Y for drawing. An error is shown
    ''' in a message box and leaves the layers partly updated.
    ''' </summary>
    Friend Sub CreaGeometriasCamadas(ByVal OffsetPlotX As Double, ByVal OffsetPlotY As Double, ByVal FEscala As Double)

        Try
            ' Pipe outer diameter in metres: DExt_mm = 400 gives 0.4.
            Dim lSobreAnchoBaseX2 As Double = Me.oSecTipo.DExt_mm / 1000  'Tuberia inical con su diámetro
            ' The pipe circle rests on the bedding. BaseCama = 0.1 and D = 0.4 put its centre
            ' at 0.3 and its span from 0.1 to 0.5 above the trench base.
            Dim ocircle As IPoint = New ESRI.ArcGIS.Geometry.Point() With {.X = 0, .Y = Me.oSecTipo.BaseCama + lSobreAnchoBaseX2 / 2}
            Dim oTopO3 As ITopologicalOperator = CType(ocircle, ITopologicalOperator)
            Dim aGeometria As IGeometry = oTopO3.Buffer(lSobreAnchoBaseX2 / 2)
            Dim pArea As IArea = CType(aGeometria, IArea)
            Dim oCircleAsEl As ESRI.ArcGIS.Carto.IElement = Nothing

            ' Highest absolute terrain height over all samples, including the extra one beyond
            ' the right edge; the layer chosen below is extended up to it.
            Dim maxY As Double = (Me.lLineaTerrenoPts.Max(Function(w) w.Y))

            'Creamos la sección de tierra Excavada
            Dim geomSeccionTierraExcavada As IGeometry = Me.CalculaSeccionTerreno(FEscala)
            For Each aCamada As cCamada In Me.oSecTipo.lCamadas.FindAll(Function(w) w.index <> 0)
                SetGeometryFromHPoints(aCamada, FEscala)

            Next
            'Seguro que la Camada TV existe
            Dim oCamadaTV As cCamada = Me.oSecTipo.lCamadas.Find(Function(W) W.Nom = "TV")
            ' Without a TV layer oCamadaTV is Nothing and this line throws; the catch reports
            ' it and the pipe layer is never added.
            pArea = CType(oCamadaTV.pGeometry, IArea)
            If oCamadaTV.pGeometry Is Nothing Then
                'Esta situación no debería ocurir
            Else
                'Creamos la geometría de la zanja. la primera capa en el array de capas este será el polígono exterior que se supone que siempre tendremos
                'Creamos el polígono para el resto de capas que van bajo la tierra vegetal amliándolo hasta el máximo ancho de la sección 'Nube de puntos
                Dim XMin = -Me.oSecTipo.LTotalMax / 2
                Dim Xmax = Me.oSecTipo.LTotalMax / 2
                Dim Env As IEnvelope = oCamadaTV.pGeometry.Envelope
                Dim YMin = 0
                Dim YMax = Env.YMax
                Dim aPointMI As IPoint = New ESRI.ArcGIS.Geometry.Point : aPointMI.PutCoords(XMin, YMax)
                Dim aPointMD As IPoint = New ESRI.ArcGIS.Geometry.Point : aPointMD.PutCoords(Xmax, YMax)
                Dim aPointID As IPoint = New ESRI.ArcGIS.Geometry.Point : aPointID.PutCoords(Xmax, YMin)
                Dim aPointII As IPoint = New ESRI.ArcGIS.Geometry.Point : aPointII.PutCoords(XMin, YMin)
                Dim lVert As New List(Of IPoint)
                lVert.AddRange(New IPoint() {aPointMI, aPointMD, aPointID, aPointII})
                Dim ColCamadas As IPolygon = CreatePolygonByPoints(lVert, False)
                pArea = CType(ColCamadas, IArea)
                Dim indexCamadaMax As Integer = -1
                Dim lCamadas As List(Of cCamada) = Me.oSecTipo.lCamadas.FindAll(Function(w) w.Nom <> "TV" And w.index <> 0)
                ' Walks from the end of the list and extends only the first layer with
                ' geometry it meets, up to maxY, then rebuilds that layer's polygon from the
                ' new Hpoints; the layer keeps its own Hpoints, which DibujaSeccionTipo draws.
                For iCamadaCPT As Integer = lCamadas.Count - 1 To 0 Step -1
                    Dim aCamadaCTP As cCamada = lCamadas(iCamadaCPT)
                    If Not aCamadaCTP.pGeometry Is Nothing Then
                        'La máxima Cota de la base de las camadas
                        Dim aHpoints As PointF() = aCamadaCTP.Hpoints
                        ProlongaCamadasHastaCota(maxY, aCamadaCTP)
                        SetGeometryFromHPoints(aCamadaCTP, FEscala)
                        aCamadaCTP.Hpoints = aHpoints
                        indexCamadaMax = Me.oSecTipo.lCamadas.IndexOf(aCamadaCTP)
                        Exit For
                    End If
                Next

                ' Sentinels, so the first clipped layer sets the extent; the loop then keeps
                ' the union of the X extents of all clipped layers with positive area.
                XMin = 99999999999L : Xmax = -99999999999L

                'Cortamos con la sección geomSeccionTierraExcavada
                For iCamada As Integer = lCamadas.Count - 1 To 0 Step -1
                    Dim aCamada As cCamada = lCamadas(iCamada)
                    If Not aCamada.pGeometry Is Nothing Then
                        Dim oTO As ITopologicalOperator = aCamada.pGeometry
                        ' Clipping removes the part of each layer above the underside of the
                        ' topsoil and below the floor of the section.
                        Dim ResultInt As IGeometry = oTO.Intersect(geomSeccionTierraExcavada, esriGeometryDimension.esriGeometry2Dimension)
                        aCamada.pGeometry = ResultInt
                        'Calculamos las los nuevos mínimos y máximos
                        Dim pArea2 As IArea = ResultInt
                        If pArea2.Area > 0 Then
                            Dim Env1 As IEnvelope = ResultInt.Envelope
                            If Env1.XMin < XMin Then XMin = Env1.XMin
                            If Env1.XMax > Xmax Then Xmax = Env1.XMax
                        End If
                    End If
                Next
                ' With no layer geometry the width falls back to SobreAnchoBase plus the pipe
                ' diameter, centred: 0.6 + 0.4 gives -0.5 to 0.5.
                If indexCamadaMax = -1 Then
                    XMin = -(Me.oSecTipo.SobreAnchoBase + Me.oSecTipo.DExt_mm / 1000) / 2
                    Xmax = XMin * -1
                End If
                ' Topsoil is stripped wider than the trench: SobreAnchoTV = 0.25 turns
                ' -0.5/0.5 into -0.75/0.75.
                XMin -= Me.oSecTipo.SobreAnchoTV
                Xmax += Me.oSecTipo.SobreAnchoTV
                'Creamos la tierra vegetal hasta Xmin, Xmax
                If Not oCamadaTV.pGeometry Is Nothing Then
                    Env = oCamadaTV.pGeometry.Envelope
                    YMin = Env.YMin : YMax = Env.YMax
                    aPointMI = New ESRI.ArcGIS.Geometry.Point : aPointMI.PutCoords(XMin, YMax)
                    aPointMD = New ESRI.ArcGIS.Geometry.Point : aPointMD.PutCoords(Xmax, YMax)
                    aPointID = New ESRI.ArcGIS.Geometry.Point : aPointID.PutCoords(Xmax, YMin)
                    aPointII = New ESRI.ArcGIS.Geometry.Point : aPointII.PutCoords(XMin, YMin)
                    lVert.Clear()
                    lVert.AddRange(New IPoint() {aPointMI, aPointMD, aPointID, aPointII})
                    ColCamadas = CreatePolygonByPoints(lVert, False)
                    Dim oTO As ITopologicalOperator = ColCamadas
                    ' The rectangle spans the full height of the TV layer, so this only trims
                    ' the topsoil sideways.
                    Dim ResultInt As IGeometry = oTO.Intersect(oCamadaTV.pGeometry, esriGeometryDimension.esriGeometry2Dimension)
                    oCamadaTV.pGeometry = ResultInt
                    Env = ResultInt.Envelope
                    '11/02/2016 Los vértices están en coordenadas absolutas
                    oCamadaTV.ZMin = Env.YMin + Me.ZBaseZanja
                    oCamadaTV.Zmax = Env.YMax + Me.ZBaseZanja

                    'Calculamos el volumen de la tierra vegetal
                    oCamadaTV.H = Me.oSecTipo.HTVegetal
                End If


                For Each aCamada As cCamada In Me.oSecTipo.lCamadas.FindAll(Function(w) w.index <> 0)
                    'Actualizamos el areá de la sección que queda excavada
                    If Not aCamada.pGeometry Is Nothing Then
                        pArea = aCamada.pGeometry
                        aCamada.SExcavacion = pArea.Area

                        'Actualizamos el Área de la sección rellena
                        'Vamos a cortar lo excavado con la geometría de la zanja donde irá la tubería rellena
                        Dim geomCamadaRellena As IGeometry = EliminaInterseccion(aCamada.pGeometry, aGeometria, False)
                        pArea = CType(geomCamadaRellena, IArea)
                        aCamada.SRelleno = pArea.Area

                        'Movemos a la posición que corresponde en la Planta
                        Dim oTrasnSecTrans As ITransform2D = geomCamadaRellena
                        ' The areas are taken before the move. The pipe subtraction above
                        ' needs aGeometria and the layer still in local coordinates, and after
                        ' this line pGeometry holds the moved fill shape, not the excavated
                        ' shape.
                        oTrasnSecTrans.Move(OffsetPlotX, OffsetPlotY)
                        aCamada.pGeometry = geomCamadaRellena
                    End If
                Next
            End If

            'Creamos la geometria de la tuberia
100:
            'En algunos casos la tubería ya ha sido calculqada
            Dim oCamadaTUB As New cCamada
            oCamadaTUB.index = TipoCama.TUB
            oCamadaTUB.Nom = "Pipe"
            oCamadaTUB.IDMaterial = CStr(-1)
            pArea = aGeometria
            ' Circle area π·D²/4: D = 0.4 gives about 0.126 m².
            oCamadaTUB.SExcavacion = pArea.Area
            oCamadaTUB.SRelleno = 0
            oCamadaTUB.pGeometry = aGeometria
            oCamadaTUB.H = lSobreAnchoBaseX2
            ' Absolute levels: the bottom is at ZBaseZanja + BaseCama and the top one diameter
            ' higher, 100.1 and 100.5 for the example above.
            oCamadaTUB.ZMin = ZBaseZanja + Me.oSecTipo.BaseCama
            oCamadaTUB.Zmax = oCamadaTUB.ZMin + lSobreAnchoBaseX2

            Dim oTrasnTuberia As ITransform2D = aGeometria
            ' The circle is moved only after the layer loop, because that loop subtracts it in
            ' local coordinates.
            oTrasnTuberia.Move(OffsetPlotX, OffsetPlotY)

            ' A new pipe layer is appended on every call, and nothing here looks for an
            ' existing one. This also runs when the TV branch was skipped.
            Me.oSecTipo.lCamadas.Add(oCamadaTUB)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Sub
    Friend Sub CreaGeometriasCamadas_LL(ByVal OffsetPlotX As Double, ByVal OffsetPlotY As Double)


    End Sub

    ''' <summary>
    ''' Returns geometry1 minus TVgeometry2. With bEliminaParteSuperior it keeps only the
    ''' exterior ring whose centroid lies lowest, and returns Nothing when the difference is a
    ''' single ring whose centroid is above TVgeometry2's. Any error is shown and Nothing is
    ''' returned.
    ''' </summary>
    Private Function EliminaInterseccion(geometry1 As IGeometry, TVgeometry2 As IGeometry, ByVal bEliminaParteSuperior As Boolean) As IGeometry
        Try
            'Comprobamos primero si geometry1 está totalmente contenida en TVGeometry2
            Dim lPoly As New List(Of IGeometry)

            Dim pArea As IArea
            Dim pTopoOp As ITopologicalOperator3 = geometry1
            pArea = geometry1
            Dim Result As IGeometry = pTopoOp.Difference(TVgeometry2)
            pArea = Result
            If bEliminaParteSuperior Then
                'Una vez que ya tenemos restado al cortar con la cota del terreno, hay que devolver lo que es la geometria main del Result
                Dim Poly4 As IPolygon4 = Result
                ' set the pointer to the first ring
                Dim pGeomBag As IGeometryBag = Poly4.ExteriorRingBag
                Dim pRingEnum As IEnumGeometry = pGeomBag
                Dim aRingGeom As IRing = pRingEnum.Next()
                Dim iMin As Integer = 0
                Dim iRing As Integer = 0
                Dim yMin As Double = 999999999

                lPoly.Clear()
                While Not aRingGeom Is Nothing
                    Dim aCollection2 As IPointCollection = aRingGeom
                    Dim pArea1 As IArea = aCollection2
                    Dim aPolyAux As IGeometry = CType(aRingGeom, IGeometry)
                    lPoly.Add(aPolyAux)
                    If pArea1.Centroid.Y < yMin Then
                        yMin = pArea1.Centroid.Y : iMin = iRing
                    End If
                    iRing += 1
                    aRingGeom = pRingEnum.Next()
                End While

                If iRing = 1 Then

                    Dim pArea1 As IArea = lPoly(0)
                    Dim pArea2 As IArea = TVgeometry2
                    If pArea1.Centroid.Y > pArea2.Centroid.Y Then
                        Return Nothing
                    End If
                End If

                Dim aSelectedPolygonStar As IPointCollection = lPoly(iMin)
                Dim Vertices As New List(Of IPoint)
                For iPt As Integer = 0 To aSelectedPolygonStar.PointCount - 1
                    Dim aPt As New ESRI.ArcGIS.Geometry.Point
                    aPt.X = aSelectedPolygonStar.Point(iPt).X
                    aPt.Y = aSelectedPolygonStar.Point(iPt).Y
                    Vertices.Add(aPt)
                Next
                Dim aSelectedPolygon As IPolygon = CreatePolygonByPoints(Vertices, False)
                aSelectedPolygon.Close()
                Return aSelectedPolygon
            Else
                Return Result
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Function

    Function CreatePolygonByPoints(ByVal pList As List(Of IPoint), ByVal chapuzaInvierteVertices As Boolean) As ESRI.ArcGIS.Geometry.PolygonClass

        Dim pGeometryBridge As ESRI.ArcGIS.Geometry.IGeometryBridge2 = New ESRI.ArcGIS.Geometry.GeometryEnvironmentClass
        Dim pPointCollection As ESRI.ArcGIS.Geometry.IPointCollection4 = New ESRI.ArcGIS.Geometry.PolygonClass
        Dim vertices As Long = pList.Count
        Dim WKSPointArr(vertices - 1) As ESRI.ArcGIS.esriSystem.WKSPoint
        Dim ivert1 As Integer
        Dim ivert2 As Integer
        Dim iStep As Integer
        If Not chapuzaInvierteVertices Then
            ivert1 = 0
            ivert2 = pList.Count - 1
            iStep = 1
        Else
            ivert1 = pList.Count - 1
            ivert2 = 0
            iStep = -1
        End If
        For i As Integer = ivert1 To ivert2 Step iStep
            Dim pnt2 As ESRI.ArcGIS.esriSystem.WKSPoint
            pnt2 = New ESRI.ArcGIS.esriSystem.WKSPoint
            pnt2.X = pList(i).X
            pnt2.Y = pList(i).Y
            WKSPointArr(i) = pnt2
        Next
        pGeometryBridge.SetWKSPoints(pPointCollection, WKSPointArr)
        Dim pPolygon As IPolygon2 = CType(pPointCollection, IPolygon2)
        ' Closing adds the final segment, so input lists need not repeat the first point.
        pPolygon.Close()
        Dim pPointColl As IArea = CType(pPointCollection, IArea)
        ' A negative area means the ring runs the wrong way round. Reversing it gives every
        ' returned polygon a nonnegative area whatever the vertex order.
        If pPointColl.Area < 0 Then
            pPolygon.ReverseOrientation()
        End If
        Return pPointCollection
    End Function

    Private Function BuildPolygon(pList As List(Of IPoint)) As IPolygon
        Try
            Dim pGeometryBridge As IGeometryBridge2 = New ESRI.ArcGIS.Geometry.GeometryEnvironmentClass
            Dim pPointCollection As IPointCollection4 = New Multipoint

            Dim vertices As Integer = pList.Count
            Dim WKSPointArr(vertices - 1) As ESRI.ArcGIS.esriSystem.WKSPoint
            For i As Integer = 0 To pList.Count - 1
                Dim pnt2 As New ESRI.ArcGIS.esriSystem.WKSPoint
                pnt2.X = pList.Item(i).X
                pnt2.Y = pList.Item(i).Y
                WKSPointArr(i) = pnt2
            Next

            pGeometryBridge.SetWKSPoints(pPointCollection, WKSPointArr)

            ' Now that we fit in our point array we can create our geometry
            Dim pGeom As IGeometry
            Dim topo As ITopologicalOperator
            pGeom = pPointCollection
            topo = pGeom
            Dim buff As IPolygon = topo.Buffer(0)
            Return buff
        Catch ex As Exception
            MessageBox.Show("PolygonFromPoint: " & ex.Message)
            Return Nothing
        End Try
    End Function

#End Region
#Region "TierraLLuzas"
    Friend Sub GetLineaTerrenoReal(Optional ByVal bAddToMap As Boolean = False)

        'Calculamos los puntos a intervalos a ambos lados del punto para sacar su Z real
        'al principio estamos en el punto central
        'Tenemos que pasarnos el dato del orientación del arco porque según la orientación del mismo habrá que restar o sumar el valor
        Dim rumboGeneral As Double = Me.oAVPlanta.Rumbo1Rad
        ' Adding π/2 to the plan heading gives the direction across the pipe. Positive offsets
        ' lie on one side of the axis and negative ones on the other.
        Dim rumboPerpendic As Object = rumboGeneral + Math.PI / 2

        Dim dX As Double
        ' Step example: LTotalMax = 2 m and NDensidad = 4 give 0.5 m, so offsets run from -2 m
        ' to +2.5 m.
        Dim Deltax As Double = Me.oSecTipo.LTotalMax / NDensidad

        ' Runs from -NDensidad to NDensidad + 1, which gives 2·NDensidad + 2 samples;
        ' NDensidad = 4 gives 10 points at factors -4..5. The topsoil and terrain polygons
        ' read fixed indices 0 to 8, so NDensidad below 4 leaves too few points, and any other
        ' value changes which samples those indices cover. The sample at factor NDensidad + 1
        ' only feeds the maximum height taken in CreaGeometriasCamadas.
        For dXfactor As Integer = -NDensidad To NDensidad + 1 Step 1
            dX = Deltax * dXfactor
            Dim XP As Object = oAVPerfilLong.X + dX * Math.Cos(rumboPerpendic)
            Dim YP As Object = oAVPerfilLong.Y + dX * Math.Sin(rumboPerpendic)

            Dim aPt As New ESRI.ArcGIS.Geometry.Point
            aPt.PutCoords(XP, YP)
            Dim Z As Double = GetPixelValue(Me.oMDT, aPt, g_oGlobalsArcGis.oSRVector)
            Dim aPtSalida As New ESRI.ArcGIS.Geometry.Point
            aPtSalida.PutCoords(dX, Z)
            ' Points are appended and the list is not cleared here, so a second call leaves
            ' the first sampling at indices 0 to 8. Each point stores the signed offset from
            ' the axis as X and the absolute terrain height as Y.
            Me.lLineaTerrenoPts.Add(aPtSalida)
            ' dX is exactly 0 only at factor 0, so ZMDTCentro is always the height on the
            ' axis.
            If dX = 0 Then Me.ZMDTCentro = Z

        Next


    End Sub
    'Los ptos. se guardan en el sistema particular del plot
    Public Sub CalculaCamadaTVReal()

        'Cogemos la Tierra vegetal como la Z con el MDT + una cota hacia abajo como la Camada TV
        'Rec.DExt es el diámetro de referencia
        Dim Z As Object = Me.ZMDTCentro - Me.ZBaseZanja
        ' Polygon in Hpoints units. The top edge is the terrain at samples 0 to 8, and the
        ' bottom edge is the same line HTV lower, walked back so the ring closes. Terrain at
        ' 102.3 with ZBaseZanja = 100 gives -230 cm; with HTV = 0.3 the bottom edge is at
        ' -200.
        Dim HTV As Double = Me.oSecTipo.HTVegetal

        'Construimos los puntos en coordenadas locales del plot. El 0 es la base de la zanja
        Dim Fpoint As PointF() =
            New PointF() {
                New PointF(CSng(Me.lLineaTerrenoPts(0).X * 100), CSng(-(Me.lLineaTerrenoPts(0).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(1).X * 100), CSng(-(Me.lLineaTerrenoPts(1).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(2).X * 100), CSng(-(Me.lLineaTerrenoPts(2).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(3).X * 100), CSng(-(Me.lLineaTerrenoPts(3).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(4).X * 100), CSng(-(Me.lLineaTerrenoPts(4).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(5).X * 100), CSng(-(Me.lLineaTerrenoPts(5).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(6).X * 100), CSng(-(Me.lLineaTerrenoPts(6).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(7).X * 100), CSng(-(Me.lLineaTerrenoPts(7).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(8).X * 100), CSng(-(Me.lLineaTerrenoPts(8).Y - Me.ZBaseZanja) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(8).X * 100), CSng(-(Me.lLineaTerrenoPts(8).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(7).X * 100), CSng(-(Me.lLineaTerrenoPts(7).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(6).X * 100), CSng(-(Me.lLineaTerrenoPts(6).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(5).X * 100), CSng(-(Me.lLineaTerrenoPts(5).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(4).X * 100), CSng(-(Me.lLineaTerrenoPts(4).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(3).X * 100), CSng(-(Me.lLineaTerrenoPts(3).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(2).X * 100), CSng(-(Me.lLineaTerrenoPts(2).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(1).X * 100), CSng(-(Me.lLineaTerrenoPts(1).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(0).X * 100), CSng(-(Me.lLineaTerrenoPts(0).Y - Me.ZBaseZanja - HTV) * 100))
                }

        'Bu´scamos la capa TV del perfil
        Dim oCapaTV As cCamada = Me.oSecTipo.lCamadas.Find(Function(w) w.Nom = "TV")
        ' The TV layer is created once with its index, name, thickness and computaV. Later
        ' calls only replace its Hpoints and keep the other values from the first call.
        If oCapaTV Is Nothing Then
            Dim aValue As New cCamada
            'En la posición de la TV.- esta capa es fijo para todos los perfiles
            aValue.index = TipoCama.TV
            'No tiene material
            aValue.IDMaterial = CStr(0)
            'Tenemos que crear la capa
            'El material es TV
            aValue.Nom = "TV"
            aValue.Hpoints = Fpoint
            aValue.H = Me.oSecTipo.HTVegetal
            aValue.computaV = Me.oSecTipo.ComputaV0
            Me.oSecTipo.lCamadas.Add(aValue)

        Else
            oCapaTV.Hpoints = Fpoint
        End If


    End Sub
    Private Function CalculaSeccionTerreno(ByVal FEscala As Double) As IGeometry

        'Esta función StSecTerr utiliza en toda la rutina para el cálculo de la sección Tipo HZAnja = 5000 (lTotalH = 100 cm)
        'Hay que desescalar cuando se cargan los puntos a escala 1/1000 que es con la que estamos trabajado
        'El problema estará en que muchas de las anchuras de la sección nos llegarán en valores reales a HZAnja = 500 cm
        'Es decir tenemos que pasar a 
        '1 metro en x en valor real me vale 10 cm en mis unidades de máximo =100 cm.
        'Esto se trarduce en que las anchuras reales se transforman a unidades de HZanja x 10 / Hzanja real
        '500 cm reales corresponden ahora a 5 U sin pasar a escala 1/1000 y metros o 5000 cm sin pasar a escala 1/1000 y a cm
        '3000 cm reales pasan a 30 U
        '5000 cm reales pasan a 50 U
        'Las Y son cota de elevación hacia arriba => sign -

        'Hay que rellenar los ptos: array de profundiades o cota Z que hay que restar a ZBaseZanja


        'Calculamos los puntos a intervalos a ambos lados del punto para sacar su Z real
        'al principio estamos en el punto central
        'Tenemos que pasarnos el dato del orientación del arco porque según la orientación del mismo habrá que restar o sumar el valor
        'Calculamos la profundidad de la Tierra Vegetal
        'Rec.DExt es el diámetro de referencia
        Dim Z As Object = Me.ZMDTCentro - Me.ZBaseZanja
        ' The top edge is the underside of the topsoil (terrain minus HTV). The bottom edge is
        ' a flat 100 cm, which GetGeometryFromHPoints places at -FEscala m, below the trench
        ' base.
        Dim HTV As Double = Me.oSecTipo.HTVegetal

        'Construimos los puntos en coordenadas locales del plot. El 0 es la base de la zanja
        Dim Fpoint As PointF() =
            New PointF() {
                New PointF(CSng(Me.lLineaTerrenoPts(0).X * 100), CSng(-(Me.lLineaTerrenoPts(0).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(1).X * 100), CSng(-(Me.lLineaTerrenoPts(1).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(2).X * 100), CSng(-(Me.lLineaTerrenoPts(2).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(3).X * 100), CSng(-(Me.lLineaTerrenoPts(3).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(4).X * 100), CSng(-(Me.lLineaTerrenoPts(4).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(5).X * 100), CSng(-(Me.lLineaTerrenoPts(5).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(6).X * 100), CSng(-(Me.lLineaTerrenoPts(6).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(7).X * 100), CSng(-(Me.lLineaTerrenoPts(7).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(8).X * 100), CSng(-(Me.lLineaTerrenoPts(8).Y - Me.ZBaseZanja - HTV) * 100)),
                New PointF(CSng(Me.lLineaTerrenoPts(8).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(7).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(6).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(5).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(4).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(3).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(2).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(1).X * 100), 100),
                New PointF(CSng(Me.lLineaTerrenoPts(0).X * 100), 100)
                }

        'Los pasamos a metros, en coordenadas del plot (0 en la base de la excavación y creciendo Y hacia arriba)
        'Ojo las primeras distancias que midamos serán las distancias reales, por seguridad para no tener errores

        'La geometría de la cama esta en píxeles.
        Dim aValue As New cCamada
        ' This cCamada only carries the points through SetGeometryFromHPoints and is never
        ' added to lCamadas. When the points enclose no area the function returns Nothing and
        ' SeccionTranversalAmplia becomes Nothing.
        aValue.IDMaterial = CStr(0)
        aValue.Hpoints = Fpoint
        aValue.Nom = "TV"

        aValue.computaV = Me.oSecTipo.ComputaV0
        Me.SetGeometryFromHPoints(aValue, FEscala)


        Me.SeccionTranversalAmplia = aValue.pGeometry
        Return aValue.pGeometry
    End Function

#End Region

#Region "RUTINAS"
    Public Sub ProlongaCamadasHastaCota(ByVal Z As Double, ByVal aCamada As cCamada)

        'Z está en metros y queremos trabajar con píxels que son centímetros, por tanto multiplicamos por 100 cm/píxeles
        'Los nuevos valores están en coordenadas del plot. En la base de la zanja 0 las Z no podesmos opnerlas a la profundidad porque el array de Piezomerties lee el máximo hacia abajo
        'Prlongamos las cámaras hasta Zmin. El primer material si no es Tv ya está prlongado hasta abajo
        Dim ZM As Double = (Z - Me.ZBaseZanja) * 100
        ' ZM is the absolute height Z in centimetres above the trench base: Z = 102.8 with
        ' ZBaseZanja = 100 gives 280.
        Dim Hptos As PointF()
        Dim SExcavacion As Double = 0
        'Pasamos a pixeles y los terminamos con el punto de cota mínima
        Dim Lpfpc As New List(Of Double)
        Dim Qpfc As PointF() = aCamada.Hpoints
        For Each pf As PointF In Qpfc : Lpfpc.Add(CDbl(pf.Y)) : Next
        ' Hpoints Y grows downward, so the largest Y is the lowest point of the layer, and
        ' negating it gives an upward value.
        Dim Ymin As Double = -Lpfpc.Max
        Dim Ydif As Double = ZM
        'Calculamos los puntos de la aCama
        Hptos = Me.oSecTipo.GetHPointsMaterial(Ymin, Ydif, SExcavacion)
        aCamada.Hpoints = Hptos
    End Sub
#End Region

End Class
