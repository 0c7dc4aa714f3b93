' Stand-in for the host object library's Path / PathClass and Ring / RingClass coclasses (vertex lists whose
' segments are straight lines or circular arcs).
Imports System.ComponentModel

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>Circular-arc data of the segment that follows a vertex (Nothing there means a straight line).</summary>
    Friend Class CurveArcData
        Friend Center As Point
        Friend CCW As Boolean
        Friend Function Copy() As CurveArcData
            Return New CurveArcData With {.Center = GeomOps.CopyPoint(Center, Nothing), .CCW = CCW}
        End Function
    End Class

    Public Class Path
        Inherits GeometryCore
        Implements IPath, IPointCollection4, ISegmentCollection

        Friend Verts As New List(Of Point)
        ''' <summary>One entry per segment (Verts.Count - 1 entries).</summary>
        Friend Arcs As New List(Of CurveArcData)

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Verts.Count = 0
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            Verts.Clear()
            Arcs.Clear()
        End Sub

        Friend Overrides Function AllPoints() As List(Of Point)
            Dim l As New List(Of Point)(Verts)
            For Each a In Arcs
                If a IsNot Nothing Then l.Add(a.Center)
            Next
            Return l
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim p = NewSameKind()
            CopyCoreTo(p)
            CopyVertsTo(p)
            Return p
        End Function

        Friend Overridable Function NewSameKind() As Path
            Return New Path
        End Function

        Friend Sub CopyVertsTo(p As Path)
            p.Verts.Clear() : p.Arcs.Clear()
            For Each v In Verts
                p.Verts.Add(GeomOps.CopyPoint(v, Nothing))
            Next
            For Each a In Arcs
                p.Arcs.Add(If(a Is Nothing, Nothing, a.Copy()))
            Next
        End Sub

        ' ---- segments ----

        Friend Function SegmentAt(i As Integer) As SegmentCore
            Dim s As SegmentCore
            If Arcs(i) Is Nothing Then
                s = New Line
            Else
                Dim a As New CircularArc
                a.m_Center = GeomOps.CopyPoint(Arcs(i).Center, Nothing)
                a.m_CCW = Arcs(i).CCW
                s = a
            End If
            s.m_From = GeomOps.CopyPoint(Verts(i), Nothing)
            s.m_To = GeomOps.CopyPoint(Verts(i + 1), Nothing)
            s.m_SR = m_SR
            s.m_ZAware = m_ZAware
            s.m_MAware = m_MAware
            Return s
        End Function

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return Arcs.Count
            End Get
        End Property

        Public ReadOnly Property Segment(i As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                ' The segment returned here is built new from copies of the stored vertices and
                ' arc data, so changing it does not change the path; ArcObjects returns a
                ' reference to the segment held in the collection.
                Return SegmentAt(i)
            End Get
        End Property

        ''' <summary>Appends the segment (or puts it first when before is 0); a gap to the current end is bridged by a line.</summary>
        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            Dim s = CType(inSegment, SegmentCore)
            Dim info As CurveArcData = Nothing
            If TypeOf s Is CircularArc Then
                Dim c = CType(s, CircularArc)
                info = New CurveArcData With {.Center = GeomOps.CopyPoint(c.m_Center, Nothing), .CCW = c.m_CCW}
            End If
            If m_SR Is Nothing Then m_SR = s.m_SR
            Dim idx = GeomOps.IndexArg(before, after)
            If Verts.Count = 0 Then
                Verts.Add(GeomOps.CopyPoint(s.m_From, Nothing))
                Verts.Add(GeomOps.CopyPoint(s.m_To, Nothing))
                Arcs.Add(info)
            ElseIf idx = 0 Then
                If Not GeomOps.SameXY(s.m_To, Verts(0)) Then
                    Verts.Insert(0, GeomOps.CopyPoint(s.m_To, Nothing))
                    Arcs.Insert(0, Nothing)
                End If
                Verts.Insert(0, GeomOps.CopyPoint(s.m_From, Nothing))
                Arcs.Insert(0, info)
            Else
                If Not GeomOps.SameXY(s.m_From, Verts(Verts.Count - 1)) Then
                    Verts.Add(GeomOps.CopyPoint(s.m_From, Nothing))
                    Arcs.Add(Nothing)
                End If
                Verts.Add(GeomOps.CopyPoint(s.m_To, Nothing))
                Arcs.Add(info)
            End If
        End Sub

        ' ---- points ----

        Friend Sub InsertVertex(k As Integer, p As Point)
            If k < 0 OrElse k > Verts.Count Then k = Verts.Count
            If Verts.Count > 0 Then
                If k = 0 Then
                    Arcs.Insert(0, Nothing)
                ElseIf k = Verts.Count Then
                    Arcs.Add(Nothing)
                Else
                    Arcs(k - 1) = Nothing
                    Arcs.Insert(k - 1, Nothing)
                End If
            End If
            Verts.Insert(k, p)
        End Sub

        Friend Sub RemoveVertices(index As Integer, count As Integer)
            Dim n = Verts.Count
            Dim keep As New List(Of Integer)
            For i = 0 To n - 1
                If i < index OrElse i >= index + count Then keep.Add(i)
            Next
            Dim nv As New List(Of Point), na As New List(Of CurveArcData)
            For j = 0 To keep.Count - 1
                nv.Add(Verts(keep(j)))
                If j > 0 Then na.Add(If(keep(j) = keep(j - 1) + 1, Arcs(keep(j - 1)), Nothing))
            Next
            Verts = nv : Arcs = na
        End Sub

        Friend Sub SetVertex(i As Integer, p As IPoint)
            Dim v = Verts(i)
            v.m_X = p.X : v.m_Y = p.Y : v.m_Z = p.Z : v.m_M = p.M
            If i > 0 Then Arcs(i - 1) = Nothing
            If i < Arcs.Count Then Arcs(i) = Nothing
        End Sub

        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            If m_SR Is Nothing Then m_SR = inPoint.SpatialReference
            InsertVertex(GeomOps.IndexArg(before, after), GeomOps.CopyPoint(inPoint, Nothing))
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
                Return GeomOps.CopyPoint(Verts(i), m_SR)
            End Get
        End Property

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Verts.Count
            End Get
        End Property

        Public Sub QueryPoint(i As Integer, outPoint As IPoint) Implements IPointCollection.QueryPoint
            GeomOps.Fill(outPoint, Verts(i), m_SR)
        End Sub

        Public Sub RemovePoints(index As Integer, count As Integer) Implements IPointCollection.RemovePoints
            RemoveVertices(index, count)
        End Sub

        Public Sub UpdatePoint(i As Integer, p As IPoint) Implements IPointCollection.UpdatePoint
            SetVertex(i, p)
        End Sub

        ' ---- curve ----

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Dim l = 0.0
                For i = 0 To Arcs.Count - 1
                    l += SegmentAt(i).Length
                Next
                Return l
            End Get
        End Property

        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                If Verts.Count = 0 Then Return GeomOps.EmptyPoint(m_SR)
                Return GeomOps.CopyPoint(Verts(0), m_SR)
            End Get
            Set(value As IPoint)
                If Verts.Count = 0 Then AddPoint(value) Else SetVertex(0, value)
            End Set
        End Property

        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                If Verts.Count = 0 Then Return GeomOps.EmptyPoint(m_SR)
                Return GeomOps.CopyPoint(Verts(Verts.Count - 1), m_SR)
            End Get
            Set(value As IPoint)
                ' A path with only its start gets its end added.
                If Verts.Count <= 1 Then AddPoint(value) Else SetVertex(Verts.Count - 1, value)
            End Set
        End Property

        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            Verts.Reverse()
            Arcs.Reverse()
            For Each a In Arcs
                If a IsNot Nothing Then a.CCW = Not a.CCW
            Next
        End Sub

        ''' <summary>Vertices with every arc replaced by chords deviating at most maxDeviation.</summary>
        Friend Function DensifiedVertices(maxDeviation As Double) As List(Of Point)
            Dim l As New List(Of Point)
            If Verts.Count = 0 Then Return l
            l.Add(GeomOps.CopyPoint(Verts(0), Nothing))
            For i = 0 To Arcs.Count - 1
                If Arcs(i) Is Nothing Then
                    l.Add(GeomOps.CopyPoint(Verts(i + 1), Nothing))
                Else
                    Dim d = SegmentAt(i).Densified(maxDeviation)
                    For j = 1 To d.Count - 1
                        l.Add(d(j))
                    Next
                End If
            Next
            Return l
        End Function

        Friend ReadOnly Property HasArcs As Boolean
            Get
                For Each a In Arcs
                    If a IsNot Nothing Then Return True
                Next
                Return False
            End Get
        End Property

    End Class

    Public Class PathClass
        Inherits Path
    End Class

    Public Class Ring
        Inherits Path
        Implements IRing, IArea

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property

        Friend Overrides Function NewSameKind() As Path
            Return New Ring
        End Function

        ''' <summary>Adds a closing line back to the first vertex when the ring is open.</summary>
        Public Sub Close() Implements IRing.Close
            If Verts.Count > 1 AndAlso Not GeomOps.SameXY(Verts(0), Verts(Verts.Count - 1)) Then
                Verts.Add(GeomOps.CopyPoint(Verts(0), Nothing))
                Arcs.Add(Nothing)
            End If
        End Sub

        Friend ReadOnly Property IsClosed As Boolean
            Get
                Return Verts.Count > 1 AndAlso GeomOps.SameXY(Verts(0), Verts(Verts.Count - 1))
            End Get
        End Property

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Return SignedArea()
            End Get
        End Property

        ''' <summary>Centre of gravity of the area the ring encloses.</summary>
        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Dim pts = DensifiedVertices(0.0001)
                Dim a = 0.0, cx = 0.0, cy = 0.0
                For i = 0 To pts.Count - 1
                    Dim p = pts(i), q = pts((i + 1) Mod pts.Count)
                    Dim f = p.m_X * q.m_Y - q.m_X * p.m_Y
                    a += f : cx += (p.m_X + q.m_X) * f : cy += (p.m_Y + q.m_Y) * f
                Next
                Dim c As Point
                If Math.Abs(a) < 1.0E-300 Then
                    c = GeomOps.EmptyPoint(m_SR)
                    If pts.Count > 0 Then c.m_X = pts(0).m_X : c.m_Y = pts(0).m_Y
                Else
                    c = GeomOps.NewPoint(cx / (3 * a), cy / (3 * a))
                    c.m_SR = m_SR
                End If
                Return c
            End Get
        End Property

        ''' <summary>Signed area, positive when the ring runs clockwise (the host's outer-ring orientation).</summary>
        Friend Function SignedArea() As Double
            Dim pts = DensifiedVertices(0.0001)
            Dim a = 0.0
            For i = 0 To pts.Count - 1
                Dim p = pts(i), q = pts((i + 1) Mod pts.Count)
                a += p.m_X * q.m_Y - q.m_X * p.m_Y
            Next
            Return -a / 2
        End Function

    End Class

    Public Class RingClass
        Inherits Ring
    End Class

    ''' <summary>Vertex enumerator over a snapshot of the vertices (also the split-point enumerator).</summary>
    Friend Class EnumVertex
        Implements IEnumSplitPoint

        Friend Structure Item
            Friend P As Point
            Friend Part As Integer
            Friend Vertex As Integer
        End Structure

        Private ReadOnly m_Items As List(Of Item)
        Private m_Pos As Integer
        Friend Happened As Boolean

        Friend Sub New(items As List(Of Item))
            m_Items = items
        End Sub

        Friend ReadOnly Property Items As List(Of Item)
            Get
                Return m_Items
            End Get
        End Property

        Public Sub [Next](ByRef outVertex As IPoint, ByRef partIndex As Integer, ByRef vertexIndex As Integer) Implements IEnumVertex.Next
            If m_Pos >= m_Items.Count Then
                outVertex = Nothing : partIndex = -1 : vertexIndex = -1
                Return
            End If
            Dim it = m_Items(m_Pos)
            m_Pos += 1
            outVertex = GeomOps.CopyPoint(it.P, it.P.m_SR)
            partIndex = it.Part
            vertexIndex = it.Vertex
        End Sub

        Public Sub Reset() Implements IEnumVertex.Reset
            m_Pos = 0
        End Sub

        Public ReadOnly Property SplitHappened As Boolean Implements IEnumSplitPoint.SplitHappened
            Get
                Return Happened
            End Get
        End Property
    End Class

End Namespace
