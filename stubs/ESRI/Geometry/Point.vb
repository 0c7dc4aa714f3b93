' Stand-in for the host object library's Point coclass (Point / PointClass).
Namespace ESRI.ArcGIS.Geometry

    Public Class Point
        Inherits HighLevelGeometry
        Implements IPoint

        Friend m_X As Double = Double.NaN
        Friend m_Y As Double = Double.NaN
        Friend m_Z As Double = Double.NaN
        Friend m_M As Double = Double.NaN

        Public Property X As Double Implements IPoint.X
            Get
                Return m_X
            End Get
            Set(value As Double)
                m_X = value
            End Set
        End Property

        Public Property Y As Double Implements IPoint.Y
            Get
                Return m_Y
            End Get
            Set(value As Double)
                m_Y = value
            End Set
        End Property

        Public Property Z As Double Implements IPoint.Z
            Get
                Return m_Z
            End Get
            Set(value As Double)
                m_Z = value
            End Set
        End Property

        Public Property M As Double Implements IPoint.M
            Get
                Return m_M
            End Get
            Set(value As Double)
                m_M = value
            End Set
        End Property

        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            m_X = X
            m_Y = Y
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(m_X) OrElse Double.IsNaN(m_Y)
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            m_X = Double.NaN : m_Y = Double.NaN : m_Z = Double.NaN : m_M = Double.NaN
        End Sub

        Friend Overrides Function AllPoints() As List(Of Point)
            Return New List(Of Point) From {Me}
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim p As New Point
            CopyCoreTo(p)
            p.m_X = m_X : p.m_Y = m_Y : p.m_Z = m_Z : p.m_M = m_M
            Return p
        End Function

    End Class

    Public Class PointClass
        Inherits Point
    End Class

End Namespace
