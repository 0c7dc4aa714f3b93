Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Graphics on the map (points, lines, polygons and texts drawn as elements of the focus map), centring
''' the map on a point and the line feedback the drawing tools follow the mouse with.
''' </summary>
Module ModGIS_S

    ''' <summary>Points of the line being drawn with FeedBackLineDraw, to draw it again (DrawlineFeedback).</summary>
    Private m_lFeedbackPoints As New List(Of IPoint)
    Private m_eFeedbackTipo As TipoElemento = TipoElemento.Arc_Ramal
    ''' <summary>The mark (and label) CenterMapToPoint drew last, removed by its next call with bClear.</summary>
    Private m_lCenterMark As New List(Of IElement)

    ''' <summary>
    ''' Adds the geometry to the map's graphics: a point as a marker of iSize, a line of width
    ''' iSize, a polygon filled with oFillColor and outlined with oColor. iStyle is the line style
    ''' (1 or less solid, 2 to 5 the dashed and dotted styles). The new element is returned in
    ''' oElement. oLabel, when a text, is drawn beside the geometry as a text element returned in
    ''' oLabelElement; a text given in oLabelElement instead is drawn the same way. bRefresh redraws
    ''' the graphics.
    ''' </summary>
    Public Sub AddGraphicToMap(ByVal oMap As IMap, ByVal oGeometry As IGeometry, ByVal oColor As System.Drawing.Color, ByVal oFillColor As System.Drawing.Color,
                               ByRef oElement As IElement, ByRef oLabelElement As Object, ByVal oLabel As Object, ByVal bRefresh As Boolean,
                               ByVal iSize As Integer, Optional ByVal iStyle As Integer = 1)
        If oMap Is Nothing OrElse oGeometry Is Nothing OrElse oGeometry.IsEmpty Then Exit Sub
        Dim oGC As IGraphicsContainer = oMap
        Select Case oGeometry.GeometryType
            Case esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryMultipoint
                Dim oMarker As IMarkerElement = New MarkerElement
                Dim oSymbol As IMarkerSymbol = New SimpleMarkerSymbolClass
                oSymbol.Color = ToRgb(oColor)
                oSymbol.Size = iSize
                oMarker.Symbol = oSymbol
                oElement = oMarker
            Case esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryEnvelope
                Dim oFill As IFillShapeElement = New PolygonElement
                Dim oSymbol As IFillSymbol = New SimpleFillSymbolClass
                oSymbol.Color = ToRgb(oFillColor)
                oSymbol.Outline = LineSymbol(oColor, 1, iStyle)
                oFill.Symbol = oSymbol
                oElement = oFill
            Case Else
                Dim oLine As ILineElement = New LineElement
                oLine.Symbol = LineSymbol(oColor, iSize, iStyle)
                oElement = oLine
        End Select
        oElement.Geometry = oGeometry
        oGC.AddElement(oElement, 0)

        Dim sLabel As String = ""
        Dim bLabelGiven As Boolean = TypeOf oLabelElement Is String
        If TypeOf oLabel Is String Then sLabel = oLabel
        If sLabel = "" And bLabelGiven Then sLabel = oLabelElement
        If sLabel <> "" Then
            Dim oText As IElement = AddTextToMap(oMap, LabelPoint(oGeometry), 8, oColor, System.Drawing.Color.White, sLabel, False)
            If Not bLabelGiven Then oLabelElement = oText
        End If
        If bRefresh Then RefreshGraphics()
    End Sub

    ''' <summary>Adds a marker of iSize and oColor at the point to the focus map's graphics, labelled sName when given.</summary>
    Public Sub AddPointGraphicToMap(ByVal oPoint As IPoint, ByVal oColor As System.Drawing.Color, ByVal iSize As Integer, ByVal iStyle As Integer,
                                    ByVal iOutline As Integer, ByVal sName As String)
        Dim oElement As IElement = Nothing
        AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, oPoint, oColor, oColor, oElement, Nothing, sName, True, iSize, iStyle)
    End Sub

    ''' <summary>Adds the text at the point to the map's graphics and returns its element; the size and colours are those the caller wants the label in (the text elements here have no symbol).</summary>
    Public Function AddTextToMap(ByVal oMap As IMap, ByVal oPoint As IPoint, ByVal iSize As Integer, ByVal oColor As System.Drawing.Color,
                                 ByVal oBackColor As System.Drawing.Color, ByVal sText As String, Optional ByVal bRefresh As Boolean = True) As IElement
        If oMap Is Nothing OrElse oPoint Is Nothing OrElse sText Is Nothing Then Return Nothing
        Dim oText As ITextElement = New TextElement
        oText.Text = sText
        CType(oText, IElement).Geometry = oPoint
        CType(oMap, IGraphicsContainer).AddElement(oText, 0)
        If bRefresh Then RefreshGraphics()
        Return oText
    End Function

    ''' <summary>
    ''' Centres the map on (x, y) keeping the scale; with bAddPoint marks the point (iSize, colours)
    ''' with sLabel; with bClear the mark it drew before is removed first (what the caller drew stays).
    ''' </summary>
    Public Sub CenterMapToPoint(ByVal X As Double, ByVal Y As Double, ByVal bAddPoint As Boolean, ByVal bClear As Boolean, ByVal sLabel As String,
                                ByVal oColor As System.Drawing.Color, ByVal oFillColor As System.Drawing.Color, ByVal iSize As Integer)
        Dim oView As IActiveView = g_oGlobalsArcGis.oMxDoc.ActiveView
        If bClear Then
            For Each oOld As IElement In m_lCenterMark : CType(g_oGlobalsArcGis.oMxDoc.FocusMap, IGraphicsContainer).DeleteElement(oOld) : Next
            m_lCenterMark.Clear()
        End If
        Dim oExtent As IEnvelope = oView.Extent
        Dim dW As Double = oExtent.Width / 2, dH As Double = oExtent.Height / 2
        Dim oNew As IEnvelope = New Envelope
        oNew.PutCoords(X - dW, Y - dH, X + dW, Y + dH)
        oView.Extent = oNew
        If bAddPoint Then
            Dim oPoint As IPoint = New Point
            oPoint.PutCoords(X, Y)
            Dim oElement As IElement = Nothing, oLabel As Object = Nothing
            AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, oPoint, oColor, oFillColor, oElement, oLabel, sLabel, False, iSize)
            m_lCenterMark.Add(oElement)
            If TypeOf oLabel Is IElement Then m_lCenterMark.Add(oLabel)
        End If
        oView.Refresh()
    End Sub

    ''' <summary>
    ''' The line being drawn (g_pNewlinefeedback): the first call starts it at the point, later calls
    ''' add the point as a vertex. The colour tells a drain (blue) from a branch pipe (red). With
    ''' bNueva a line in progress is dropped and a new one starts.
    ''' </summary>
    Public Sub FeedBackLineDraw(ByVal oPoint As IPoint, ByVal eTipo As TipoElemento, ByVal bNueva As Boolean)
        If bNueva Then g_pNewlinefeedback = Nothing
        If g_pNewlinefeedback Is Nothing Then
            m_lFeedbackPoints.Clear()
            m_eFeedbackTipo = eTipo
            g_pNewlinefeedback = NewFeedback(eTipo)
            g_pNewlinefeedback.Start(oPoint)
        Else
            g_pNewlinefeedback.AddPoint(oPoint)
        End If
        m_lFeedbackPoints.Add(CopyPoint(oPoint))
    End Sub

    ''' <summary>
    ''' The line from a picked element to the mouse: the first call starts it at the element, the
    ''' next one fixes its end at the drop point (then g_pNewlinefeedback.Stop gives the move).
    ''' </summary>
    Public Sub FeedBackLineDraw2(ByVal oPoint As IPoint)
        If g_pNewlinefeedback Is Nothing Then
            g_pNewlinefeedback = NewFeedback(TipoElemento.Arc_Ramal)
            g_pNewlinefeedback.Start(oPoint)
        Else
            g_pNewlinefeedback.AddPoint(oPoint)
        End If
    End Sub

    ''' <summary>Draws again the line in progress (after the tool was chosen again), with the vertices given so far.</summary>
    Public Sub DrawlineFeedback()
        If m_lFeedbackPoints.Count = 0 Then Exit Sub
        g_pNewlinefeedback = NewFeedback(m_eFeedbackTipo)
        g_pNewlinefeedback.Start(m_lFeedbackPoints(0))
        For i As Integer = 1 To m_lFeedbackPoints.Count - 1
            g_pNewlinefeedback.AddPoint(m_lFeedbackPoints(i))
        Next
    End Sub

    Private Function NewFeedback(ByVal eTipo As TipoElemento) As INewLineFeedback
        Dim oFeedback As INewLineFeedback = New NewLineFeedback
        oFeedback.Display = g_oGlobalsArcGis.oMxDoc.ActiveView.ScreenDisplay
        oFeedback.Symbol = LineSymbol(IIf(eTipo = TipoElemento.Arc_Desague, System.Drawing.Color.Blue, System.Drawing.Color.Red), 2, 1)
        Return oFeedback
    End Function

    Private Function LineSymbol(ByVal oColor As System.Drawing.Color, ByVal dWidth As Double, ByVal iStyle As Integer) As ISimpleLineSymbol
        Dim oSymbol As ISimpleLineSymbol = New SimpleLineSymbolClass
        oSymbol.Color = ToRgb(oColor)
        oSymbol.Width = dWidth
        oSymbol.Style = IIf(iStyle <= 1, esriSimpleLineStyle.esriSLSSolid, CType(Math.Min(iStyle - 1, 4), esriSimpleLineStyle))
        Return oSymbol
    End Function

    ''' <summary>A colour of the host library from a .NET colour.</summary>
    Public Function ToRgb(ByVal oColor As System.Drawing.Color) As IRgbColor
        Dim oRgb As IRgbColor = New RgbColorClass
        oRgb.Red = oColor.R
        oRgb.Green = oColor.G
        oRgb.Blue = oColor.B
        Return oRgb
    End Function

    Private Function LabelPoint(ByVal oGeometry As IGeometry) As IPoint
        If TypeOf oGeometry Is IPoint Then Return oGeometry
        Dim oEnv As IEnvelope = oGeometry.Envelope
        Dim oPoint As IPoint = New Point
        oPoint.PutCoords((oEnv.XMin + oEnv.XMax) / 2, (oEnv.YMin + oEnv.YMax) / 2)
        Return oPoint
    End Function

    Private Function CopyPoint(ByVal oPoint As IPoint) As IPoint
        Dim oNew As IPoint = New Point
        oNew.PutCoords(oPoint.X, oPoint.Y)
        oNew.Z = oPoint.Z
        Return oNew
    End Function

    Private Sub RefreshGraphics()
        g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
    End Sub

End Module
