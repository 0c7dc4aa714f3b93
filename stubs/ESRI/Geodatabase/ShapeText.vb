' Stand-in for the host's geometry storage in a geodatabase: the SHAPE column holds the geometry as WKT text with
' Z and M ("POINT ZM (x y z m)", "MULTILINESTRING ZM ((...))", ...), written and read by the geometry stand-in's WKT
' writer and reader (GeometryWkt). Spatial filters test each stored shape against the filter geometry.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Friend NotInheritable Class ShapeText

        Friend Shared Function ToWkt(g As IGeometry) As String
            If g Is Nothing Then Return Nothing
            Return GeometryWkt.ToWkt(g)
        End Function

        Friend Shared Function FromWkt(wkt As String) As IGeometry
            If String.IsNullOrWhiteSpace(wkt) Then Return Nothing
            Return GeometryWkt.FromWkt(wkt)
        End Function

        ''' <summary>A test of a stored SHAPE value (WKT text) against a filter geometry: intersects is "not disjoint",
        ''' as the geometry stand-in's relational operator tells. Shapes whose bounding box lies away from the filter's
        ''' envelope (beyond the XY tolerance) are dropped before they are read.</summary>
        Friend Shared Function RelationTest(filterGeometry As IGeometry, rel As esriSpatialRelEnum) As Func(Of Object, Boolean)
            Dim op As IRelationalOperator = CType(filterGeometry, IRelationalOperator)
            Dim env As IEnvelope = filterGeometry.Envelope
            Dim box() As Double = Nothing
            If env IsNot Nothing AndAlso Not env.IsEmpty Then box = {env.XMin - Tolerance, env.YMin - Tolerance, env.XMax + Tolerance, env.YMax + Tolerance}
            Return Function(raw As Object) As Boolean
                       If raw Is Nothing OrElse TypeOf raw Is DBNull Then Return False
                       Dim wkt As String = CStr(raw)
                       If box IsNot Nothing Then
                           Dim b() As Double = WktBox(wkt)
                           If b IsNot Nothing AndAlso (b(0) > box(2) OrElse b(2) < box(0) OrElse b(1) > box(3) OrElse b(3) < box(1)) Then Return False
                       End If
                       Dim g As IGeometry = FromWkt(wkt)
                       If g Is Nothing OrElse g.IsEmpty Then Return False
                       Return Not op.Disjoint(g)
                   End Function
        End Function

        ' Wider than the geometry stand-in's XY tolerance, so that the box test never drops what the full test keeps.
        Private Const Tolerance As Double = 0.01

        ''' <summary>The XY bounding box of a WKT text made of straight lines (Nothing for curves or odd text).</summary>
        Friend Shared Function WktBox(wkt As String) As Double()
            Dim p As Integer = wkt.IndexOf("("c)
            If p < 0 Then Return Nothing
            Dim tag As String = wkt.Substring(0, p).ToUpperInvariant()
            If tag.Contains("CURVE") OrElse tag.Contains("CIRCULAR") OrElse tag.Contains("COLLECTION") OrElse
               wkt.IndexOf("CIRCULAR", StringComparison.OrdinalIgnoreCase) >= 0 Then Return Nothing
            Dim b() As Double = {Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue}
            Dim ordinate As Integer = 0
            Dim i As Integer = p
            Dim n As Integer = wkt.Length
            While i < n
                Dim c As Char = wkt(i)
                If c = ","c OrElse c = "("c OrElse c = ")"c Then
                    ordinate = 0
                    i += 1
                ElseIf Char.IsWhiteSpace(c) Then
                    i += 1
                Else
                    Dim j As Integer = i
                    While j < n AndAlso Not Char.IsWhiteSpace(wkt(j)) AndAlso wkt(j) <> ","c AndAlso wkt(j) <> ")"c AndAlso wkt(j) <> "("c
                        j += 1
                    End While
                    If ordinate < 2 Then
                        Dim v As Double
                        If Not Double.TryParse(wkt.Substring(i, j - i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return Nothing
                        If ordinate = 0 Then
                            b(0) = Math.Min(b(0), v) : b(2) = Math.Max(b(2), v)
                        Else
                            b(1) = Math.Min(b(1), v) : b(3) = Math.Max(b(3), v)
                        End If
                    End If
                    ordinate += 1
                    i = j
                End If
            End While
            If b(0) > b(2) Then Return Nothing
            Return b
        End Function

        ''' <summary>The geometry type that a WKT text starts with.</summary>
        Friend Shared Function WktType(wkt As String) As esriGeometryType
            Dim t As String = wkt.TrimStart().ToUpperInvariant()
            If t.StartsWith("MULTIPOINT") Then Return esriGeometryType.esriGeometryMultipoint
            If t.StartsWith("POINT") Then Return esriGeometryType.esriGeometryPoint
            If t.StartsWith("MULTILINESTRING") OrElse t.StartsWith("LINESTRING") OrElse t.StartsWith("MULTICURVE") OrElse
               t.StartsWith("COMPOUNDCURVE") OrElse t.StartsWith("CIRCULARSTRING") Then Return esriGeometryType.esriGeometryPolyline
            If t.StartsWith("MULTIPOLYGON") OrElse t.StartsWith("POLYGON") OrElse t.StartsWith("CURVEPOLYGON") Then Return esriGeometryType.esriGeometryPolygon
            Return esriGeometryType.esriGeometryNull
        End Function
    End Class

End Namespace
