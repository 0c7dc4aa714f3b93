' Stand-in for the host object library's segment coclasses: Line / LineClass and CircularArc / CircularArcClass.
Imports System.ComponentModel

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>Common part of Line and CircularArc (hidden base, not a host type).</summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public MustInherit Class SegmentCore
        Inherits GeometryCore
        Implements ISegment

        Friend m_From As New Point
        Friend m_To As New Point

        Public Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return GeomOps.CopyPoint(m_From, m_SR)
            End Get
            Set(value As IPoint)
                m_From = GeomOps.CopyPoint(value, Nothing)
            End Set
        End Property

        Public Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return GeomOps.CopyPoint(m_To, m_SR)
            End Get
            Set(value As IPoint)
                m_To = GeomOps.CopyPoint(value, Nothing)
            End Set
        End Property

        Public MustOverride ReadOnly Property Length As Double Implements ICurve.Length
        Public MustOverride Sub ReverseOrientation() Implements ICurve.ReverseOrientation

        ''' <summary>Point at parameter t (0 at From, 1 at To), with Z and M interpolated.</summary>
        Friend MustOverride Function PointAt(t As Double) As Point
        ''' <summary>Parameter of the point of the segment nearest to (x, y), within [0, 1].</summary>
        Friend MustOverride Function NearestParam(x As Double, y As Double) As Double
        ''' <summary>Vertices of a chord approximation whose deviation is at most maxDeviation (From and To included).</summary>
        Friend MustOverride Function Densified(maxDeviation As Double) As List(Of Point)
        ''' <summary>Unit tangent (direction of travel) at t = 0 or t = 1.</summary>
        Friend MustOverride Sub Tangent(atEnd As Boolean, ByRef ux As Double, ByRef uy As Double)

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return m_From.IsEmpty OrElse m_To.IsEmpty
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            m_From = New Point
            m_To = New Point
        End Sub

        Friend Function Interp(a As Double, b As Double, t As Double) As Double
            Return a + (b - a) * t
        End Function

    End Class

    Public Class Line
        Inherits SegmentCore
        Implements ILine, IConstructLine

        Public Sub PutCoords(from As IPoint, [to] As IPoint) Implements ILine.PutCoords
            m_From = GeomOps.CopyPoint(from, Nothing)
            m_To = GeomOps.CopyPoint([to], Nothing)
            If m_SR Is Nothing Then m_SR = from.SpatialReference
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Double
            Get
                If IsEmpty Then Return 0
                Return GeomOps.Dist(m_From.m_X, m_From.m_Y, m_To.m_X, m_To.m_Y)
            End Get
        End Property

        Public Overrides Sub ReverseOrientation()
            Dim t = m_From : m_From = m_To : m_To = t
        End Sub

        Friend Overrides Function PointAt(t As Double) As Point
            Return GeomOps.NewPoint(Interp(m_From.m_X, m_To.m_X, t), Interp(m_From.m_Y, m_To.m_Y, t),
                                    Interp(m_From.m_Z, m_To.m_Z, t), Interp(m_From.m_M, m_To.m_M, t))
        End Function

        Friend Function RawParam(x As Double, y As Double) As Double
            Dim dx = m_To.m_X - m_From.m_X, dy = m_To.m_Y - m_From.m_Y
            Dim l2 = dx * dx + dy * dy
            If l2 = 0 Then Return 0
            Return ((x - m_From.m_X) * dx + (y - m_From.m_Y) * dy) / l2
        End Function

        Friend Overrides Function NearestParam(x As Double, y As Double) As Double
            Return Math.Max(0, Math.Min(1, RawParam(x, y)))
        End Function

        Friend Overrides Function Densified(maxDeviation As Double) As List(Of Point)
            Return New List(Of Point) From {GeomOps.CopyPoint(m_From, Nothing), GeomOps.CopyPoint(m_To, Nothing)}
        End Function

        Friend Overrides Sub Tangent(atEnd As Boolean, ByRef ux As Double, ByRef uy As Double)
            Dim l = Length
            If l = 0 Then ux = 1 : uy = 0 : Return
            ux = (m_To.m_X - m_From.m_X) / l
            uy = (m_To.m_Y - m_From.m_Y) / l
        End Sub

        Friend Overrides Function AllPoints() As List(Of Point)
            Return New List(Of Point) From {m_From, m_To}
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim l As New Line
            CopyCoreTo(l)
            l.m_From = GeomOps.CopyPoint(m_From, Nothing)
            l.m_To = GeomOps.CopyPoint(m_To, Nothing)
            Return l
        End Function

        ''' <summary>The input line lengthened far past the end(s) that the extension names, along its own direction.</summary>
        Public Sub ConstructExtended(inLine As ILine, extensionType As esriSegmentExtension) Implements IConstructLine.ConstructExtended
            Dim f = inLine.FromPoint, t = inLine.ToPoint
            Dim len = GeomOps.Dist(f.X, f.Y, t.X, t.Y)
            If len = 0 Then Throw New ArgumentException("A zero-length line cannot be extended.")
            Dim ux = (t.X - f.X) / len, uy = (t.Y - f.Y) / len
            Dim ext = Math.Max(1000000.0, 1000 * len)
            m_From = GeomOps.CopyPoint(f, Nothing)
            m_To = GeomOps.CopyPoint(t, Nothing)
            If (extensionType And (esriSegmentExtension.esriExtendTangentAtFrom Or esriSegmentExtension.esriExtendEmbeddedAtFrom)) <> 0 Then
                m_From.m_X -= ux * ext : m_From.m_Y -= uy * ext
            End If
            If (extensionType And (esriSegmentExtension.esriExtendTangentAtTo Or esriSegmentExtension.esriExtendEmbeddedAtTo)) <> 0 Then
                m_To.m_X += ux * ext : m_To.m_Y += uy * ext
            End If
            m_SR = inLine.SpatialReference
        End Sub

    End Class

    Public Class LineClass
        Inherits Line
    End Class

    Public Class CircularArc
        Inherits SegmentCore
        Implements ICircularArc, IConstructCircularArc

        Friend m_Center As New Point
        Friend m_CCW As Boolean

        Public ReadOnly Property CenterPoint As IPoint Implements ICircularArc.CenterPoint
            Get
                Return GeomOps.CopyPoint(m_Center, m_SR)
            End Get
        End Property

        Public ReadOnly Property Radius As Double Implements ICircularArc.Radius
            Get
                If IsEmpty Then Return 0
                Return GeomOps.Dist(m_Center.m_X, m_Center.m_Y, m_From.m_X, m_From.m_Y)
            End Get
        End Property

        Public Sub PutCoords(CenterPoint As IPoint, FromPoint As IPoint, ToPoint As IPoint, arcOrientation As esriArcOrientation) Implements ICircularArc.PutCoords
            m_Center = GeomOps.CopyPoint(CenterPoint, Nothing)
            m_From = GeomOps.CopyPoint(FromPoint, Nothing)
            m_To = GeomOps.CopyPoint(ToPoint, Nothing)
            If m_SR Is Nothing Then m_SR = FromPoint.SpatialReference
            Select Case arcOrientation
                Case esriArcOrientation.esriArcCounterClockwise : m_CCW = True
                Case esriArcOrientation.esriArcClockwise : m_CCW = False
                Case Else
                    ' Minor or major arc: the orientation whose sweep is below (minor) or above (major) half a turn.
                    m_CCW = True
                    Dim minorIsCCW = Math.Abs(Sweep) <= Math.PI
                    m_CCW = If(arcOrientation = esriArcOrientation.esriArcMinor, minorIsCCW, Not minorIsCCW)
            End Select
        End Sub

        ''' <summary>Angle of the from point seen from the centre.</summary>
        Friend ReadOnly Property StartAngle As Double
            Get
                Return Math.Atan2(m_From.m_Y - m_Center.m_Y, m_From.m_X - m_Center.m_X)
            End Get
        End Property

        ''' <summary>Signed sweep angle (positive counter-clockwise); a full turn when from and to coincide.</summary>
        Friend ReadOnly Property Sweep As Double
            Get
                Dim a0 = StartAngle
                Dim a1 = Math.Atan2(m_To.m_Y - m_Center.m_Y, m_To.m_X - m_Center.m_X)
                Dim s As Double
                If m_CCW Then s = a1 - a0 Else s = a0 - a1
                While s <= 1.0E-12 : s += 2 * Math.PI : End While
                While s > 2 * Math.PI + 1.0E-12 : s -= 2 * Math.PI : End While
                Return If(m_CCW, s, -s)
            End Get
        End Property

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryCircularArc
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Double
            Get
                If IsEmpty Then Return 0
                Return Radius * Math.Abs(Sweep)
            End Get
        End Property

        Public Overrides Sub ReverseOrientation()
            Dim t = m_From : m_From = m_To : m_To = t
            m_CCW = Not m_CCW
        End Sub

        Friend Overrides Function PointAt(t As Double) As Point
            If t <= 0 Then Return GeomOps.CopyPoint(m_From, Nothing)
            If t >= 1 Then Return GeomOps.CopyPoint(m_To, Nothing)
            Dim a = StartAngle + Sweep * t, r = Radius
            Return GeomOps.NewPoint(m_Center.m_X + r * Math.Cos(a), m_Center.m_Y + r * Math.Sin(a),
                                    Interp(m_From.m_Z, m_To.m_Z, t), Interp(m_From.m_M, m_To.m_M, t))
        End Function

        Friend Overrides Function NearestParam(x As Double, y As Double) As Double
            Dim sw = Sweep
            If x = m_Center.m_X AndAlso y = m_Center.m_Y Then Return 0
            Dim a = Math.Atan2(y - m_Center.m_Y, x - m_Center.m_X)
            Dim d = If(sw > 0, a - StartAngle, StartAngle - a)
            While d < 0 : d += 2 * Math.PI : End While
            While d >= 2 * Math.PI : d -= 2 * Math.PI : End While
            Dim t = d / Math.Abs(sw)
            If t <= 1 Then Return t
            ' Outside the sweep: the nearer end point.
            Dim r = Radius
            Dim dFrom = GeomOps.Dist(x, y, m_From.m_X, m_From.m_Y), dTo = GeomOps.Dist(x, y, m_To.m_X, m_To.m_Y)
            Return If(dFrom <= dTo, 0, 1)
        End Function

        Friend Function StepCount(maxDeviation As Double) As Integer
            Dim r = Radius, sw = Math.Abs(Sweep)
            If r <= 0 Then Return 1
            Dim phi As Double
            If maxDeviation <= 0 OrElse maxDeviation >= r Then
                phi = Math.PI / 2
            Else
                phi = 2 * Math.Acos(1 - maxDeviation / r)
            End If
            Return Math.Max(1, CInt(Math.Ceiling(sw / phi - 1.0E-09)))
        End Function

        Friend Overrides Function Densified(maxDeviation As Double) As List(Of Point)
            Dim n = StepCount(maxDeviation)
            Dim l As New List(Of Point)
            For i = 0 To n
                l.Add(PointAt(i / n))
            Next
            Return l
        End Function

        Friend Overrides Sub Tangent(atEnd As Boolean, ByRef ux As Double, ByRef uy As Double)
            Dim p = If(atEnd, m_To, m_From)
            Dim rx = p.m_X - m_Center.m_X, ry = p.m_Y - m_Center.m_Y
            Dim r = Math.Sqrt(rx * rx + ry * ry)
            If r = 0 Then ux = 1 : uy = 0 : Return
            If Sweep > 0 Then
                ux = -ry / r : uy = rx / r
            Else
                ux = ry / r : uy = -rx / r
            End If
        End Sub

        Friend Overrides Function AllPoints() As List(Of Point)
            Return New List(Of Point) From {m_From, m_To, m_Center}
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim a As New CircularArc
            CopyCoreTo(a)
            a.m_From = GeomOps.CopyPoint(m_From, Nothing)
            a.m_To = GeomOps.CopyPoint(m_To, Nothing)
            a.m_Center = GeomOps.CopyPoint(m_Center, Nothing)
            a.m_CCW = m_CCW
            Return a
        End Function

        ''' <summary>A full circle starting and ending at the point of the circle due east of the centre.</summary>
        Public Sub ConstructCircle(CenterPoint As IPoint, Radius As Double, isCCW As Boolean) Implements IConstructCircularArc.ConstructCircle
            m_Center = GeomOps.CopyPoint(CenterPoint, Nothing)
            m_From = GeomOps.NewPoint(CenterPoint.X + Radius, CenterPoint.Y, CenterPoint.Z, CenterPoint.M)
            m_To = GeomOps.CopyPoint(m_From, Nothing)
            m_CCW = isCCW
            m_SR = CenterPoint.SpatialReference
        End Sub

        ''' <summary>The arc of the given radius tangent to both segments (taken as infinite lines), in the angle between
        ''' them that holds the hint point; it runs from the tangent point on s1 to the tangent point on s2.</summary>
        Public Sub ConstructFilletRadius(s1 As ISegment, s2 As ISegment, inRadius As Double, hintPoint As IPoint) Implements IConstructCircularArc.ConstructFilletRadius
            Dim f As FilletFrame = FilletFrame.Build(s1, s2, hintPoint)
            Dim t = inRadius / Math.Tan(f.Theta / 2)
            Dim d = inRadius / Math.Sin(f.Theta / 2)
            Dim bx = f.U1x + f.U2x, by = f.U1y + f.U2y
            Dim bl = Math.Sqrt(bx * bx + by * by)
            m_Center = GeomOps.NewPoint(f.Ix + bx / bl * d, f.Iy + by / bl * d)
            m_From = GeomOps.NewPoint(f.Ix + f.U1x * t, f.Iy + f.U1y * t)
            m_To = GeomOps.NewPoint(f.Ix + f.U2x * t, f.Iy + f.U2y * t)
            Dim cr = (m_From.m_X - m_Center.m_X) * (m_To.m_Y - m_Center.m_Y) - (m_From.m_Y - m_Center.m_Y) * (m_To.m_X - m_Center.m_X)
            m_CCW = cr > 0
            m_SR = s1.SpatialReference
        End Sub

        ''' <summary>Smallest and largest fillet radius whose tangent points both fall on the segments themselves.</summary>
        Public Sub QueryFilletRadiusRange(s1 As ISegment, s2 As ISegment, hintPoint As IPoint, ByRef minRadius As Double, ByRef maxRadius As Double) Implements IConstructCircularArc.QueryFilletRadiusRange
            Dim f As FilletFrame = FilletFrame.Build(s1, s2, hintPoint)
            ' Tangent distances from the intersection along u1 (on s1) and u2 (on s2) that stay on each segment.
            Dim lo1 As Double, hi1 As Double, lo2 As Double, hi2 As Double
            f.Range(s1, f.U1x, f.U1y, lo1, hi1)
            f.Range(s2, f.U2x, f.U2y, lo2, hi2)
            Dim lo = Math.Max(0, Math.Max(lo1, lo2)), hi = Math.Min(hi1, hi2)
            If hi < lo OrElse hi <= 0 Then Throw New InvalidOperationException("No fillet fits these segments.")
            Dim k = Math.Tan(f.Theta / 2)
            minRadius = lo * k
            maxRadius = hi * k
        End Sub

    End Class

    Public Class CircularArcClass
        Inherits CircularArc
    End Class

    ''' <summary>Intersection of two segments' lines and the unit directions from it that bound the hint point's angle.</summary>
    Friend Class FilletFrame
        Friend Ix, Iy, U1x, U1y, U2x, U2y, Theta As Double

        Friend Shared Function Build(s1 As ISegment, s2 As ISegment, hint As IPoint) As FilletFrame
            Dim a = s1.FromPoint, b = s1.ToPoint, c = s2.FromPoint, d = s2.ToPoint
            Dim d1x = b.X - a.X, d1y = b.Y - a.Y, d2x = d.X - c.X, d2y = d.Y - c.Y
            Dim l1 = Math.Sqrt(d1x * d1x + d1y * d1y), l2 = Math.Sqrt(d2x * d2x + d2y * d2y)
            If l1 = 0 OrElse l2 = 0 Then Throw New InvalidOperationException("Zero-length segment.")
            d1x /= l1 : d1y /= l1 : d2x /= l2 : d2y /= l2
            Dim den = d1x * d2y - d1y * d2x
            If Math.Abs(den) < 1.0E-12 Then Throw New InvalidOperationException("Parallel segments have no fillet.")
            Dim s = ((c.X - a.X) * d2y - (c.Y - a.Y) * d2x) / den
            Dim f As New FilletFrame
            f.Ix = a.X + d1x * s : f.Iy = a.Y + d1y * s
            ' hint - I = p*d1 + q*d2; the signs of p and q pick the directions.
            Dim hx = hint.X - f.Ix, hy = hint.Y - f.Iy
            Dim p = (hx * d2y - hy * d2x) / den
            Dim q = (d1x * hy - d1y * hx) / den
            Dim sp = If(p < 0, -1, 1), sq = If(q < 0, -1, 1)
            f.U1x = d1x * sp : f.U1y = d1y * sp : f.U2x = d2x * sq : f.U2y = d2y * sq
            Dim cosT = Math.Max(-1, Math.Min(1, f.U1x * f.U2x + f.U1y * f.U2y))
            f.Theta = Math.Acos(cosT)
            If f.Theta < 1.0E-09 Then Throw New InvalidOperationException("Degenerate fillet.")
            Return f
        End Function

        Friend Sub Range(seg As ISegment, ux As Double, uy As Double, ByRef lo As Double, ByRef hi As Double)
            Dim a = seg.FromPoint, b = seg.ToPoint
            Dim ta = (a.X - Ix) * ux + (a.Y - Iy) * uy, tb = (b.X - Ix) * ux + (b.Y - Iy) * uy
            lo = Math.Min(ta, tb) : hi = Math.Max(ta, tb)
        End Sub
    End Class

End Namespace
