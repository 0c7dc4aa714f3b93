Imports Xunit

Public Class PVGisResultTests

    <Fact>
    Public Sub ToText_lists_present_months_with_one_decimal()
        Dim r As New cPVGISResult With {
            .Location = New cLocationData With {.Latitude = 41.5, .Longitude = 1.5, .Elevation = 200},
            .MeteoData = New cMeteoData With {.RadiationDB = "R", .MeteoDB = "M"},
            .Yearly = 1500}
        ' Month 2 is left unset and so is missing from the text; 123.456 prints rounded to one
        ' decimal with the current culture's separator.
        r.Monthly(1) = 123.456
        r.Monthly(3) = 80
        Dim s = r.ToText()
        Assert.Contains("Mes 01: 123" & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "5 kWh/kWp", s)
        Assert.DoesNotContain("Mes 02", s)
        Assert.Contains("Producción anual: 1500 kWh/kWp", s)
    End Sub

End Class
