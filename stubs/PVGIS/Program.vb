' Stand-in for the PVGIS web API "PVcalc" (JRC, GET .../PVcalc?lat=&lon=&peakpower=&loss=&angle=&aspect=
' &outputformat=json[&optimalangles=1]) as read by Class_PVGIS.vb: a local HTTP server on 127.0.0.1 that computes the
' monthly energy of a fixed PV system with a plain solar model (SolarModel.vb) and answers in the same JSON shape.
' Usage: PVGISStandIn.exe <port> [seconds]. It stops when its stdin closes or after [seconds] (0 = no limit).
Imports System.Globalization
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json.Linq

''' <summary>
''' Answers PVcalc requests through LocalServer.Run: Handle checks the path and query, SolarModel
''' gives the monthly plane irradiation, and BuildAnswer scales it into the PVGIS JSON shape.
''' </summary>
Module Program

    Function Main(args As String()) As Integer
        Return LocalServer.Run(args, "PVGISStandIn.exe", AddressOf Handle)
    End Function

    Private Sub Handle(ctx As HttpListenerContext)
        Dim req = ctx.Request
        If Not req.Url.AbsolutePath.TrimEnd("/"c).EndsWith("/PVcalc", StringComparison.OrdinalIgnoreCase) Then
            ReplyError(ctx, 404, "Unknown tool: " & req.Url.AbsolutePath)
            Return
        End If
        Dim q = req.QueryString
        Dim fmt As String = If(q("outputformat"), "json")
        ' Only JSON is served here, whereas PVGIS also answers outputformat=csv and basic.
        If Not fmt.Equals("json", StringComparison.OrdinalIgnoreCase) Then
            ReplyError(ctx, 400, "Only outputformat=json is served here")
            Return
        End If

        Dim lat, lon, peakpower, loss As Double
        Dim angle As Double = 0, aspect As Double = 0
        If Not ReadNumber(q("lat"), lat) OrElse Math.Abs(lat) > 90 Then
            ReplyError(ctx, 400, "'lat' is required, between -90 and 90")
            Return
        End If
        If Not ReadNumber(q("lon"), lon) OrElse Math.Abs(lon) > 180 Then
            ReplyError(ctx, 400, "'lon' is required, between -180 and 180")
            Return
        End If
        If Not ReadNumber(q("peakpower"), peakpower) OrElse peakpower <= 0 Then
            ReplyError(ctx, 400, "'peakpower' is required and must be positive")
            Return
        End If
        If Not ReadNumber(q("loss"), loss) OrElse loss < 0 OrElse loss >= 100 Then
            ReplyError(ctx, 400, "'loss' is required, between 0 and 100")
            Return
        End If
        If Not String.IsNullOrEmpty(q("angle")) AndAlso (Not ReadNumber(q("angle"), angle) OrElse angle < 0 OrElse angle > 90) Then
            ReplyError(ctx, 400, "'angle' must be between 0 and 90")
            Return
        End If
        If Not String.IsNullOrEmpty(q("aspect")) AndAlso (Not ReadNumber(q("aspect"), aspect) OrElse Math.Abs(aspect) > 180) Then
            ReplyError(ctx, 400, "'aspect' must be between -180 and 180")
            Return
        End If
        Dim optimal As Boolean = q("optimalangles") = "1"

        If optimal Then
            ' Facing the equator: south (0) north of it, north (180) south of it.
            aspect = If(lat >= 0, 0, 180)
            ' Only the slope is searched here, with the azimuth fixed toward the equator; PVGIS
            ' with optimalangles=1 optimises both slope and azimuth.
            angle = SolarModel.OptimalSlope(lat, aspect)
        End If
        Dim monthlyH As Double() = SolarModel.MonthlyPlaneIrradiation(lat, angle, aspect)
        Console.WriteLine("PVcalc lat=" & lat & " lon=" & lon & " slope=" & angle & " aspect=" & aspect)
        Reply(ctx, 200, BuildAnswer(lat, lon, peakpower, loss, angle, aspect, optimal, monthlyH).ToString(Newtonsoft.Json.Formatting.None))
    End Sub

    ''' <summary>The PVcalc JSON: inputs echoed, monthly and yearly energy (kWh) and plane irradiation (kWh/m²). The
    ''' slope and azimuth used are in inputs.mounting_system.fixed (as PVGIS gives them), not in outputs.totals.fixed.</summary>
    Private Function BuildAnswer(lat As Double, lon As Double, peakpower As Double, loss As Double, slope As Double, aspect As Double,
                                 optimal As Boolean, monthlyH As Double()) As JObject
        ' Energy here is irradiation times peak power, less the given system loss only; PVGIS also
        ' takes off temperature, angle-of-incidence and spectral losses, so its l_total is larger
        ' than -loss.
        Dim factor As Double = peakpower * (1 - loss / 100) ' kWh per kWh/m² at 1 kW/m² rated irradiance
        Dim monthly As New JArray()
        Dim eYear As Double = 0, hYear As Double = 0
        For m As Integer = 1 To 12
            Dim days As Integer = DateTime.DaysInMonth(2001, m)
            Dim hM As Double = monthlyH(m - 1)
            Dim eM As Double = hM * factor
            eYear += eM
            hYear += hM
            ' SD_m is always 0 here, while PVGIS gives the year-to-year standard deviation.
            monthly.Add(New JObject(
                New JProperty("month", m),
                New JProperty("E_d", Math.Round(eM / days, 2)),
                New JProperty("E_m", Math.Round(eM, 2)),
                New JProperty("H(i)_d", Math.Round(hM / days, 2)),
                New JProperty("H(i)_m", Math.Round(hM, 2)),
                New JProperty("SD_m", 0.0)))
        Next

        Return New JObject(
            New JProperty("inputs", New JObject(
                New JProperty("location", New JObject(
                    New JProperty("latitude", lat),
                    New JProperty("longitude", lon),
                    New JProperty("elevation", 0.0))),
                New JProperty("meteo_data", New JObject(
                    New JProperty("radiation_db", "clear-sky model with clearness index (local stand-in)"),
                    New JProperty("meteo_db", "none"),
                    New JProperty("year_min", 0),
                    New JProperty("year_max", 0),
                    New JProperty("use_horizon", False),
                    New JProperty("horizon_db", ""))),
                New JProperty("mounting_system", New JObject(
                    New JProperty("fixed", New JObject(
                        New JProperty("slope", New JObject(New JProperty("value", slope), New JProperty("optimal", optimal))),
                        New JProperty("azimuth", New JObject(New JProperty("value", aspect), New JProperty("optimal", optimal))),
                        New JProperty("type", "free-standing"))))),
                New JProperty("pv_module", New JObject(
                    New JProperty("technology", "c-Si"),
                    New JProperty("peak_power", peakpower),
                    New JProperty("system_loss", loss))))),
            New JProperty("outputs", New JObject(
                New JProperty("monthly", New JObject(New JProperty("fixed", monthly))),
                New JProperty("totals", New JObject(
                    New JProperty("fixed", New JObject(
                        New JProperty("E_d", Math.Round(eYear / 365, 2)),
                        New JProperty("E_m", Math.Round(eYear / 12, 2)),
                        New JProperty("E_y", Math.Round(eYear, 2)),
                        New JProperty("H(i)_d", Math.Round(hYear / 365, 2)),
                        New JProperty("H(i)_m", Math.Round(hYear / 12, 2)),
                        New JProperty("H(i)_y", Math.Round(hYear, 2)),
                        New JProperty("SD_m", 0.0),
                        New JProperty("SD_y", 0.0),
                        New JProperty("l_total", -loss))))))))
    End Function

    Private Function ReadNumber(text As String, ByRef value As Double) As Boolean
        Return Not String.IsNullOrEmpty(text) AndAlso
            Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, value)
    End Function

    Private Sub ReplyError(ctx As HttpListenerContext, code As Integer, message As String)
        Reply(ctx, code, New JObject(New JProperty("message", message), New JProperty("status", code)).ToString(Newtonsoft.Json.Formatting.None))
    End Sub

    Private Sub Reply(ctx As HttpListenerContext, code As Integer, json As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(json)
        ctx.Response.StatusCode = code
        ctx.Response.ContentType = "application/json; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.OutputStream.Close()
    End Sub

End Module
