' Stand-in for the host object library's Multipoint / MultipointClass coclass.
Namespace ESRI.ArcGIS.Geometry

    Public Class Multipoint
        Inherits HighLevelGeometry
        Implements IMultipoint, IPointCollection4, IGeometryCollection

        Friend Pts As New List(Of Point)

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Pts.Count = 0
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            Pts.Clear()
        End Sub

        Friend Overrides Function AllPoints() As List(Of Point)
            Return New List(Of Point)(Pts)
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim c As New Multipoint
            CopyCoreTo(c)
            For Each p In Pts
                c.Pts.Add(GeomOps.CopyPoint(p, Nothing))
            Next
            Return c
        End Function

        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            If m_SR Is Nothing Then m_SR = inPoint.SpatialReference
            Dim idx = GeomOps.IndexArg(before, after)
            Dim p = GeomOps.CopyPoint(inPoint, Nothing)
            If idx < 0 OrElse idx > Pts.Count Then Pts.Add(p) Else Pts.Insert(idx, p)
        End Sub

        Public Sub AddPointCollection(newPoints As IPointCollection) Implements IPointCollection.AddPointCollection
            For i = 0 To newPoints.PointCount - 1
                AddPoint(newPoints.Point(i))
            Next
        End Sub

        Public ReadOnly Property EnumVertices As IEnumVertex Implements IPointCollection.EnumVertices
            Get
                Return New EnumVertex(GeomOps.VertexList(Me))
            End Get
        End Property

        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return GeomOps.CopyPoint(Pts(i), m_SR)
            End Get
        End Property

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Pts.Count
            End Get
        End Property

        Public Sub QueryPoint(i As Integer, outPoint As IPoint) Implements IPointCollection.QueryPoint
            GeomOps.Fill(outPoint, Pts(i), m_SR)
        End Sub

        Public Sub RemovePoints(index As Integer, count As Integer) Implements IPointCollection.RemovePoints
            Pts.RemoveRange(index, count)
        End Sub

        Public Sub UpdatePoint(i As Integer, p As IPoint) Implements IPointCollection.UpdatePoint
            Pts(i) = GeomOps.CopyPoint(p, Nothing)
        End Sub

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            AddPoint(CType(inGeometry, IPoint), before, after)
        End Sub

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Point(index)
            End Get
        End Property

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Pts.Count
            End Get
        End Property

        Public Sub InsertGeometryCollection(index As Integer, newGeometries As IGeometryCollection) Implements IGeometryCollection.InsertGeometryCollection
            Dim add As New List(Of Point)
            For i = 0 To newGeometries.GeometryCount - 1
                add.Add(GeomOps.CopyPoint(CType(newGeometries.Geometry(i), IPoint), Nothing))
            Next
            If index < 0 OrElse index > Pts.Count Then index = Pts.Count
            Pts.InsertRange(index, add)
        End Sub

        Public Sub RemoveGeometries(index As Integer, count As Integer) Implements IGeometryCollection.RemoveGeometries
            Pts.RemoveRange(index, count)
        End Sub

        ''' <summary>Drops repeated points.</summary>
        Public Overrides Sub Simplify()
            Dim kept As New List(Of Point)
            For Each p In Pts
                If Not kept.Exists(Function(k) GeomOps.SameXY(k, p)) Then kept.Add(p)
            Next
            Pts = kept
        End Sub

        ''' <summary>
        ''' This is worked out here by checking every pair of points for a repeated XY, so it is
        ''' True for any multipoint without duplicates. In the host it is a stored flag saying the
        ''' geometry is known to be simple; Simplify sets it and edits clear it, so it can be False
        ''' even when no points repeat.
        ''' </summary>
        Public Overrides ReadOnly Property IsKnownSimple As Boolean
            Get
                For i = 0 To Pts.Count - 1
                    For j = i + 1 To Pts.Count - 1
                        If GeomOps.SameXY(Pts(i), Pts(j)) Then Return False
                    Next
                Next
                Return True
            End Get
        End Property

    End Class

    Public Class MultipointClass
        Inherits Multipoint
    End Class

End Namespace
