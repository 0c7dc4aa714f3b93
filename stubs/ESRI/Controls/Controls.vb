' Stand-in for the host library's controls helpers (ESRI.ArcGIS.Controls): the hook helper, and snapping to the
' vertices and edges of the map's feature layers within a tolerance in pixels, with its on-screen feedback.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Controls

    Public Interface IHookHelper
        Property Hook As Object
        ReadOnly Property ActiveView As IActiveView
        ReadOnly Property FocusMap As IMap
    End Interface

    ''' <summary>Finds the map and view of a hook: the application (its document) or a document.</summary>
    Public Class HookHelperClass
        Implements IHookHelper

        Public Property Hook As Object Implements IHookHelper.Hook

        Private ReadOnly Property Document As IMxDocument
            Get
                ' Only an application, document, view or map hook is recognised here; the
                ' library's HookHelper also accepts its map, page layout and toolbar controls,
                ' which give Nothing in this stub.
                If TypeOf Hook Is IApplication Then Return TryCast(CType(Hook, IApplication).Document, IMxDocument)
                Return TryCast(Hook, IMxDocument)
            End Get
        End Property

        Public ReadOnly Property ActiveView As IActiveView Implements IHookHelper.ActiveView
            Get
                If Document IsNot Nothing Then Return Document.ActiveView
                Return TryCast(Hook, IActiveView)
            End Get
        End Property

        Public ReadOnly Property FocusMap As IMap Implements IHookHelper.FocusMap
            Get
                If Document IsNot Nothing Then Return Document.FocusMap
                Return TryCast(Hook, IMap)
            End Get
        End Property
    End Class

    Public Class HookHelper
        Inherits HookHelperClass
    End Class

    Public Enum esriSnappingType
        esriSnappingTypeNone = 0
        esriSnappingTypePoint = 1
        esriSnappingTypeEndpoint = 2
        esriSnappingTypeVertex = 4
        esriSnappingTypeEdge = 8
        esriSnappingTypeMidpoint = 16
        esriSnappingTypeTangent = 32
        esriSnappingTypeIntersection = 64
    End Enum

    Public Interface ISnappingResult
        ReadOnly Property Location As IPoint
        ReadOnly Property Type As esriSnappingType
        ''' <summary>What was snapped to, e.g. "Arcos: Vertex".</summary>
        ReadOnly Property Description As String
    End Interface

    Public Interface IPointSnapper
        ''' <summary>The nearest vertex, else the nearest edge, within the tolerance; Nothing when none is near.</summary>
        Function Snap(ByVal point As IPoint) As ISnappingResult
    End Interface

    Public Interface ISnappingEnvironment
        Property Enabled As Boolean
        ''' <summary>In pixels of the map window.</summary>
        Property Tolerance As Double
        ''' <summary>What to snap to: vertices, ends of parts and/or edges (flags).</summary>
        Property SnappingType As esriSnappingType
        ReadOnly Property PointSnapper As IPointSnapper
    End Interface

    Public Interface ISnappingFeedback
        Sub Initialize(ByVal hook As Object, ByVal snappingEnv As ISnappingEnvironment, ByVal drawFeedback As Boolean)
        ''' <summary>Shows the snapped point (or hides it when result is Nothing).</summary>
        Sub Update(ByVal result As ISnappingResult, ByVal hdc As Integer)
    End Interface

    Public Class SnappingResult
        Implements ISnappingResult

        Private ReadOnly m_location As IPoint
        Private ReadOnly m_type As esriSnappingType
        Private ReadOnly m_description As String

        Public Sub New(ByVal location As IPoint, ByVal type As esriSnappingType, ByVal description As String)
            m_location = location
            m_type = type
            m_description = description
        End Sub

        Public ReadOnly Property Location As IPoint Implements ISnappingResult.Location
            Get
                Return m_location
            End Get
        End Property

        Public ReadOnly Property Type As esriSnappingType Implements ISnappingResult.Type
            Get
                Return m_type
            End Get
        End Property

        Public ReadOnly Property Description As String Implements ISnappingResult.Description
            Get
                Return m_description
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The application's snapping environment (the extension named "ESRI Snapping"): snaps to the vertices and
    ''' edges of the visible feature layers of a map, within Tolerance pixels.
    ''' </summary>
    Public Class SnappingEnvironment
        Implements ISnappingEnvironment, IPointSnapper, IExtension

        Private ReadOnly m_map As Map

        Public Sub New(ByVal map As Map)
            m_map = map
        End Sub

        Public Property Enabled As Boolean = True Implements ISnappingEnvironment.Enabled
        Public Property Tolerance As Double = 10 Implements ISnappingEnvironment.Tolerance
        Public Property SnappingType As esriSnappingType = esriSnappingType.esriSnappingTypeVertex Or esriSnappingType.esriSnappingTypeEdge Implements ISnappingEnvironment.SnappingType

        Public ReadOnly Property PointSnapper As IPointSnapper Implements ISnappingEnvironment.PointSnapper
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IExtension.Name
            Get
                Return "ESRI Snapping"
            End Get
        End Property

        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        End Sub

        Public Sub Shutdown() Implements IExtension.Shutdown
        End Sub

        ''' <summary>
        ''' The midpoint, tangent, intersection and point flags are ignored here, and an endpoint
        ''' hit is reported with the vertex type. The library's snapper honours each of these flags
        ''' and reports the type it actually snapped to.
        ''' </summary>
        Public Function Snap(ByVal point As IPoint) As ISnappingResult Implements IPointSnapper.Snap
            If point Is Nothing OrElse Not Enabled Then Return Nothing
            Dim tol As Double = Tolerance * m_map.AppDisplay.Transformation.UnitsPerPixel
            Dim px As Double = point.X, py As Double = point.Y
            Dim vertices As Boolean = (SnappingType And esriSnappingType.esriSnappingTypeVertex) <> 0
            Dim ends As Boolean = (SnappingType And esriSnappingType.esriSnappingTypeEndpoint) <> 0
            Dim edges As Boolean = (SnappingType And esriSnappingType.esriSnappingTypeEdge) <> 0

            Dim bestVertex As Double = Double.MaxValue, vx, vy As Double, vLayer As String = Nothing
            Dim bestEdge As Double = Double.MaxValue, ex, ey As Double, eLayer As String = Nothing
            For Each fl As IFeatureLayer In m_map.FeatureLayers()
                If Not fl.Visible OrElse fl.FeatureClass Is Nothing Then Continue For
                Dim cursor As IFeatureCursor = fl.Search(Nothing, False)
                If cursor Is Nothing Then Continue For
                Dim f As IFeature = cursor.NextFeature()
                Do While f IsNot Nothing
                    For Each part As List(Of Double()) In GeometryParts.Of(f.Shape)
                        For i As Integer = 0 To part.Count - 1
                            Dim d As Double = Dist(px, py, part(i)(0), part(i)(1))
                            Dim isEnd As Boolean = (i = 0 OrElse i = part.Count - 1)
                            If (vertices OrElse (ends AndAlso isEnd)) AndAlso d <= tol AndAlso d < bestVertex Then
                                bestVertex = d : vx = part(i)(0) : vy = part(i)(1) : vLayer = fl.Name
                            End If
                            If edges AndAlso i > 0 Then
                                Dim qx, qy As Double
                                NearestOnSegment(px, py, part(i - 1)(0), part(i - 1)(1), part(i)(0), part(i)(1), qx, qy)
                                d = Dist(px, py, qx, qy)
                                If d <= tol AndAlso d < bestEdge Then
                                    bestEdge = d : ex = qx : ey = qy : eLayer = fl.Name
                                End If
                            End If
                        Next
                    Next
                    f = cursor.NextFeature()
                Loop
            Next

            Dim p As IPoint = New PointClass()
            If vLayer IsNot Nothing Then
                p.PutCoords(vx, vy)
                Return New SnappingResult(p, esriSnappingType.esriSnappingTypeVertex, vLayer & ": Vertex")
            ElseIf eLayer IsNot Nothing Then
                p.PutCoords(ex, ey)
                Return New SnappingResult(p, esriSnappingType.esriSnappingTypeEdge, eLayer & ": Edge")
            End If
            Return Nothing
        End Function

        Private Shared Function Dist(ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double) As Double
            Return Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        End Function

        Private Shared Sub NearestOnSegment(ByVal px As Double, ByVal py As Double, ByVal ax As Double, ByVal ay As Double,
                                            ByVal bx As Double, ByVal by As Double, ByRef qx As Double, ByRef qy As Double)
            Dim dx As Double = bx - ax, dy As Double = by - ay
            Dim len2 As Double = dx * dx + dy * dy
            Dim t As Double = 0
            If len2 > 0 Then t = Math.Max(0, Math.Min(1, ((px - ax) * dx + (py - ay) * dy) / len2))
            qx = ax + t * dx
            qy = ay + t * dy
        End Sub
    End Class

    ''' <summary>Shows the last snapped point on the map window of the hook.</summary>
    Public Class SnappingFeedbackClass
        Implements ISnappingFeedback

        Private m_display As AppDisplay
        Private m_draw As Boolean = True

        Public Sub Initialize(ByVal hook As Object, ByVal snappingEnv As ISnappingEnvironment, ByVal drawFeedback As Boolean) Implements ISnappingFeedback.Initialize
            Dim helper As New HookHelperClass With {.Hook = hook}
            If helper.ActiveView IsNot Nothing Then m_display = TryCast(helper.ActiveView.ScreenDisplay, AppDisplay)
            m_draw = drawFeedback
        End Sub

        ''' <summary>
        ''' The hdc argument is ignored here. The marker is stored on the display and a repaint is
        ''' queued, whereas the library draws the feedback at once through the given device context.
        ''' </summary>
        Public Sub Update(ByVal result As ISnappingResult, ByVal hdc As Integer) Implements ISnappingFeedback.Update
            If m_display Is Nothing OrElse Not m_draw Then Exit Sub
            Dim marker As IPoint = If(result Is Nothing, Nothing, result.Location)
            If marker Is Nothing AndAlso m_display.SnapMarker Is Nothing Then Exit Sub
            m_display.SnapMarker = marker
            m_display.Invalidate()
        End Sub
    End Class

    Public Class SnappingFeedback
        Inherits SnappingFeedbackClass
    End Class

End Namespace
