' Stand-in for the host library's display (ESRI.ArcGIS.Display): the map window's display and its transformation
' between window pixels and map coordinates, colours and line symbols, and the rubber-band line feedback.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    ''' <summary>
    ''' In this stub the interface carries only these three members, while the ArcObjects
    ''' IDisplayTransformation also has bounds, scale, rotation and resolution among many others.
    ''' </summary>
    Public Interface IDisplayTransformation
        ''' <summary>The map point under the window pixel (x, y).</summary>
        Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint
        Sub FromMapPoint(ByVal mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer)
        Property VisibleBounds As IEnvelope
    End Interface

    Public Interface IDisplay
        ReadOnly Property DisplayTransformation As IDisplayTransformation
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
        ReadOnly Property hWnd As Integer
    End Interface

    Public Interface IAppDisplay
        Inherits IScreenDisplay
    End Interface

    ''' <summary>
    ''' Pixels to map and back: the window's size in pixels, the map point at its centre and the map units per pixel
    ''' (y grows upwards on the map and downwards in the window).
    ''' </summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation

        Private m_width As Integer = 800
        Private m_height As Integer = 600
        Private m_cx As Double
        Private m_cy As Double
        Private m_unitsPerPixel As Double = 1

        Public ReadOnly Property DeviceWidth As Integer
            Get
                Return m_width
            End Get
        End Property

        Public ReadOnly Property DeviceHeight As Integer
            Get
                Return m_height
            End Get
        End Property

        Public ReadOnly Property UnitsPerPixel As Double
            Get
                Return m_unitsPerPixel
            End Get
        End Property

        ''' <summary>Set by the host when its map window changes size; the centre and scale stay.</summary>
        Public Sub SetDeviceSize(ByVal width As Integer, ByVal height As Integer)
            m_width = Math.Max(1, width)
            m_height = Math.Max(1, height)
        End Sub

        ''' <summary>Shows the rectangle whole, centred, at the largest scale that fits the window.</summary>
        Public Sub FitBounds(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double)
            Dim w As Double = Math.Abs(xMax - xMin), h As Double = Math.Abs(yMax - yMin)
            m_cx = (xMin + xMax) / 2
            m_cy = (yMin + yMax) / 2
            Dim upp As Double = Math.Max(w / m_width, h / m_height)
            If upp <= 0 OrElse Double.IsNaN(upp) OrElse Double.IsInfinity(upp) Then upp = 1
            m_unitsPerPixel = upp
        End Sub

        Public Sub ToMapXY(ByVal x As Double, ByVal y As Double, ByRef mapX As Double, ByRef mapY As Double)
            mapX = m_cx + (x - m_width / 2.0) * m_unitsPerPixel
            mapY = m_cy - (y - m_height / 2.0) * m_unitsPerPixel
        End Sub

        Public Sub FromMapXY(ByVal mapX As Double, ByVal mapY As Double, ByRef x As Single, ByRef y As Single)
            x = CSng((mapX - m_cx) / m_unitsPerPixel + m_width / 2.0)
            y = CSng(m_height / 2.0 - (mapY - m_cy) / m_unitsPerPixel)
        End Sub

        ''' <summary>
        ''' The mapping here is only a scale and shift about the window centre, with no rotation,
        ''' whereas the ArcObjects display transformation also applies its Rotation.
        ''' </summary>
        Public Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim mx, my As Double
            ToMapXY(x, y, mx, my)
            Dim p As IPoint = New PointClass()
            p.PutCoords(mx, my)
            Return p
        End Function

        Public Sub FromMapPoint(ByVal mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer) Implements IDisplayTransformation.FromMapPoint
            Dim fx, fy As Single
            FromMapXY(mapPoint.X, mapPoint.Y, fx, fy)
            x = CInt(Math.Round(fx))
            y = CInt(Math.Round(fy))
        End Sub

        Public Property VisibleBounds As IEnvelope Implements IDisplayTransformation.VisibleBounds
            Get
                Dim x0, y0, x1, y1 As Double
                ToMapXY(0, m_height, x0, y0)
                ToMapXY(m_width, 0, x1, y1)
                Return MakeEnvelope(x0, y0, x1, y1)
            End Get
            Set(value As IEnvelope)
                If value Is Nothing OrElse value.IsEmpty Then Exit Property
                FitBounds(value.XMin, value.YMin, value.XMax, value.YMax)
            End Set
        End Property

        Public Shared Function MakeEnvelope(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double) As IEnvelope
            Dim e As IEnvelope = New EnvelopeClass()
            e.PutCoords(xMin, yMin, xMax, yMax)
            Return e
        End Function
    End Class

    ''' <summary>The map window's display; the host listens to Invalidated to repaint it.</summary>
    Public Class AppDisplay
        Implements IAppDisplay

        Private ReadOnly m_transformation As New DisplayTransformation()
        Private ReadOnly m_feedbacks As New List(Of NewLineFeedback)

        Public Event Invalidated As EventHandler

        ''' <summary>The host window's handle (0 until the host sets it).</summary>
        Public Property WindowHandle As Integer

        ''' <summary>The last snapped point shown by a snapping feedback, or Nothing.</summary>
        Public Property SnapMarker As IPoint

        Public ReadOnly Property DisplayTransformation As IDisplayTransformation Implements IDisplay.DisplayTransformation
            Get
                Return m_transformation
            End Get
        End Property

        Public ReadOnly Property Transformation As DisplayTransformation
            Get
                Return m_transformation
            End Get
        End Property

        Public ReadOnly Property hWnd As Integer Implements IScreenDisplay.hWnd
            Get
                Return WindowHandle
            End Get
        End Property

        ''' <summary>The line feedbacks being drawn on this display.</summary>
        Public ReadOnly Property Feedbacks As IList(Of NewLineFeedback)
            Get
                Return m_feedbacks.AsReadOnly()
            End Get
        End Property

        Friend Sub AddFeedback(ByVal f As NewLineFeedback)
            If Not m_feedbacks.Contains(f) Then m_feedbacks.Add(f)
            Invalidate()
        End Sub

        Friend Sub RemoveFeedback(ByVal f As NewLineFeedback)
            m_feedbacks.Remove(f)
            Invalidate()
        End Sub

        Public Sub Invalidate()
            RaiseEvent Invalidated(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Interface IColor
        Property RGB As Integer
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red As Integer
        Property Green As Integer
        Property Blue As Integer
    End Interface

    Public Class RgbColorClass
        Implements IRgbColor

        Public Property Red As Integer Implements IRgbColor.Red
        Public Property Green As Integer Implements IRgbColor.Green
        Public Property Blue As Integer Implements IRgbColor.Blue

        ''' <summary>Red in the low byte, then green, then blue.</summary>
        Public Property RGB As Integer Implements IColor.RGB
            Get
                Return (Red And 255) Or ((Green And 255) << 8) Or ((Blue And 255) << 16)
            End Get
            Set(value As Integer)
                Red = value And 255
                Green = (value >> 8) And 255
                Blue = (value >> 16) And 255
            End Set
        End Property

        Public Function ToColor() As System.Drawing.Color
            Return System.Drawing.Color.FromArgb(Red And 255, Green And 255, Blue And 255)
        End Function
    End Class

    Public Class RgbColor
        Inherits RgbColorClass
    End Class

    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
        esriSLSDash = 1
        esriSLSDot = 2
        esriSLSDashDot = 3
        esriSLSDashDotDot = 4
        esriSLSNull = 5
        esriSLSInsideFrame = 6
    End Enum

    Public Interface ISymbol
    End Interface

    Public Interface ILineSymbol
        Property Color As IColor
        Property Width As Double
    End Interface

    Public Interface ISimpleLineSymbol
        Inherits ILineSymbol
        Property Style As esriSimpleLineStyle
    End Interface

    Public Class SimpleLineSymbolClass
        Implements ISimpleLineSymbol, ISymbol

        Public Property Color As IColor = New RgbColorClass() Implements ILineSymbol.Color
        Public Property Width As Double = 1 Implements ILineSymbol.Width
        Public Property Style As esriSimpleLineStyle Implements ISimpleLineSymbol.Style
    End Class

    Public Interface INewLineFeedback
        Property Display As IScreenDisplay
        Property Symbol As ISymbol
        Sub Start(ByVal point As IPoint)
        Sub AddPoint(ByVal point As IPoint)
        Sub MoveTo(ByVal point As IPoint)
        ''' <summary>Ends the line and returns it: the started and added points (the moving end is dropped).</summary>
        Function [Stop]() As IPolyline
    End Interface

    ''' <summary>A rubber-band line: fixed vertices plus the point under the mouse, drawn by the host on its display.</summary>
    Public Class NewLineFeedback
        Implements INewLineFeedback

        Private ReadOnly m_points As New List(Of IPoint)
        Private m_current As IPoint
        Private m_display As IScreenDisplay

        Public Property Symbol As ISymbol = New SimpleLineSymbolClass() Implements INewLineFeedback.Symbol

        Public Property Display As IScreenDisplay Implements INewLineFeedback.Display
            Get
                Return m_display
            End Get
            Set(value As IScreenDisplay)
                m_display = value
            End Set
        End Property

        ''' <summary>The fixed vertices, then the moving end if any.</summary>
        Public Function DrawnPoints() As IList(Of IPoint)
            Dim all As New List(Of IPoint)(m_points)
            If m_current IsNot Nothing Then all.Add(m_current)
            Return all
        End Function

        Private Shared Function Copy(ByVal p As IPoint) As IPoint
            Dim c As IPoint = New PointClass()
            c.PutCoords(p.X, p.Y)
            Return c
        End Function

        ''' <summary>
        ''' This stub draws nothing itself: the line is shown only if Display is an AppDisplay,
        ''' which records the feedback and asks the host to repaint, unlike ArcObjects, where the
        ''' feedback draws itself on the screen display.
        ''' </summary>
        Public Sub Start(ByVal point As IPoint) Implements INewLineFeedback.Start
            m_points.Clear()
            m_points.Add(Copy(point))
            m_current = Nothing
            Dim d As AppDisplay = TryCast(m_display, AppDisplay)
            If d IsNot Nothing Then d.AddFeedback(Me)
        End Sub

        Public Sub AddPoint(ByVal point As IPoint) Implements INewLineFeedback.AddPoint
            m_points.Add(Copy(point))
            Repaint()
        End Sub

        Public Sub MoveTo(ByVal point As IPoint) Implements INewLineFeedback.MoveTo
            If point Is Nothing Then Exit Sub
            m_current = Copy(point)
            Repaint()
        End Sub

        Public Function [Stop]() As IPolyline Implements INewLineFeedback.Stop
            Dim d As AppDisplay = TryCast(m_display, AppDisplay)
            If d IsNot Nothing Then d.RemoveFeedback(Me)
            If m_points.Count < 2 Then
                m_points.Clear()
                m_current = Nothing
                Return Nothing
            End If
            Dim line As IPointCollection = New PolylineClass()
            For Each p As IPoint In m_points
                line.AddPoint(p)
            Next
            m_points.Clear()
            m_current = Nothing
            Return CType(line, IPolyline)
        End Function

        Private Sub Repaint()
            Dim d As AppDisplay = TryCast(m_display, AppDisplay)
            If d IsNot Nothing Then d.Invalidate()
        End Sub
    End Class

    Public Class NewLineFeedbackClass
        Inherits NewLineFeedback
    End Class

End Namespace
