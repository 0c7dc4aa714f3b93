' Stand-in for the PVGIS irradiation database: a plain solar model. For each day of a 365-day year, the sun is
' followed in 5-minute steps of solar time; the extraterrestrial normal irradiance is attenuated by a clear-sky beam
' transmittance (air mass, Kasten-Young; beam 0.7^(AM^0.678)) and a mean clearness factor, the diffuse part follows
' Liu-Jordan plus the scattered share of the beam lost to cloud, and the plane of array gets beam (incidence angle),
' isotropic sky diffuse and ground-reflected light. Angles: slope from horizontal, aspect 0 = south, 90 = west.

Friend Module SolarModel

    Private Const SOLAR_CONSTANT As Double = 1367      ' W/m²
    Private Const CLEAR_SHARE As Double = 0.75         ' mean share of the clear-sky beam that gets through cloud
    Private Const ALBEDO As Double = 0.2
    Private Const STEP_MINUTES As Double = 5

    ''' <summary>Plane-of-array irradiation of each month (index 0 = January), kWh/m².</summary>
    Function MonthlyPlaneIrradiation(latDeg As Double, slopeDeg As Double, aspectDeg As Double) As Double()
        Dim months(11) As Double
        Dim phi As Double = Rad(latDeg), beta As Double = Rad(slopeDeg), gamma As Double = Rad(aspectDeg)
        Dim cosBeta As Double = Math.Cos(beta), sinBeta As Double = Math.Sin(beta)
        Dim dOmega As Double = Rad(STEP_MINUTES / 4)   ' 15° per hour
        Dim stepHours As Double = STEP_MINUTES / 60
        Dim day0 As New DateTime(2001, 1, 1)
        For n As Integer = 1 To 365
            Dim month As Integer = day0.AddDays(n - 1).Month
            Dim delta As Double = Rad(23.45) * Math.Sin(2 * Math.PI * (284 + n) / 365)
            Dim g0n As Double = SOLAR_CONSTANT * (1 + 0.033 * Math.Cos(2 * Math.PI * n / 365))
            Dim wh As Double = 0
            For omega As Double = -Math.PI + dOmega / 2 To Math.PI Step dOmega
                Dim cosZ As Double = Math.Sin(phi) * Math.Sin(delta) + Math.Cos(phi) * Math.Cos(delta) * Math.Cos(omega)
                If cosZ <= 0.01 Then Continue For
                Dim sinZ As Double = Math.Sqrt(1 - cosZ * cosZ)
                ' Sun azimuth from south, positive west (afternoon).
                Dim cosAz As Double = 0
                If sinZ > 0.000001 AndAlso Math.Abs(Math.Cos(phi)) > 0.000001 Then
                    cosAz = (cosZ * Math.Sin(phi) - Math.Sin(delta)) / (sinZ * Math.Cos(phi))
                End If
                Dim az As Double = Math.Sign(omega) * Math.Acos(Math.Max(-1, Math.Min(1, cosAz)))

                Dim zDeg As Double = Math.Acos(cosZ) * 180 / Math.PI
                Dim airMass As Double = 1 / (cosZ + 0.50572 * Math.Pow(96.07995 - zDeg, -1.6364))
                Dim tauB As Double = Math.Pow(0.7, Math.Pow(airMass, 0.678))
                Dim dni As Double = g0n * tauB * CLEAR_SHARE
                Dim dhi As Double = g0n * cosZ * ((0.271 - 0.294 * tauB) + 0.5 * tauB * (1 - CLEAR_SHARE))
                Dim ghi As Double = dni * cosZ + dhi

                Dim cosTheta As Double = cosZ * cosBeta + sinZ * sinBeta * Math.Cos(az - gamma)
                Dim poa As Double = dni * Math.Max(0, cosTheta) + dhi * (1 + cosBeta) / 2 + ALBEDO * ghi * (1 - cosBeta) / 2
                wh += poa * stepHours
            Next
            months(month - 1) += wh / 1000
        Next
        Return months
    End Function

    ''' <summary>The whole-degree slope (0..90) that gives the most yearly irradiation for the aspect.</summary>
    Function OptimalSlope(latDeg As Double, aspectDeg As Double) As Double
        ' The yearly irradiation has one maximum over the slope: a ternary search over whole degrees.
        Dim lo As Integer = 0, hi As Integer = 90
        Do While hi - lo > 2
            Dim m1 As Integer = lo + (hi - lo) \ 3, m2 As Integer = hi - (hi - lo) \ 3
            If MonthlyPlaneIrradiation(latDeg, m1, aspectDeg).Sum() < MonthlyPlaneIrradiation(latDeg, m2, aspectDeg).Sum() Then
                lo = m1 + 1
            Else
                hi = m2 - 1
            End If
        Loop
        Dim best As Double = lo, bestH As Double = -1
        For s As Integer = lo To hi
            Dim h As Double = MonthlyPlaneIrradiation(latDeg, s, aspectDeg).Sum()
            If h > bestH Then
                bestH = h
                best = s
            End If
        Next
        Return best
    End Function

    Private Function Rad(deg As Double) As Double
        Return deg * Math.PI / 180
    End Function

End Module
