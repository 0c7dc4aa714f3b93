' Stand-in for the host's geometry storage in a geodatabase: the SHAPE column holds the geometry as WKT text with
' Z and M ("POINT ZM (x y z m)", "MULTILINESTRING ZM ((...))", ...), written and read by the geometry stand-in's WKT
' writer and reader. Spatial filters test the stored WKT against the filter geometry with NetTopologySuite.
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO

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

        Private Shared Function Nts(wkt As String) As NetTopologySuite.Geometries.Geometry
            Return New WKTReader().Read(wkt)
        End Function

        ''' <summary>A test of a stored SHAPE value (WKT text) against a filter geometry.</summary>
        Friend Shared Function RelationTest(filterGeometry As IGeometry, rel As esriSpatialRelEnum) As Func(Of Object, Boolean)
            Dim fg As NetTopologySuite.Geometries.Geometry = Nts(ToWkt(filterGeometry))
            Dim env As NetTopologySuite.Geometries.Envelope = fg.EnvelopeInternal
            Return Function(raw As Object) As Boolean
                       If raw Is Nothing OrElse TypeOf raw Is DBNull Then Return False
                       Dim g As NetTopologySuite.Geometries.Geometry
                       Try
                           g = Nts(CStr(raw))
                       Catch ex As ParseException
                           Return False
                       End Try
                       If Not env.Intersects(g.EnvelopeInternal) Then Return False
                       Return fg.Intersects(g)
                   End Function
        End Function

        ''' <summary>The geometry type that a WKT text starts with.</summary>
        Friend Shared Function WktType(wkt As String) As esriGeometryType
            Dim t As String = wkt.TrimStart().ToUpperInvariant()
            If t.StartsWith("MULTIPOINT") Then Return esriGeometryType.esriGeometryMultipoint
            If t.StartsWith("POINT") Then Return esriGeometryType.esriGeometryPoint
            If t.StartsWith("MULTILINESTRING") OrElse t.StartsWith("LINESTRING") Then Return esriGeometryType.esriGeometryPolyline
            If t.StartsWith("MULTIPOLYGON") OrElse t.StartsWith("POLYGON") Then Return esriGeometryType.esriGeometryPolygon
            Return esriGeometryType.esriGeometryNull
        End Function
    End Class

End Namespace
