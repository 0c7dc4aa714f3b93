' Stand-in for the host object library's Geometry: shapes written to and read from WKT text with Z and M
' (the geodatabase stand-in keeps feature shapes this way). Not a host type.
Namespace ESRI.ArcGIS.Geometry

    Public Module GeometryWkt

        ''' <summary>WKT of the geometry, with Z and M where present.</summary>
        Public Function ToWkt(geometry As IGeometry) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>The geometry a WKT text describes (Nothing for Nothing or empty text).</summary>
        Public Function FromWkt(wkt As String) As IGeometry
            Throw New NotImplementedException()
        End Function

    End Module

End Namespace
