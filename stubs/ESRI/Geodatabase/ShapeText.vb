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
        ''' as the geometry stand-in's relational operator tells.</summary>
        Friend Shared Function RelationTest(filterGeometry As IGeometry, rel As esriSpatialRelEnum) As Func(Of Object, Boolean)
            Dim op As IRelationalOperator = CType(filterGeometry, IRelationalOperator)
            Return Function(raw As Object) As Boolean
                       If raw Is Nothing OrElse TypeOf raw Is DBNull Then Return False
                       Dim g As IGeometry = FromWkt(CStr(raw))
                       If g Is Nothing OrElse g.IsEmpty Then Return False
                       Return Not op.Disjoint(g)
                   End Function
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
