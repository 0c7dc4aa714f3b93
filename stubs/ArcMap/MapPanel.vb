' Stand-in for the desktop GIS host's map window: draws the map's feature layers (plain lines and points, the
' selection highlighted), its graphics, the line feedbacks and the snapped point, and hands mouse and key events to
' the active tool in window pixels (the tool turns them into map coordinates with the display transformation).
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Class MapPanel
    Inherits Control

    Private ReadOnly m_app As MxApplication
    Private ReadOnly m_map As Map
    Private m_lastError As String

    ''' <summary>The tool that gets the mouse and key events, or Nothing.</summary>
    Public Property ActiveTool As BaseTool

    ''' <summary>Map coordinates of the mouse, for the status bar.</summary>
    Public Event MouseMapMoved(ByVal x As Double, ByVal y As Double)
    ''' <summary>A tool's handler threw.</summary>
    Public Event ToolFailed(ByVal ex As Exception)
    ''' <summary>A handler of the map's AfterDraw threw (no box: each repaint would show it again).</summary>
    Public Event DrawFailed(ByVal ex As Exception)

    Private Shared ReadOnly LayerColors As Color() = {Color.SteelBlue, Color.DarkGreen, Color.SaddleBrown, Color.Purple,
                                                      Color.DarkOrange, Color.Teal, Color.Olive, Color.Maroon, Color.DimGray}

    Public Sub New(ByVal app As MxApplication)
        m_app = app
        m_map = app.MxDocument.Map
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or
                 ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
        BackColor = Color.White
        TabStop = True
        AddHandler m_map.AppDisplay.Invalidated, Sub() Invalidate()
    End Sub

    Private ReadOnly Property Transformation As DisplayTransformation
        Get
            Return m_map.AppDisplay.Transformation
        End Get
    End Property

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        m_map.AppDisplay.WindowHandle = Handle.ToInt32()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        ' The centre and scale stay; the window shows more or less around them.
        Transformation.SetDeviceSize(ClientSize.Width, ClientSize.Height)
        MyBase.OnResize(e)
    End Sub

    ''' <summary>Shows all features of the visible feature layers and all graphics.</summary>
    Public Sub ZoomToFullExtent()
        Transformation.SetDeviceSize(ClientSize.Width, ClientSize.Height)
        Dim xMin As Double = Double.MaxValue, yMin As Double = Double.MaxValue
        Dim xMax As Double = Double.MinValue, yMax As Double = Double.MinValue
        Dim extend = Sub(shape As IGeometry)
                         For Each part As List(Of Double()) In GeometryParts.Of(shape)
                             For Each v As Double() In part
                                 xMin = Math.Min(xMin, v(0)) : xMax = Math.Max(xMax, v(0))
                                 yMin = Math.Min(yMin, v(1)) : yMax = Math.Max(yMax, v(1))
                             Next
                         Next
                     End Sub
        For Each fl As IFeatureLayer In m_map.FeatureLayers()
            If Not fl.Visible Then Continue For
            ForEachShape(fl, Sub(f) extend(f.Shape))
        Next
        For Each el As IElement In m_map.Elements
            extend(el.Geometry)
        Next
        If xMin > xMax Then xMin = 0 : yMin = 0 : xMax = 100 : yMax = 100
        Dim mx As Double = Math.Max((xMax - xMin) * 0.05, 1), my As Double = Math.Max((yMax - yMin) * 0.05, 1)
        Transformation.FitBounds(xMin - mx, yMin - my, xMax + mx, yMax + my)
        Invalidate()
    End Sub

    ''' <summary>Zooms in (factor &lt; 1) or out around a window point, which keeps its map position.</summary>
    Public Sub ZoomAt(ByVal x As Integer, ByVal y As Integer, ByVal factor As Double)
        Dim ax, ay, bx, by As Double
        Transformation.ToMapXY(0, ClientSize.Height, ax, ay)
        Transformation.ToMapXY(ClientSize.Width, 0, bx, by)
        Dim px, py As Double
        Transformation.ToMapXY(x, y, px, py)
        Transformation.FitBounds(px + (ax - px) * factor, py + (ay - py) * factor, px + (bx - px) * factor, py + (by - py) * factor)
        Invalidate()
    End Sub

    Private Sub ForEachShape(ByVal fl As IFeatureLayer, ByVal action As Action(Of IFeature))
        Try
            Dim cursor As IFeatureCursor = fl.Search(Nothing, False)
            If cursor Is Nothing Then Exit Sub
            Dim f As IFeature = cursor.NextFeature()
            Do While f IsNot Nothing
                action(f)
                f = cursor.NextFeature()
            Loop
        Catch ex As Exception
            If m_lastError <> ex.Message Then
                m_lastError = ex.Message
                Console.Error.WriteLine("ArcMap: drawing " & fl.Name & ": " & ex.Message)
            End If
        End Try
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim layers As List(Of IFeatureLayer) = m_map.FeatureLayers()
        ' The first layer of the map is on top, so it is drawn last.
        For i As Integer = layers.Count - 1 To 0 Step -1
            Dim fl As IFeatureLayer = layers(i)
            If Not fl.Visible Then Continue For
            Dim selected As New HashSet(Of Integer)
            If TypeOf fl Is FeatureLayer Then selected.UnionWith(CType(fl, FeatureLayer).SelectedOids())
            ' Each visible feature layer uses a fixed colour chosen by its index. For example,
            ' index 10 gives LayerColors(10 Mod 9), which is DarkGreen. Selected features get a
            ' 3-pixel cyan pen, and polygons are outlines only. ArcMap instead draws each feature
            ' with the symbol from the layer's renderer.
            Using pen As New Pen(LayerColors(i Mod LayerColors.Length), 1.5F), selPen As New Pen(Color.Cyan, 3.0F)
                ForEachShape(fl, Sub(f) DrawShape(g, f.Shape, If(selected.Contains(f.OID), selPen, pen), False))
            End Using
        Next
        For Each el As IElement In m_map.Elements
            Using pen As New Pen(ElementColor(el), 2.0F)
                DrawShape(g, el.Geometry, pen, True)
            End Using
            Dim text As ITextElement = TryCast(el, ITextElement)
            If text IsNot Nothing AndAlso TypeOf el.Geometry Is IPoint Then
                Dim x, y As Single
                Transformation.FromMapXY(CType(el.Geometry, IPoint).X, CType(el.Geometry, IPoint).Y, x, y)
                ' The text is drawn in the control's own font, in black, 4 pixels right of and 6
                ' pixels above the anchor point. ArcMap draws a text element with its text symbol.
                g.DrawString(text.Text, Font, Brushes.Black, x + 4, y - 6)
            End If
        Next
        For Each fb As NewLineFeedback In m_map.AppDisplay.Feedbacks
            Dim pts As IList(Of IPoint) = fb.DrawnPoints()
            If pts.Count < 2 Then Continue For
            Dim screen(pts.Count - 1) As PointF
            For k As Integer = 0 To pts.Count - 1
                Transformation.FromMapXY(pts(k).X, pts(k).Y, screen(k).X, screen(k).Y)
            Next
            Using pen As New Pen(SymbolColor(TryCast(fb.Symbol, ILineSymbol), Color.Red), 1.5F)
                pen.DashStyle = DashStyle.Dash
                g.DrawLines(pen, screen)
            End Using
        Next
        Dim snap As IPoint = m_map.AppDisplay.SnapMarker
        If snap IsNot Nothing Then
            Dim x, y As Single
            Transformation.FromMapXY(snap.X, snap.Y, x, y)
            Using pen As New Pen(Color.Magenta, 2.0F)
                g.DrawEllipse(pen, x - 6, y - 6, 12, 12)
            End Using
        End If
        Dim selectTool As SelectTool = TryCast(ActiveTool, SelectTool)
        If selectTool IsNot Nothing AndAlso Not selectTool.Box.IsEmpty Then
            Using pen As New Pen(Color.Black, 1.0F) With {.DashStyle = DashStyle.Dash}
                g.DrawRectangle(pen, selectTool.Box)
            End Using
        End If
        MyBase.OnPaint(e)
        Try
            ' Only the geography phase is raised, once per paint, after everything has been drawn.
            ' ArcMap's active view raises AfterDraw for each of its draw phases, such as
            ' selection, graphics and foreground, so a handler waiting for another phase never
            ' runs here.
            m_map.RaiseAfterDraw(esriViewDrawPhase.esriViewGeography)
        Catch ex As Exception
            RaiseEvent DrawFailed(ex)
        End Try
    End Sub

    Private Shared Function SymbolColor(ByVal symbol As ILineSymbol, ByVal fallback As Color) As Color
        If symbol Is Nothing OrElse Not TypeOf symbol.Color Is RgbColorClass Then Return fallback
        Return CType(symbol.Color, RgbColorClass).ToColor()
    End Function

    Private Shared Function ElementColor(ByVal el As IElement) As Color
        If TypeOf el Is ILineElement Then Return SymbolColor(CType(el, ILineElement).Symbol, Color.Red)
        If TypeOf el Is IMarkerElement AndAlso CType(el, IMarkerElement).Symbol IsNot Nothing AndAlso TypeOf CType(el, IMarkerElement).Symbol.Color Is RgbColorClass Then
            Return CType(CType(el, IMarkerElement).Symbol.Color, RgbColorClass).ToColor()
        End If
        If TypeOf el Is IFillShapeElement AndAlso CType(el, IFillShapeElement).Symbol IsNot Nothing Then
            Dim fill As IFillSymbol = CType(el, IFillShapeElement).Symbol
            If fill.Outline IsNot Nothing Then Return SymbolColor(fill.Outline, Color.Red)
        End If
        Return Color.Red
    End Function

    ''' <summary>Points as small squares, everything else as lines through its vertices (polygon rings closed).</summary>
    Private Sub DrawShape(ByVal g As Graphics, ByVal shape As IGeometry, ByVal pen As Pen, ByVal bigPoints As Boolean)
        If shape Is Nothing Then Exit Sub
        Dim closed As Boolean = TypeOf shape Is IPolygon OrElse TypeOf shape Is IEnvelope
        If TypeOf shape Is IEnvelope Then
            Dim env As IEnvelope = CType(shape, IEnvelope)
            Dim x0, y0, x1, y1 As Single
            Transformation.FromMapXY(env.XMin, env.YMax, x0, y0)
            Transformation.FromMapXY(env.XMax, env.YMin, x1, y1)
            g.DrawRectangle(pen, x0, y0, Math.Max(1, x1 - x0), Math.Max(1, y1 - y0))
            Exit Sub
        End If
        For Each part As List(Of Double()) In GeometryParts.Of(shape)
            Dim screen(part.Count - 1) As PointF
            For k As Integer = 0 To part.Count - 1
                Transformation.FromMapXY(part(k)(0), part(k)(1), screen(k).X, screen(k).Y)
            Next
            If screen.Length = 1 Then
                Dim r As Single = If(bigPoints, 4.0F, 2.5F)
                g.DrawRectangle(pen, screen(0).X - r, screen(0).Y - r, 2 * r, 2 * r)
            ElseIf closed AndAlso screen.Length > 2 Then
                g.DrawPolygon(pen, screen)
            ElseIf screen.Length > 1 Then
                g.DrawLines(pen, screen)
            End If
        Next
    End Sub

    ' ---- events to the active tool ----

    Private Shared Function ButtonCode(ByVal b As MouseButtons) As Integer
        Dim code As Integer = 0
        If (b And MouseButtons.Left) <> 0 Then code = code Or 1
        If (b And MouseButtons.Right) <> 0 Then code = code Or 2
        If (b And MouseButtons.Middle) <> 0 Then code = code Or 4
        Return code
    End Function

    Private Shared Function ShiftCode() As Integer
        Dim code As Integer = 0
        If (ModifierKeys And Keys.Shift) <> 0 Then code = code Or 1
        If (ModifierKeys And Keys.Control) <> 0 Then code = code Or 2
        If (ModifierKeys And Keys.Alt) <> 0 Then code = code Or 4
        Return code
    End Function

    Private Sub ToTool(ByVal action As Action(Of BaseTool))
        If ActiveTool Is Nothing Then Exit Sub
        Try
            action(ActiveTool)
        Catch ex As Exception
            RaiseEvent ToolFailed(ex)
        End Try
    End Sub

    Private Sub TrackLocation(ByVal x As Integer, ByVal y As Integer)
        Dim p As IPoint = Transformation.ToMapPoint(x, y)
        m_app.MxDocument.SetCurrentLocation(p)
        RaiseEvent MouseMapMoved(p.X, p.Y)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        TrackLocation(e.X, e.Y)
        If ActiveTool Is Nothing AndAlso e.Button = MouseButtons.Middle Then Exit Sub
        ToTool(Sub(t) t.OnMouseDown(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        TrackLocation(e.X, e.Y)
        ToTool(Sub(t) t.OnMouseMove(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        TrackLocation(e.X, e.Y)
        ToTool(Sub(t) t.OnMouseUp(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
    End Sub

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        ToTool(Sub(t) t.OnDblClick())
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ZoomAt(e.X, e.Y, If(e.Delta > 0, 0.8, 1.25))
    End Sub

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Return True
    End Function

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ToTool(Sub(t) t.OnKeyDown(CInt(e.KeyCode), ShiftCode()))
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        ToTool(Sub(t) t.OnKeyUp(CInt(e.KeyCode), ShiftCode()))
    End Sub
End Class
