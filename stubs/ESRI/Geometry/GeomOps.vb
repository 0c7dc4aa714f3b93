' Stand-in for the host object library's Geometry: shared plane math (copies, nearest points, distances along
' curves, splitting, generalizing) used by the geometry coclasses. Not a host type.
Namespace ESRI.ArcGIS.Geometry

    Friend Module GeomOps

        ''' <summary>The host's usual XY tolerance in map units (metres).</summary>
        Friend Const XYTolerance As Double = 0.001

        Friend Function NewPoint(x As Double, y As Double, Optional z As Double = Double.NaN, Optional m As Double = Double.NaN) As Point
            Dim p As New Point
            p.m_X = x : p.m_Y = y : p.m_Z = z : p.m_M = m
            Return p
        End Function

        Friend Function EmptyPoint(sr As ISpatialReference) As Point
            Dim p As New Point
            p.m_SR = sr
            Return p
        End Function

        ''' <summary>A new Point with the coordinates of p (and the given spatial reference).</summary>
        Friend Function CopyPoint(p As IPoint, sr As ISpatialReference) As Point
            Dim c As New Point
            If p Is Nothing Then Return c
            If TypeOf p Is Point Then
                Dim q = CType(p, Point)
                c.m_X = q.m_X : c.m_Y = q.m_Y : c.m_Z = q.m_Z : c.m_M = q.m_M
                c.m_ZAware = q.m_ZAware : c.m_MAware = q.m_MAware
            Else
                c.m_X = p.X : c.m_Y = p.Y : c.m_Z = p.Z : c.m_M = p.M
            End If
            c.m_SR = sr
            Return c
        End Function

        ''' <summary>Writes the coordinates of src into the caller's point.</summary>
        Friend Sub Fill(target As IPoint, src As Point, sr As ISpatialReference)
            If target Is Nothing Then Throw New ArgumentNullException("outPoint", "The output point must be created by the caller.")
            target.X = src.m_X : target.Y = src.m_Y : target.Z = src.m_Z : target.M = src.m_M
            If sr IsNot Nothing Then target.SpatialReference = sr
        End Sub

        Friend Function Dist(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
            Dim dx = x2 - x1, dy = y2 - y1
            Return Math.Sqrt(dx * dx + dy * dy)
        End Function

        Friend Function SameXY(a As Point, b As Point) As Boolean
            Return Math.Abs(a.m_X - b.m_X) <= 0.000000001 AndAlso Math.Abs(a.m_Y - b.m_Y) <= 0.000000001
        End Function

        Private Function IsGiven(o As Object) As Boolean
            Return o IsNot Nothing AndAlso Not TypeOf o Is System.Reflection.Missing
        End Function

        ''' <summary>Insertion index from the optional before/after arguments; -1 means append.</summary>
        Friend Function IndexArg(before As Object, after As Object) As Integer
            If IsGiven(before) Then Return CInt(before)
            If IsGiven(after) Then Return CInt(after) + 1
            Return -1
        End Function

        ' ---- vertices and segments of any geometry ----

        Friend Function VertexList(g As IGeometry) As List(Of EnumVertex.Item)
            Dim l As New List(Of EnumVertex.Item)
            Dim sr = g.SpatialReference
            If TypeOf g Is Point Then
                l.Add(New EnumVertex.Item With {.P = CopyPoint(CType(g, Point), sr), .Part = 0, .Vertex = 0})
            ElseIf TypeOf g Is Multipoint Then
                Dim mp = CType(g, Multipoint)
                For i = 0 To mp.Pts.Count - 1
                    l.Add(New EnumVertex.Item With {.P = CopyPoint(mp.Pts(i), sr), .Part = i, .Vertex = 0})
                Next
            Else
                Dim parts = PartsOf(g)
                For j = 0 To parts.Count - 1
                    For i = 0 To parts(j).Verts.Count - 1
                        l.Add(New EnumVertex.Item With {.P = CopyPoint(parts(j).Verts(i), sr), .Part = j, .Vertex = i})
                    Next
                Next
            End If
            Return l
        End Function

        ''' <summary>The paths of a path, ring or polycurve; a segment as a one-segment path.</summary>
        Friend Function PartsOf(g As IGeometry) As List(Of Path)
            If TypeOf g Is PolycurveCore Then Return CType(g, PolycurveCore).Parts
            If TypeOf g Is Path Then Return New List(Of Path) From {CType(g, Path)}
            If TypeOf g Is SegmentCore Then
                Dim p As New Path
                p.AddSegment(CType(g, ISegment))
                Return New List(Of Path) From {p}
            End If
            Return New List(Of Path)
        End Function

        Friend Function EnvelopeOf(g As GeometryCore) As IEnvelope
            Dim e As New Envelope
            e.m_SR = g.m_SR
            Dim pts As New List(Of Point)
            If TypeOf g Is SegmentCore OrElse TypeOf g Is Path OrElse TypeOf g Is PolycurveCore Then
                For Each p In PartsOf(CType(g, IGeometry))
                    ' Curves are bounded through their densified vertices, so an arc's extent is
                    ' taken from sample points along it, whereas ArcObjects computes a curve's
                    ' envelope exactly.
                    pts.AddRange(p.DensifiedVertices(0.0001))
                Next
            ElseIf TypeOf g Is GeometryBag Then
                For Each item In CType(g, GeometryBag).Items
                    Dim ie = EnvelopeOf(CType(item, GeometryCore))
                    If Not ie.IsEmpty Then
                        pts.Add(NewPoint(ie.XMin, ie.YMin))
                        pts.Add(NewPoint(ie.XMax, ie.YMax))
                    End If
                Next
            Else
                pts = g.AllPoints()
            End If
            For Each p In pts
                If Double.IsNaN(p.m_X) OrElse Double.IsNaN(p.m_Y) Then Continue For
                If e.IsEmpty Then
                    e.m_XMin = p.m_X : e.m_XMax = p.m_X : e.m_YMin = p.m_Y : e.m_YMax = p.m_Y
                Else
                    e.m_XMin = Math.Min(e.m_XMin, p.m_X) : e.m_XMax = Math.Max(e.m_XMax, p.m_X)
                    e.m_YMin = Math.Min(e.m_YMin, p.m_Y) : e.m_YMax = Math.Max(e.m_YMax, p.m_Y)
                End If
            Next
            Return e
        End Function

        ' ---- nearest point on a curve ----

        Friend Class CurveHit
            Friend P As Point
            Friend Along As Double
            Friend Distance As Double = Double.MaxValue
            Friend RightSide As Boolean
            Friend Part As Integer
            Friend Segment As Integer
            Friend T As Double
        End Class

        ''' <summary>Nearest location on the curve to (x, y); the extension lets the first segment run on before its
        ''' start and the last one past its end, along their tangents.</summary>
        Friend Function NearestOnCurve(g As IGeometry, x As Double, y As Double, extension As esriSegmentExtension) As CurveHit
            Dim best As New CurveHit
            Dim parts = PartsOf(g)
            Dim along = 0.0
            Dim extFrom = (extension And esriSegmentExtension.esriExtendTangentAtFrom) <> 0 OrElse (extension And esriSegmentExtension.esriExtendEmbeddedAtFrom) <> 0
            Dim extTo = (extension And esriSegmentExtension.esriExtendTangentAtTo) <> 0 OrElse (extension And esriSegmentExtension.esriExtendEmbeddedAtTo) <> 0
            Dim nSeg = 0
            For Each part In parts
                nSeg += part.Arcs.Count
            Next
            Dim segIndex = 0
            For pi = 0 To parts.Count - 1
                Dim part = parts(pi)
                If part.Arcs.Count = 0 AndAlso part.Verts.Count = 1 Then
                    Dim v = part.Verts(0)
                    Dim d0 = Dist(x, y, v.m_X, v.m_Y)
                    If d0 < best.Distance Then
                        best = New CurveHit With {.P = CopyPoint(v, Nothing), .Along = along, .Distance = d0, .Part = pi, .Segment = 0, .T = 0}
                    End If
                End If
                For si = 0 To part.Arcs.Count - 1
                    Dim s = part.SegmentAt(si)
                    Dim segLen = s.Length
                    Dim p As Point, t As Double, alongHere As Double
                    Dim ux As Double, uy As Double
                    If extFrom AndAlso segIndex = 0 AndAlso TangentParam(s, False, x, y, ux, uy) < 0 Then
                        Dim k = TangentParam(s, False, x, y, ux, uy)
                        p = NewPoint(s.m_From.m_X + ux * k, s.m_From.m_Y + uy * k, s.m_From.m_Z, s.m_From.m_M)
                        t = 0 : alongHere = along + k
                    ElseIf extTo AndAlso segIndex = nSeg - 1 AndAlso TangentParam(s, True, x, y, ux, uy) > 0 Then
                        Dim k = TangentParam(s, True, x, y, ux, uy)
                        p = NewPoint(s.m_To.m_X + ux * k, s.m_To.m_Y + uy * k, s.m_To.m_Z, s.m_To.m_M)
                        t = 1 : alongHere = along + segLen + k
                    Else
                        t = s.NearestParam(x, y)
                        p = s.PointAt(t)
                        alongHere = along + SubLength(s, t)
                    End If
                    Dim d = Dist(x, y, p.m_X, p.m_Y)
                    If d < best.Distance Then
                        s.Tangent(False, ux, uy)
                        Dim tx As Double, ty As Double
                        TangentAt(s, t, tx, ty)
                        Dim cross = tx * (y - p.m_Y) - ty * (x - p.m_X)
                        best = New CurveHit With {.P = p, .Along = alongHere, .Distance = d, .RightSide = cross < 0, .Part = pi, .Segment = si, .T = t}
                    End If
                    along += segLen
                    segIndex += 1
                Next
            Next
            If best.P Is Nothing Then best.P = New Point : best.Distance = Double.NaN
            Return best
        End Function

        ''' <summary>Signed distance of (x, y) along the tangent at the segment's start (atEnd False) or end.</summary>
        Private Function TangentParam(s As SegmentCore, atEnd As Boolean, x As Double, y As Double, ByRef ux As Double, ByRef uy As Double) As Double
            s.Tangent(atEnd, ux, uy)
            Dim o = If(atEnd, s.m_To, s.m_From)
            Return (x - o.m_X) * ux + (y - o.m_Y) * uy
        End Function

        Private Sub TangentAt(s As SegmentCore, t As Double, ByRef tx As Double, ByRef ty As Double)
            If TypeOf s Is CircularArc Then
                Dim a = CType(s, CircularArc)
                Dim p = a.PointAt(t)
                Dim rx = p.m_X - a.m_Center.m_X, ry = p.m_Y - a.m_Center.m_Y
                If a.Sweep > 0 Then tx = -ry : ty = rx Else tx = ry : ty = -rx
            Else
                s.Tangent(False, tx, ty)
            End If
        End Sub

        ''' <summary>Length of the segment from its start to parameter t.</summary>
        Friend Function SubLength(s As SegmentCore, t As Double) As Double
            Return s.Length * t
        End Function

        ''' <summary>Nearest point of a geometry to p.</summary>
        Friend Function NearestPoint(g As HighLevelGeometry, p As IPoint, extension As esriSegmentExtension) As IPoint
            Dim r As Point
            If TypeOf g Is Point Then
                r = CopyPoint(CType(g, Point), Nothing)
            ElseIf TypeOf g Is Multipoint Then
                Dim mp = CType(g, Multipoint)
                Dim bestD = Double.MaxValue
                r = New Point
                For Each q In mp.Pts
                    Dim d = Dist(p.X, p.Y, q.m_X, q.m_Y)
                    If d < bestD Then bestD = d : r = CopyPoint(q, Nothing)
                Next
            ElseIf TypeOf g Is Polygon AndAlso NtsBridge.Contains(g, p) Then
                r = CopyPoint(p, Nothing)
            Else
                r = NearestOnCurve(g, p.X, p.Y, extension).P
            End If
            r.m_SR = g.m_SR
            Return r
        End Function

        ''' <summary>Smallest distance between two geometries; exact for a point against any geometry.</summary>
        Friend Function Distance(g As HighLevelGeometry, other As IGeometry) As Double
            If TypeOf other Is IPoint AndAlso Not TypeOf g Is Point Then
                Dim p = CType(other, IPoint)
                Dim n = NearestPoint(g, p, esriSegmentExtension.esriNoExtension)
                Return Dist(p.X, p.Y, n.X, n.Y)
            End If
            If TypeOf g Is Point AndAlso TypeOf other Is IPoint Then
                Dim p = CType(other, IPoint)
                Return Dist(CType(g, Point).m_X, CType(g, Point).m_Y, p.X, p.Y)
            End If
            If TypeOf g Is Point AndAlso TypeOf other Is HighLevelGeometry Then
                Return Distance(CType(other, HighLevelGeometry), g)
            End If
            Return NtsBridge.Distance(g, other)
        End Function

        ' ---- generalize ----

        Friend Function DouglasPeucker(pts As List(Of Point), tol As Double) As List(Of Point)
            If pts.Count < 3 Then Return pts
            Dim keep(pts.Count - 1) As Boolean
            keep(0) = True : keep(pts.Count - 1) = True
            Dim stack As New Stack(Of Tuple(Of Integer, Integer))
            stack.Push(Tuple.Create(0, pts.Count - 1))
            While stack.Count > 0
                Dim seg = stack.Pop()
                Dim a = pts(seg.Item1), b = pts(seg.Item2)
                Dim l As New Line
                l.m_From = a : l.m_To = b
                Dim maxD = -1.0, idx = -1
                For i = seg.Item1 + 1 To seg.Item2 - 1
                    Dim q = l.PointAt(l.NearestParam(pts(i).m_X, pts(i).m_Y))
                    Dim d = Dist(q.m_X, q.m_Y, pts(i).m_X, pts(i).m_Y)
                    If d > maxD Then maxD = d : idx = i
                Next
                If idx > 0 AndAlso maxD > tol Then
                    keep(idx) = True
                    stack.Push(Tuple.Create(seg.Item1, idx))
                    stack.Push(Tuple.Create(idx, seg.Item2))
                End If
            End While
            Dim r As New List(Of Point)
            For i = 0 To pts.Count - 1
                If keep(i) Then r.Add(pts(i))
            Next
            Return r
        End Function

        ' ---- split ----

        ''' <summary>Splits the polycurve at each split point lying within cutoffDistance of it (any distance when the
        ''' cutoff is negative): a vertex is put there (on the curve when projectOnto, else at the split point) and,
        ''' with createParts, the part is cut in two. Split points at a part's ends do nothing.</summary>
        Friend Function SplitAtPoints(pc As PolycurveCore, splitPoints As IEnumVertex, projectOnto As Boolean, createParts As Boolean, cutoffDistance As Double) As IEnumSplitPoint
            Dim done As New List(Of EnumVertex.Item)
            Dim happened = False
            splitPoints.Reset()
            Dim sp As IPoint = Nothing, pIdx As Integer, vIdx As Integer
            splitPoints.Next(sp, pIdx, vIdx)
            While sp IsNot Nothing
                Dim hit = NearestOnCurve(pc, sp.X, sp.Y, esriSegmentExtension.esriNoExtension)
                If hit.P IsNot Nothing AndAlso Not Double.IsNaN(hit.Distance) AndAlso (cutoffDistance < 0 OrElse hit.Distance <= cutoffDistance) AndAlso
                   pc.Parts(hit.Part).Arcs.Count > 0 Then
                    Dim part = pc.Parts(hit.Part)
                    Dim v As Point = If(projectOnto, hit.P, CopyPoint(sp, Nothing))
                    If projectOnto = False Then
                        If Double.IsNaN(v.m_Z) Then v.m_Z = hit.P.m_Z
                        If Double.IsNaN(v.m_M) Then v.m_M = hit.P.m_M
                    End If
                    ' Vertex index where the split lies: an existing vertex when it coincides with one.
                    Dim k As Integer
                    Dim a = part.Verts(hit.Segment), b = part.Verts(hit.Segment + 1)
                    ' Snapping to an existing vertex always uses the fixed XYTolerance of 0.001,
                    ' whatever the spatial reference, whereas ArcObjects takes the XY tolerance
                    ' from the geometry's spatial reference.
                    If Dist(hit.P.m_X, hit.P.m_Y, a.m_X, a.m_Y) <= XYTolerance Then
                        k = hit.Segment
                    ElseIf Dist(hit.P.m_X, hit.P.m_Y, b.m_X, b.m_Y) <= XYTolerance Then
                        k = hit.Segment + 1
                    Else
                        ' Insert the vertex, keeping an arc as two arcs about the same centre.
                        Dim info = part.Arcs(hit.Segment)
                        k = hit.Segment + 1
                        part.Verts.Insert(k, v)
                        part.Arcs.Insert(k, If(info Is Nothing, Nothing, info.Copy()))
                        happened = True
                    End If
                    If createParts AndAlso k > 0 AndAlso k < part.Verts.Count - 1 AndAlso Not (TypeOf part Is Ring) Then
                        Dim second = part.NewSameKind()
                        part.CopyCoreTo(second)
                        second.Verts = part.Verts.GetRange(k, part.Verts.Count - k).ConvertAll(Function(q) CopyPoint(q, Nothing))
                        second.Arcs = part.Arcs.GetRange(k, part.Arcs.Count - k)
                        part.Verts.RemoveRange(k + 1, part.Verts.Count - k - 1)
                        part.Arcs.RemoveRange(k, part.Arcs.Count - k)
                        pc.Parts.Insert(hit.Part + 1, second)
                        happened = True
                    End If
                    done.Add(New EnumVertex.Item With {.P = CopyPoint(v, pc.m_SR), .Part = hit.Part, .Vertex = k})
                End If
                splitPoints.Next(sp, pIdx, vIdx)
            End While
            Dim e As New EnumVertex(done)
            e.Happened = happened
            Return e
        End Function

    End Module

End Namespace
