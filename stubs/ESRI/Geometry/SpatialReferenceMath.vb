' Stand-in for the host object library's projection engine, as far as IGeometry.Project needs it: geographic
' coordinates (EPSG 4326, 4258, 4230, 4269) and UTM zones (EPSG 326xx, 327xx, 258xx, 230xx) plus Web Mercator (3857).
' Datum shifts are not applied (the ellipsoid of each code is). Unknown or missing references leave coordinates as they are.
Namespace ESRI.ArcGIS.Geometry

    Friend Module SpatialReferenceMath

        Private Class Ellipsoid
            Friend A As Double
            Friend F As Double
        End Class

        Private ReadOnly GRS80 As New Ellipsoid With {.A = 6378137.0, .F = 1 / 298.257222101}
        Private ReadOnly WGS84 As New Ellipsoid With {.A = 6378137.0, .F = 1 / 298.257223563}
        Private ReadOnly Intl1924 As New Ellipsoid With {.A = 6378388.0, .F = 1 / 297.0}

        Friend Function IsGeographic(code As Integer) As Boolean
            Return code = 4326 OrElse code = 4258 OrElse code = 4230 OrElse code = 4269
        End Function

        ''' <summary>UTM zone (negative in the southern hemisphere) and ellipsoid of a code, or zone 0.</summary>
        Private Function Utm(code As Integer, ByRef ell As Ellipsoid) As Integer
            If code >= 32601 AndAlso code <= 32660 Then ell = WGS84 : Return code - 32600
            If code >= 32701 AndAlso code <= 32760 Then ell = WGS84 : Return -(code - 32700)
            If code >= 25828 AndAlso code <= 25838 Then ell = GRS80 : Return code - 25800
            If code >= 23028 AndAlso code <= 23038 Then ell = Intl1924 : Return code - 23000
            Return 0
        End Function

        Friend Function SrName(code As Integer) As String
            Dim ell As Ellipsoid = Nothing
            Dim z = Utm(code, ell)
            Select Case code
                Case 4326 : Return "GCS_WGS_1984"
                Case 4258 : Return "GCS_ETRS_1989"
                Case 4230 : Return "GCS_European_1950"
                Case 4269 : Return "GCS_North_American_1983"
                Case 3857 : Return "WGS_1984_Web_Mercator_Auxiliary_Sphere"
            End Select
            If z <> 0 Then
                Dim datum = If(code < 24000, "ED_1950", If(code < 30000, "ETRS_1989", "WGS_1984"))
                Return datum & "_UTM_Zone_" & Math.Abs(z) & If(z > 0, "N", "S")
            End If
            Return "EPSG_" & code
        End Function

        Private Function CodeOf(sr As ISpatialReference) As Integer
            If sr Is Nothing Then Return 0
            Return sr.FactoryCode
        End Function

        ''' <summary>Converts (x, y) from one reference to the other through longitude/latitude.</summary>
        Friend Sub ProjectXY(fromSR As ISpatialReference, toSR As ISpatialReference, ByRef x As Double, ByRef y As Double)
            Dim c0 = CodeOf(fromSR), c1 = CodeOf(toSR)
            If c0 = 0 OrElse c1 = 0 OrElse c0 = c1 OrElse Double.IsNaN(x) OrElse Double.IsNaN(y) Then Return
            Dim lon As Double, lat As Double
            If Not ToGeographic(c0, x, y, lon, lat) Then Return
            Dim nx As Double, ny As Double
            If Not FromGeographic(c1, lon, lat, nx, ny) Then Return
            x = nx : y = ny
        End Sub

        Private Function ToGeographic(code As Integer, x As Double, y As Double, ByRef lon As Double, ByRef lat As Double) As Boolean
            If IsGeographic(code) Then lon = x : lat = y : Return True
            If code = 3857 Then
                lon = x / 6378137.0 * 180 / Math.PI
                lat = (2 * Math.Atan(Math.Exp(y / 6378137.0)) - Math.PI / 2) * 180 / Math.PI
                Return True
            End If
            Dim ell As Ellipsoid = Nothing
            Dim z = Utm(code, ell)
            If z = 0 Then Return False
            UtmInverse(ell, Math.Abs(z), z < 0, x, y, lon, lat)
            Return True
        End Function

        Private Function FromGeographic(code As Integer, lon As Double, lat As Double, ByRef x As Double, ByRef y As Double) As Boolean
            If IsGeographic(code) Then x = lon : y = lat : Return True
            If code = 3857 Then
                x = 6378137.0 * lon * Math.PI / 180
                y = 6378137.0 * Math.Log(Math.Tan(Math.PI / 4 + lat * Math.PI / 360))
                Return True
            End If
            Dim ell As Ellipsoid = Nothing
            Dim z = Utm(code, ell)
            If z = 0 Then Return False
            UtmForward(ell, Math.Abs(z), z < 0, lon, lat, x, y)
            Return True
        End Function

        Private Const K0 As Double = 0.9996

        Private Sub UtmForward(ell As Ellipsoid, zone As Integer, south As Boolean, lon As Double, lat As Double, ByRef x As Double, ByRef y As Double)
            Dim a = ell.A, e2 = ell.F * (2 - ell.F), ep2 = e2 / (1 - e2)
            Dim e4 = e2 * e2, e6 = e4 * e2
            Dim phi = lat * Math.PI / 180, lam0 = ((zone - 1) * 6 - 180 + 3) * Math.PI / 180
            Dim sinP = Math.Sin(phi), cosP = Math.Cos(phi), tanP = Math.Tan(phi)
            Dim N = a / Math.Sqrt(1 - e2 * sinP * sinP)
            Dim T = tanP * tanP, C = ep2 * cosP * cosP, Aa = (lon * Math.PI / 180 - lam0) * cosP
            Dim M = a * ((1 - e2 / 4 - 3 * e4 / 64 - 5 * e6 / 256) * phi - (3 * e2 / 8 + 3 * e4 / 32 + 45 * e6 / 1024) * Math.Sin(2 * phi) +
                         (15 * e4 / 256 + 45 * e6 / 1024) * Math.Sin(4 * phi) - (35 * e6 / 3072) * Math.Sin(6 * phi))
            x = 500000 + K0 * N * (Aa + (1 - T + C) * Aa ^ 3 / 6 + (5 - 18 * T + T * T + 72 * C - 58 * ep2) * Aa ^ 5 / 120)
            y = K0 * (M + N * tanP * (Aa * Aa / 2 + (5 - T + 9 * C + 4 * C * C) * Aa ^ 4 / 24 + (61 - 58 * T + T * T + 600 * C - 330 * ep2) * Aa ^ 6 / 720))
            If south Then y += 10000000
        End Sub

        Private Sub UtmInverse(ell As Ellipsoid, zone As Integer, south As Boolean, x As Double, y As Double, ByRef lon As Double, ByRef lat As Double)
            Dim a = ell.A, e2 = ell.F * (2 - ell.F), ep2 = e2 / (1 - e2)
            Dim e4 = e2 * e2, e6 = e4 * e2
            Dim lam0 = ((zone - 1) * 6 - 180 + 3) * Math.PI / 180
            Dim M = (If(south, y - 10000000, y)) / K0
            Dim mu = M / (a * (1 - e2 / 4 - 3 * e4 / 64 - 5 * e6 / 256))
            Dim e1 = (1 - Math.Sqrt(1 - e2)) / (1 + Math.Sqrt(1 - e2))
            Dim phi1 = mu + (3 * e1 / 2 - 27 * e1 ^ 3 / 32) * Math.Sin(2 * mu) + (21 * e1 * e1 / 16 - 55 * e1 ^ 4 / 32) * Math.Sin(4 * mu) +
                       (151 * e1 ^ 3 / 96) * Math.Sin(6 * mu) + (1097 * e1 ^ 4 / 512) * Math.Sin(8 * mu)
            Dim sinP = Math.Sin(phi1), cosP = Math.Cos(phi1), tanP = Math.Tan(phi1)
            Dim C1 = ep2 * cosP * cosP, T1 = tanP * tanP
            Dim N1 = a / Math.Sqrt(1 - e2 * sinP * sinP)
            Dim R1 = a * (1 - e2) / Math.Pow(1 - e2 * sinP * sinP, 1.5)
            Dim D = (x - 500000) / (N1 * K0)
            Dim phi = phi1 - (N1 * tanP / R1) * (D * D / 2 - (5 + 3 * T1 + 10 * C1 - 4 * C1 * C1 - 9 * ep2) * D ^ 4 / 24 +
                                                 (61 + 90 * T1 + 298 * C1 + 45 * T1 * T1 - 252 * ep2 - 3 * C1 * C1) * D ^ 6 / 720)
            Dim lam = lam0 + (D - (1 + 2 * T1 + C1) * D ^ 3 / 6 + (5 - 2 * C1 + 28 * T1 - 3 * C1 * C1 + 8 * ep2 + 24 * T1 * T1) * D ^ 5 / 120) / cosP
            lat = phi * 180 / Math.PI
            lon = lam * 180 / Math.PI
        End Sub

    End Module

End Namespace
