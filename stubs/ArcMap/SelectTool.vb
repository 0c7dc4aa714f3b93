' Stand-in for the desktop GIS host's "Select Features" tool: a click selects the features of the visible feature
' layers at that point (within a few pixels), a dragged box those it touches; with Shift they are added to the
' selection. Each layer keeps its selection in IFeatureSelection.SelectionSet, where the add-in's commands read it.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Class SelectTool
    Inherits BaseTool

    ''' <summary>How far from a click, in pixels, a feature is still at that point.</summary>
    Private Const Tolerance As Integer = 4

    Private m_map As Map
    Private m_start As Drawing.Point
    Private m_dragging As Boolean

    ''' <summary>The box being dragged, in window pixels (empty when none), which the map window draws.</summary>
    Public Box As Rectangle

    Public Sub New()
        m_caption = "Select Features"
        m_message = "Click or drag a box to select features; Shift adds to the selection"
        m_cursor = Cursors.Cross
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        m_map = CType(hook, MxApplication).MxDocument.Map
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        If Button <> 1 Then Exit Sub
        m_start = New Drawing.Point(X, Y)
        m_dragging = True
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        If Not m_dragging Then Exit Sub
        Box = Rectangle.FromLTRB(Math.Min(m_start.X, X), Math.Min(m_start.Y, Y), Math.Max(m_start.X, X), Math.Max(m_start.Y, Y))
        m_map.AppDisplay.Invalidate()
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        If Not m_dragging Then Exit Sub
        m_dragging = False
        Dim r As Rectangle = Rectangle.FromLTRB(Math.Min(m_start.X, X), Math.Min(m_start.Y, Y), Math.Max(m_start.X, X), Math.Max(m_start.Y, Y))
        ' A click (or a box too small to aim with) is the point with the tolerance around it.
        If r.Width < Tolerance AndAlso r.Height < Tolerance Then r = New Rectangle(X - Tolerance, Y - Tolerance, 2 * Tolerance, 2 * Tolerance)
        Box = Rectangle.Empty
        ' The box as a polygon on the map, corner by corner.
        Dim area As IPointCollection = New PolygonClass()
        For Each corner As Drawing.Point In {New Drawing.Point(r.Left, r.Top), New Drawing.Point(r.Right, r.Top), New Drawing.Point(r.Right, r.Bottom),
                                             New Drawing.Point(r.Left, r.Bottom), New Drawing.Point(r.Left, r.Top)}
            area.AddPoint(m_map.AppDisplay.Transformation.ToMapPoint(corner.X, corner.Y))
        Next
        Dim filter As ISpatialFilter = New SpatialFilterClass()
        filter.Geometry = CType(area, IGeometry)
        filter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        Dim method As esriSelectionResultEnum = If((Shift And 1) <> 0, esriSelectionResultEnum.esriSelectionResultAdd, esriSelectionResultEnum.esriSelectionResultNew)
        For Each fl As IFeatureLayer In m_map.FeatureLayers()
            Dim sel As IFeatureSelection = TryCast(fl, IFeatureSelection)
            If sel Is Nothing OrElse fl.FeatureClass Is Nothing Then Continue For
            If fl.Visible Then
                sel.SelectFeatures(filter, method, False)
            ElseIf method = esriSelectionResultEnum.esriSelectionResultNew Then
                sel.Clear()
            End If
        Next
        m_map.RaiseSelectionChanged()
    End Sub
End Class
