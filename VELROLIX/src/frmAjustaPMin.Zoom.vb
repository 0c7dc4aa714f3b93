Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' The map zoom of the PMin adjustment form.
Partial Public Class frmAjustaPMin

    ''' <summary>
    ''' Zooms the map to the features selected in its feature layers (the nodes picked in the grid),
    ''' with a tenth of margin; nothing happens when no feature is selected.
    ''' </summary>
    Private Sub ZoomSelectFeatures()
        Dim oMap As IMap = g_oGlobalsArcGis.oMxDoc.FocusMap
        Dim bAny As Boolean = False
        Dim xMin As Double = Double.MaxValue, yMin As Double = Double.MaxValue, xMax As Double = Double.MinValue, yMax As Double = Double.MinValue
        For i As Integer = 0 To oMap.LayerCount - 1
            Dim oLayer As IFeatureLayer = TryCast(oMap.Layer(i), IFeatureLayer)
            Dim oSel As IFeatureSelection = TryCast(oMap.Layer(i), IFeatureSelection)
            If oLayer Is Nothing OrElse oSel Is Nothing OrElse oSel.SelectionSet Is Nothing OrElse oSel.SelectionSet.Count = 0 Then Continue For
            Dim oIDs As IEnumIDs = oSel.SelectionSet.IDs
            oIDs.Reset()
            Dim iID As Integer = oIDs.Next()
            Do While iID <> -1
                Dim oFeat As IFeature = oLayer.FeatureClass.GetFeature(iID)
                If oFeat IsNot Nothing AndAlso oFeat.Shape IsNot Nothing AndAlso Not oFeat.Shape.IsEmpty Then
                    Dim oEnv As IEnvelope = oFeat.Shape.Envelope
                    xMin = Math.Min(xMin, oEnv.XMin) : yMin = Math.Min(yMin, oEnv.YMin)
                    xMax = Math.Max(xMax, oEnv.XMax) : yMax = Math.Max(yMax, oEnv.YMax)
                    bAny = True
                End If
                iID = oIDs.Next()
            Loop
        Next
        If Not bAny Then Exit Sub
        ' A single point gets a window of 50 map units around it.
        If xMax - xMin < 1 Then xMin -= 25 : xMax += 25
        If yMax - yMin < 1 Then yMin -= 25 : yMax += 25
        Dim oZoom As IEnvelope = New Envelope
        oZoom.PutCoords(xMin, yMin, xMax, yMax)
        oZoom.Expand(1.1, 1.1, True)
        g_oGlobalsArcGis.oMxDoc.ActiveView.Extent = oZoom
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
    End Sub

End Class
