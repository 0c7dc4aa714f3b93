Option Compare Text

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Snapping of the editing tools: SetSnapEnv chooses the project layers the mouse snaps to,
''' m_Snapper snaps a point to them and m_SnappingFeedback shows the snapped point.
''' </summary>
Module ModGIS_Snap2

    ''' <summary>Tolerance in map units when the map window's scale is not known.</summary>
    Public Const DEFAULT_SNAP_TOLERANCE As Double = 0.5

    ''' <summary>Tolerance in pixels when the application has no snapping environment.</summary>
    Public Const DEFAULT_SNAP_PIXELS As Double = 10

    Public m_Snapper As IPointSnapper
    Public m_SnappingFeedback As ISnappingFeedback

    ''' <summary>
    ''' Sets what the tools snap to; each flag is a project layer (its feature class name):
    ''' bNodos the nodes; bArcosEdge the pipes anywhere along them, bArcosVertex their vertices
    ''' and ends; bParcelas the plots; bEjesZM the plan axes; bHidrantes the hydrants; bPerfilesPT
    ''' the points of the profile drawings; bPerfilesLin their lines; bElementos the plan elements
    ''' (air valves, drains, generic elements, thrust blocks, sector valves); bTomasLin the
    ''' service lines; bEstaciones the stations.
    ''' </summary>
    Public Sub SetSnapEnv(ByVal bNodos As Boolean, Optional ByVal bArcosEdge As Boolean = False, Optional ByVal bArcosVertex As Boolean = False,
                          Optional ByVal bParcelas As Boolean = False, Optional ByVal bEjesZM As Boolean = False, Optional ByVal bHidrantes As Boolean = False,
                          Optional ByVal bPerfilesPT As Boolean = False, Optional ByVal bPerfilesLin As Boolean = False, Optional ByVal bElementos As Boolean = False,
                          Optional ByVal bTomasLin As Boolean = False, Optional ByVal bEstaciones As Boolean = False)
        Dim oSnapper As New cLayerSnapper
        If bNodos Then oSnapper.Add("Nodos", esriSnappingType.esriSnappingTypePoint Or esriSnappingType.esriSnappingTypeVertex)
        If bArcosEdge Or bArcosVertex Then
            oSnapper.Add("Arcos", IIf(bArcosEdge, esriSnappingType.esriSnappingTypeEdge, 0) Or
                                  IIf(bArcosVertex, esriSnappingType.esriSnappingTypeVertex Or esriSnappingType.esriSnappingTypeEndpoint, 0))
        End If
        If bParcelas Then oSnapper.Add("Parcelas", esriSnappingType.esriSnappingTypeVertex Or esriSnappingType.esriSnappingTypeEdge)
        If bEjesZM Then oSnapper.Add("Ejes_ZM", esriSnappingType.esriSnappingTypeVertex Or esriSnappingType.esriSnappingTypeEdge)
        If bHidrantes Then oSnapper.Add("Hidrantes", esriSnappingType.esriSnappingTypePoint)
        If bPerfilesPT Then oSnapper.Add("Perfiles_Pt", esriSnappingType.esriSnappingTypePoint)
        If bPerfilesLin Then oSnapper.Add("Perfiles_Lin", esriSnappingType.esriSnappingTypeEdge Or esriSnappingType.esriSnappingTypeVertex)
        If bElementos Then
            For Each sClass As String In New String() {"Ventosas", "Desagues", "ElementosGenericos", "MacizosV", "Seccionamientos"}
                oSnapper.Add(sClass, esriSnappingType.esriSnappingTypePoint)
            Next
        End If
        If bTomasLin Then oSnapper.Add("Tomas_lin", esriSnappingType.esriSnappingTypeVertex Or esriSnappingType.esriSnappingTypeEdge)
        If bEstaciones Then oSnapper.Add("Estaciones", esriSnappingType.esriSnappingTypePoint)
        m_Snapper = oSnapper

        Dim oFeedback As ISnappingFeedback = New SnappingFeedbackClass
        oFeedback.Initialize(g_oGlobalsArcGis.oMxApp, GetSnappingEnvironment(), True)
        m_SnappingFeedback = oFeedback
    End Sub

    ''' <summary>The application's snapping environment (its tolerance in pixels), or Nothing.</summary>
    Public Function GetSnappingEnvironment() As ISnappingEnvironment
        If g_oGlobalsArcGis Is Nothing OrElse g_oGlobalsArcGis.oMxApp Is Nothing Then Return Nothing
        Return TryCast(g_oGlobalsArcGis.oMxApp.FindExtensionByName("ESRI Snapping"), ISnappingEnvironment)
    End Function

    ''' <summary>
    ''' The snapping distance in map units: the environment's tolerance in pixels (DEFAULT_SNAP_PIXELS
    ''' without one) times the map units a pixel of the map window covers.
    ''' </summary>
    Public Function GetSnapTolerance() As Double
        Dim dPixels As Double = DEFAULT_SNAP_PIXELS
        Dim oEnv As ISnappingEnvironment = GetSnappingEnvironment()
        If Not oEnv Is Nothing Then dPixels = oEnv.Tolerance
        Dim dUnitsPerPixel As Double = 0
        Try
            Dim oTrans As IDisplayTransformation = g_oGlobalsArcGis.oMxDoc.ActiveView.ScreenDisplay.DisplayTransformation
            Dim p0 As IPoint = oTrans.ToMapPoint(0, 0)
            Dim p1 As IPoint = oTrans.ToMapPoint(100, 0)
            dUnitsPerPixel = Math.Sqrt((p1.X - p0.X) ^ 2 + (p1.Y - p0.Y) ^ 2) / 100
        Catch ex As Exception
            dUnitsPerPixel = 0
        End Try
        Return SnapTolerance(dPixels, dUnitsPerPixel)
    End Function

    ''' <summary>
    ''' dPixels pixels in map units; DEFAULT_SNAP_TOLERANCE when the scale (dUnitsPerPixel) is not
    ''' known or the tolerance is not positive.
    ''' </summary>
    Public Function SnapTolerance(ByVal dPixels As Double, ByVal dUnitsPerPixel As Double) As Double
        If Double.IsNaN(dUnitsPerPixel) OrElse dUnitsPerPixel <= 0 OrElse dPixels <= 0 Then Return DEFAULT_SNAP_TOLERANCE
        Return dPixels * dUnitsPerPixel
    End Function

    ''' <summary>
    ''' Snaps a point to the nearest vertex, point or edge of the chosen layers of the focus map
    ''' within the snapping tolerance; vertices and points come before edges. The description is
    ''' "layer name: Vertex|Point|Edge".
    ''' </summary>
    Private Class cLayerSnapper
        Implements IPointSnapper

        Private ReadOnly m_dicClasses As New Dictionary(Of String, esriSnappingType)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal sClass As String, ByVal eType As esriSnappingType)
            m_dicClasses(sClass) = eType
        End Sub

        Public Function Snap(ByVal oPoint As IPoint) As ISnappingResult Implements IPointSnapper.Snap
            If oPoint Is Nothing OrElse m_dicClasses.Count = 0 Then Return Nothing
            Dim oEnv As ISnappingEnvironment = GetSnappingEnvironment()
            If Not oEnv Is Nothing AndAlso Not oEnv.Enabled Then Return Nothing
            Dim dTol As Double = GetSnapTolerance()
            Dim oBest As IPoint = Nothing, dBest As Double = Double.MaxValue, eBest As esriSnappingType, sBest As String = ""
            Dim oBestEdge As IPoint = Nothing, dBestEdge As Double = Double.MaxValue, sBestEdge As String = ""

            Dim oArea As IGeometry = CType(oPoint, ITopologicalOperator).Buffer(dTol)
            For Each oLayer As ILayer In GetMapLayers(g_oGlobalsArcGis.oMxDoc.FocusMap)
                Dim oFLayer As IFeatureLayer = TryCast(oLayer, IFeatureLayer)
                If oFLayer Is Nothing OrElse Not oFLayer.Visible OrElse oFLayer.FeatureClass Is Nothing Then Continue For
                Dim eType As esriSnappingType
                If Not m_dicClasses.TryGetValue(CType(oFLayer.FeatureClass, IDataset).Name, eType) Then Continue For
                Dim oFilter As ISpatialFilter = New SpatialFilter
                oFilter.Geometry = oArea
                oFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                Dim oCursor As IFeatureCursor = oFLayer.Search(oFilter, False)
                Dim oFeature As IFeature = oCursor.NextFeature
                Do While Not oFeature Is Nothing
                    Dim oShape As IGeometry = oFeature.Shape
                    If Not oShape Is Nothing AndAlso Not oShape.IsEmpty Then
                        If TypeOf oShape Is IPoint Then
                            If (eType And (esriSnappingType.esriSnappingTypePoint Or esriSnappingType.esriSnappingTypeVertex)) <> 0 Then
                                Consider(oPoint, oShape, dTol, oBest, dBest, eBest, sBest, oLayer.Name, esriSnappingType.esriSnappingTypePoint)
                            End If
                        Else
                            If (eType And (esriSnappingType.esriSnappingTypeVertex Or esriSnappingType.esriSnappingTypeEndpoint)) <> 0 AndAlso TypeOf oShape Is IPointCollection Then
                                Dim oPC As IPointCollection = oShape
                                Dim bEndsOnly As Boolean = (eType And esriSnappingType.esriSnappingTypeVertex) = 0
                                For i As Integer = 0 To oPC.PointCount - 1
                                    If bEndsOnly And i > 0 And i < oPC.PointCount - 1 Then Continue For
                                    Consider(oPoint, oPC.Point(i), dTol, oBest, dBest, eBest, sBest, oLayer.Name, esriSnappingType.esriSnappingTypeVertex)
                                Next
                            End If
                            If (eType And esriSnappingType.esriSnappingTypeEdge) <> 0 AndAlso TypeOf oShape Is IProximityOperator Then
                                Dim oNear As IPoint = CType(oShape, IProximityOperator).ReturnNearestPoint(oPoint, esriSegmentExtension.esriNoExtension)
                                Dim eDummy As esriSnappingType
                                Consider(oPoint, oNear, dTol, oBestEdge, dBestEdge, eDummy, sBestEdge, oLayer.Name, esriSnappingType.esriSnappingTypeEdge)
                            End If
                        End If
                    End If
                    oFeature = oCursor.NextFeature
                Loop
            Next
            If Not oBest Is Nothing Then Return New SnappingResult(oBest, eBest, sBest & ": " & IIf(eBest = esriSnappingType.esriSnappingTypePoint, "Point", "Vertex"))
            If Not oBestEdge Is Nothing Then Return New SnappingResult(oBestEdge, esriSnappingType.esriSnappingTypeEdge, sBestEdge & ": Edge")
            Return Nothing
        End Function

        Private Shared Sub Consider(ByVal oFrom As IPoint, ByVal oCandidate As IPoint, ByVal dTol As Double, ByRef oBest As IPoint, ByRef dBest As Double,
                                    ByRef eBest As esriSnappingType, ByRef sBest As String, ByVal sLayer As String, ByVal eType As esriSnappingType)
            If oCandidate Is Nothing Then Exit Sub
            Dim d As Double = Math.Sqrt((oCandidate.X - oFrom.X) ^ 2 + (oCandidate.Y - oFrom.Y) ^ 2)
            If d > dTol OrElse d >= dBest Then Exit Sub
            Dim oCopy As IPoint = New Point
            oCopy.PutCoords(oCandidate.X, oCandidate.Y)
            oBest = oCopy : dBest = d : eBest = eType : sBest = sLayer
        End Sub
    End Class

End Module
