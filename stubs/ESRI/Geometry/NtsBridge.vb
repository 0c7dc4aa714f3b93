' Stand-in for the host object library's Geometry: the topological and relational operators (buffer, intersect,
' union, difference, simplify, disjoint, contains, distance, centroid), handed on to NetTopologySuite.
' Circular arcs are turned into chords within ArcDeviation first. Not a host type.
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    Friend Module NtsBridge

        ''' <summary>
        ''' Because arcs become chords, any result that involves arcs is only approximate, to about
        ''' this distance. The results also come back with straight segments only, since FromNts
        ''' builds every part from vertices. The host, by contrast, computes with the true circular
        ''' arcs and can return them.
        ''' </summary>
        Friend Const ArcDeviation As Double = 0.0001
        Private ReadOnly Factory As New NG.GeometryFactory()

        ' ---- to NetTopologySuite ----

        Private Function Coord(p As Point) As NG.Coordinate
            Return New NG.CoordinateZM(p.m_X, p.m_Y, p.m_Z, p.m_M)
        End Function

        Private Function Coords(pts As List(Of Point), close As Boolean) As NG.Coordinate()
            Dim l As New List(Of NG.Coordinate)
            For Each p In pts
                If l.Count > 0 AndAlso l(l.Count - 1).X = p.m_X AndAlso l(l.Count - 1).Y = p.m_Y Then Continue For
                l.Add(Coord(p))
            Next
            If close AndAlso l.Count > 0 AndAlso Not l(0).Equals2D(l(l.Count - 1)) Then l.Add(l(0).Copy())
            Return l.ToArray()
        End Function

        Friend Function ToNts(g As IGeometry) As NG.Geometry
            ' An argument of Nothing raises ArgumentNullException, always naming "other" whichever
            ' argument it was. The host's calls fail with a COM error instead.
            If g Is Nothing Then Throw New ArgumentNullException("other")
            If TypeOf g Is Point Then
                Dim p = CType(g, Point)
                If p.IsEmpty Then Return Factory.CreatePoint()
                Return Factory.CreatePoint(Coord(p))
            End If
            If TypeOf g Is Multipoint Then
                Dim l As New List(Of NG.Point)
                For Each p In CType(g, Multipoint).Pts
                    l.Add(Factory.CreatePoint(Coord(p)))
                Next
                Return Factory.CreateMultiPoint(l.ToArray())
            End If
            If TypeOf g Is Envelope Then
                Dim e = CType(g, Envelope)
                If e.IsEmpty Then Return Factory.CreatePolygon()
                Return Factory.ToGeometry(New NG.Envelope(e.m_XMin, e.m_XMax, e.m_YMin, e.m_YMax))
            End If
            If TypeOf g Is Polygon Then Return PolygonToNts(CType(g, Polygon), False)
            If TypeOf g Is GeometryBag Then
                Dim l As New List(Of NG.Geometry)
                For Each item In CType(g, GeometryBag).Items
                    l.Add(ToNts(item))
                Next
                Return Factory.CreateGeometryCollection(l.ToArray())
            End If
            ' Polyline, path, ring or segment: line strings.
            Dim lines As New List(Of NG.LineString)
            For Each part In GeomOps.PartsOf(g)
                Dim c = Coords(part.DensifiedVertices(ArcDeviation), False)
                If c.Length >= 2 Then lines.Add(Factory.CreateLineString(c))
            Next
            If TypeOf g Is PolycurveCore Then Return Factory.CreateMultiLineString(lines.ToArray())
            If lines.Count = 0 Then Return Factory.CreateLineString()
            Return lines(0)
        End Function

        ''' <summary>Rings nested by containment (largest first): a ring inside a shell is its hole. With strict, a ring's
        ''' orientation decides instead (clockwise shell, counter-clockwise hole) and Nothing is returned when a hole has
        ''' no shell.</summary>
        Friend Function PolygonToNts(pg As Polygon, strict As Boolean) As NG.Geometry
            Dim rings As New List(Of Tuple(Of NG.LinearRing, Double))
            For Each part In pg.Parts
                Dim c = Coords(part.DensifiedVertices(ArcDeviation), True)
                If c.Length < 4 Then
                    If strict Then Return Nothing
                    Continue For
                End If
                rings.Add(Tuple.Create(Factory.CreateLinearRing(c), CType(part, Ring).SignedArea()))
            Next
            rings.Sort(Function(a, b) Math.Abs(b.Item2).CompareTo(Math.Abs(a.Item2)))
            Dim shells As New List(Of NG.LinearRing)
            Dim holes As New List(Of List(Of NG.LinearRing))
            For Each r In rings
                Dim owner = -1
                For i = 0 To shells.Count - 1
                    If Factory.CreatePolygon(shells(i)).Contains(r.Item1.StartPoint) OrElse
                       Factory.CreatePolygon(shells(i)).Covers(Factory.CreatePolygon(r.Item1)) Then
                        Dim inHole = False
                        For Each h In holes(i)
                            If Factory.CreatePolygon(h).Covers(Factory.CreatePolygon(r.Item1)) Then inHole = True
                        Next
                        If Not inHole Then owner = i
                    End If
                Next
                If strict Then
                    If r.Item2 > 0 Then
                        shells.Add(r.Item1) : holes.Add(New List(Of NG.LinearRing))
                    ElseIf owner < 0 Then
                        Return Nothing
                    Else
                        holes(owner).Add(r.Item1)
                    End If
                ElseIf owner < 0 Then
                    shells.Add(r.Item1) : holes.Add(New List(Of NG.LinearRing))
                Else
                    holes(owner).Add(r.Item1)
                End If
            Next
            Dim polys As New List(Of NG.Polygon)
            For i = 0 To shells.Count - 1
                polys.Add(Factory.CreatePolygon(shells(i), holes(i).ToArray()))
            Next
            If polys.Count = 1 Then Return polys(0)
            Return Factory.CreateMultiPolygon(polys.ToArray())
        End Function

        ' ---- from NetTopologySuite ----

        Private Function PointOf(c As NG.Coordinate) As Point
            Return GeomOps.NewPoint(c.X, c.Y, c.Z, c.M)
        End Function

        Private Sub Flatten(g As NG.Geometry, pts As List(Of NG.Point), lines As List(Of NG.LineString), polys As List(Of NG.Polygon))
            If g Is Nothing OrElse g.IsEmpty Then Return
            If TypeOf g Is NG.Point Then
                pts.Add(CType(g, NG.Point))
            ElseIf TypeOf g Is NG.LineString Then
                lines.Add(CType(g, NG.LineString))
            ElseIf TypeOf g Is NG.Polygon Then
                polys.Add(CType(g, NG.Polygon))
            Else
                For i = 0 To g.NumGeometries - 1
                    Flatten(g.GetGeometryN(i), pts, lines, polys)
                Next
            End If
        End Sub

        Private Function RingOf(r As NG.LineString, clockwise As Boolean) As Ring
            Dim ring As New Ring
            For Each c In r.Coordinates
                ring.InsertVertex(-1, PointOf(c))
            Next
            If (ring.SignedArea() > 0) <> clockwise Then ring.ReverseOrientation()
            Return ring
        End Function

        ''' <summary>The components of the requested dimension as a host geometry (Multipoint, Polyline or Polygon).</summary>
        Friend Function FromNts(g As NG.Geometry, dimension As esriGeometryDimension, template As GeometryCore) As IGeometry
            Dim pts As New List(Of NG.Point), lines As New List(Of NG.LineString), polys As New List(Of NG.Polygon)
            Flatten(g, pts, lines, polys)
            Dim result As GeometryCore
            Select Case dimension
                Case esriGeometryDimension.esriGeometry0Dimension
                    Dim mp As New Multipoint
                    For Each p In pts
                        mp.Pts.Add(PointOf(p.Coordinate))
                    Next
                    result = mp
                Case esriGeometryDimension.esriGeometry1Dimension
                    Dim pl As New Polyline
                    For Each l In lines
                        Dim path As New Path
                        For Each c In l.Coordinates
                            path.InsertVertex(-1, PointOf(c))
                        Next
                        pl.Parts.Add(path)
                    Next
                    result = pl
                Case Else
                    Dim pg As New Polygon
                    For Each p In polys
                        pg.Parts.Add(RingOf(p.ExteriorRing, True))
                        For Each h In p.InteriorRings
                            pg.Parts.Add(RingOf(h, False))
                        Next
                    Next
                    result = pg
            End Select
            If template IsNot Nothing Then
                result.m_SR = template.m_SR
                result.m_ZAware = template.m_ZAware
                result.m_MAware = template.m_MAware
            End If
            Return CType(result, IGeometry)
        End Function

        Friend Function DimensionOf(g As IGeometry) As esriGeometryDimension
            If TypeOf g Is Point OrElse TypeOf g Is Multipoint Then Return esriGeometryDimension.esriGeometry0Dimension
            If TypeOf g Is Polygon OrElse TypeOf g Is Envelope Then Return esriGeometryDimension.esriGeometry2Dimension
            Return esriGeometryDimension.esriGeometry1Dimension
        End Function

        ' ---- operators ----

        Friend Function Buffer(g As GeometryCore, distance As Double) As IGeometry
            ' Round ends and corners with 32 chords per quarter circle.
            Return FromNts(ToNts(CType(g, IGeometry)).Buffer(distance, 32), esriGeometryDimension.esriGeometry2Dimension, g)
        End Function

        ''' <summary>The intersection's parts of the requested dimension; a 1-dimensional intersection of two areas is
        ''' their shared boundary.</summary>
        Friend Function Intersect(g As GeometryCore, other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry
            Dim a = ToNts(CType(g, IGeometry)), b = ToNts(other)
            Dim r As NG.Geometry
            If a.Dimension = NG.Dimension.Point OrElse b.Dimension = NG.Dimension.Point Then
                ' Points meet another geometry within the XY tolerance, as in the host.
                Dim pts = If(a.Dimension = NG.Dimension.Point, a, b), rest = If(a.Dimension = NG.Dimension.Point, b, a)
                Dim keep As New List(Of NG.Geometry)
                For i = 0 To pts.NumGeometries - 1
                    If pts.GetGeometryN(i).Distance(rest) <= GeomOps.XYTolerance Then keep.Add(pts.GetGeometryN(i))
                Next
                r = Factory.BuildGeometry(keep)
            ElseIf resultDimension = esriGeometryDimension.esriGeometry1Dimension AndAlso a.Dimension = NG.Dimension.Surface AndAlso b.Dimension = NG.Dimension.Surface Then
                r = a.Boundary.Intersection(b.Boundary)
            ElseIf resultDimension = esriGeometryDimension.esriGeometry0Dimension AndAlso a.Dimension = NG.Dimension.Curve AndAlso b.Dimension = NG.Dimension.Curve Then
                r = a.Intersection(b)
                ' Where the lines overlap, the ends of the shared stretches stand for it.
                Dim extra As New List(Of NG.Geometry) From {r}
                Dim pts As New List(Of NG.Point), lines As New List(Of NG.LineString), polys As New List(Of NG.Polygon)
                Flatten(r, pts, lines, polys)
                For Each l In lines
                    extra.Add(l.StartPoint) : extra.Add(l.EndPoint)
                Next
                If lines.Count > 0 Then r = Factory.BuildGeometry(extra)
            Else
                r = a.Intersection(b)
            End If
            Dim res = FromNts(r, resultDimension, g)
            If TypeOf res Is Multipoint Then CType(res, Multipoint).Simplify()
            Return res
        End Function

        Friend Function Union(g As GeometryCore, other As IGeometry) As IGeometry
            Dim d = DimensionOf(CType(g, IGeometry))
            Dim r = ToNts(CType(g, IGeometry)).Union(ToNts(other))
            If d = esriGeometryDimension.esriGeometry1Dimension Then
                ' Lines meeting end to end (and nothing else there) become one part.
                Dim merger As New NetTopologySuite.Operation.Linemerge.LineMerger()
                merger.Add(r)
                r = Factory.BuildGeometry(merger.GetMergedLineStrings())
            End If
            Return FromNts(r, d, g)
        End Function

        Friend Function Difference(g As GeometryCore, other As IGeometry) As IGeometry
            Dim r = ToNts(CType(g, IGeometry)).Difference(ToNts(other))
            Return FromNts(r, DimensionOf(CType(g, IGeometry)), g)
        End Function

        Friend Function Disjoint(g As GeometryCore, other As IGeometry) As Boolean
            Dim a = ToNts(CType(g, IGeometry)), b = ToNts(other)
            If a.Dimension = NG.Dimension.Point OrElse b.Dimension = NG.Dimension.Point Then Return a.Distance(b) > GeomOps.XYTolerance
            Return a.Disjoint(b)
        End Function

        ''' <summary>
        ''' This is an exact NetTopologySuite test with no XY tolerance. The host evaluates
        ''' relations within the spatial reference's tolerance, so a geometry lying a hair outside
        ''' the boundary can give a different answer here than Disjoint does, which does allow the
        ''' tolerance for points.
        ''' </summary>
        Friend Function Contains(g As GeometryCore, other As IGeometry) As Boolean
            Return ToNts(CType(g, IGeometry)).Contains(ToNts(other))
        End Function

        Friend Function Distance(g As GeometryCore, other As IGeometry) As Double
            Return ToNts(CType(g, IGeometry)).Distance(ToNts(other))
        End Function

        Friend Function Centroid(pg As Polygon) As Point
            Dim c = ToNts(pg).Centroid
            If c Is Nothing OrElse c.IsEmpty Then Return New Point
            Return GeomOps.NewPoint(c.X, c.Y)
        End Function

        ''' <summary>Closed rings, clockwise shells and counter-clockwise holes, and a valid area.</summary>
        Friend Function IsSimplePolygon(pg As Polygon) As Boolean
            For Each p In pg.Parts
                If Not CType(p, Ring).IsClosed Then Return False
            Next
            Dim n = PolygonToNts(pg, True)
            Return n IsNot Nothing AndAlso n.IsValid
        End Function

        Friend Function SimplifiedPolygon(pg As Polygon) As Polygon
            Dim n = PolygonToNts(pg, False)
            If Not n.IsValid Then n = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(n)
            Return CType(FromNts(n, esriGeometryDimension.esriGeometry2Dimension, pg), Polygon)
        End Function

    End Module

End Namespace
