' Stand-in for the host object library's Envelope / EnvelopeClass coclass (an axis-aligned rectangle).
Namespace ESRI.ArcGIS.Geometry

    Public Class Envelope
        Inherits GeometryCore
        Implements IEnvelope, IArea

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                If IsEmpty Then Return 0
                Return Width * Height
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Dim c = GeomOps.NewPoint((m_XMin + m_XMax) / 2, (m_YMin + m_YMax) / 2)
                c.m_SR = m_SR
                Return c
            End Get
        End Property

        Friend m_XMin As Double = Double.NaN
        Friend m_YMin As Double = Double.NaN
        Friend m_XMax As Double = Double.NaN
        Friend m_YMax As Double = Double.NaN

        Public Property XMin As Double Implements IEnvelope.XMin
            Get
                Return m_XMin
            End Get
            Set(value As Double)
                m_XMin = value
            End Set
        End Property

        Public Property YMin As Double Implements IEnvelope.YMin
            Get
                Return m_YMin
            End Get
            Set(value As Double)
                m_YMin = value
            End Set
        End Property

        Public Property XMax As Double Implements IEnvelope.XMax
            Get
                Return m_XMax
            End Get
            Set(value As Double)
                m_XMax = value
            End Set
        End Property

        Public Property YMax As Double Implements IEnvelope.YMax
            Get
                Return m_YMax
            End Get
            Set(value As Double)
                m_YMax = value
            End Set
        End Property

        ''' <summary>
        ''' Width here only subtracts XMin from XMax, and Height only subtracts YMin from YMax, and
        ''' neither property has a setter, unlike ArcObjects, where IEnvelope.Width and
        ''' IEnvelope.Height can also be set.
        ''' </summary>
        Public ReadOnly Property Width As Double Implements IEnvelope.Width
            Get
                Return m_XMax - m_XMin
            End Get
        End Property

        Public ReadOnly Property Height As Double Implements IEnvelope.Height
            Get
                Return m_YMax - m_YMin
            End Get
        End Property

        Public Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double) Implements IEnvelope.PutCoords
            m_XMin = Math.Min(XMin, XMax) : m_XMax = Math.Max(XMin, XMax)
            m_YMin = Math.Min(YMin, YMax) : m_YMax = Math.Max(YMin, YMax)
        End Sub

        ''' <summary>Grows (or shrinks) the envelope about its centre: by dx and dy on each side, or by the factors
        ''' dx and dy of its width and height when asRatio is True.</summary>
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If IsEmpty Then Return
            If asRatio Then
                Dim cx = (m_XMin + m_XMax) / 2, cy = (m_YMin + m_YMax) / 2
                Dim hw = Width / 2 * dx, hh = Height / 2 * dy
                m_XMin = cx - hw : m_XMax = cx + hw : m_YMin = cy - hh : m_YMax = cy + hh
            Else
                m_XMin -= dx : m_XMax += dx : m_YMin -= dy : m_YMax += dy
            End If
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(m_XMin) OrElse Double.IsNaN(m_YMin) OrElse Double.IsNaN(m_XMax) OrElse Double.IsNaN(m_YMax)
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            m_XMin = Double.NaN : m_YMin = Double.NaN : m_XMax = Double.NaN : m_YMax = Double.NaN
        End Sub

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Return CType(CloneCore(), IEnvelope)
            End Get
        End Property

        Friend Overrides Function AllPoints() As List(Of Point)
            Return New List(Of Point)
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim e As New Envelope
            CopyCoreTo(e)
            e.m_XMin = m_XMin : e.m_YMin = m_YMin : e.m_XMax = m_XMax : e.m_YMax = m_YMax
            Return e
        End Function

    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

End Namespace
