' Stand-in for the host library's linear referencing (ESRI.ArcGIS.Location): a route measure locator over a feature
' class of routes (polylines with M values) gives the part of a route between two measures
' (IRouteLocator2.GetRouteGeometry with a RouteMeasureLineLocation). The route is found by RouteIDFieldName = RouteID;
' the sub-line is cut from the route's stored WKT, interpolating X, Y, Z and M at both ends.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Location

    Public Enum esriLocatingError
        esriLocatingOK = 0
        esriLocatingCannotFindRoute = 1
        esriLocatingRouteMeasuresNull = 2
        esriLocatingCannotFindLocation = 3
    End Enum

    Public Interface IRouteLocation
        Property RouteID As Object
        Property MeasureUnit As esriUnits
    End Interface

    Public Interface IRouteLocation2
        Inherits IRouteLocation
    End Interface

    Public Interface IRouteMeasureLineLocation
        Inherits IRouteLocation
        Property FromMeasure As Double
        Property ToMeasure As Double
    End Interface

    Public Interface IRouteLocatorName
        Property RouteFeatureClassName As IName
        Property RouteIDFieldName As String
        Property RouteMeasureUnit As esriUnits
    End Interface

    Public Interface IRouteLocator
        ReadOnly Property RouteFeatureClass As IFeatureClass
        ReadOnly Property RouteIDFieldName As String
    End Interface

    Public Interface IRouteLocator2
        Inherits IRouteLocator
        Sub GetRouteGeometry(location As IRouteLocation, ByRef result As IGeometry, ByRef locatingError As esriLocatingError)
    End Interface

    Public Class RouteMeasureLineLocation
        Implements IRouteMeasureLineLocation, IRouteLocation2

        Public Property RouteID As Object Implements IRouteLocation.RouteID
        Public Property MeasureUnit As esriUnits Implements IRouteLocation.MeasureUnit
        Public Property FromMeasure As Double Implements IRouteMeasureLineLocation.FromMeasure
        Public Property ToMeasure As Double Implements IRouteMeasureLineLocation.ToMeasure
    End Class

    Public Class RouteMeasureLineLocationClass
        Inherits RouteMeasureLineLocation
    End Class

    Public Class RouteMeasureLocatorName
        Implements IRouteLocatorName, IName

        Public Property RouteFeatureClassName As IName Implements IRouteLocatorName.RouteFeatureClassName
        Public Property RouteIDFieldName As String Implements IRouteLocatorName.RouteIDFieldName
        Public Property RouteMeasureUnit As esriUnits Implements IRouteLocatorName.RouteMeasureUnit

        Public Function Open() As Object Implements IName.Open
            If RouteFeatureClassName Is Nothing Then Throw New InvalidOperationException("RouteFeatureClassName is not set.")
            ' RouteMeasureUnit is not passed on, and GetRouteGeometry ignores the location's
            ' MeasureUnit, so measures are compared as stored. ArcObjects converts between the two
            ' units.
            Return New RouteMeasureLocator(CType(RouteFeatureClassName.Open(), IFeatureClass), RouteIDFieldName)
        End Function
    End Class

    Public Class RouteMeasureLocatorNameClass
        Inherits RouteMeasureLocatorName
    End Class

    Friend Class RouteMeasureLocator
        Implements IRouteLocator2

        Private ReadOnly m_fc As IFeatureClass
        Private ReadOnly m_idField As String

        Friend Sub New(fc As IFeatureClass, idField As String)
            m_fc = fc
            m_idField = idField
        End Sub

        Public ReadOnly Property RouteFeatureClass As IFeatureClass Implements IRouteLocator.RouteFeatureClass
            Get
                Return m_fc
            End Get
        End Property

        Public ReadOnly Property RouteIDFieldName As String Implements IRouteLocator.RouteIDFieldName
            Get
                Return m_idField
            End Get
        End Property

        Public Sub GetRouteGeometry(location As IRouteLocation, ByRef result As IGeometry, ByRef locatingError As esriLocatingError) Implements IRouteLocator2.GetRouteGeometry
            result = Nothing
            Dim idx As Integer = m_fc.FindField(m_idField)
            If idx < 0 Then Throw New ArgumentException("The route feature class has no field " & m_idField & ".")
            ' Find the route by its id value.
            Dim route As IFeature = Nothing
            Dim cur As IFeatureCursor = m_fc.Search(Nothing, False)
            Dim f As IFeature = cur.NextFeature()
            Do Until f Is Nothing
                Dim v As Object = f.Value(idx)
                If Not TypeOf v Is DBNull AndAlso location.RouteID IsNot Nothing AndAlso
                   String.Equals(Convert.ToString(v, CultureInfo.InvariantCulture), Convert.ToString(location.RouteID, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase) Then
                    route = f
                    Exit Do
                End If
                f = cur.NextFeature()
            Loop
            If route Is Nothing OrElse route.Shape Is Nothing Then
                ' A route found without a shape also reports esriLocatingCannotFindRoute here,
                ' whereas ArcObjects has a separate error for an empty route shape.
                locatingError = esriLocatingError.esriLocatingCannotFindRoute
                Return
            End If
            Dim lineLoc As IRouteMeasureLineLocation = TryCast(location, IRouteMeasureLineLocation)
            ' Only line locations work here; ArcObjects also takes a route measure point location
            ' and returns a point.
            If lineLoc Is Nothing Then Throw New ArgumentException("Only route measure line locations are supported.")

            Dim parts As List(Of List(Of Double())) = Nothing
            If Not ReadLinesZM(GeometryWkt.ToWkt(route.Shape), parts) Then
                locatingError = esriLocatingError.esriLocatingRouteMeasuresNull
                Return
            End If
            ' A range that reaches past the route's measures is cut to them and still ends with
            ' esriLocatingOK, whereas ArcObjects reports a partial match at the from or to end.
            Dim lo As Double = Math.Min(lineLoc.FromMeasure, lineLoc.ToMeasure)
            Dim hi As Double = Math.Max(lineLoc.FromMeasure, lineLoc.ToMeasure)
            Dim pieces As New List(Of List(Of Double()))
            For Each part As List(Of Double()) In parts
                Dim cutPiece As List(Of Double()) = Cut(part, lo, hi)
                If cutPiece IsNot Nothing Then pieces.Add(cutPiece)
            Next
            If pieces.Count = 0 Then
                locatingError = esriLocatingError.esriLocatingCannotFindLocation
                Return
            End If
            If lineLoc.FromMeasure > lineLoc.ToMeasure Then
                pieces.Reverse()
                For Each p As List(Of Double()) In pieces
                    p.Reverse()
                Next
            End If
            result = GeometryWkt.FromWkt(WriteLinesZM(pieces))
            locatingError = esriLocatingError.esriLocatingOK
        End Sub

        ' The part of one path (points x, y, z, m) whose measures lie in [lo, hi], or Nothing.
        Private Shared Function Cut(pts As List(Of Double()), lo As Double, hi As Double) As List(Of Double())
            Dim res As New List(Of Double())
            For i As Integer = 0 To pts.Count - 2
                Dim a As Double() = pts(i), b As Double() = pts(i + 1)
                Dim m0 As Double = Math.Min(a(3), b(3)), m1 As Double = Math.Max(a(3), b(3))
                If m1 < lo OrElse m0 > hi Then Continue For
                Dim s As Double() = If(a(3) >= lo AndAlso a(3) <= hi, a, Interp(a, b, If(a(3) < lo, lo, hi)))
                Dim e As Double() = If(b(3) >= lo AndAlso b(3) <= hi, b, Interp(a, b, If(b(3) < lo, lo, hi)))
                If res.Count = 0 OrElse Not SamePoint(res(res.Count - 1), s) Then
                    If res.Count > 0 Then Exit For ' a second, separate stretch of this path: the first is kept
                    res.Add(s)
                End If
                If Not SamePoint(res(res.Count - 1), e) Then res.Add(e)
            Next
            If res.Count = 1 Then res.Add(res(0))
            Return If(res.Count = 0, Nothing, res)
        End Function

        Private Shared Function SamePoint(a As Double(), b As Double()) As Boolean
            Return a(0) = b(0) AndAlso a(1) = b(1) AndAlso a(3) = b(3)
        End Function

        Private Shared Function Interp(a As Double(), b As Double(), m As Double) As Double()
            Dim t As Double = If(b(3) = a(3), 0, (m - a(3)) / (b(3) - a(3)))
            Return New Double() {a(0) + t * (b(0) - a(0)), a(1) + t * (b(1) - a(1)), a(2) + t * (b(2) - a(2)), m}
        End Function

        ''' <summary>The paths of a LINESTRING / MULTILINESTRING WKT as (x, y, z, m) points; False without M values.</summary>
        Private Shared Function ReadLinesZM(wkt As String, ByRef parts As List(Of List(Of Double()))) As Boolean
            parts = New List(Of List(Of Double()))
            If String.IsNullOrEmpty(wkt) Then Return False
            Dim head As Match = Regex.Match(wkt, "^\s*(MULTI)?LINESTRING\s*(ZM|Z|M)?\s*\(", RegexOptions.IgnoreCase)
            If Not head.Success Then Return False
            Dim dims As String = head.Groups(2).Value.ToUpperInvariant()
            For Each m As Match In Regex.Matches(wkt, "\(([^()]+)\)")
                Dim pts As New List(Of Double())
                For Each coord As String In m.Groups(1).Value.Split(","c)
                    Dim n() As Double = coord.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).
                        Select(Function(s) Double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture)).ToArray()
                    Dim z As Double = 0, mm As Double = Double.NaN
                    If dims = "ZM" OrElse (dims = "" AndAlso n.Length = 4) Then
                        z = n(2) : mm = n(3)
                    ElseIf dims = "M" Then
                        mm = n(2)
                    ElseIf n.Length >= 3 Then
                        z = n(2)
                    End If
                    If Double.IsNaN(mm) Then Return False
                    pts.Add(New Double() {n(0), n(1), z, mm})
                Next
                parts.Add(pts)
            Next
            Return parts.Count > 0
        End Function

        Private Shared Function WriteLinesZM(parts As List(Of List(Of Double()))) As String
            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            Dim sb As New StringBuilder("MULTILINESTRING ZM (")
            For i As Integer = 0 To parts.Count - 1
                If i > 0 Then sb.Append(", ")
                sb.Append("("c)
                sb.Append(String.Join(", ", parts(i).Select(Function(p) String.Join(" ", p.Select(Function(d) d.ToString("R", inv))))))
                sb.Append(")"c)
            Next
            sb.Append(")"c)
            Return sb.ToString()
        End Function
    End Class

End Namespace
