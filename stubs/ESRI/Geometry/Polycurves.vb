' Stand-in for the host object library's Polyline / PolylineClass and Polygon / PolygonClass coclasses
' (multi-part curves made of Path or Ring parts).
Imports System.ComponentModel

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>Common part of Polyline and Polygon (hidden base, not a host type).</summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public MustInherit Class PolycurveCore
        Inherits HighLevelGeometry
        Implements IPolycurve2, IPointCollection4, IGeometryCollection, ISegmentCollection

        Friend Parts As New List(Of Path)

        ''' <summary>An empty part of the kind this geometry holds (Path or Ring).</summary>
        Friend MustOverride Function NewPart() As Path
        Friend MustOverride Function NewSameKind() As PolycurveCore

        ''' <summary>The geometry as a part of this kind: itself when already of that kind, else a copy.</summary>
        Friend Function AsPart(g As IGeometry) As Path
            Dim kind = NewPart()
            If TypeOf g Is Path AndAlso (TypeOf g Is Ring) = (TypeOf kind Is Ring) Then Return CType(g, Path)
            If TypeOf g Is Path Then
                CType(g, Path).CopyVertsTo(kind)
            ElseIf TypeOf g Is SegmentCore Then
                kind.AddSegment(CType(g, ISegment))
            Else
                Throw New ArgumentException("Only paths, rings and segments can be parts of a polycurve.")
            End If
            CType(g, GeometryCore).CopyCoreTo(kind)
            Return kind
        End Function

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                For Each p In Parts
                    If p.Verts.Count > 0 Then Return False
                Next
                Return True
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            Parts.Clear()
        End Sub

        Friend Overrides Function AllPoints() As List(Of Point)
            Dim l As New List(Of Point)
            For Each p In Parts
                l.AddRange(p.AllPoints())
            Next
            Return l
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim c = NewSameKind()
            CopyCoreTo(c)
            For Each p In Parts
                c.Parts.Add(CType(p.CloneCore(), Path))
            Next
            Return c
        End Function

        ''' <summary>Part and local vertex index of a vertex index over all parts.</summary>
        Friend Sub Locate(i As Integer, ByRef part As Integer, ByRef local As Integer)
            Dim k = i
            For j = 0 To Parts.Count - 1
                If k < Parts(j).Verts.Count Then part = j : local = k : Return
                k -= Parts(j).Verts.Count
            Next
            Throw New ArgumentOutOfRangeException("i", "Vertex index out of range.")
        End Sub

        Friend Sub LocateSegment(i As Integer, ByRef part As Integer, ByRef local As Integer)
            Dim k = i
            For j = 0 To Parts.Count - 1
                If k < Parts(j).Arcs.Count Then part = j : local = k : Return
                k -= Parts(j).Arcs.Count
            Next
            Throw New ArgumentOutOfRangeException("i", "Segment index out of range.")
        End Sub

        ' ---- IPointCollection ----

        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            If m_SR Is Nothing Then m_SR = inPoint.SpatialReference
            Dim idx = GeomOps.IndexArg(before, after)
            If Parts.Count = 0 Then Parts.Add(NewPart())
            Dim p = GeomOps.CopyPoint(inPoint, Nothing)
            If idx < 0 OrElse idx >= PointCount Then
                Parts(Parts.Count - 1).InsertVertex(-1, p)
            Else
                Dim part As Integer, local As Integer
                Locate(idx, part, local)
                Parts(part).InsertVertex(local, p)
            End If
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
                Dim part As Integer, local As Integer
                Locate(i, part, local)
                Return GeomOps.CopyPoint(Parts(part).Verts(local), m_SR)
            End Get
        End Property

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Dim n = 0
                For Each p In Parts
                    n += p.Verts.Count
                Next
                Return n
            End Get
        End Property

        Public Sub QueryPoint(i As Integer, outPoint As IPoint) Implements IPointCollection.QueryPoint
            Dim part As Integer, local As Integer
            Locate(i, part, local)
            GeomOps.Fill(outPoint, Parts(part).Verts(local), m_SR)
        End Sub

        Public Sub RemovePoints(index As Integer, count As Integer) Implements IPointCollection.RemovePoints
            For c = 1 To count
                Dim part As Integer, local As Integer
                Locate(index, part, local)
                Parts(part).RemoveVertices(local, 1)
            Next
        End Sub

        Public Sub UpdatePoint(i As Integer, p As IPoint) Implements IPointCollection.UpdatePoint
            Dim part As Integer, local As Integer
            Locate(i, part, local)
            Parts(part).SetVertex(local, p)
        End Sub

        ' ---- IGeometryCollection ----

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            If m_SR Is Nothing Then m_SR = inGeometry.SpatialReference
            Dim idx = GeomOps.IndexArg(before, after)
            Dim p = AsPart(inGeometry)
            If idx < 0 OrElse idx > Parts.Count Then Parts.Add(p) Else Parts.Insert(idx, p)
        End Sub

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Dim p = Parts(index)
                p.m_SR = m_SR
                Return p
            End Get
        End Property

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property

        Public Sub InsertGeometryCollection(index As Integer, newGeometries As IGeometryCollection) Implements IGeometryCollection.InsertGeometryCollection
            Dim add As New List(Of Path)
            For i = 0 To newGeometries.GeometryCount - 1
                Dim g = newGeometries.Geometry(i)
                Dim copy = CType(CType(g, GeometryCore).CloneCore(), IGeometry)
                add.Add(AsPart(copy))
            Next
            If index < 0 OrElse index > Parts.Count Then index = Parts.Count
            Parts.InsertRange(index, add)
        End Sub

        Public Sub RemoveGeometries(index As Integer, count As Integer) Implements IGeometryCollection.RemoveGeometries
            Parts.RemoveRange(index, count)
        End Sub

        ' ---- ISegmentCollection ----

        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            If m_SR Is Nothing Then m_SR = inSegment.SpatialReference
            Dim last As Path = If(Parts.Count = 0, Nothing, Parts(Parts.Count - 1))
            If last Is Nothing OrElse last.Verts.Count = 0 OrElse Not GeomOps.SameXY(last.Verts(last.Verts.Count - 1), CType(inSegment, SegmentCore).m_From) Then
                last = NewPart()
                Parts.Add(last)
            End If
            last.AddSegment(inSegment)
        End Sub

        Public ReadOnly Property Segment(i As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                Dim part As Integer, local As Integer
                LocateSegment(i, part, local)
                ' The segment returned here is a freshly built copy, so changing it does not
                ' change the polycurve; ArcObjects returns a reference to the segment held in the
                ' collection.
                Dim s = Parts(part).SegmentAt(local)
                s.m_SR = m_SR
                Return s
            End Get
        End Property

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Dim n = 0
                For Each p In Parts
                    n += p.Arcs.Count
                Next
                Return n
            End Get
        End Property

        ' ---- ICurve / IPolycurve ----

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Dim l = 0.0
                For Each p In Parts
                    l += p.Length
                Next
                Return l
            End Get
        End Property

        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                If Parts.Count = 0 Then Return GeomOps.EmptyPoint(m_SR)
                Dim p = Parts(0).FromPoint
                p.SpatialReference = m_SR
                Return p
            End Get
            Set(value As IPoint)
                If Parts.Count = 0 Then AddPoint(value) Else Parts(0).FromPoint = value
            End Set
        End Property

        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                If Parts.Count = 0 Then Return GeomOps.EmptyPoint(m_SR)
                Dim p = Parts(Parts.Count - 1).ToPoint
                p.SpatialReference = m_SR
                Return p
            End Get
            Set(value As IPoint)
                If Parts.Count = 0 Then AddPoint(value) Else Parts(Parts.Count - 1).ToPoint = value
            End Set
        End Property

        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            For Each p In Parts
                p.ReverseOrientation()
            Next
            Parts.Reverse()
        End Sub

        ''' <summary>Douglas-Peucker on every part; arcs become chords.</summary>
        Public Sub Generalize(maxAllowableOffset As Double) Implements IPolycurve.Generalize
            For Each p In Parts
                Dim pts = p.DensifiedVertices(Math.Max(maxAllowableOffset / 2, 0.000001))
                Dim kept = GeomOps.DouglasPeucker(pts, maxAllowableOffset)
                p.Verts = kept
                p.Arcs = New List(Of CurveArcData)
                For i = 1 To kept.Count - 1
                    p.Arcs.Add(Nothing)
                Next
            Next
        End Sub

        Public Function SplitAtPoints(splitPoints As IEnumVertex, projectOnto As Boolean, createParts As Boolean, cutoffDistance As Double) As IEnumSplitPoint Implements IPolycurve2.SplitAtPoints
            Return GeomOps.SplitAtPoints(Me, splitPoints, projectOnto, createParts, cutoffDistance)
        End Function

    End Class

    Public Class Polyline
        Inherits PolycurveCore
        Implements IPolyline2

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Friend Overrides Function NewPart() As Path
            Return New Path
        End Function

        Friend Overrides Function NewSameKind() As PolycurveCore
            Return New Polyline
        End Function

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, ByRef outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements IPolyline.QueryPointAndDistance
            Dim r = GeomOps.NearestOnCurve(Me, inPoint.X, inPoint.Y, extension)
            ' A Nothing outPoint gets a new Point here, whereas ArcObjects query methods expect
            ' the caller to pass in an already created point.
            If outPoint Is Nothing Then outPoint = New Point
            GeomOps.Fill(outPoint, r.P, m_SR)
            distanceAlongCurve = r.Along
            If asRatio Then
                Dim l = Length
                distanceAlongCurve = If(l > 0, r.Along / l, 0)
            End If
            distanceFromCurve = r.Distance
            bRightSide = r.RightSide
        End Sub

        ''' <summary>Drops repeated vertices and parts left with fewer than two vertices.</summary>
        Public Overrides Sub Simplify()
            For Each p In Parts
                Dim i = 1
                While i < p.Verts.Count
                    If GeomOps.SameXY(p.Verts(i), p.Verts(i - 1)) Then p.RemoveVertices(i, 1) Else i += 1
                End While
            Next
            Parts.RemoveAll(Function(p) p.Verts.Count < 2)
        End Sub

        ''' <summary>
        ''' The value is computed here from the vertices on every read; in ArcObjects IsKnownSimple
        ''' is a stored flag that edits reset and Simplify sets, so there it can be False for
        ''' geometry that is in fact simple.
        ''' </summary>
        Public Overrides ReadOnly Property IsKnownSimple As Boolean
            Get
                For Each p In Parts
                    If p.Verts.Count < 2 Then Return False
                    For i = 1 To p.Verts.Count - 1
                        If GeomOps.SameXY(p.Verts(i), p.Verts(i - 1)) Then Return False
                    Next
                Next
                Return True
            End Get
        End Property

    End Class

    Public Class PolylineClass
        Inherits Polyline
    End Class

    Public Class Polygon
        Inherits PolycurveCore
        Implements IPolygon4, IArea

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Friend Overrides Function NewPart() As Path
            Return New Ring
        End Function

        Friend Overrides Function NewSameKind() As PolycurveCore
            Return New Polygon
        End Function

        Public Sub Close() Implements IPolygon.Close
            For Each p In Parts
                CType(p, Ring).Close()
            Next
        End Sub

        ''' <summary>Sum of the rings' signed areas (outer rings clockwise count positive, holes negative).</summary>
        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Dim a = 0.0
                For Each p In Parts
                    a += CType(p, Ring).SignedArea()
                Next
                Return a
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Dim c = NtsBridge.Centroid(Me)
                c.m_SR = m_SR
                Return c
            End Get
        End Property

        ''' <summary>The outer rings (clockwise) in a geometry bag.</summary>
        Public ReadOnly Property ExteriorRingBag As IGeometryBag Implements IPolygon4.ExteriorRingBag
            Get
                Dim bag As New GeometryBag
                bag.m_SR = m_SR
                For Each p In Parts
                    If CType(p, Ring).SignedArea() >= 0 Then
                        Dim r = CType(p.CloneCore(), Ring)
                        r.m_SR = m_SR
                        bag.Items.Add(r)
                    End If
                Next
                Return bag
            End Get
        End Property

        ''' <summary>Closes the rings and, through NetTopologySuite, repairs self-intersections and orients outer rings
        ''' clockwise and holes counter-clockwise.</summary>
        Public Overrides Sub Simplify()
            Close()
            Parts.RemoveAll(Function(p) p.Verts.Count < 4 AndAlso Not p.HasArcs)
            If IsKnownSimple Then Return
            Dim fixedPolygon = NtsBridge.SimplifiedPolygon(Me)
            Parts = fixedPolygon.Parts
        End Sub

        ''' <summary>
        ''' The value is worked out here through NetTopologySuite on every read; in ArcObjects
        ''' IsKnownSimple is a stored flag that edits reset and Simplify sets, so there it can be
        ''' False for a polygon that is in fact simple.
        ''' </summary>
        Public Overrides ReadOnly Property IsKnownSimple As Boolean
            Get
                Return NtsBridge.IsSimplePolygon(Me)
            End Get
        End Property

    End Class

    Public Class PolygonClass
        Inherits Polygon
    End Class

End Namespace
