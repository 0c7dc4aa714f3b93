' Stand-in for the host object library's Geometry classes: the shared state (spatial reference, Z/M awareness)
' and the operators common to points, multipoints, polylines and polygons. Hidden bases, not host types.
Imports System.ComponentModel

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>State shared by every geometry of the stand-in.</summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public MustInherit Class GeometryCore
        Implements IGeometry, IZAware, IMAware

        Friend m_SR As ISpatialReference
        Friend m_ZAware As Boolean
        Friend m_MAware As Boolean

        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public MustOverride ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
        Public MustOverride Sub SetEmpty() Implements IGeometry.SetEmpty
        ''' <summary>Every vertex (and arc centre) as a mutable point, for moves, rotations and projections.</summary>
        Friend MustOverride Function AllPoints() As List(Of Point)
        Friend MustOverride Function CloneCore() As GeometryCore

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return m_SR
            End Get
            Set(value As ISpatialReference)
                m_SR = value
            End Set
        End Property

        Public Overridable ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Return GeomOps.EnvelopeOf(Me)
            End Get
        End Property

        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            If newReferenceSystem Is Nothing Then Return
            For Each p In AllPoints()
                SpatialReferenceMath.ProjectXY(m_SR, newReferenceSystem, p.m_X, p.m_Y)
            Next
            m_SR = newReferenceSystem
        End Sub

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return m_ZAware
            End Get
            Set(value As Boolean)
                m_ZAware = value
            End Set
        End Property

        Public Property MAware As Boolean Implements IMAware.MAware
            Get
                Return m_MAware
            End Get
            Set(value As Boolean)
                m_MAware = value
            End Set
        End Property

        Friend Sub CopyCoreTo(target As GeometryCore)
            target.m_SR = m_SR
            target.m_ZAware = m_ZAware
            target.m_MAware = m_MAware
        End Sub

    End Class

    ''' <summary>Points, multipoints, polylines and polygons: topological, relational, proximity and 2D transform operators.</summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public MustInherit Class HighLevelGeometry
        Inherits GeometryCore
        Implements ITopologicalOperator5, IRelationalOperator2, IProximityOperator, ITransform2D

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return NtsBridge.Buffer(Me, distance)
        End Function

        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Return NtsBridge.Intersect(Me, other, resultDimension)
        End Function

        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Return NtsBridge.Union(Me, other)
        End Function

        Public Function Difference(other As IGeometry) As IGeometry Implements ITopologicalOperator.Difference
            Return NtsBridge.Difference(Me, other)
        End Function

        ''' <summary>
        ''' Simplify does nothing in this stub, so rings keep their orientation and order, and any
        ''' duplicate or self-crossing vertices stay as they are. The host's Simplify rewrites the
        ''' geometry into a topologically correct form.
        ''' </summary>
        Public Overridable Sub Simplify() Implements ITopologicalOperator.Simplify
        End Sub

        ''' <summary>
        ''' IsKnownSimple is always True in this stub, even for a geometry that Simplify would
        ''' change. The host reports True only when the geometry is known to be simple, for example
        ''' after Simplify has run on it.
        ''' </summary>
        Public Overridable ReadOnly Property IsKnownSimple As Boolean Implements ITopologicalOperator.IsKnownSimple
            Get
                Return True
            End Get
        End Property

        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Return NtsBridge.Disjoint(Me, other)
        End Function

        Public Function Contains(other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return NtsBridge.Contains(Me, other)
        End Function

        Public Function IsNear(other As IGeometry, distance As Double) As Boolean Implements IRelationalOperator2.IsNear
            Return ReturnDistance(other) <= distance
        End Function

        Public Function ReturnNearestPoint(p As IPoint, extension As esriSegmentExtension) As IPoint Implements IProximityOperator.ReturnNearestPoint
            Return GeomOps.NearestPoint(Me, p, extension)
        End Function

        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Return GeomOps.Distance(Me, other)
        End Function

        Public Sub Move(dx As Double, dy As Double) Implements ITransform2D.Move
            For Each p In AllPoints()
                p.m_X += dx
                p.m_Y += dy
            Next
        End Sub

        Public Sub Rotate(Origin As IPoint, rotationAngle As Double) Implements ITransform2D.Rotate
            Dim c = Math.Cos(rotationAngle), s = Math.Sin(rotationAngle)
            Dim ox = Origin.X, oy = Origin.Y
            For Each p In AllPoints()
                Dim dx = p.m_X - ox, dy = p.m_Y - oy
                p.m_X = ox + dx * c - dy * s
                p.m_Y = oy + dx * s + dy * c
            Next
        End Sub

    End Class

End Namespace
