' Stand-in for the charting library of the forms (System.Windows.Forms.DataVisualization.Charting): the Chart control,
' which keeps its areas, series and legends and paints itself (axes from the data range, one polyline, point set,
' area or column set per series, axis titles, legend), and finds the point under the mouse.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _areas As ChartAreaCollection
        Private ReadOnly _series As SeriesCollection
        Private ReadOnly _legends As LegendCollection
        Private _initializing As Boolean
        ' Where each point was drawn at the last paint, for HitTest.
        Friend ReadOnly Drawn As New List(Of KeyValuePair(Of PointF, HitTestResult))

        Public Sub New()
            _areas = New ChartAreaCollection(Me)
            _series = New SeriesCollection(Me)
            _legends = New LegendCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
            BackColor = Color.White
        End Sub

        Public ReadOnly Property ChartAreas As ChartAreaCollection
            Get
                Return _areas
            End Get
        End Property

        Public ReadOnly Property Series As SeriesCollection
            Get
                Return _series
            End Get
        End Property

        Public ReadOnly Property Legends As LegendCollection
            Get
                Return _legends
            End Get
        End Property

        ''' <summary>
        ''' The library's default palette is BrightPastel; this stub starts with Bright, whose
        ''' sixteen colours are the ones in DefaultColors.
        ''' </summary>
        Public Property Palette As ChartColorPalette = ChartColorPalette.Bright
        Public Property PaletteCustomColors As Color() = New Color() {}
        Public Property BorderlineColor As Color = Color.Empty

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Invalidate()
        End Sub

        ''' <summary>The series and point drawn nearest to (x, y), within a few pixels; PointIndex -1 when none.</summary>
        Public Function HitTest(x As Integer, y As Integer) As HitTestResult
            ' The library's HitTest checks the regions of the chart's elements (data points,
            ' columns, markers, legend items, axes, titles) and reports which kind of element was
            ' hit. This stub only looks at the centres of the points drawn at the last paint, in
            ' Drawn. It takes the nearest one within 8 pixels; the test uses <=, so on a tie the
            ' point drawn later wins. The result carries only Series and PointIndex, with no
            ' element type, and nothing is found before the first paint.
            Dim best As HitTestResult = Nothing
            Dim bestD As Double = 8 * 8
            For Each kv In Drawn
                Dim dx As Double = kv.Key.X - x, dy As Double = kv.Key.Y - y
                If dx * dx + dy * dy <= bestD Then
                    bestD = dx * dx + dy * dy
                    best = kv.Value
                End If
            Next
            If best Is Nothing Then Return New HitTestResult()
            Return New HitTestResult() With {.Series = best.Series, .PointIndex = best.PointIndex}
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _initializing Then Return
            ChartPainter.Paint(Me, e.Graphics)
        End Sub
    End Class

    ''' <summary>Draws a chart: legend strip, then each visible area with its axes, grid and series.</summary>
    Friend Module ChartPainter

        Private ReadOnly DefaultColors As Color() = {Color.Green, Color.Blue, Color.Purple, Color.Lime, Color.Fuchsia,
            Color.Teal, Color.Yellow, Color.Gray, Color.Aqua, Color.Navy, Color.Maroon, Color.Red, Color.Olive,
            Color.Silver, Color.Tomato, Color.Moccasin}
        Private ReadOnly PastelColors As Color() = {Color.SkyBlue, Color.LimeGreen, Color.MediumOrchid, Color.LightCoral,
            Color.SteelBlue, Color.YellowGreen, Color.Turquoise, Color.HotPink, Color.Khaki, Color.Tan, Color.DarkSeaGreen,
            Color.CornflowerBlue, Color.Plum, Color.CadetBlue, Color.PeachPuff, Color.LightSalmon}

        Friend Function SeriesColor(chart As Chart, s As Series) As Color
            If Not s.Color.IsEmpty Then Return s.Color
            Dim i As Integer = chart.Series.IndexOf(s)
            Dim colors As Color() = DefaultColors
            If chart.Palette = ChartColorPalette.Pastel Then colors = PastelColors
            If chart.Palette = ChartColorPalette.None AndAlso chart.PaletteCustomColors IsNot Nothing AndAlso
               chart.PaletteCustomColors.Length > 0 Then colors = chart.PaletteCustomColors
            ' Only Bright, Pastel and None with custom colours are handled here. Every other
            ' library palette, such as BrightPastel, Berry, Chocolate or EarthTones, falls back to
            ' the Bright colours in this stub. The library instead uses that palette's own
            ' colours.
            Return colors(Math.Max(i, 0) Mod colors.Length)
        End Function

        Friend Sub Paint(chart As Chart, g As Graphics)
            chart.Drawn.Clear()
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim bounds As Rectangle = chart.ClientRectangle
            If Not chart.BorderlineColor.IsEmpty Then
                Using p As New Pen(chart.BorderlineColor)
                    g.DrawRectangle(p, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
                End Using
            End If
            Dim rest As RectangleF = RectangleF.Inflate(bounds, -2, -2)
            ' Only the first legend of the collection is drawn in this stub, while the library
            ' draws every legend in Legends. A series is listed when its Legend is empty or names
            ' that first legend. The legend's Enabled setting, alignment and title are not applied
            ' here.
            If chart.Legends.Count > 0 Then rest = DrawLegend(chart, g, chart.Legends(0), rest)

            Dim areas As New List(Of ChartArea)
            For Each a As ChartArea In chart.ChartAreas
                If a.Visible Then areas.Add(a)
            Next
            For i As Integer = 0 To areas.Count - 1
                Dim a As ChartArea = areas(i)
                Dim r As RectangleF
                If Not a.Position.Auto AndAlso a.Position.Width > 0 AndAlso a.Position.Height > 0 Then
                    r = New RectangleF(rest.X + rest.Width * a.Position.X / 100.0F, rest.Y + rest.Height * a.Position.Y / 100.0F,
                                       rest.Width * a.Position.Width / 100.0F, rest.Height * a.Position.Height / 100.0F)
                Else
                    Dim h As Single = rest.Height / areas.Count
                    r = New RectangleF(rest.X, rest.Y + i * h, rest.Width, h)
                End If
                DrawArea(chart, g, a, r, i = 0)
            Next
        End Sub

        Private Function LegendItems(chart As Chart, legend As Legend) As List(Of Series)
            Dim items As New List(Of Series)
            For Each s As Series In chart.Series
                If s.IsVisibleInLegend AndAlso (s.Legend = "" OrElse s.Legend = legend.Name) Then items.Add(s)
            Next
            If legend.LegendItemOrder = LegendItemOrder.ReversedSeriesOrder Then items.Reverse()
            Return items
        End Function

        Private Function ItemText(s As Series) As String
            Return If(s.LegendText <> "", s.LegendText, s.Name)
        End Function

        ''' <summary>Draws the legend along its docking side and returns the room left for the areas.</summary>
        Private Function DrawLegend(chart As Chart, g As Graphics, legend As Legend, r As RectangleF) As RectangleF
            Dim items As List(Of Series) = LegendItems(chart, legend)
            If items.Count = 0 Then Return r
            Dim font As Font = If(legend.Font, chart.Font)
            Dim lh As Single = font.GetHeight(g) + 4
            Const sw As Single = 18
            Dim widths As New List(Of Single)
            For Each s In items
                widths.Add(sw + 6 + g.MeasureString(ItemText(s), font).Width + 10)
            Next
            Dim positions As New List(Of PointF)
            Dim room As RectangleF
            If legend.Docking = Docking.Top OrElse legend.Docking = Docking.Bottom Then
                ' Items in rows across the width.
                Dim x As Single = 0, rows As Integer = 1
                Dim rowPos As New List(Of PointF)
                For Each w In widths
                    If x > 0 AndAlso x + w > r.Width Then
                        x = 0
                        rows += 1
                    End If
                    rowPos.Add(New PointF(x, (rows - 1) * lh))
                    x += w
                Next
                Dim height As Single = rows * lh + 4
                Dim top As Single = If(legend.Docking = Docking.Top, r.Top, r.Bottom - height)
                For Each p In rowPos
                    positions.Add(New PointF(r.Left + p.X + 4, top + 2 + p.Y))
                Next
                room = If(legend.Docking = Docking.Top,
                          New RectangleF(r.X, r.Y + height, r.Width, r.Height - height),
                          New RectangleF(r.X, r.Y, r.Width, r.Height - height))
            Else
                ' Items in a column at the side.
                Dim width As Single = 0
                For Each w In widths
                    width = Math.Max(width, w)
                Next
                width = Math.Min(width + 4, r.Width / 2)
                Dim left As Single = If(legend.Docking = Docking.Left, r.Left, r.Right - width)
                For i As Integer = 0 To items.Count - 1
                    positions.Add(New PointF(left + 2, r.Top + 4 + i * lh))
                Next
                room = If(legend.Docking = Docking.Left,
                          New RectangleF(r.X + width, r.Y, r.Width - width, r.Height),
                          New RectangleF(r.X, r.Y, r.Width - width, r.Height))
            End If
            For i As Integer = 0 To items.Count - 1
                Dim s As Series = items(i)
                Dim p As PointF = positions(i)
                Dim c As Color = SeriesColor(chart, s)
                Dim midY As Single = p.Y + lh / 2 - 2
                If IsLineType(s.ChartType) Then
                    Using pen As New Pen(c, Math.Max(2, s.BorderWidth))
                        g.DrawLine(pen, p.X, midY, p.X + sw, midY)
                    End Using
                Else
                    Using b As New SolidBrush(c)
                        g.FillRectangle(b, p.X + 3, midY - 5, sw - 6, 10)
                    End Using
                End If
                Using b As New SolidBrush(chart.ForeColor)
                    g.DrawString(ItemText(s), font, b, p.X + sw + 4, p.Y)
                End Using
            Next
            Return room
        End Function

        Private Function IsLineType(t As SeriesChartType) As Boolean
            Return t = SeriesChartType.Line OrElse t = SeriesChartType.Spline
        End Function

        ''' <summary>A point is placed by its index (1, 2, ...) when its series has text X values.</summary>
        Private Function IsIndexed(s As Series) As Boolean
            If s.XValueType = ChartValueType.String Then Return True
            For Each p As DataPoint In s.Points
                If p.AxisLabel <> "" Then Return True
            Next
            Return False
        End Function

        Private Function XOf(s As Series, i As Integer, indexed As Boolean) As Double
            Return If(indexed, i + 1, s.Points(i).XValue)
        End Function

        Private Function YOf(p As DataPoint) As Double
            Return If(p.YValues IsNot Nothing AndAlso p.YValues.Length > 0, p.YValues(0), 0.0)
        End Function

        ''' <summary>The range an axis shows: its Minimum/Maximum where set, else the data range widened to round steps.</summary>
        Private Structure Scale
            Public Min As Double
            Public Max As Double
            Public [Step] As Double
            Public Used As Boolean
        End Structure

        Private Function MakeScale(axis As Axis, dataMin As Double, dataMax As Double, indexed As Boolean) As Scale
            Dim sc As New Scale()
            If Double.IsInfinity(dataMin) OrElse Double.IsInfinity(dataMax) Then
                dataMin = 0
                dataMax = 1
            End If
            If dataMax - dataMin < 0.000000001 Then
                dataMin -= If(indexed, 0.5, Math.Max(1, Math.Abs(dataMin) * 0.1))
                dataMax += If(indexed, 0.5, Math.Max(1, Math.Abs(dataMax) * 0.1))
            End If
            Dim st As Double = axis.Interval
            If Not st > 0 Then st = NiceStep((If(Double.IsNaN(axis.Maximum), dataMax, axis.Maximum) -
                                             If(Double.IsNaN(axis.Minimum), dataMin, axis.Minimum)) / 6)
            If indexed Then st = Math.Max(1, Math.Round(st))
            sc.Step = st
            If indexed Then
                sc.Min = If(Double.IsNaN(axis.Minimum), 0, axis.Minimum)
                sc.Max = If(Double.IsNaN(axis.Maximum), Math.Ceiling(dataMax) + 1, axis.Maximum)
            Else
                sc.Min = If(Double.IsNaN(axis.Minimum), Math.Floor(dataMin / st) * st, axis.Minimum)
                sc.Max = If(Double.IsNaN(axis.Maximum), Math.Ceiling(dataMax / st) * st, axis.Maximum)
            End If
            If sc.Max <= sc.Min Then sc.Max = sc.Min + st
            Return sc
        End Function

        Private Function NiceStep(raw As Double) As Double
            If Not raw > 0 OrElse Double.IsInfinity(raw) Then Return 1
            Dim p As Double = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim f As Double = raw / p
            If f <= 1 Then Return p
            If f <= 2 Then Return 2 * p
            If f <= 5 Then Return 5 * p
            Return 10 * p
        End Function

        Private Function FormatValue(v As Double, fmt As String) As String
            If Math.Abs(v) < 0.0000000001 Then v = 0
            If fmt <> "" Then
                Try
                    Return v.ToString(fmt)
                Catch ex As FormatException
                End Try
            End If
            Return v.ToString("G6")
        End Function

        Private Sub DrawArea(chart As Chart, g As Graphics, area As ChartArea, r As RectangleF, isFirst As Boolean)
            Dim list As New List(Of Series)
            For Each s As Series In chart.Series
                If s.ChartArea = area.Name OrElse (s.ChartArea = "" AndAlso isFirst) Then list.Add(s)
            Next
            Dim indexed As Boolean = False
            For Each s In list
                If IsIndexed(s) Then indexed = True
            Next

            ' Data ranges.
            Dim xMin As Double = Double.PositiveInfinity, xMax As Double = Double.NegativeInfinity
            Dim yMin(1) As Double, yMax(1) As Double
            Dim hasY(1) As Boolean
            yMin(0) = Double.PositiveInfinity : yMin(1) = Double.PositiveInfinity
            yMax(0) = Double.NegativeInfinity : yMax(1) = Double.NegativeInfinity
            For Each s In list
                Dim k As Integer = If(s.YAxisType = AxisType.Secondary, 1, 0)
                hasY(k) = True
                If s.ChartType = SeriesChartType.Column OrElse s.ChartType = SeriesChartType.Area Then
                    yMin(k) = Math.Min(yMin(k), 0) : yMax(k) = Math.Max(yMax(k), 0)
                End If
                For i As Integer = 0 To s.Points.Count - 1
                    Dim x As Double = XOf(s, i, indexed), y As Double = YOf(s.Points(i))
                    If Double.IsNaN(x) OrElse Double.IsNaN(y) Then Continue For
                    xMin = Math.Min(xMin, x) : xMax = Math.Max(xMax, x)
                    yMin(k) = Math.Min(yMin(k), y) : yMax(k) = Math.Max(yMax(k), y)
                Next
            Next
            Dim sx As Scale = MakeScale(area.AxisX, xMin, xMax, indexed)
            Dim sy As Scale = MakeScale(area.AxisY, yMin(0), yMax(0), False)
            Dim sy2 As Scale = MakeScale(area.AxisY2, yMin(1), yMax(1), False)
            Dim showY2 As Boolean = area.AxisY2.Enabled = AxisEnabled.True OrElse (hasY(1) AndAlso area.AxisY2.Enabled = AxisEnabled.Auto)

            ' Plot rectangle inside the margins for labels and titles.
            Dim font As Font = If(area.AxisX.LabelStyle.Font, chart.Font)
            Dim fh As Single = font.GetHeight(g)
            Dim left As Single = 8 + g.MeasureString(FormatValue(-Math.Max(Math.Abs(sy.Min), Math.Abs(sy.Max)), area.AxisY.LabelStyle.Format), font).Width
            If area.AxisY.Title <> "" Then left += fh + 4
            Dim right As Single = 12
            If showY2 Then
                right = 8 + g.MeasureString(FormatValue(-Math.Max(Math.Abs(sy2.Min), Math.Abs(sy2.Max)), area.AxisY2.LabelStyle.Format), font).Width
                If area.AxisY2.Title <> "" Then right += fh + 4
            End If
            Dim bottom As Single = fh + 8
            If area.AxisX.Title <> "" Then bottom += fh + 4
            Dim plot As New RectangleF(r.X + left, r.Y + 6, r.Width - left - right, r.Height - 6 - bottom)
            If plot.Width < 10 OrElse plot.Height < 10 Then Return

            If Not area.BackColor.IsEmpty Then
                Using b As New SolidBrush(area.BackColor)
                    g.FillRectangle(b, plot)
                End Using
            End If

            Dim mapX = Function(v As Double) CSng(plot.Left + (v - sx.Min) / (sx.Max - sx.Min) * plot.Width)
            Dim mapY = Function(v As Double, k As Integer)
                           Dim s As Scale = If(k = 1, sy2, sy)
                           Return CSng(plot.Bottom - (v - s.Min) / (s.Max - s.Min) * plot.Height)
                       End Function

            Using textBrush As New SolidBrush(chart.ForeColor)
                ' X grid and labels.
                Dim xLabels As New Dictionary(Of Integer, String)
                If indexed Then
                    For Each s In list
                        For i As Integer = 0 To s.Points.Count - 1
                            If Not xLabels.ContainsKey(i + 1) Then xLabels(i + 1) = s.Points(i).AxisLabel
                        Next
                    Next
                End If
                Dim xStep As Double = sx.Step
                If indexed Then
                    ' Thin the labels so that they do not overlap.
                    Dim widest As Single = 20
                    For Each t In xLabels.Values
                        widest = Math.Max(widest, g.MeasureString(t, font).Width + 4)
                    Next
                    Dim perUnit As Double = plot.Width / (sx.Max - sx.Min)
                    xStep = Math.Max(xStep, Math.Ceiling(widest / perUnit))
                End If
                Dim first As Double = If(indexed, Math.Max(1, Math.Ceiling(sx.Min)), Math.Ceiling(sx.Min / xStep - 0.000001) * xStep)
                Dim n As Integer = 0
                Dim v As Double = first
                While v <= sx.Max + xStep * 0.000001 AndAlso n < 500
                    Dim px As Single = mapX(v)
                    If area.AxisX.MajorGrid.Enabled Then
                        Using p As New Pen(area.AxisX.MajorGrid.LineColor)
                            g.DrawLine(p, px, plot.Top, px, plot.Bottom)
                        End Using
                    End If
                    Dim text As String
                    If indexed Then
                        text = ""
                        xLabels.TryGetValue(CInt(Math.Round(v)), text)
                        If text Is Nothing Then text = ""
                    Else
                        text = FormatValue(v, area.AxisX.LabelStyle.Format)
                    End If
                    Dim size As SizeF = g.MeasureString(text, font)
                    g.DrawString(text, font, textBrush, px - size.Width / 2, plot.Bottom + 3)
                    v += xStep
                    n += 1
                End While

                ' Y grids and labels (primary at the left, secondary at the right).
                DrawYAxis(g, area.AxisY, sy, plot, font, textBrush, False, True, Function(y) mapY(y, 0))
                If showY2 Then DrawYAxis(g, area.AxisY2, sy2, plot, font, textBrush, True, Not hasY(0), Function(y) mapY(y, 1))

                ' Plot frame.
                Using p As New Pen(If(area.BorderColor.IsEmpty, Color.Black, area.BorderColor))
                    g.DrawRectangle(p, plot.X, plot.Y, plot.Width, plot.Height)
                End Using

                ' Axis titles.
                If area.AxisX.Title <> "" Then
                    Dim tf As Font = If(area.AxisX.TitleFont, chart.Font)
                    Dim size As SizeF = g.MeasureString(area.AxisX.Title, tf)
                    g.DrawString(area.AxisX.Title, tf, textBrush, plot.Left + (plot.Width - size.Width) / 2, r.Bottom - size.Height - 1)
                End If
                If area.AxisY.Title <> "" Then DrawVerticalTitle(g, area.AxisY, chart.Font, textBrush, r.Left + 1, plot)
                If showY2 AndAlso area.AxisY2.Title <> "" Then
                    Dim tf As Font = If(area.AxisY2.TitleFont, chart.Font)
                    DrawVerticalTitle(g, area.AxisY2, chart.Font, textBrush, r.Right - tf.GetHeight(g) - 1, plot)
                End If

                ' Series.
                Dim state As GraphicsState = g.Save()
                g.SetClip(RectangleF.Inflate(plot, 1, 1))
                Dim columns As List(Of Series) = list.FindAll(Function(s) s.ChartType = SeriesChartType.Column)
                For Each s In list
                    Dim k As Integer = If(s.YAxisType = AxisType.Secondary, 1, 0)
                    Dim c As Color = SeriesColor(chart, s)
                    Dim pts As New List(Of PointF)
                    Dim idx As New List(Of Integer)
                    For i As Integer = 0 To s.Points.Count - 1
                        Dim x As Double = XOf(s, i, indexed), y As Double = YOf(s.Points(i))
                        If Double.IsNaN(x) OrElse Double.IsNaN(y) Then Continue For
                        pts.Add(New PointF(mapX(x), mapY(y, k)))
                        idx.Add(i)
                    Next
                    Select Case s.ChartType
                        ' A Spline series is drawn here as straight segments between its points,
                        ' just like Line, whereas the library draws a smoothed curve through them.
                        Case SeriesChartType.Line, SeriesChartType.Spline
                            If pts.Count > 1 Then
                                Using p As New Pen(c, Math.Max(1, s.BorderWidth))
                                    g.DrawLines(p, pts.ToArray())
                                End Using
                            End If
                            If s.MarkerStyle <> MarkerStyle.None Then DrawMarkers(g, s, c, pts, idx)
                        Case SeriesChartType.Area
                            If pts.Count > 1 Then
                                Dim baseY As Single = mapY(Math.Max(If(k = 1, sy2, sy).Min, Math.Min(0, If(k = 1, sy2, sy).Max)), k)
                                Dim poly As New List(Of PointF)(pts)
                                poly.Add(New PointF(pts(pts.Count - 1).X, baseY))
                                poly.Add(New PointF(pts(0).X, baseY))
                                Using b As New SolidBrush(Color.FromArgb(160, c))
                                    g.FillPolygon(b, poly.ToArray())
                                End Using
                                Using p As New Pen(c)
                                    g.DrawLines(p, pts.ToArray())
                                End Using
                            End If
                        Case SeriesChartType.Column
                            Dim unit As Double = plot.Width / Math.Max(1, sx.Max - sx.Min)
                            If Not indexed AndAlso s.Points.Count > 1 Then unit = plot.Width / (s.Points.Count + 1)
                            Dim w As Single = CSng(Math.Max(2, unit * 0.7 / Math.Max(1, columns.Count)))
                            Dim off As Single = CSng((columns.IndexOf(s) - (columns.Count - 1) / 2.0) * w)
                            Dim baseY As Single = mapY(Math.Max(If(k = 1, sy2, sy).Min, Math.Min(0, If(k = 1, sy2, sy).Max)), k)
                            For j As Integer = 0 To pts.Count - 1
                                Dim pc As Color = If(s.Points(idx(j)).Color.IsEmpty, c, s.Points(idx(j)).Color)
                                Using b As New SolidBrush(pc)
                                    Dim top As Single = Math.Min(pts(j).Y, baseY)
                                    g.FillRectangle(b, pts(j).X + off - w / 2, top, w, Math.Max(1, Math.Abs(baseY - pts(j).Y)))
                                End Using
                            Next
                        ' Point and FastPoint are drawn as markers, but in this stub so is every
                        ' other chart type, such as Pie, Bar, StackedColumn or Bubble. The library
                        ' instead draws each of those with its own shape and layout.
                        Case Else ' Point, FastPoint
                            DrawMarkers(g, s, c, pts, idx)
                    End Select
                    ' Point labels and hit-test positions.
                    For j As Integer = 0 To pts.Count - 1
                        Dim dp As DataPoint = s.Points(idx(j))
                        chart.Drawn.Add(New KeyValuePair(Of PointF, HitTestResult)(pts(j), New HitTestResult() With {.Series = s, .PointIndex = idx(j)}))
                        Dim label As String = If(dp.Label <> "", dp.Label, s.Label)
                        If label <> "" Then
                            Dim text As String = ExpandLabel(label, dp, XOf(s, idx(j), indexed))
                            Dim lf As Font = If(s.Font, chart.Font)
                            Dim size As SizeF = g.MeasureString(text, lf)
                            g.DrawString(text, lf, textBrush, pts(j).X - size.Width / 2, pts(j).Y - size.Height - 3)
                        End If
                    Next
                Next
                g.Restore(state)
            End Using
        End Sub

        Private Sub DrawYAxis(g As Graphics, axis As Axis, sc As Scale, plot As RectangleF, font As Font, textBrush As Brush,
                              atRight As Boolean, grid As Boolean, map As Func(Of Double, Single))
            Dim lf As Font = If(axis.LabelStyle.Font, font)
            Dim v As Double = Math.Ceiling(sc.Min / sc.Step - 0.000001) * sc.Step
            Dim n As Integer = 0
            While v <= sc.Max + sc.Step * 0.000001 AndAlso n < 500
                Dim py As Single = map(v)
                If grid AndAlso axis.MajorGrid.Enabled Then
                    Using p As New Pen(axis.MajorGrid.LineColor)
                        g.DrawLine(p, plot.Left, py, plot.Right, py)
                    End Using
                End If
                Dim text As String = FormatValue(v, axis.LabelStyle.Format)
                Dim size As SizeF = g.MeasureString(text, lf)
                Dim x As Single = If(atRight, plot.Right + 3, plot.Left - size.Width - 3)
                g.DrawString(text, lf, textBrush, x, py - size.Height / 2)
                v += sc.Step
                n += 1
            End While
        End Sub

        Private Sub DrawVerticalTitle(g As Graphics, axis As Axis, fallback As Font, brush As Brush, x As Single, plot As RectangleF)
            Dim tf As Font = If(axis.TitleFont, fallback)
            Dim size As SizeF = g.MeasureString(axis.Title, tf)
            Dim state As GraphicsState = g.Save()
            g.TranslateTransform(x, plot.Top + (plot.Height + size.Width) / 2)
            g.RotateTransform(-90)
            g.DrawString(axis.Title, tf, brush, 0, 0)
            g.Restore(state)
        End Sub

        Private Sub DrawMarkers(g As Graphics, s As Series, c As Color, pts As List(Of PointF), idx As List(Of Integer))
            Dim size As Single = Math.Max(2, s.MarkerSize)
            For j As Integer = 0 To pts.Count - 1
                Dim pc As Color = s.Points(idx(j)).Color
                If pc.IsEmpty Then pc = If(s.MarkerColor.IsEmpty, c, s.MarkerColor)
                Dim rect As New RectangleF(pts(j).X - size / 2, pts(j).Y - size / 2, size, size)
                Using b As New SolidBrush(pc)
                    ' The library draws each MarkerStyle with its own shape (Diamond, Triangle,
                    ' Cross, Star4 to Star10). This stub draws only a square for Square and a
                    ' circle for every other style. The markers are drawn even when MarkerStyle is
                    ' None and the series is Point or FastPoint.
                    If s.MarkerStyle = MarkerStyle.Square Then g.FillRectangle(b, rect) Else g.FillEllipse(b, rect)
                End Using
                If Not s.MarkerBorderColor.IsEmpty Then
                    Using p As New Pen(s.MarkerBorderColor, Math.Max(1, s.MarkerBorderWidth))
                        If s.MarkerStyle = MarkerStyle.Square Then g.DrawRectangle(p, rect.X, rect.Y, rect.Width, rect.Height) Else g.DrawEllipse(p, rect)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>Replaces the keywords #VALX, #VALY and #VAL (each with an optional {format}) and the text \n.</summary>
        Private Function ExpandLabel(label As String, p As DataPoint, x As Double) As String
            ' The library also expands other keywords in labels, such as #SERIESNAME, #AXISLABEL,
            ' #INDEX, #PERCENT, #TOTAL and #LEGENDTEXT. In this stub those are left in the text as
            ' they are written. #VALX falls back to the point's AxisLabel when it has one. The
            ' {format} is passed to Double.ToString, and a format it rejects gives the G6 form
            ' instead, through FormatValue.
            Dim text As String = Regex.Replace(label, "#(VALX|VALY|VAL)(\{([^}]*)\})?",
                Function(m)
                    Dim fmt As String = m.Groups(3).Value
                    If m.Groups(1).Value = "VALX" Then
                        If p.AxisLabel <> "" Then Return p.AxisLabel
                        Return FormatValue(p.XValue, fmt)
                    End If
                    Return FormatValue(YOf(p), fmt)
                End Function)
            Return text.Replace("\n", vbLf)
        End Function

    End Module

End Namespace
