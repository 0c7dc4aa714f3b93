' Stand-in for the host object library's Geometry: shapes written to and read from WKT text with Z and M
' (the geodatabase stand-in keeps feature shapes this way). Not a host type.
' Written forms: POINT, MULTIPOINT, MULTILINESTRING (polylines), POLYGON (all rings of a polygon, in order),
' GEOMETRYCOLLECTION (bags); curves with circular arcs as MULTICURVE / CURVEPOLYGON with COMPOUNDCURVE and
' CIRCULARSTRING (a full circle as two half circles). The tag carries Z and/or M when the geometry is Z/M aware or
' holds such values; a missing value is written NaN. Read forms: these plus LINESTRING, MULTIPOLYGON, CIRCULARSTRING,
' COMPOUNDCURVE, EMPTY, with or without Z/M tags.
Imports System.Globalization
Imports System.Text

Namespace ESRI.ArcGIS.Geometry

    Public Module GeometryWkt

        ' ================= writing =================

        ''' <summary>WKT of the geometry, with Z and M where present (Nothing gives Nothing).</summary>
        Public Function ToWkt(geometry As IGeometry) As String
            If geometry Is Nothing Then Return Nothing
            Dim g = CType(geometry, GeometryCore)
            Dim hasZ = g.m_ZAware, hasM = g.m_MAware
            For Each p In g.AllPoints()
                If Not Double.IsNaN(p.m_Z) Then hasZ = True
                If Not Double.IsNaN(p.m_M) Then hasM = True
            Next
            Dim w As New Writer With {.Z = hasZ, .M = hasM}
            w.Geometry(g)
            Return w.Sb.ToString()
        End Function

        Private Class Writer
            Friend Sb As New StringBuilder
            Friend Z As Boolean
            Friend M As Boolean

            Private Sub Tag(name As String)
                Sb.Append(name)
                If Z AndAlso M Then
                    Sb.Append(" ZM")
                ElseIf Z Then
                    Sb.Append(" Z")
                ElseIf M Then
                    Sb.Append(" M")
                End If
                Sb.Append(" "c)
            End Sub

            Private Sub Num(v As Double)
                ' A missing value is written as the token NaN, which the OGC WKT grammar does not
                ' define, so other WKT readers may reject such text. The Reader in this module
                ' turns the token NAN back into Double.NaN.
                If Double.IsNaN(v) Then Sb.Append("NaN") Else Sb.Append(v.ToString("R", CultureInfo.InvariantCulture))
            End Sub

            Private Sub Coord(p As Point)
                Num(p.m_X) : Sb.Append(" "c) : Num(p.m_Y)
                If Z Then Sb.Append(" "c) : Num(p.m_Z)
                If M Then Sb.Append(" "c) : Num(p.m_M)
            End Sub

            Private Sub CoordList(pts As IEnumerable(Of Point))
                Sb.Append("("c)
                Dim first = True
                For Each p In pts
                    If Not first Then Sb.Append(", ")
                    Coord(p)
                    first = False
                Next
                Sb.Append(")"c)
            End Sub

            ''' <summary>A circular arc as CIRCULARSTRING (from, mid, to); a full circle through four quarter points.</summary>
            Private Sub ArcString(s As CircularArc)
                Sb.Append("CIRCULARSTRING ")
                If Math.Abs(Math.Abs(s.Sweep) - 2 * Math.PI) < 0.000000001 Then
                    CoordList({s.PointAt(0), s.PointAt(0.25), s.PointAt(0.5), s.PointAt(0.75), s.PointAt(1)})
                Else
                    CoordList({s.PointAt(0), s.PointAt(0.5), s.PointAt(1)})
                End If
            End Sub

            ''' <summary>A path as a coordinate list, or as COMPOUNDCURVE when it holds arcs.</summary>
            Private Sub PathBody(p As Path)
                If Not p.HasArcs Then CoordList(p.Verts) : Return
                Sb.Append("COMPOUNDCURVE (")
                Dim i = 0, first = True
                While i < p.Arcs.Count
                    If Not first Then Sb.Append(", ")
                    first = False
                    If p.Arcs(i) IsNot Nothing Then
                        ArcString(CType(p.SegmentAt(i), CircularArc))
                        i += 1
                    Else
                        Dim j = i
                        While j < p.Arcs.Count AndAlso p.Arcs(j) Is Nothing
                            j += 1
                        End While
                        CoordList(p.Verts.GetRange(i, j - i + 1))
                        i = j
                    End If
                End While
                Sb.Append(")"c)
            End Sub

            Friend Sub Geometry(g As GeometryCore)
                If TypeOf g Is Point Then
                    Tag("POINT")
                    If g.IsEmpty Then Sb.Append("EMPTY") Else CoordList({CType(g, Point)})
                ElseIf TypeOf g Is Multipoint Then
                    Tag("MULTIPOINT")
                    Dim mp = CType(g, Multipoint)
                    If mp.Pts.Count = 0 Then Sb.Append("EMPTY") : Return
                    Sb.Append("("c)
                    For i = 0 To mp.Pts.Count - 1
                        If i > 0 Then Sb.Append(", ")
                        CoordList({mp.Pts(i)})
                    Next
                    Sb.Append(")"c)
                ElseIf TypeOf g Is Envelope Then
                    Dim e = CType(g, Envelope)
                    Tag("POLYGON")
                    If e.IsEmpty Then Sb.Append("EMPTY") : Return
                    Sb.Append("("c)
                    CoordList({GeomOps.NewPoint(e.m_XMin, e.m_YMin), GeomOps.NewPoint(e.m_XMin, e.m_YMax), GeomOps.NewPoint(e.m_XMax, e.m_YMax),
                               GeomOps.NewPoint(e.m_XMax, e.m_YMin), GeomOps.NewPoint(e.m_XMin, e.m_YMin)})
                    Sb.Append(")"c)
                ElseIf TypeOf g Is GeometryBag Then
                    Tag("GEOMETRYCOLLECTION")
                    Dim b = CType(g, GeometryBag)
                    If b.Items.Count = 0 Then Sb.Append("EMPTY") : Return
                    Sb.Append("("c)
                    For i = 0 To b.Items.Count - 1
                        If i > 0 Then Sb.Append(", ")
                        Geometry(CType(b.Items(i), GeometryCore))
                    Next
                    Sb.Append(")"c)
                Else
                    Dim parts = GeomOps.PartsOf(CType(g, IGeometry))
                    Dim arcs = parts.Exists(Function(p) p.HasArcs)
                    If TypeOf g Is Polygon Then
                        Tag(If(arcs, "CURVEPOLYGON", "POLYGON"))
                    Else
                        Tag(If(arcs, "MULTICURVE", "MULTILINESTRING"))
                    End If
                    parts = parts.FindAll(Function(p) p.Verts.Count > 0)
                    If parts.Count = 0 Then Sb.Append("EMPTY") : Return
                    Sb.Append("("c)
                    For i = 0 To parts.Count - 1
                        If i > 0 Then Sb.Append(", ")
                        PathBody(parts(i))
                    Next
                    Sb.Append(")"c)
                End If
            End Sub
        End Class

        ' ================= reading =================

        ''' <summary>The geometry a WKT text describes (Nothing for Nothing or blank text). Polylines, polygons and
        ''' multipoints come back as Polyline, Polygon and Multipoint; Z and M tags set ZAware and MAware.</summary>
        Public Function FromWkt(wkt As String) As IGeometry
            If String.IsNullOrWhiteSpace(wkt) Then Return Nothing
            Dim r As New Reader(wkt)
            Dim g = r.Geometry()
            Return CType(g, IGeometry)
        End Function

        ''' <summary>The NetTopologySuite geometry of a WKT text of this writer (arcs as chords), for spatial tests
        ''' on stored shapes; Nothing for blank text.</summary>
        Public Function ToNtsGeometry(wkt As String) As NetTopologySuite.Geometries.Geometry
            Dim g = FromWkt(wkt)
            If g Is Nothing Then Return Nothing
            Return NtsBridge.ToNts(g)
        End Function

        ''' <summary>The geometry type a WKT text of this writer stands for (curves included).</summary>
        Public Function ShapeType(wkt As String) As esriGeometryType
            If String.IsNullOrWhiteSpace(wkt) Then Return esriGeometryType.esriGeometryNull
            Dim t = wkt.TrimStart().ToUpperInvariant()
            If t.StartsWith("MULTIPOINT") Then Return esriGeometryType.esriGeometryMultipoint
            If t.StartsWith("POINT") Then Return esriGeometryType.esriGeometryPoint
            If t.StartsWith("POLYGON") OrElse t.StartsWith("MULTIPOLYGON") OrElse t.StartsWith("CURVEPOLYGON") OrElse t.StartsWith("MULTISURFACE") Then Return esriGeometryType.esriGeometryPolygon
            If t.StartsWith("GEOMETRYCOLLECTION") Then Return esriGeometryType.esriGeometryBag
            Return esriGeometryType.esriGeometryPolyline
        End Function

        Private Class Reader
            Private ReadOnly m_Tokens As New List(Of String)
            Private m_Pos As Integer
            Private m_Z As Boolean
            Private m_M As Boolean
            Private m_Tagged As Boolean

            Friend Sub New(text As String)
                Dim i = 0
                While i < text.Length
                    Dim c = text(i)
                    If Char.IsWhiteSpace(c) Then
                        i += 1
                    ElseIf c = "("c OrElse c = ")"c OrElse c = ","c Then
                        m_Tokens.Add(c.ToString()) : i += 1
                    Else
                        Dim j = i
                        While j < text.Length AndAlso Not Char.IsWhiteSpace(text(j)) AndAlso "(),".IndexOf(text(j)) < 0
                            j += 1
                        End While
                        m_Tokens.Add(text.Substring(i, j - i).ToUpperInvariant())
                        i = j
                    End If
                End While
            End Sub

            Private Function Peek() As String
                Return If(m_Pos < m_Tokens.Count, m_Tokens(m_Pos), "")
            End Function

            Private Function Take() As String
                Dim t = Peek()
                m_Pos += 1
                Return t
            End Function

            Private Sub Expect(t As String)
                Dim got = Take()
                If got <> t Then Throw New FormatException("WKT: expected '" & t & "' but found '" & got & "'.")
            End Sub

            Private Shared Function IsNumber(t As String) As Boolean
                Dim d As Double
                Return t = "NAN" OrElse Double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, d)
            End Function

            Private Function Number() As Double
                Dim t = Take()
                If t = "NAN" Then Return Double.NaN
                Return Double.Parse(t, NumberStyles.Float, CultureInfo.InvariantCulture)
            End Function

            ''' <summary>Reads a Z / M / ZM tag after a geometry keyword; True when EMPTY follows.</summary>
            Private Function DimTag() As Boolean
                Select Case Peek()
                    Case "Z" : m_Z = True : m_M = False : m_Tagged = True : Take()
                    Case "M" : m_Z = False : m_M = True : m_Tagged = True : Take()
                    Case "ZM" : m_Z = True : m_M = True : m_Tagged = True : Take()
                End Select
                If Peek() = "EMPTY" Then Take() : Return True
                Return False
            End Function

            Private Function Coord() As Point
                Dim vals As New List(Of Double)
                While IsNumber(Peek())
                    vals.Add(Number())
                End While
                If vals.Count < 2 Then Throw New FormatException("WKT: a coordinate needs at least x and y.")
                Dim p = GeomOps.NewPoint(vals(0), vals(1))
                If m_Tagged Then
                    Dim k = 2
                    If m_Z AndAlso vals.Count > k Then p.m_Z = vals(k) : k += 1
                    If m_M AndAlso vals.Count > k Then p.m_M = vals(k)
                Else
                    If vals.Count >= 3 Then p.m_Z = vals(2) : m_Z = True
                    If vals.Count >= 4 Then p.m_M = vals(3) : m_M = True
                End If
                Return p
            End Function

            Private Function CoordList() As List(Of Point)
                Dim l As New List(Of Point)
                Expect("(")
                Do
                    If Peek() = "(" Then
                        Take() : l.Add(Coord()) : Expect(")")
                    Else
                        l.Add(Coord())
                    End If
                    If Peek() = "," Then Take() Else Exit Do
                Loop
                Expect(")")
                Return l
            End Function

            ''' <summary>Appends a run of straight segments; its first point is dropped when it repeats the path's end
            ''' (the joint between two pieces of a compound curve).</summary>
            Private Shared Sub AppendLine(p As Path, pts As List(Of Point))
                For i = 0 To pts.Count - 1
                    If i = 0 AndAlso p.Verts.Count > 0 AndAlso GeomOps.SameXY(p.Verts(p.Verts.Count - 1), pts(0)) Then Continue For
                    p.InsertVertex(-1, pts(i))
                Next
            End Sub

            ''' <summary>Arcs through each (from, mid, to) triple of a circular string.</summary>
            Private Shared Sub AppendArcs(p As Path, pts As List(Of Point))
                For i = 0 To pts.Count - 3 Step 2
                    Dim a = pts(i), b = pts(i + 1), c = pts(i + 2)
                    If p.Verts.Count = 0 OrElse Not GeomOps.SameXY(p.Verts(p.Verts.Count - 1), a) Then AppendLine(p, New List(Of Point) From {a})
                    Dim info = ArcThrough(a, b, c)
                    p.Verts.Add(c)
                    p.Arcs.Add(info)
                Next
            End Sub

            Private Shared Function ArcThrough(a As Point, b As Point, c As Point) As CurveArcData
                If GeomOps.SameXY(a, c) Then
                    ' Full circle: b is the opposite point.
                    Return New CurveArcData With {.Center = GeomOps.NewPoint((a.m_X + b.m_X) / 2, (a.m_Y + b.m_Y) / 2), .CCW = True}
                End If
                Dim d = 2 * (a.m_X * (b.m_Y - c.m_Y) + b.m_X * (c.m_Y - a.m_Y) + c.m_X * (a.m_Y - b.m_Y))
                If Math.Abs(d) < 1.0E-18 Then Return Nothing
                Dim a2 = a.m_X * a.m_X + a.m_Y * a.m_Y, b2 = b.m_X * b.m_X + b.m_Y * b.m_Y, c2 = c.m_X * c.m_X + c.m_Y * c.m_Y
                Dim ux = (a2 * (b.m_Y - c.m_Y) + b2 * (c.m_Y - a.m_Y) + c2 * (a.m_Y - b.m_Y)) / d
                Dim uy = (a2 * (c.m_X - b.m_X) + b2 * (a.m_X - c.m_X) + c2 * (b.m_X - a.m_X)) / d
                Dim cross = (b.m_X - a.m_X) * (c.m_Y - b.m_Y) - (b.m_Y - a.m_Y) * (c.m_X - b.m_X)
                Return New CurveArcData With {.Center = GeomOps.NewPoint(ux, uy), .CCW = cross > 0}
            End Function

            ''' <summary>One curve: a plain coordinate list, CIRCULARSTRING or COMPOUNDCURVE.</summary>
            Private Function Curve(target As Path) As Path
                Select Case Peek()
                    Case "CIRCULARSTRING"
                        Take() : DimTag()
                        AppendArcs(target, CoordList())
                    Case "COMPOUNDCURVE"
                        Take() : DimTag()
                        Expect("(")
                        Do
                            If Peek() = "(" Then AppendLine(target, CoordList()) Else Curve(target)
                            If Peek() = "," Then Take() Else Exit Do
                        Loop
                        Expect(")")
                    Case "LINESTRING"
                        Take() : DimTag()
                        AppendLine(target, CoordList())
                    Case Else
                        AppendLine(target, CoordList())
                End Select
                Return target
            End Function

            Private Function Curves(Of T As {Path, New})() As List(Of Path)
                Dim l As New List(Of Path)
                Expect("(")
                Do
                    l.Add(Curve(New T))
                    If Peek() = "," Then Take() Else Exit Do
                Loop
                Expect(")")
                Return l
            End Function

            Private Function Aware(g As GeometryCore) As GeometryCore
                g.m_ZAware = m_Z
                g.m_MAware = m_M
                Return g
            End Function

            Friend Function Geometry() As GeometryCore
                Dim kw = Take()
                m_Z = False : m_M = False : m_Tagged = False
                Dim empty = DimTag()
                Select Case kw
                    Case "POINT"
                        Dim p As New Point
                        If Not empty Then
                            Dim l = CoordList()
                            p.m_X = l(0).m_X : p.m_Y = l(0).m_Y : p.m_Z = l(0).m_Z : p.m_M = l(0).m_M
                        End If
                        Return Aware(p)
                    Case "MULTIPOINT"
                        Dim mp As New Multipoint
                        If Not empty Then mp.Pts = CoordList()
                        Return Aware(mp)
                    Case "LINESTRING", "CIRCULARSTRING", "COMPOUNDCURVE"
                        Dim pl As New Polyline
                        If Not empty Then
                            ' Re-read from the keyword as one curve.
                            RewindTo(kw)
                            pl.Parts.Add(Curve(New Path))
                        End If
                        Return Aware(pl)
                    Case "MULTILINESTRING", "MULTICURVE"
                        Dim pl As New Polyline
                        If Not empty Then pl.Parts = Curves(Of Path)()
                        Return Aware(pl)
                    Case "POLYGON", "CURVEPOLYGON"
                        Dim pg As New Polygon
                        If Not empty Then pg.Parts = Curves(Of Ring)()
                        Return Aware(pg)
                    Case "MULTIPOLYGON", "MULTISURFACE"
                        Dim pg As New Polygon
                        If Not empty Then
                            Expect("(")
                            Do
                                If Peek() = "CURVEPOLYGON" OrElse Peek() = "POLYGON" Then Take() : DimTag()
                                pg.Parts.AddRange(Curves(Of Ring)())
                                If Peek() = "," Then Take() Else Exit Do
                            Loop
                            Expect(")")
                        End If
                        Return Aware(pg)
                    Case "GEOMETRYCOLLECTION"
                        Dim b As New GeometryBag
                        If Not empty Then
                            Expect("(")
                            Do
                                b.Items.Add(CType(Geometry(), IGeometry))
                                If Peek() = "," Then Take() Else Exit Do
                            Loop
                            Expect(")")
                        End If
                        Return b
                    Case Else
                        Throw New FormatException("WKT: unknown geometry type '" & kw & "'.")
                End Select
            End Function

            ''' <summary>Moves back to the given keyword (the last one read).</summary>
            Private Sub RewindTo(kw As String)
                m_Pos = m_Tokens.LastIndexOf(kw, Math.Max(0, Math.Min(m_Pos, m_Tokens.Count - 1)))
            End Sub

        End Class

    End Module

End Namespace
