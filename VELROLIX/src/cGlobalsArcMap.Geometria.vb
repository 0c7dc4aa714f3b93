Option Compare Text

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Geometry helpers (lines, rectangles, points of a line, distances, angles, merges, extended
''' segments, M as distance) and the graphics drawn with them on the focus map.
''' </summary>
Partial Public Class cGlobalsArcMap

#Region "Geometrías"

    ''' <summary>The straight polyline from (x1, y1) to (x2, y2) with the Z values given (0 when not).</summary>
    Public Function CreateLineFrom2Points(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                          Optional ByVal z1 As Double = 0, Optional ByVal z2 As Double = 0) As IPolyline
        Return GetPolylineFromPoints(NewPoint(x1, y1, z1), NewPoint(x2, y2, z2))
    End Function

    ''' <summary>The straight polyline between two points (their Z kept).</summary>
    Public Function CreateLineFrom2Points(ByVal oP1 As IPoint, ByVal oP2 As IPoint) As IPolyline
        Return GetPolylineFromPoints(oP1, oP2)
    End Function

    ''' <summary>The polyline from oP1 to oP2 (Z aware, Z and M of the points kept).</summary>
    Public Function GetPolylineFromPoints(ByVal oP1 As IPoint, ByVal oP2 As IPoint) As IPolyline
        Dim oLine As IPointCollection = New Polyline
        CType(oLine, IZAware).ZAware = True
        oLine.AddPoint(CopyPoint(oP1))
        oLine.AddPoint(CopyPoint(oP2))
        Return oLine
    End Function

    ''' <summary>The closed rectangle with opposite corners (x1, y1) and (x2, y2).</summary>
    Public Function CreateRectangleFrom2Points(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As IPolyline
        Dim oRing As IPointCollection = New Polyline
        oRing.AddPoint(NewPoint(x1, y1, 0))
        oRing.AddPoint(NewPoint(x1, y2, 0))
        oRing.AddPoint(NewPoint(x2, y2, 0))
        oRing.AddPoint(NewPoint(x2, y1, 0))
        oRing.AddPoint(NewPoint(x1, y1, 0))
        Return oRing
    End Function

    ''' <summary>Vertex iIndex of the line (0 the first; -1 the last, -2 the one before it...), as a copy; Nothing when there is none.</summary>
    Public Function GetPointFromPolyLine(ByVal oLine As IPolyline, ByVal iIndex As Integer) As IPoint
        If oLine Is Nothing OrElse oLine.IsEmpty Then Return Nothing
        Dim oPC As IPointCollection = oLine
        If iIndex < 0 Then iIndex = oPC.PointCount + iIndex
        If iIndex < 0 Or iIndex >= oPC.PointCount Then Return Nothing
        Return CopyPoint(oPC.Point(iIndex))
    End Function

    ''' <summary>Plan distance between two points.</summary>
    Public Function GetPointsDistance(ByVal oP1 As IPoint, ByVal oP2 As IPoint) As Double
        Return Math.Sqrt((oP2.X - oP1.X) ^ 2 + (oP2.Y - oP1.Y) ^ 2)
    End Function

    ''' <summary>Angle (radians, -π..π) of the direction (dx, dy): GetAlphaPolar(1, slope) is the angle of a slope.</summary>
    Public Function GetAlphaPolar(ByVal dx As Double, ByVal dy As Double) As Double
        Return Math.Atan2(dy, dx)
    End Function

    ''' <summary>Polar angle of the direction from oP1 to oP2, from the X axis counter-clockwise, 0..2π radians (0..360 degrees with bGrados).</summary>
    Public Function GetAlphaPolar2(ByVal oP1 As IPoint, ByVal oP2 As IPoint, ByVal bGrados As Boolean) As Double
        Dim dAlpha As Double = Math.Atan2(oP2.Y - oP1.Y, oP2.X - oP1.X)
        If dAlpha < 0 Then dAlpha += 2 * Math.PI
        If bGrados Then Return dAlpha * 180 / Math.PI
        Return dAlpha
    End Function

    ''' <summary>The union of the geometries (one multipart geometry); Nothing for an empty list.</summary>
    Public Function MergeGeometries(ByVal lGeometries As List(Of IGeometry)) As IGeometry
        If lGeometries Is Nothing OrElse lGeometries.Count = 0 Then Return Nothing
        Dim oResult As IGeometry = lGeometries(0)
        For i As Integer = 1 To lGeometries.Count - 1
            If lGeometries(i) Is Nothing OrElse lGeometries(i).IsEmpty Then Continue For
            oResult = CType(oResult, ITopologicalOperator).Union(lGeometries(i))
        Next
        Return oResult
    End Function

    ''' <summary>
    ''' The segment of the arc (its vertices, cArcos.lVertices) nearest to the point, oriented as the
    ''' arc; Nothing when the arc has fewer than two vertices.
    ''' </summary>
    Public Function GetArcoSegmentByPoint(ByVal oArco As cArcos, ByVal oPoint As IPoint) As ILine
        If oArco Is Nothing OrElse oArco.lVertices Is Nothing Then Return Nothing
        Dim lV As List(Of cArcosVertices) = oArco.lVertices.ToList
        If lV.Count < 2 Then Return Nothing
        Dim iBest As Integer = -1, dBest As Double = Double.MaxValue
        For i As Integer = 0 To lV.Count - 2
            Dim d As Double = DistanceToSegment(oPoint.X, oPoint.Y, lV(i).X, lV(i).Y, lV(i + 1).X, lV(i + 1).Y)
            If d < dBest Then dBest = d : iBest = i
        Next
        Dim oLine As ILine = New Line
        oLine.PutCoords(NewPoint(lV(iBest).X, lV(iBest).Y, lV(iBest).Z), NewPoint(lV(iBest + 1).X, lV(iBest + 1).Y, lV(iBest + 1).Z))
        Return oLine
    End Function

    Private Shared Function DistanceToSegment(ByVal px As Double, ByVal py As Double, ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double) As Double
        Dim dx As Double = bx - ax, dy As Double = by - ay
        Dim t As Double = 0
        If dx * dx + dy * dy > 0 Then t = Math.Max(0, Math.Min(1, ((px - ax) * dx + (py - ay) * dy) / (dx * dx + dy * dy)))
        Return Math.Sqrt((px - ax - t * dx) ^ 2 + (py - ay - t * dy) ^ 2)
    End Function

    ''' <summary>
    ''' The segment lengthened by dLength along its direction: at its end (esriExtendTangentAtTo) or at
    ''' its start (esriExtendTangentAtFrom), at both for any other value. With bDraw it is drawn on the
    ''' map labelled sLabel.
    ''' </summary>
    Public Function ExtendLine(ByVal oLine As ILine, ByVal dLength As Double, ByVal eExtension As esriSegmentExtension, ByVal bDraw As Boolean, ByVal sLabel As String) As ILine
        Dim oFrom As IPoint = oLine.FromPoint, oTo As IPoint = oLine.ToPoint
        Dim dL As Double = GetPointsDistance(oFrom, oTo)
        If dL = 0 Then Return oLine
        Dim ux As Double = (oTo.X - oFrom.X) / dL, uy As Double = (oTo.Y - oFrom.Y) / dL
        Dim oNewFrom As IPoint = NewPoint(oFrom.X, oFrom.Y, oFrom.Z)
        Dim oNewTo As IPoint = NewPoint(oTo.X, oTo.Y, oTo.Z)
        If eExtension <> esriSegmentExtension.esriExtendTangentAtFrom Then oNewTo.PutCoords(oTo.X + ux * dLength, oTo.Y + uy * dLength)
        If eExtension <> esriSegmentExtension.esriExtendTangentAtTo Then oNewFrom.PutCoords(oFrom.X - ux * dLength, oFrom.Y - uy * dLength)
        Dim oNew As ILine = New Line
        oNew.PutCoords(oNewFrom, oNewTo)
        If bDraw Then
            Dim oElement As IElement = Nothing
            ModGIS_S.AddGraphicToMap(oMxDoc.FocusMap, GetPolylineFromPoints(oNewFrom, oNewTo), System.Drawing.Color.Red, System.Drawing.Color.Red, oElement, Nothing, sLabel, True, 1, 4)
        End If
        Return oNew
    End Function

    ''' <summary>Sets the M of each vertex of the line to its distance along the line plus dMOrigen (the PK of its start).</summary>
    Public Sub SetMAsDistance(ByVal oGeometry As IGeometry, ByVal dMOrigen As Double)
        Dim oPC As IPointCollection = TryCast(oGeometry, IPointCollection)
        If oPC Is Nothing OrElse oPC.PointCount = 0 Then Exit Sub
        CType(oGeometry, IMAware).MAware = True
        Dim dM As Double = dMOrigen
        Dim oPrev As IPoint = Nothing
        For i As Integer = 0 To oPC.PointCount - 1
            Dim oP As IPoint = CopyPoint(oPC.Point(i))
            If Not oPrev Is Nothing Then dM += GetPointsDistance(oPrev, oP)
            oP.M = dM
            oPC.UpdatePoint(i, oP)
            oPrev = oP
        Next
    End Sub

    Private Shared Function NewPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double) As IPoint
        Dim oP As IPoint = New Point
        CType(oP, IZAware).ZAware = True
        oP.PutCoords(x, y)
        oP.Z = z
        Return oP
    End Function

    Private Shared Function CopyPoint(ByVal oPoint As IPoint) As IPoint
        Dim oP As IPoint = New Point
        CType(oP, IZAware).ZAware = True
        CType(oP, IMAware).MAware = True
        oP.PutCoords(oPoint.X, oPoint.Y)
        oP.Z = oPoint.Z
        oP.M = oPoint.M
        oP.SpatialReference = oPoint.SpatialReference
        Return oP
    End Function

#End Region

#Region "Gráficos"

    ''' <summary>Draws the line on the focus map in the colour, iWidth wide (iStyle as ModGIS_S.AddGraphicToMap, 0 solid), labelled sName when given; iRefresh 0 redraws the graphics.</summary>
    Public Sub AddLineGraphicToMap(ByVal oLine As IPolyline, ByVal oColor As System.Drawing.Color, ByVal iWidth As Integer, ByVal iStyle As Integer,
                                   ByVal iRefresh As Integer, ByVal sName As String)
        Dim oElement As IElement = Nothing
        ModGIS_S.AddGraphicToMap(oMxDoc.FocusMap, oLine, oColor, oColor, oElement, Nothing, sName, iRefresh = 0, iWidth, iStyle)
    End Sub

    ''' <summary>Draws the straight line (x1, y1)-(x2, y2) on the focus map.</summary>
    Public Sub Draw2PointsLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal oColor As System.Drawing.Color, ByVal iWidth As Integer)
        AddLineGraphicToMap(CreateLineFrom2Points(x1, y1, x2, y2), oColor, iWidth, 0, 0, "")
    End Sub

    ''' <summary>Marks the point (x, y) on the focus map (a red marker), as a place to look at.</summary>
    Public Sub DrawElement(ByVal x As Double, ByVal y As Double)
        Dim oElement As IElement = Nothing
        ModGIS_S.AddGraphicToMap(oMxDoc.FocusMap, NewPoint(x, y, 0), System.Drawing.Color.Red, System.Drawing.Color.Red, oElement, Nothing, "", True, 8)
    End Sub

    ''' <summary>Removes every graphic of the focus map and redraws the graphics.</summary>
    Public Sub ClearElements()
        CType(oMxDoc.FocusMap, IGraphicsContainer).DeleteAllElements()
        oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
    End Sub

#End Region

End Class
